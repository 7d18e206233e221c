<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetteiWZ3
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents PicJ As System.Windows.Forms.PictureBox
	Public WithEvents PicY As System.Windows.Forms.PictureBox
	Public WithEvents ComboS As System.Windows.Forms.ComboBox
	Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents _Picture2_24 As System.Windows.Forms.PictureBox
	Public WithEvents _Picture2_7 As System.Windows.Forms.PictureBox
	Public WithEvents _Picture2_1 As System.Windows.Forms.PictureBox
	Public WithEvents Text1 As REMOVEcrlfTextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents Labelg As System.Windows.Forms.Label
	Public WithEvents _Label3_2 As System.Windows.Forms.Label
	Public WithEvents _Label3_1 As System.Windows.Forms.Label
	Public WithEvents _Label3_0 As System.Windows.Forms.Label
	Public WithEvents Picture5 As System.Windows.Forms.Panel
	Public Label1() As System.Windows.Forms.Label
	Public Label3() As System.Windows.Forms.Label
	Public Option1() As System.Windows.Forms.RadioButton
	Public Picture2() As System.Windows.Forms.PictureBox
	'メモ：以下のプロシージャは Windows フォーム デザイナで必要です。
	'変更するには Windows フォーム デザイナを使用してください。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.PicJ = New System.Windows.Forms.PictureBox
		Me.PicY = New System.Windows.Forms.PictureBox
		Me.Command2 = New System.Windows.Forms.Button
		Me.Text1 = New BelneDex.REMOVEcrlfTextBox
		Me.Picture5 = New System.Windows.Forms.Panel
		Me.ComboS = New System.Windows.Forms.ComboBox
		Me._Option1_1 = New System.Windows.Forms.RadioButton
		Me._Option1_0 = New System.Windows.Forms.RadioButton
		Me._Picture2_24 = New System.Windows.Forms.PictureBox
		Me._Picture2_7 = New System.Windows.Forms.PictureBox
		Me._Picture2_1 = New System.Windows.Forms.PictureBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me._Label1_2 = New System.Windows.Forms.Label
		Me._Label1_1 = New System.Windows.Forms.Label
		Me._Label1_0 = New System.Windows.Forms.Label
		Me.Labelg = New System.Windows.Forms.Label
		Me._Label3_2 = New System.Windows.Forms.Label
		Me._Label3_1 = New System.Windows.Forms.Label
		Me._Label3_0 = New System.Windows.Forms.Label
		CType(Me.PicJ, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PicY, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Picture5.SuspendLayout()
		CType(Me._Picture2_24, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Picture2_7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Picture2_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'PicJ
		'
		Me.PicJ.BackColor = System.Drawing.SystemColors.Control
		Me.PicJ.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicJ.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicJ.Location = New System.Drawing.Point(14, 96)
		Me.PicJ.Name = "PicJ"
		Me.PicJ.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicJ.Size = New System.Drawing.Size(10, 179)
		Me.PicJ.TabIndex = 20
		Me.PicJ.TabStop = False
		Me.ToolTip1.SetToolTip(Me.PicJ, "Ｆ１キーでヘルプ表示")
		'
		'PicY
		'
		Me.PicY.BackColor = System.Drawing.SystemColors.Control
		Me.PicY.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicY.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicY.Location = New System.Drawing.Point(24, 86)
		Me.PicY.Name = "PicY"
		Me.PicY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicY.Size = New System.Drawing.Size(265, 10)
		Me.PicY.TabIndex = 19
		Me.PicY.TabStop = False
		Me.ToolTip1.SetToolTip(Me.PicY, "Ｆ１キーでヘルプ表示")
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(240, 8)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(57, 25)
		Me.Command2.TabIndex = 15
		Me.Command2.Text = "全解除"
		Me.ToolTip1.SetToolTip(Me.Command2, "行事と授業カットの指定をすべて解除します")
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.SystemColors.Window
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(144, 40)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(145, 19)
		Me.Text1.TabIndex = 7
		Me.Text1.Text = "新規行事"
		Me.ToolTip1.SetToolTip(Me.Text1, "行う行事の名称を入力します")
		'
		'Picture5
		'
		Me.Picture5.BackColor = System.Drawing.SystemColors.Control
		Me.Picture5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Picture5.Controls.Add(Me.PicJ)
		Me.Picture5.Controls.Add(Me.PicY)
		Me.Picture5.Controls.Add(Me.ComboS)
		Me.Picture5.Controls.Add(Me._Option1_1)
		Me.Picture5.Controls.Add(Me._Option1_0)
		Me.Picture5.Controls.Add(Me.Command2)
		Me.Picture5.Controls.Add(Me._Picture2_24)
		Me.Picture5.Controls.Add(Me._Picture2_7)
		Me.Picture5.Controls.Add(Me._Picture2_1)
		Me.Picture5.Controls.Add(Me.Text1)
		Me.Picture5.Controls.Add(Me.Command1)
		Me.Picture5.Controls.Add(Me.Command4)
		Me.Picture5.Controls.Add(Me.Picture1)
		Me.Picture5.Controls.Add(Me._Label1_2)
		Me.Picture5.Controls.Add(Me._Label1_1)
		Me.Picture5.Controls.Add(Me._Label1_0)
		Me.Picture5.Controls.Add(Me.Labelg)
		Me.Picture5.Controls.Add(Me._Label3_2)
		Me.Picture5.Controls.Add(Me._Label3_1)
		Me.Picture5.Controls.Add(Me._Label3_0)
		Me.Picture5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture5.Location = New System.Drawing.Point(8, 8)
		Me.Picture5.Name = "Picture5"
		Me.Picture5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture5.Size = New System.Drawing.Size(307, 374)
		Me.Picture5.TabIndex = 0
		Me.Picture5.TabStop = True
		'
		'ComboS
		'
		Me.ComboS.BackColor = System.Drawing.SystemColors.Window
		Me.ComboS.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboS.Enabled = False
		Me.ComboS.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboS.Location = New System.Drawing.Point(144, 40)
		Me.ComboS.Name = "ComboS"
		Me.ComboS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboS.Size = New System.Drawing.Size(145, 20)
		Me.ComboS.TabIndex = 18
		Me.ComboS.Text = "ComboS"
		Me.ComboS.Visible = False
		'
		'_Option1_1
		'
		Me._Option1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option1_1.Location = New System.Drawing.Point(16, 64)
		Me._Option1_1.Name = "_Option1_1"
		Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_1.Size = New System.Drawing.Size(73, 17)
		Me._Option1_1.TabIndex = 17
		Me._Option1_1.TabStop = True
		Me._Option1_1.Tag = 1
		Me._Option1_1.Text = "変更・修正"
		Me._Option1_1.UseVisualStyleBackColor = False
		'
		'_Option1_0
		'
		Me._Option1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option1_0.Location = New System.Drawing.Point(16, 40)
		Me._Option1_0.Name = "_Option1_0"
		Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_0.Size = New System.Drawing.Size(73, 17)
		Me._Option1_0.TabIndex = 16
		Me._Option1_0.TabStop = True
		Me._Option1_0.Tag = 0
		Me._Option1_0.Text = "新規登録"
		Me._Option1_0.UseVisualStyleBackColor = False
		'
		'_Picture2_24
		'
		Me._Picture2_24.BackColor = System.Drawing.SystemColors.Window
		Me._Picture2_24.BackgroundImage = My.Resources.Resources.New_Mark_24
		Me._Picture2_24.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me._Picture2_24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Picture2_24.Cursor = System.Windows.Forms.Cursors.Default
		Me._Picture2_24.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Picture2_24.Location = New System.Drawing.Point(260, 64)
		Me._Picture2_24.Name = "_Picture2_24"
		Me._Picture2_24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Picture2_24.Size = New System.Drawing.Size(27, 20)
		Me._Picture2_24.TabIndex = 11
		Me._Picture2_24.TabStop = False
		Me._Picture2_24.Tag = 24
		'
		'_Picture2_7
		'
		Me._Picture2_7.BackColor = System.Drawing.SystemColors.Window
		Me._Picture2_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Picture2_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Picture2_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Picture2_7.Image = My.Resources.Resources.New_Mark_7
		Me._Picture2_7.Location = New System.Drawing.Point(176, 64)
		Me._Picture2_7.Name = "_Picture2_7"
		Me._Picture2_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Picture2_7.Size = New System.Drawing.Size(27, 20)
		Me._Picture2_7.TabIndex = 10
		Me._Picture2_7.TabStop = False
		Me._Picture2_7.Tag = 7
		'
		'_Picture2_1
		'
		Me._Picture2_1.BackColor = System.Drawing.SystemColors.Window
		Me._Picture2_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Picture2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Picture2_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Picture2_1.Image = My.Resources.Resources.New_Mark_1
		Me._Picture2_1.Location = New System.Drawing.Point(120, 64)
		Me._Picture2_1.Name = "_Picture2_1"
		Me._Picture2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Picture2_1.Size = New System.Drawing.Size(27, 20)
		Me._Picture2_1.TabIndex = 9
		Me._Picture2_1.TabStop = False
		Me._Picture2_1.Tag = 1
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(160, 8)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(73, 25)
		Me.Command1.TabIndex = 4
		Me.Command1.Text = "キャンセル"
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Location = New System.Drawing.Point(16, 8)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(137, 25)
		Me.Command4.TabIndex = 2
		Me.Command4.Text = "指定の行事を設定する"
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Location = New System.Drawing.Point(24, 96)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(265, 185)
		Me.Picture1.TabIndex = 1
		Me.Picture1.TabStop = False
		'
		'_Label1_2
		'
		Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Label1_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_2.Location = New System.Drawing.Point(216, 68)
		Me._Label1_2.Name = "_Label1_2"
		Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_2.Size = New System.Drawing.Size(49, 14)
		Me._Label1_2.TabIndex = 14
		Me._Label1_2.Tag = 2
		Me._Label1_2.Text = "授業カット"
		'
		'_Label1_1
		'
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Label1_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_1.Location = New System.Drawing.Point(152, 68)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(25, 14)
		Me._Label1_1.TabIndex = 13
		Me._Label1_1.Tag = 1
		Me._Label1_1.Text = "行事"
		'
		'_Label1_0
		'
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Label1_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_0.Location = New System.Drawing.Point(96, 68)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(21, 14)
		Me._Label1_0.TabIndex = 12
		Me._Label1_0.Tag = 0
		Me._Label1_0.Text = "通常"
		'
		'Labelg
		'
		Me.Labelg.AutoSize = True
		Me.Labelg.BackColor = System.Drawing.SystemColors.Control
		Me.Labelg.Cursor = System.Windows.Forms.Cursors.Default
		Me.Labelg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Labelg.Location = New System.Drawing.Point(99, 42)
		Me.Labelg.Name = "Labelg"
		Me.Labelg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Labelg.Size = New System.Drawing.Size(41, 12)
		Me.Labelg.TabIndex = 8
		Me.Labelg.Text = "行事名"
		'
		'_Label3_2
		'
		Me._Label3_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label3_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Label3_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label3_2.Location = New System.Drawing.Point(16, 340)
		Me._Label3_2.Name = "_Label3_2"
		Me._Label3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_2.Size = New System.Drawing.Size(273, 20)
		Me._Label3_2.TabIndex = 6
		Me._Label3_2.Tag = 2
		Me._Label3_2.Text = "指定時間の授業は確定授業も連続授業も駒はずしします"
		'
		'_Label3_1
		'
		Me._Label3_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label3_1.Location = New System.Drawing.Point(16, 292)
		Me._Label3_1.Name = "_Label3_1"
		Me._Label3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_1.Size = New System.Drawing.Size(273, 25)
		Me._Label3_1.TabIndex = 5
		Me._Label3_1.Tag = 1
		Me._Label3_1.Text = "行事を入れる時間をクリックして指定して下さい。対象の先生とクラスの指定はこの後で行います。"
		'
		'_Label3_0
		'
		Me._Label3_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Label3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label3_0.Location = New System.Drawing.Point(16, 324)
		Me._Label3_0.Name = "_Label3_0"
		Me._Label3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_0.Size = New System.Drawing.Size(273, 20)
		Me._Label3_0.TabIndex = 3
		Me._Label3_0.Tag = 0
		Me._Label3_0.Text = "クリックすると「通常」→「行事」→「カット」の順に切り替ります"
		'
		'frmSetteiWZ3
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.AutoSize = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(326, 379)
		Me.Controls.Add(Me.Picture5)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Location = New System.Drawing.Point(4, 25)
		Me.Name = "frmSetteiWZ3"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "行事の簡単設定"
		CType(Me.PicJ, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PicY, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Picture5.ResumeLayout(False)
		Me.Picture5.PerformLayout()
		CType(Me._Picture2_24, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Picture2_7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Picture2_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

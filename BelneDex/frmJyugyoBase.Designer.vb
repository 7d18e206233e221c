<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJyugyoBase
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents _Option4_13 As System.Windows.Forms.RadioButton
	Public WithEvents _Option4_10 As System.Windows.Forms.RadioButton
	Public WithEvents _Option4_7 As System.Windows.Forms.RadioButton
	Public WithEvents _chkSenPrn3_0 As System.Windows.Forms.CheckBox
	Public WithEvents _comSenPrn3_0 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn3_1 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn3_4 As System.Windows.Forms.Button
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'    中にはフォーム デザイナを使用して修正できないようなものがあるため、
	'    修正する場合は、コード エディタを使用してください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me._Option4_13 = New System.Windows.Forms.RadioButton
		Me._Option4_10 = New System.Windows.Forms.RadioButton
		Me._Option4_7 = New System.Windows.Forms.RadioButton
		Me._chkSenPrn3_0 = New System.Windows.Forms.CheckBox
		Me._comSenPrn3_0 = New System.Windows.Forms.Button
		Me._comSenPrn3_1 = New System.Windows.Forms.Button
		Me._comSenPrn3_4 = New System.Windows.Forms.Button
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame4.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(_Option4_13)
		Me.Frame4.Controls.Add(_Option4_10)
		Me.Frame4.Controls.Add(_Option4_7)
		Me.Frame4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(70, 31)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(114, 31)
		Me.Frame4.TabIndex = 22
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "文字サイズ"
		'
		'_Option4_13
		'
		Me._Option4_13.BackColor = System.Drawing.SystemColors.Control
		Me._Option4_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option4_13.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option4_13.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option4_13.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option4_13.Location = New System.Drawing.Point(6, 14)
		Me._Option4_13.Name = "_Option4_13"
		Me._Option4_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option4_13.Size = New System.Drawing.Size(34, 13)
		Me._Option4_13.TabIndex = 20
		Me._Option4_13.TabStop = True
		Me._Option4_13.Tag = 13
		Me._Option4_13.Text = "大"
		Me._Option4_13.UseVisualStyleBackColor = False
		'
		'_Option4_10
		'
		Me._Option4_10.BackColor = System.Drawing.SystemColors.Control
		Me._Option4_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option4_10.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option4_10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option4_10.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option4_10.Location = New System.Drawing.Point(41, 14)
		Me._Option4_10.Name = "_Option4_10"
		Me._Option4_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option4_10.Size = New System.Drawing.Size(34, 13)
		Me._Option4_10.TabIndex = 19
		Me._Option4_10.TabStop = True
		Me._Option4_10.Tag = 10
		Me._Option4_10.Text = "中"
		Me._Option4_10.UseVisualStyleBackColor = False
		'
		'_Option4_7
		'
		Me._Option4_7.BackColor = System.Drawing.SystemColors.Control
		Me._Option4_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option4_7.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option4_7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option4_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option4_7.Location = New System.Drawing.Point(76, 14)
		Me._Option4_7.Name = "_Option4_7"
		Me._Option4_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option4_7.Size = New System.Drawing.Size(34, 13)
		Me._Option4_7.TabIndex = 18
		Me._Option4_7.TabStop = True
		Me._Option4_7.Tag = 7
		Me._Option4_7.Text = "小"
		Me._Option4_7.UseVisualStyleBackColor = False
		'
		'_chkSenPrn3_0
		'
		Me._chkSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSenPrn3_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._chkSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSenPrn3_0.Location = New System.Drawing.Point(6, 180)
		Me._chkSenPrn3_0.Name = "_chkSenPrn3_0"
		Me._chkSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSenPrn3_0.Size = New System.Drawing.Size(121, 15)
		Me._chkSenPrn3_0.TabIndex = 20
		Me._chkSenPrn3_0.UseVisualStyleBackColor = False
		Me._chkSenPrn3_0.Visible = False
		'
		'_comSenPrn3_0
		'
		Me._comSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn3_0.Location = New System.Drawing.Point(10, 6)
		Me._comSenPrn3_0.Name = "_comSenPrn3_0"
		Me._comSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn3_0.Size = New System.Drawing.Size(70, 23)
		Me._comSenPrn3_0.TabIndex = 19
		Me._comSenPrn3_0.Tag = 0
		Me._comSenPrn3_0.Text = "実行"
		Me._comSenPrn3_0.UseVisualStyleBackColor = False
		'
		'_comSenPrn3_1
		'
		Me._comSenPrn3_1.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn3_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._comSenPrn3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn3_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn3_1.Location = New System.Drawing.Point(82, 6)
		Me._comSenPrn3_1.Name = "_comSenPrn3_1"
		Me._comSenPrn3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn3_1.Size = New System.Drawing.Size(70, 23)
		Me._comSenPrn3_1.TabIndex = 18
		Me._comSenPrn3_1.Tag = 1
		Me._comSenPrn3_1.Text = "ｷｬﾝｾﾙ"
		Me._comSenPrn3_1.UseVisualStyleBackColor = False
		'
		'_comSenPrn3_4
		'
		Me._comSenPrn3_4.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn3_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn3_4.Enabled = False
		Me._comSenPrn3_4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn3_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn3_4.Location = New System.Drawing.Point(364, 4)
		Me._comSenPrn3_4.Name = "_comSenPrn3_4"
		Me._comSenPrn3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn3_4.Size = New System.Drawing.Size(95, 22)
		Me._comSenPrn3_4.TabIndex = 21
		Me._comSenPrn3_4.Tag = 4
		Me._comSenPrn3_4.Text = "表示頁切替"
		Me._comSenPrn3_4.UseVisualStyleBackColor = False
		Me._comSenPrn3_4.Visible = False
		'
		'frmJyugyoBase
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(854, 450)
		Me.Controls.Add(Frame4)
		Me.Controls.Add(_chkSenPrn3_0)
		Me.Controls.Add(_comSenPrn3_0)
		Me.Controls.Add(_comSenPrn3_1)
		Me.Controls.Add(_comSenPrn3_4)
		Me.Name = "frmJyugyoBase"
		Me.Frame4.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCName
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents _Command1_0 As System.Windows.Forms.Button
	Public WithEvents _Command1_1 As System.Windows.Forms.Button
	Public WithEvents Text1 As REMOVEcrlfTextBox
	Public WithEvents CheckCHK As System.Windows.Forms.CheckBox
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	'注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._Command1_0 = New System.Windows.Forms.Button()
		Me._Command1_1 = New System.Windows.Forms.Button()
		Me.Text1 = New BelneDex.REMOVEcrlfTextBox()
		Me.CheckCHK = New System.Windows.Forms.CheckBox()
		Me._Label1_2 = New System.Windows.Forms.Label()
		Me._Label1_1 = New System.Windows.Forms.Label()
		Me._Label1_0 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'_Command1_0
		'
		Me._Command1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_0.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._Command1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_0.Location = New System.Drawing.Point(160, 120)
		Me._Command1_0.Name = "_Command1_0"
		Me._Command1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_0.Size = New System.Drawing.Size(100, 25)
		Me._Command1_0.TabIndex = 3
		Me._Command1_0.Tag = 0
		Me._Command1_0.Text = "キャンセル"
		Me.ToolTip1.SetToolTip(Me._Command1_0, "作成を取りやめます")
		Me._Command1_0.UseVisualStyleBackColor = False
		'
		'_Command1_1
		'
		Me._Command1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_1.Location = New System.Drawing.Point(40, 120)
		Me._Command1_1.Name = "_Command1_1"
		Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_1.Size = New System.Drawing.Size(100, 25)
		Me._Command1_1.TabIndex = 2
		Me._Command1_1.Tag = 1
		Me._Command1_1.Text = "開　始"
		Me.ToolTip1.SetToolTip(Me._Command1_1, "指定の時間を上限にして作成を始めます")
		Me._Command1_1.UseVisualStyleBackColor = False
		'
		'Text1
		'
		Me.Text1.BackColor = System.Drawing.SystemColors.Window
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(88, 60)
		Me.Text1.MaxLength = 5
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(80, 19)
		Me.Text1.TabIndex = 0
		Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.Text1, "作成にかける時間の上限を秒で入力します")
		'
		'CheckCHK
		'
		Me.CheckCHK.BackColor = System.Drawing.SystemColors.Control
		Me.CheckCHK.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckCHK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckCHK.Location = New System.Drawing.Point(16, 92)
		Me.CheckCHK.Name = "CheckCHK"
		Me.CheckCHK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckCHK.Size = New System.Drawing.Size(260, 16)
		Me.CheckCHK.TabIndex = 1
		Me.CheckCHK.Text = "登録済み授業の授業数をチェックする"
		Me.ToolTip1.SetToolTip(Me.CheckCHK, "作成の前に、クラスや科目の授業数のチェックを行い、ログに表示します")
		Me.CheckCHK.UseVisualStyleBackColor = False
		'
		'_Label1_2
		'
		Me._Label1_2.AutoSize = True
		Me._Label1_2.BackColor = System.Drawing.Color.Transparent
		Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_2.Location = New System.Drawing.Point(176, 62)
		Me._Label1_2.Name = "_Label1_2"
		Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_2.Size = New System.Drawing.Size(17, 12)
		Me._Label1_2.TabIndex = 6
		Me._Label1_2.Tag = 2
		Me._Label1_2.Text = "秒"
		'
		'_Label1_1
		'
		Me._Label1_1.AutoSize = True
		Me._Label1_1.BackColor = System.Drawing.Color.Transparent
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_1.Location = New System.Drawing.Point(12, 8)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(125, 12)
		Me._Label1_1.TabIndex = 5
		Me._Label1_1.Tag = 1
		Me._Label1_1.Text = "時間割の作成を続けます"
		'
		'_Label1_0
		'
		Me._Label1_0.AutoSize = True
		Me._Label1_0.BackColor = System.Drawing.Color.Transparent
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_0.Location = New System.Drawing.Point(24, 36)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(221, 12)
		Me._Label1_0.TabIndex = 4
		Me._Label1_0.Tag = 0
		Me._Label1_0.Text = "作成にかける時間の上限を指定してください"
		'
		'frmCName
		'
		Me.AcceptButton = Me._Command1_1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me._Command1_0
		Me.ClientSize = New System.Drawing.Size(300, 156)
		Me.Controls.Add(Me._Command1_0)
		Me.Controls.Add(Me._Command1_1)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.CheckCHK)
		Me.Controls.Add(Me._Label1_2)
		Me.Controls.Add(Me._Label1_1)
		Me.Controls.Add(Me._Label1_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCName"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "時間割の作成"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class

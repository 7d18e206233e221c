<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMerBName
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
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
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Text1 As REMOVEcrlfTextBox
	Public WithEvents ListDay As System.Windows.Forms.CheckedListBox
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
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Text1 = New BelneDex.REMOVEcrlfTextBox()
		Me.ListDay = New System.Windows.Forms.CheckedListBox()
		Me._Label1_2 = New System.Windows.Forms.Label()
		Me._Label1_1 = New System.Windows.Forms.Label()
		Me._Label1_0 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'_Command1_0
		'
		Me._Command1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_0.Location = New System.Drawing.Point(216, 300)
		Me._Command1_0.Name = "_Command1_0"
		Me._Command1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_0.Size = New System.Drawing.Size(89, 25)
		Me._Command1_0.TabIndex = 4
		Me._Command1_0.Tag = 0
		Me._Command1_0.Text = "キャンセル"
		Me.ToolTip1.SetToolTip(Me._Command1_0, "分割を取りやめます")
		Me._Command1_0.UseVisualStyleBackColor = False
		'
		'_Command1_1
		'
		Me._Command1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_1.Location = New System.Drawing.Point(112, 300)
		Me._Command1_1.Name = "_Command1_1"
		Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_1.Size = New System.Drawing.Size(89, 25)
		Me._Command1_1.TabIndex = 3
		Me._Command1_1.Tag = 1
		Me._Command1_1.Text = "分　割"
		Me.ToolTip1.SetToolTip(Me._Command1_1, "チェックした曜日を指定のファイルに出力し、この時間割から外します")
		Me._Command1_1.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(256, 262)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(49, 21)
		Me.Command2.TabIndex = 2
		Me.Command2.Text = "参照"
		Me.ToolTip1.SetToolTip(Me.Command2, "出力先のファイル名を指定します")
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Text1
		'
		Me.Text1.BackColor = System.Drawing.SystemColors.Window
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(16, 263)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(232, 19)
		Me.Text1.TabIndex = 1
		'
		'ListDay
		'
		Me.ListDay.CheckOnClick = True
		Me.ListDay.IntegralHeight = False
		Me.ListDay.Location = New System.Drawing.Point(16, 52)
		Me.ListDay.Name = "ListDay"
		Me.ListDay.Size = New System.Drawing.Size(289, 176)
		Me.ListDay.TabIndex = 0
		'
		'_Label1_2
		'
		Me._Label1_2.AutoSize = True
		Me._Label1_2.BackColor = System.Drawing.Color.Transparent
		Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_2.Location = New System.Drawing.Point(16, 244)
		Me._Label1_2.Name = "_Label1_2"
		Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_2.Size = New System.Drawing.Size(113, 12)
		Me._Label1_2.TabIndex = 7
		Me._Label1_2.Tag = 2
		Me._Label1_2.Text = "出力先の時間割ファイル"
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
		Me._Label1_1.Size = New System.Drawing.Size(185, 12)
		Me._Label1_1.TabIndex = 6
		Me._Label1_1.Tag = 1
		Me._Label1_1.Text = "時間割を曜日で二つに分割します"
		'
		'_Label1_0
		'
		Me._Label1_0.BackColor = System.Drawing.Color.Transparent
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_0.Location = New System.Drawing.Point(16, 26)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(289, 24)
		Me._Label1_0.TabIndex = 5
		Me._Label1_0.Tag = 0
		Me._Label1_0.Text = "別のファイルに出力する曜日にチェックをつけてください。残りの曜日と残り駒はこの時間割に残ります。"
		'
		'frmMerBName
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(321, 336)
		Me.Controls.Add(Me._Command1_0)
		Me.Controls.Add(Me._Command1_1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.ListDay)
		Me.Controls.Add(Me._Label1_2)
		Me.Controls.Add(Me._Label1_1)
		Me.Controls.Add(Me._Label1_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmMerBName"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "時間割の分割"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class

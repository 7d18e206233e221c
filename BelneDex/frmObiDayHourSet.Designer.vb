<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmObiDayHourSet
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents _Command1_1 As System.Windows.Forms.Button
	Public WithEvents _Command1_2 As System.Windows.Forms.Button
	Public WithEvents ComboObi As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._Command1_1 = New System.Windows.Forms.Button()
		Me._Command1_2 = New System.Windows.Forms.Button()
		Me.ComboObi = New System.Windows.Forms.ComboBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'_Command1_1
		'
		Me._Command1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_1.Tag = 1
		Me._Command1_1.Location = New System.Drawing.Point(8, 8)
		Me._Command1_1.Name = "_Command1_1"
		Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_1.Size = New System.Drawing.Size(89, 25)
		Me._Command1_1.TabIndex = 1
		Me._Command1_1.Text = "変　更"
		Me.ToolTip1.SetToolTip(Me._Command1_1, "指定の帯に変更します")
		Me._Command1_1.UseVisualStyleBackColor = False
		'
		'_Command1_2
		'
		Me._Command1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_2.Tag = 2
		Me._Command1_2.Location = New System.Drawing.Point(112, 8)
		Me._Command1_2.Name = "_Command1_2"
		Me._Command1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_2.Size = New System.Drawing.Size(89, 25)
		Me._Command1_2.TabIndex = 2
		Me._Command1_2.Text = "キャンセル"
		Me.ToolTip1.SetToolTip(Me._Command1_2, "設定を無効にします")
		Me._Command1_2.UseVisualStyleBackColor = False
		'
		'ComboObi
		'
		Me.ComboObi.BackColor = System.Drawing.SystemColors.Window
		Me.ComboObi.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboObi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboObi.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboObi.Location = New System.Drawing.Point(8, 80)
		Me.ComboObi.Name = "ComboObi"
		Me.ComboObi.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboObi.Size = New System.Drawing.Size(193, 20)
		Me.ComboObi.TabIndex = 0
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 48)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(241, 25)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "帯の番号をコンボボックスで指定して下さい"
		'
		'frmObiDayHourSet
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(258, 110)
		Me.Controls.Add(Me._Command1_1)
		Me.Controls.Add(Me._Command1_2)
		Me.Controls.Add(Me.ComboObi)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Location = New System.Drawing.Point(3, 19)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmObiDayHourSet"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "帯の番号の指定"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

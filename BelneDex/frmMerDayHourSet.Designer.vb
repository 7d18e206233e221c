<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMerDayHourSet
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
	Public WithEvents ComboHH As System.Windows.Forms.ComboBox
	Public WithEvents ComboDD As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMerDayHourSet))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me._Command1_1 = New System.Windows.Forms.Button()
Me._Command1_2 = New System.Windows.Forms.Button()
Me.ComboHH = New System.Windows.Forms.ComboBox()
Me.ComboDD = New System.Windows.Forms.ComboBox()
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
Me._Command1_1.TabIndex = 3
Me._Command1_1.Text = "変　更"
Me.ToolTip1.SetToolTip(Me._Command1_1, "設定を無効にします")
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
'ComboHH
'
Me.ComboHH.BackColor = System.Drawing.SystemColors.Window
Me.ComboHH.Cursor = System.Windows.Forms.Cursors.Default
Me.ComboHH.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.ComboHH.ForeColor = System.Drawing.SystemColors.WindowText
Me.ComboHH.Location = New System.Drawing.Point(128, 80)
Me.ComboHH.Name = "ComboHH"
Me.ComboHH.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ComboHH.Size = New System.Drawing.Size(105, 20)
Me.ComboHH.TabIndex = 1
'
'ComboDD
'
Me.ComboDD.BackColor = System.Drawing.SystemColors.Window
Me.ComboDD.Cursor = System.Windows.Forms.Cursors.Default
Me.ComboDD.ForeColor = System.Drawing.SystemColors.WindowText
Me.ComboDD.Location = New System.Drawing.Point(8, 80)
Me.ComboDD.Name = "ComboDD"
Me.ComboDD.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ComboDD.Size = New System.Drawing.Size(105, 20)
Me.ComboDD.TabIndex = 0
Me.ComboDD.Text = "ComboDD"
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
Me.Label1.TabIndex = 4
Me.Label1.Text = "曜日と時限をコンボボックスで指定して下さい"
'
'frmDayHourSet
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(342, 110)
Me.Controls.Add(Me._Command1_1)
Me.Controls.Add(Me._Command1_2)
Me.Controls.Add(Me.ComboHH)
Me.Controls.Add(Me.ComboDD)
Me.Controls.Add(Me.Label1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 19)
Me.Name = "frmDayHourSet"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Text = "曜日と時限の指定"
Me.ResumeLayout(False)

End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrnFrm3
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Windows フォーム デザイナ サポートに必要です。
		InitializeComponent()
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub
	'フォームは Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
	Public WithEvents _comSenPrn3_4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn3_3 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn3_2 As System.Windows.Forms.Button
	Public WithEvents _chkSenPrn3_0 As System.Windows.Forms.CheckBox
	Public WithEvents _comSenPrn3_0 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn3_1 As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public chkSenPrn3() As System.Windows.Forms.CheckBox
    Public comSenPrn3() As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrnFrm3))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._comSenPrn3_3 = New System.Windows.Forms.Button()
        Me._comSenPrn3_2 = New System.Windows.Forms.Button()
        Me._comSenPrn3_0 = New System.Windows.Forms.Button()
        Me._comSenPrn3_1 = New System.Windows.Forms.Button()
        Me._comSenPrn3_5 = New System.Windows.Forms.Button()
        Me._comSenPrn3_4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me._chkSenPrn3_0 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '_comSenPrn3_3
        '
        Me._comSenPrn3_3.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_3.Location = New System.Drawing.Point(313, 23)
        Me._comSenPrn3_3.Name = "_comSenPrn3_3"
        Me._comSenPrn3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_3.Size = New System.Drawing.Size(65, 20)
        Me._comSenPrn3_3.TabIndex = 5
        Me._comSenPrn3_3.Tag = 3
        Me._comSenPrn3_3.Text = "全解除"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_3, "全ての選択授業のチェックをはずします")
        Me._comSenPrn3_3.UseVisualStyleBackColor = False
        '
        '_comSenPrn3_2
        '
        Me._comSenPrn3_2.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_2.Location = New System.Drawing.Point(313, 1)
        Me._comSenPrn3_2.Name = "_comSenPrn3_2"
        Me._comSenPrn3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_2.Size = New System.Drawing.Size(65, 20)
        Me._comSenPrn3_2.TabIndex = 4
        Me._comSenPrn3_2.Tag = 2
        Me._comSenPrn3_2.Text = "全選択"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_2, "全て選択授業にチェックをつけます")
        Me._comSenPrn3_2.UseVisualStyleBackColor = False
        '
        '_comSenPrn3_0
        '
        Me._comSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_0.Location = New System.Drawing.Point(170, 1)
        Me._comSenPrn3_0.Name = "_comSenPrn3_0"
        Me._comSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_0.Size = New System.Drawing.Size(137, 20)
        Me._comSenPrn3_0.TabIndex = 0
        Me._comSenPrn3_0.Tag = 0
        Me._comSenPrn3_0.Text = "印刷"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_0, "指定の選択授業を出力します")
        Me._comSenPrn3_0.UseVisualStyleBackColor = False
        '
        '_comSenPrn3_1
        '
        Me._comSenPrn3_1.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._comSenPrn3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_1.Location = New System.Drawing.Point(170, 23)
        Me._comSenPrn3_1.Name = "_comSenPrn3_1"
        Me._comSenPrn3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_1.Size = New System.Drawing.Size(58, 20)
        Me._comSenPrn3_1.TabIndex = 0
        Me._comSenPrn3_1.Tag = 1
        Me._comSenPrn3_1.Text = "ｷｬﾝｾﾙ"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_1, "取りやめます")
        Me._comSenPrn3_1.UseVisualStyleBackColor = False
        '
        '_comSenPrn3_5
        '
        Me._comSenPrn3_5.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_5.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._comSenPrn3_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_5.Location = New System.Drawing.Point(230, 23)
        Me._comSenPrn3_5.Name = "_comSenPrn3_5"
        Me._comSenPrn3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_5.Size = New System.Drawing.Size(77, 20)
        Me._comSenPrn3_5.TabIndex = 8
        Me._comSenPrn3_5.Tag = "5"
        Me._comSenPrn3_5.Text = "適用して戻る"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_5, "取りやめます")
        Me._comSenPrn3_5.UseVisualStyleBackColor = False
        '
        '_comSenPrn3_4
        '
        Me._comSenPrn3_4.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_4.Enabled = False
        Me._comSenPrn3_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_4.Location = New System.Drawing.Point(0, 0)
        Me._comSenPrn3_4.Name = "_comSenPrn3_4"
        Me._comSenPrn3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_4.Size = New System.Drawing.Size(89, 36)
        Me._comSenPrn3_4.TabIndex = 7
        Me._comSenPrn3_4.Tag = 4
        Me._comSenPrn3_4.Text = "表示頁切替"
        Me._comSenPrn3_4.UseVisualStyleBackColor = False
        Me._comSenPrn3_4.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(381, 1)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(65, 20)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "ﾍﾙﾌﾟ"
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_chkSenPrn3_0
        '
        Me._chkSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn3_0.Location = New System.Drawing.Point(0, 176)
        Me._chkSenPrn3_0.Name = "_chkSenPrn3_0"
        Me._chkSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn3_0.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn3_0.TabIndex = 2
        Me._chkSenPrn3_0.Tag = 0
        Me._chkSenPrn3_0.UseVisualStyleBackColor = False
        Me._chkSenPrn3_0.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(4, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(164, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "印刷する選択科目のチェックボックスをオンにしてください。"
        '
        'fmdcPrnFrm3
        '
        Me.AcceptButton = Me._comSenPrn3_0
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._comSenPrn3_1
        Me.ClientSize = New System.Drawing.Size(448, 242)
        Me.Controls.Add(Me._comSenPrn3_5)
        Me.Controls.Add(Me._comSenPrn3_4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me._comSenPrn3_3)
        Me.Controls.Add(Me._comSenPrn3_2)
        Me.Controls.Add(Me._chkSenPrn3_0)
        Me.Controls.Add(Me._comSenPrn3_0)
        Me.Controls.Add(Me._comSenPrn3_1)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 25)
        Me.Name = "fmdcPrnFrm3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "選択授業設定印刷"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents _comSenPrn3_5 As System.Windows.Forms.Button
#End Region 
End Class

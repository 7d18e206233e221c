<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrnFrm12
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナーで必要です。
		InitializeComponent()
		MdiParent = mdi2020.Instance
		mdi2020.Instance.Show()
	End Sub
	'フォームが Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _comSenPrn1_6 As System.Windows.Forms.Button
    Public WithEvents _txtSenPrin2_0 As REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_0 As System.Windows.Forms.CheckBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents _txtSenPrin1_0 As REMOVEcrlfTextBox
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents _comSenPrn1_5 As System.Windows.Forms.Button
    Public WithEvents _chkSenPrn1_0 As System.Windows.Forms.CheckBox
    Public WithEvents _comSenPrn1_0 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn1_1 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn1_2 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn1_3 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn1_4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me._comSenPrn1_0 = New System.Windows.Forms.Button()
        Me._comSenPrn1_1 = New System.Windows.Forms.Button()
        Me._comSenPrn1_2 = New System.Windows.Forms.Button()
        Me._comSenPrn1_3 = New System.Windows.Forms.Button()
        Me._comSenPrn1_6 = New System.Windows.Forms.Button()
        Me._txtSenPrin2_0 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_0 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin1_0 = New BelneDex.REMOVEcrlfTextBox()
        Me._comSenPrn1_5 = New System.Windows.Forms.Button()
        Me._chkSenPrn1_0 = New System.Windows.Forms.CheckBox()
        Me._comSenPrn1_4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(206, 34)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(150, 30)
        Me.Command2.TabIndex = 11
        Me.Command2.Text = "受持科目ｸﾗｽ選択"
        Me.ToolTip1.SetToolTip(Me.Command2, "受け持ちの科目とクラスを指定してＡＮＤ条件を満たす先生にチェックをつけます")
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(360, 34)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(112, 26)
        Me.Combo1.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.Combo1, "登録されている科・コメントにチェックをつけます")
        '
        'Combo2
        '
        Me.Combo2.BackColor = System.Drawing.SystemColors.Window
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Location = New System.Drawing.Point(360, 0)
        Me.Combo2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(112, 26)
        Me.Combo2.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.Combo2, "学年にチェックをつけます")
        '
        '_comSenPrn1_0
        '
        Me._comSenPrn1_0.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_0.Location = New System.Drawing.Point(12, 3)
        Me._comSenPrn1_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_0.Name = "_comSenPrn1_0"
        Me._comSenPrn1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_0.Size = New System.Drawing.Size(192, 30)
        Me._comSenPrn1_0.TabIndex = 0
        Me._comSenPrn1_0.Tag = 0
        Me._comSenPrn1_0.Text = "印  刷"
        Me.ToolTip1.SetToolTip(Me._comSenPrn1_0, "選択された先生を出力します")
        Me._comSenPrn1_0.UseVisualStyleBackColor = False
        '
        '_comSenPrn1_1
        '
        Me._comSenPrn1_1.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_1.Location = New System.Drawing.Point(12, 34)
        Me._comSenPrn1_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_1.Name = "_comSenPrn1_1"
        Me._comSenPrn1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_1.Size = New System.Drawing.Size(81, 30)
        Me._comSenPrn1_1.TabIndex = 5
        Me._comSenPrn1_1.Tag = 1
        Me._comSenPrn1_1.Text = "ｷｬﾝｾﾙ"
        Me.ToolTip1.SetToolTip(Me._comSenPrn1_1, "取りやめます")
        Me._comSenPrn1_1.UseVisualStyleBackColor = False
        '
        '_comSenPrn1_2
        '
        Me._comSenPrn1_2.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._comSenPrn1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_2.Location = New System.Drawing.Point(206, 3)
        Me._comSenPrn1_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_2.Name = "_comSenPrn1_2"
        Me._comSenPrn1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_2.Size = New System.Drawing.Size(74, 30)
        Me._comSenPrn1_2.TabIndex = 4
        Me._comSenPrn1_2.Tag = 2
        Me._comSenPrn1_2.Text = "全選択"
        Me.ToolTip1.SetToolTip(Me._comSenPrn1_2, "すべての先生にチェックをつけます")
        Me._comSenPrn1_2.UseVisualStyleBackColor = False
        '
        '_comSenPrn1_3
        '
        Me._comSenPrn1_3.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._comSenPrn1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_3.Location = New System.Drawing.Point(282, 3)
        Me._comSenPrn1_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_3.Name = "_comSenPrn1_3"
        Me._comSenPrn1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_3.Size = New System.Drawing.Size(74, 30)
        Me._comSenPrn1_3.TabIndex = 3
        Me._comSenPrn1_3.Tag = 3
        Me._comSenPrn1_3.Text = "全解除"
        Me.ToolTip1.SetToolTip(Me._comSenPrn1_3, "全ての先生のチェックをはずします")
        Me._comSenPrn1_3.UseVisualStyleBackColor = False
        '
        '_comSenPrn1_6
        '
        Me._comSenPrn1_6.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._comSenPrn1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_6.Location = New System.Drawing.Point(94, 34)
        Me._comSenPrn1_6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_6.Name = "_comSenPrn1_6"
        Me._comSenPrn1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_6.Size = New System.Drawing.Size(110, 30)
        Me._comSenPrn1_6.TabIndex = 15
        Me._comSenPrn1_6.Tag = 6
        Me._comSenPrn1_6.Text = "適用して戻る"
        Me._comSenPrn1_6.UseVisualStyleBackColor = False
        '
        '_txtSenPrin2_0
        '
        Me._txtSenPrin2_0.AcceptsReturn = True
        Me._txtSenPrin2_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin2_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin2_0.CausesValidation = False
        Me._txtSenPrin2_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin2_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin2_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin2_0.Location = New System.Drawing.Point(24, 240)
        Me._txtSenPrin2_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._txtSenPrin2_0.MaxLength = 0
        Me._txtSenPrin2_0.Name = "_txtSenPrin2_0"
        Me._txtSenPrin2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin2_0.Size = New System.Drawing.Size(32, 23)
        Me._txtSenPrin2_0.TabIndex = 13
        Me._txtSenPrin2_0.TabStop = False
        Me._txtSenPrin2_0.Tag = 0
        Me._txtSenPrin2_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._txtSenPrin2_0.Visible = False
        '
        '_chkSenPrn2_0
        '
        Me._chkSenPrn2_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_0.Location = New System.Drawing.Point(0, 156)
        Me._chkSenPrn2_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._chkSenPrn2_0.Name = "_chkSenPrn2_0"
        Me._chkSenPrn2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_0.Size = New System.Drawing.Size(129, 22)
        Me._chkSenPrn2_0.TabIndex = 12
        Me._chkSenPrn2_0.Tag = 0
        Me._chkSenPrn2_0.UseVisualStyleBackColor = False
        Me._chkSenPrn2_0.Visible = False
        '
        '_txtSenPrin1_0
        '
        Me._txtSenPrin1_0.AcceptsReturn = True
        Me._txtSenPrin1_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin1_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin1_0.CausesValidation = False
        Me._txtSenPrin1_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin1_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin1_0.Location = New System.Drawing.Point(12, 96)
        Me._txtSenPrin1_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._txtSenPrin1_0.MaxLength = 0
        Me._txtSenPrin1_0.Name = "_txtSenPrin1_0"
        Me._txtSenPrin1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin1_0.Size = New System.Drawing.Size(32, 23)
        Me._txtSenPrin1_0.TabIndex = 0
        Me._txtSenPrin1_0.TabStop = False
        Me._txtSenPrin1_0.Tag = 0
        Me._txtSenPrin1_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._txtSenPrin1_0.Visible = False
        '
        '_comSenPrn1_5
        '
        Me._comSenPrn1_5.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_5.Location = New System.Drawing.Point(480, 3)
        Me._comSenPrn1_5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_5.Name = "_comSenPrn1_5"
        Me._comSenPrn1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_5.Size = New System.Drawing.Size(86, 30)
        Me._comSenPrn1_5.TabIndex = 8
        Me._comSenPrn1_5.Tag = 5
        Me._comSenPrn1_5.Text = "変更分"
        Me._comSenPrn1_5.UseVisualStyleBackColor = False
        Me._comSenPrn1_5.Visible = False
        '
        '_chkSenPrn1_0
        '
        Me._chkSenPrn1_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn1_0.Location = New System.Drawing.Point(24, 132)
        Me._chkSenPrn1_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._chkSenPrn1_0.Name = "_chkSenPrn1_0"
        Me._chkSenPrn1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn1_0.Size = New System.Drawing.Size(129, 22)
        Me._chkSenPrn1_0.TabIndex = 7
        Me._chkSenPrn1_0.Tag = 0
        Me._chkSenPrn1_0.UseVisualStyleBackColor = False
        Me._chkSenPrn1_0.Visible = False
        '
        '_comSenPrn1_4
        '
        Me._comSenPrn1_4.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn1_4.Enabled = False
        Me._comSenPrn1_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn1_4.Location = New System.Drawing.Point(576, 3)
        Me._comSenPrn1_4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._comSenPrn1_4.Name = "_comSenPrn1_4"
        Me._comSenPrn1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_4.Size = New System.Drawing.Size(122, 30)
        Me._comSenPrn1_4.TabIndex = 2
        Me._comSenPrn1_4.Tag = 4
        Me._comSenPrn1_4.Text = "表示頁切替"
        Me._comSenPrn1_4.UseVisualStyleBackColor = False
        Me._comSenPrn1_4.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(480, 3)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(98, 30)
        Me.Command1.TabIndex = 1
        Me.Command1.Text = "ﾍﾙﾌﾟ"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(480, 48)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(314, 26)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "注: この順番は記憶されません"
        '
        'PrnFrm12
        '
		Me.AcceptButton = Me._comSenPrn1_0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(798, 414)
        Me.Controls.Add(Me._comSenPrn1_6)
        Me.Controls.Add(Me._txtSenPrin2_0)
        Me.Controls.Add(Me._chkSenPrn2_0)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me._txtSenPrin1_0)
        Me.Controls.Add(Me.Combo2)
        Me.Controls.Add(Me._comSenPrn1_5)
        Me.Controls.Add(Me._chkSenPrn1_0)
        Me.Controls.Add(Me._comSenPrn1_0)
        Me.Controls.Add(Me._comSenPrn1_1)
        Me.Controls.Add(Me._comSenPrn1_2)
        Me.Controls.Add(Me._comSenPrn1_3)
        Me.Controls.Add(Me._comSenPrn1_4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 25)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "fmdcPrnFrm12"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "クラス先生一覧印刷"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmOTeachSEL
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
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
	Public WithEvents _Option4_7 As System.Windows.Forms.RadioButton
    Public WithEvents _Option4_10 As System.Windows.Forms.RadioButton
    Public WithEvents _Option4_13 As System.Windows.Forms.RadioButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _comSenPrn1_2 As System.Windows.Forms.Button
    Public WithEvents _chkSenPrn1_0 As System.Windows.Forms.RadioButton
    Public WithEvents _comSenPrn1_0 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn1_1 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn1_4 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	'Option4 は 配列名の要素として、Frame4 内に配置されます。
	Public Option4() As System.Windows.Forms.RadioButton
    Public chkSenPrn1() As System.Windows.Forms.RadioButton
    Public comSenPrn1() As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOTeachSEL))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._comSenPrn1_2 = New System.Windows.Forms.Button()
		Me._comSenPrn1_0 = New System.Windows.Forms.Button()
		Me._comSenPrn1_1 = New System.Windows.Forms.Button()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me._Option4_7 = New System.Windows.Forms.RadioButton()
		Me._Option4_10 = New System.Windows.Forms.RadioButton()
		Me._Option4_13 = New System.Windows.Forms.RadioButton()
		Me.Label2 = New System.Windows.Forms.Label()
		Me._chkSenPrn1_0 = New System.Windows.Forms.RadioButton()
		Me._comSenPrn1_4 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Frame4.SuspendLayout()
		Me.SuspendLayout()
		'
		'_comSenPrn1_2
		'
		Me._comSenPrn1_2.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_2.Location = New System.Drawing.Point(128, 2)
		Me._comSenPrn1_2.Name = "_comSenPrn1_2"
		Me._comSenPrn1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_2.Size = New System.Drawing.Size(89, 20)
		Me._comSenPrn1_2.TabIndex = 5
		Me._comSenPrn1_2.Tag = 2
		Me._comSenPrn1_2.Text = "行編集　終了"
		Me.ToolTip1.SetToolTip(Me._comSenPrn1_2, "選択された先生に変更します")
		Me._comSenPrn1_2.UseVisualStyleBackColor = False
		'
		'_comSenPrn1_0
		'
		Me._comSenPrn1_0.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_0.Location = New System.Drawing.Point(8, 2)
		Me._comSenPrn1_0.Name = "_comSenPrn1_0"
		Me._comSenPrn1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_0.Size = New System.Drawing.Size(57, 20)
		Me._comSenPrn1_0.TabIndex = 3
		Me._comSenPrn1_0.Tag = 0
		Me._comSenPrn1_0.Text = "次 へ"
		Me.ToolTip1.SetToolTip(Me._comSenPrn1_0, "選択された先生に変更します")
		Me._comSenPrn1_0.UseVisualStyleBackColor = False
		'
		'_comSenPrn1_1
		'
		Me._comSenPrn1_1.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._comSenPrn1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_1.Location = New System.Drawing.Point(70, 2)
		Me._comSenPrn1_1.Name = "_comSenPrn1_1"
		Me._comSenPrn1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_1.Size = New System.Drawing.Size(56, 20)
		Me._comSenPrn1_1.TabIndex = 2
		Me._comSenPrn1_1.Tag = 1
		Me._comSenPrn1_1.Text = "ｷｬﾝｾﾙ"
		Me.ToolTip1.SetToolTip(Me._comSenPrn1_1, "取りやめます")
		Me._comSenPrn1_1.UseVisualStyleBackColor = False
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me._Option4_7)
		Me.Frame4.Controls.Add(Me._Option4_10)
		Me.Frame4.Controls.Add(Me._Option4_13)
		Me.Frame4.Controls.Add(Me.Label2)
		Me.Frame4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(8, 23)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(146, 24)
		Me.Frame4.TabIndex = 6
		Me.Frame4.TabStop = False
		'
		'_Option4_7
		'
		Me._Option4_7.BackColor = System.Drawing.SystemColors.Control
		Me._Option4_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option4_7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option4_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option4_7.Location = New System.Drawing.Point(116, 6)
		Me._Option4_7.Name = "_Option4_7"
        Me._Option4_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_7.Size = New System.Drawing.Size(27, 14)
		Me._Option4_7.TabIndex = 9
		Me._Option4_7.TabStop = True
		Me._Option4_7.Tag = 7
		Me._Option4_7.Text = "小"
		Me._Option4_7.UseVisualStyleBackColor = False
		'
		'_Option4_10
		'
		Me._Option4_10.BackColor = System.Drawing.SystemColors.Control
		Me._Option4_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option4_10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option4_10.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option4_10.Location = New System.Drawing.Point(88, 6)
		Me._Option4_10.Name = "_Option4_10"
        Me._Option4_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_10.Size = New System.Drawing.Size(27, 14)
		Me._Option4_10.TabIndex = 8
		Me._Option4_10.TabStop = True
		Me._Option4_10.Tag = 10
		Me._Option4_10.Text = "中"
		Me._Option4_10.UseVisualStyleBackColor = False
		'
		'_Option4_13
		'
		Me._Option4_13.BackColor = System.Drawing.SystemColors.Control
		Me._Option4_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option4_13.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Option4_13.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option4_13.Location = New System.Drawing.Point(60, 6)
		Me._Option4_13.Name = "_Option4_13"
        Me._Option4_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_13.Size = New System.Drawing.Size(27, 14)
		Me._Option4_13.TabIndex = 7
		Me._Option4_13.TabStop = True
		Me._Option4_13.Tag = 13
		Me._Option4_13.Text = "大"
		Me._Option4_13.UseVisualStyleBackColor = False
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 8)
		Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(58, 12)
		Me.Label2.TabIndex = 10
		Me.Label2.Text = "文字サイズ"
		'
		'_chkSenPrn1_0
		'
		Me._chkSenPrn1_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkSenPrn1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSenPrn1_0.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._chkSenPrn1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSenPrn1_0.Location = New System.Drawing.Point(18, 46)
		Me._chkSenPrn1_0.Name = "_chkSenPrn1_0"
        Me._chkSenPrn1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn1_0.Size = New System.Drawing.Size(110, 23)
		Me._chkSenPrn1_0.TabIndex = 4
		Me._chkSenPrn1_0.TabStop = True
		Me._chkSenPrn1_0.Tag = 0
		Me._chkSenPrn1_0.Text = "Option1"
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
		Me._comSenPrn1_4.Location = New System.Drawing.Point(376, 8)
		Me._comSenPrn1_4.Name = "_comSenPrn1_4"
        Me._comSenPrn1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn1_4.Size = New System.Drawing.Size(81, 20)
		Me._comSenPrn1_4.TabIndex = 1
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
		Me.Command1.Location = New System.Drawing.Point(312, 8)
		Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(65, 20)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "ﾍﾙﾌﾟ"
		Me.Command1.UseVisualStyleBackColor = False
		'
		'frmOTeachSEL
		'
		Me.AcceptButton = Me._comSenPrn1_0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me._comSenPrn1_1
		Me.ClientSize = New System.Drawing.Size(532, 222)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me._comSenPrn1_2)
		Me.Controls.Add(Me._chkSenPrn1_0)
		Me.Controls.Add(Me._comSenPrn1_0)
		Me.Controls.Add(Me._comSenPrn1_1)
		Me.Controls.Add(Me._comSenPrn1_4)
		Me.Controls.Add(Me.Command1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 25)
		Me.Name = "frmOTeachSEL"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "授業の先生設定"
		Me.Frame4.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

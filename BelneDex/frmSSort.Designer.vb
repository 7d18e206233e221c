<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSSort
#Region "Windows フォーム デザイナによって生成されたコード "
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
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents _Option4_13 As System.Windows.Forms.RadioButton
	Public WithEvents _Option4_10 As System.Windows.Forms.RadioButton
	Public WithEvents _Option4_7 As System.Windows.Forms.RadioButton
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents _txtSenPrin_0 As REMOVEcrlfTextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents _Option1_3 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _chkSenPrn3_0 As System.Windows.Forms.CheckBox
	Public WithEvents _comSenPrn3_0 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn3_1 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn3_4 As System.Windows.Forms.Button
	Public WithEvents _Command2_4 As System.Windows.Forms.Button
	Public WithEvents _Command2_3 As System.Windows.Forms.Button
	Public WithEvents _Command2_2 As System.Windows.Forms.Button
	Public WithEvents _Command2_1 As System.Windows.Forms.Button
	Public WithEvents FrameS As System.Windows.Forms.GroupBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	'注: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないで下さい。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSSort))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command6 = New System.Windows.Forms.Button
		Me._comSenPrn3_0 = New System.Windows.Forms.Button
		Me._comSenPrn3_1 = New System.Windows.Forms.Button
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me._Option4_13 = New System.Windows.Forms.RadioButton
		Me._Option4_10 = New System.Windows.Forms.RadioButton
		Me._Option4_7 = New System.Windows.Forms.RadioButton
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Command1 = New System.Windows.Forms.Button
		Me._Option1_3 = New System.Windows.Forms.RadioButton
		Me._Option1_2 = New System.Windows.Forms.RadioButton
		Me._Option1_1 = New System.Windows.Forms.RadioButton
		Me._Option1_0 = New System.Windows.Forms.RadioButton
		Me._chkSenPrn3_0 = New System.Windows.Forms.CheckBox
		Me._comSenPrn3_4 = New System.Windows.Forms.Button
		Me.FrameS = New System.Windows.Forms.GroupBox
		Me._Command2_4 = New System.Windows.Forms.Button
		Me._Command2_3 = New System.Windows.Forms.Button
		Me._Command2_2 = New System.Windows.Forms.Button
		Me._Command2_1 = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me._txtSenPrin_0 = New BelneDex.REMOVEcrlfTextBox
		Me.Frame4.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.FrameS.SuspendLayout()
		Me.SuspendLayout()
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Location = New System.Drawing.Point(4, 32)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(54, 23)
		Me.Command6.TabIndex = 21
		Me.Command6.Text = "検 索"
		Me.ToolTip1.SetToolTip(Me.Command6, "科目名称を検索し検索文字列が含まれている科目にチェックをつけます")
		Me.Command6.UseVisualStyleBackColor = False
		'
		'_comSenPrn3_0
		'
		Me._comSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn3_0.Location = New System.Drawing.Point(4, 2)
		Me._comSenPrn3_0.Name = "_comSenPrn3_0"
		Me._comSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn3_0.Size = New System.Drawing.Size(65, 23)
		Me._comSenPrn3_0.TabIndex = 1
		Me._comSenPrn3_0.Tag = 0
		Me._comSenPrn3_0.Text = "終了"
		Me.ToolTip1.SetToolTip(Me._comSenPrn3_0, "指定の順で選択授業を出力します")
		Me._comSenPrn3_0.UseVisualStyleBackColor = False
		'
		'_comSenPrn3_1
		'
		Me._comSenPrn3_1.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn3_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._comSenPrn3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn3_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn3_1.Location = New System.Drawing.Point(72, 2)
		Me._comSenPrn3_1.Name = "_comSenPrn3_1"
		Me._comSenPrn3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn3_1.Size = New System.Drawing.Size(65, 23)
		Me._comSenPrn3_1.TabIndex = 0
		Me._comSenPrn3_1.Tag = 1
		Me._comSenPrn3_1.Text = "ｷｬﾝｾﾙ"
		Me.ToolTip1.SetToolTip(Me._comSenPrn3_1, "取りやめます")
		Me._comSenPrn3_1.UseVisualStyleBackColor = False
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me._Option4_13)
		Me.Frame4.Controls.Add(Me._Option4_10)
		Me.Frame4.Controls.Add(Me._Option4_7)
		Me.Frame4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(60, 27)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(107, 30)
		Me.Frame4.TabIndex = 17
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
		Me._Option4_13.Size = New System.Drawing.Size(32, 13)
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
		Me._Option4_10.Location = New System.Drawing.Point(38, 14)
		Me._Option4_10.Name = "_Option4_10"
		Me._Option4_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option4_10.Size = New System.Drawing.Size(32, 13)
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
		Me._Option4_7.Location = New System.Drawing.Point(70, 14)
		Me._Option4_7.Name = "_Option4_7"
		Me._Option4_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option4_7.Size = New System.Drawing.Size(32, 13)
		Me._Option4_7.TabIndex = 18
		Me._Option4_7.TabStop = True
		Me._Option4_7.Tag = 7
		Me._Option4_7.Text = "小"
		Me._Option4_7.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me._Option1_3)
		Me.Frame1.Controls.Add(Me._Option1_2)
		Me.Frame1.Controls.Add(Me._Option1_1)
		Me.Frame1.Controls.Add(Me._Option1_0)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 56)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(432, 30)
		Me.Frame1.TabIndex = 5
		Me.Frame1.TabStop = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(312, 10)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(104, 17)
		Me.Command1.TabIndex = 11
		Me.Command1.Text = "学年順"
		Me.Command1.UseVisualStyleBackColor = False
		'
		'_Option1_3
		'
		Me._Option1_3.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option1_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option1_3.Location = New System.Drawing.Point(244, 12)
		Me._Option1_3.Name = "_Option1_3"
		Me._Option1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_3.Size = New System.Drawing.Size(72, 13)
		Me._Option1_3.TabIndex = 9
		Me._Option1_3.TabStop = True
		Me._Option1_3.Tag = 3
		Me._Option1_3.Text = "末尾に"
		Me._Option1_3.UseVisualStyleBackColor = False
		'
		'_Option1_2
		'
		Me._Option1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option1_2.Location = New System.Drawing.Point(155, 12)
		Me._Option1_2.Name = "_Option1_2"
		Me._Option1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_2.Size = New System.Drawing.Size(80, 13)
		Me._Option1_2.TabIndex = 8
		Me._Option1_2.TabStop = True
		Me._Option1_2.Tag = 2
		Me._Option1_2.Text = "一つ後ろに"
		Me._Option1_2.UseVisualStyleBackColor = False
		'
		'_Option1_1
		'
		Me._Option1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option1_1.Location = New System.Drawing.Point(76, 12)
		Me._Option1_1.Name = "_Option1_1"
		Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_1.Size = New System.Drawing.Size(68, 13)
		Me._Option1_1.TabIndex = 7
		Me._Option1_1.TabStop = True
		Me._Option1_1.Tag = 1
		Me._Option1_1.Text = "一つ前に"
		Me._Option1_1.UseVisualStyleBackColor = False
		'
		'_Option1_0
		'
		Me._Option1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_0.Checked = True
		Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Option1_0.Location = New System.Drawing.Point(8, 12)
		Me._Option1_0.Name = "_Option1_0"
		Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_0.Size = New System.Drawing.Size(64, 13)
		Me._Option1_0.TabIndex = 6
		Me._Option1_0.TabStop = True
		Me._Option1_0.Tag = 0
		Me._Option1_0.Text = "先頭に"
		Me._Option1_0.UseVisualStyleBackColor = False
		'
		'_chkSenPrn3_0
		'
		Me._chkSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkSenPrn3_0.Checked = True
		Me._chkSenPrn3_0.CheckState = System.Windows.Forms.CheckState.Indeterminate
		Me._chkSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSenPrn3_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._chkSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSenPrn3_0.Location = New System.Drawing.Point(0, 176)
		Me._chkSenPrn3_0.Name = "_chkSenPrn3_0"
		Me._chkSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSenPrn3_0.Size = New System.Drawing.Size(87, 15)
		Me._chkSenPrn3_0.TabIndex = 2
		Me._chkSenPrn3_0.UseVisualStyleBackColor = False
		Me._chkSenPrn3_0.Visible = False
		'
		'_comSenPrn3_4
		'
		Me._comSenPrn3_4.BackColor = System.Drawing.SystemColors.Control
		Me._comSenPrn3_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._comSenPrn3_4.Enabled = False
		Me._comSenPrn3_4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._comSenPrn3_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comSenPrn3_4.Location = New System.Drawing.Point(336, 0)
		Me._comSenPrn3_4.Name = "_comSenPrn3_4"
		Me._comSenPrn3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comSenPrn3_4.Size = New System.Drawing.Size(89, 22)
		Me._comSenPrn3_4.TabIndex = 4
		Me._comSenPrn3_4.Tag = 4
		Me._comSenPrn3_4.Text = "表示頁切替"
		Me._comSenPrn3_4.UseVisualStyleBackColor = False
		Me._comSenPrn3_4.Visible = False
		'
		'FrameS
		'
		Me.FrameS.BackColor = System.Drawing.SystemColors.Control
		Me.FrameS.Controls.Add(Me._Command2_4)
		Me.FrameS.Controls.Add(Me._Command2_3)
		Me.FrameS.Controls.Add(Me._Command2_2)
		Me.FrameS.Controls.Add(Me._Command2_1)
		Me.FrameS.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FrameS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrameS.Location = New System.Drawing.Point(168, 27)
		Me.FrameS.Name = "FrameS"
		Me.FrameS.Padding = New System.Windows.Forms.Padding(0)
		Me.FrameS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameS.Size = New System.Drawing.Size(272, 30)
		Me.FrameS.TabIndex = 12
		Me.FrameS.TabStop = False
		Me.FrameS.Text = "並べ替え"
		Me.FrameS.Visible = False
		'
		'_Command2_4
		'
		Me._Command2_4.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_4.Location = New System.Drawing.Point(203, 10)
		Me._Command2_4.Name = "_Command2_4"
		Me._Command2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_4.Size = New System.Drawing.Size(59, 17)
		Me._Command2_4.TabIndex = 16
		Me._Command2_4.Tag = "4"
		Me._Command2_4.Text = "教室順"
		Me._Command2_4.UseVisualStyleBackColor = False
		'
		'_Command2_3
		'
		Me._Command2_3.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_3.Location = New System.Drawing.Point(136, 10)
		Me._Command2_3.Name = "_Command2_3"
		Me._Command2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_3.Size = New System.Drawing.Size(59, 17)
		Me._Command2_3.TabIndex = 15
		Me._Command2_3.Tag = "3"
		Me._Command2_3.Text = "クラス順"
		Me._Command2_3.UseVisualStyleBackColor = False
		'
		'_Command2_2
		'
		Me._Command2_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_2.Location = New System.Drawing.Point(70, 10)
		Me._Command2_2.Name = "_Command2_2"
		Me._Command2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_2.Size = New System.Drawing.Size(59, 17)
		Me._Command2_2.TabIndex = 14
		Me._Command2_2.Tag = "2"
		Me._Command2_2.Text = "科目順"
		Me._Command2_2.UseVisualStyleBackColor = False
		'
		'_Command2_1
		'
		Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_1.Location = New System.Drawing.Point(3, 10)
		Me._Command2_1.Name = "_Command2_1"
		Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_1.Size = New System.Drawing.Size(59, 17)
		Me._Command2_1.TabIndex = 13
		Me._Command2_1.Tag = "1"
		Me._Command2_1.Text = "先生順"
		Me._Command2_1.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.Location = New System.Drawing.Point(144, 2)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(186, 24)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "番号を入力するか、選択合同展開ＴＴ授業の名前をクリックして順番を指定します"
		'
		'_txtSenPrin_0
		'
		Me._txtSenPrin_0.AcceptsReturn = True
		Me._txtSenPrin_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtSenPrin_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtSenPrin_0.CausesValidation = False
		Me._txtSenPrin_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtSenPrin_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._txtSenPrin_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtSenPrin_0.Location = New System.Drawing.Point(0, 208)
		Me._txtSenPrin_0.MaxLength = 0
		Me._txtSenPrin_0.Name = "_txtSenPrin_0"
		Me._txtSenPrin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtSenPrin_0.Size = New System.Drawing.Size(22, 19)
		Me._txtSenPrin_0.TabIndex = 10
		Me._txtSenPrin_0.TabStop = False
		Me._txtSenPrin_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._txtSenPrin_0.Visible = False
		'
		'frmSSort
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me._comSenPrn3_1
		Me.ClientSize = New System.Drawing.Size(451, 309)
		Me.Controls.Add(Me.Command6)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me._txtSenPrin_0)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me._chkSenPrn3_0)
		Me.Controls.Add(Me._comSenPrn3_0)
		Me.Controls.Add(Me._comSenPrn3_1)
		Me.Controls.Add(Me._comSenPrn3_4)
		Me.Controls.Add(Me.FrameS)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 25)
		Me.MinimizeBox = False
		Me.Name = "frmSSort"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "選択合同展開ＴＴ授業の並べ替え"
		Me.Frame4.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.FrameS.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrnSet3
    Inherits System.Windows.Forms.Form
    'フォームは、コンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents _txtSenPrin_18 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_18 As System.Windows.Forms.CheckBox
    Public WithEvents _comSenPrn2_11 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn2_10 As System.Windows.Forms.Button
    Public WithEvents _comPrnSetOK_4 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn2_3 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn2_2 As System.Windows.Forms.Button
    Public WithEvents _txtSenPrin_19 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_19 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSenPrn2_21 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_21 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_20 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_20 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_17 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_17 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_16 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_16 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_15 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_15 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_14 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_14 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_13 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_13 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_12 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_12 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_11 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_11 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_10 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_10 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_9 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_9 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_8 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_8 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_7 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_7 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_6 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_6 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_5 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_5 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_4 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_4 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_3 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_3 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_2 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_2 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_1 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_1 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _chkSenPrn2_0 As System.Windows.Forms.CheckBox
    Public WithEvents _txtSenPrin_0 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents FrameA As System.Windows.Forms.GroupBox
    Public WithEvents _comPrnSetOK_2 As System.Windows.Forms.Button
    Public WithEvents _comPrnSetOK_0 As System.Windows.Forms.Button
    Public chkSenPrn2() As System.Windows.Forms.CheckBox
    Public comPrnSetOK() As System.Windows.Forms.Button
    Public comSenPrn2() As System.Windows.Forms.Button
    Public txtSenPrin() As BelneDex.REMOVEcrlfTextBox
    'メモ: 以下のプロシージャは WindowsForms で必要です。
    'WindowsForms デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrnSet3))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me._comSenPrn2_11 = New System.Windows.Forms.Button()
        Me._comSenPrn2_10 = New System.Windows.Forms.Button()
        Me._comPrnSetOK_4 = New System.Windows.Forms.Button()
        Me._comSenPrn2_3 = New System.Windows.Forms.Button()
        Me._comSenPrn2_2 = New System.Windows.Forms.Button()
        Me._comPrnSetOK_2 = New System.Windows.Forms.Button()
        Me._comPrnSetOK_0 = New System.Windows.Forms.Button()
        Me._txtSenPrin_18 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_18 = New System.Windows.Forms.CheckBox()
        Me.FrameA = New System.Windows.Forms.GroupBox()
        Me._txtSenPrin_19 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_19 = New System.Windows.Forms.CheckBox()
        Me._chkSenPrn2_21 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_21 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_20 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_20 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_17 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_17 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_16 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_16 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_15 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_15 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_14 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_14 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_13 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_13 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_12 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_12 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_11 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_11 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_10 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_10 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_9 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_9 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_8 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_8 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_7 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_7 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_6 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_6 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_5 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_5 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_4 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_4 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_3 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_3 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_2 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_2 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_1 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_1 = New BelneDex.REMOVEcrlfTextBox()
        Me._chkSenPrn2_0 = New System.Windows.Forms.CheckBox()
        Me._txtSenPrin_0 = New BelneDex.REMOVEcrlfTextBox()
        Me.FrameA.SuspendLayout()
        Me.SuspendLayout()
        '
        '_comSenPrn2_11
        '
        Me._comSenPrn2_11.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn2_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn2_11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn2_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn2_11.Location = New System.Drawing.Point(456, 8)
        Me._comSenPrn2_11.Name = "_comSenPrn2_11"
        Me._comSenPrn2_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn2_11.Size = New System.Drawing.Size(73, 22)
        Me._comSenPrn2_11.TabIndex = 45
        Me._comSenPrn2_11.Tag = 11
        Me._comSenPrn2_11.Text = "設定例２"
        Me.ToolTip1.SetToolTip(Me._comSenPrn2_11, "必要と思われる出力設定の例")
        Me._comSenPrn2_11.UseVisualStyleBackColor = False
        '
        '_comSenPrn2_10
        '
        Me._comSenPrn2_10.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn2_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn2_10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn2_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn2_10.Location = New System.Drawing.Point(376, 8)
        Me._comSenPrn2_10.Name = "_comSenPrn2_10"
        Me._comSenPrn2_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn2_10.Size = New System.Drawing.Size(73, 22)
        Me._comSenPrn2_10.TabIndex = 44
        Me._comSenPrn2_10.Tag = 10
        Me._comSenPrn2_10.Text = "設定例１"
        Me.ToolTip1.SetToolTip(Me._comSenPrn2_10, "最少と思われる出力設定の例")
        Me._comSenPrn2_10.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_4
        '
        Me._comPrnSetOK_4.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_4.Location = New System.Drawing.Point(152, 8)
        Me._comPrnSetOK_4.Name = "_comPrnSetOK_4"
        Me._comPrnSetOK_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_4.Size = New System.Drawing.Size(67, 22)
        Me._comPrnSetOK_4.TabIndex = 43
        Me._comPrnSetOK_4.Tag = 4
        Me._comPrnSetOK_4.Text = "設定へ"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_4, "印刷のメニューを開きます")
        Me._comPrnSetOK_4.UseVisualStyleBackColor = False
        '
        '_comSenPrn2_3
        '
        Me._comSenPrn2_3.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn2_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn2_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn2_3.Location = New System.Drawing.Point(296, 8)
        Me._comSenPrn2_3.Name = "_comSenPrn2_3"
        Me._comSenPrn2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn2_3.Size = New System.Drawing.Size(65, 22)
        Me._comSenPrn2_3.TabIndex = 42
        Me._comSenPrn2_3.Tag = 3
        Me._comSenPrn2_3.Text = "全解除"
        Me.ToolTip1.SetToolTip(Me._comSenPrn2_3, "全てのクラスのチェックをはずします")
        Me._comSenPrn2_3.UseVisualStyleBackColor = False
        '
        '_comSenPrn2_2
        '
        Me._comSenPrn2_2.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn2_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn2_2.Location = New System.Drawing.Point(232, 8)
        Me._comSenPrn2_2.Name = "_comSenPrn2_2"
        Me._comSenPrn2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn2_2.Size = New System.Drawing.Size(57, 22)
        Me._comSenPrn2_2.TabIndex = 41
        Me._comSenPrn2_2.Tag = 2
        Me._comSenPrn2_2.Text = "全選択"
        Me.ToolTip1.SetToolTip(Me._comSenPrn2_2, "全てのクラスにチェックをつけます")
        Me._comSenPrn2_2.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_2
        '
        Me._comPrnSetOK_2.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_2.Location = New System.Drawing.Point(8, 8)
        Me._comPrnSetOK_2.Name = "_comPrnSetOK_2"
        Me._comPrnSetOK_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_2.Size = New System.Drawing.Size(67, 22)
        Me._comPrnSetOK_2.TabIndex = 1
        Me._comPrnSetOK_2.Tag = 2
        Me._comPrnSetOK_2.Text = "出力へ"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_2, "印刷のメニューを開きます")
        Me._comPrnSetOK_2.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_0
        '
        Me._comPrnSetOK_0.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_0.Location = New System.Drawing.Point(80, 8)
        Me._comPrnSetOK_0.Name = "_comPrnSetOK_0"
        Me._comPrnSetOK_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_0.Size = New System.Drawing.Size(67, 22)
        Me._comPrnSetOK_0.TabIndex = 0
        Me._comPrnSetOK_0.Tag = 0
        Me._comPrnSetOK_0.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_0, "設定のウインドウを閉じます")
        Me._comPrnSetOK_0.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_18
        '
        Me._txtSenPrin_18.AcceptsReturn = True
        Me._txtSenPrin_18.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_18.CausesValidation = False
        Me._txtSenPrin_18.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_18.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_18.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_18.Location = New System.Drawing.Point(272, 144)
        Me._txtSenPrin_18.MaxLength = 0
        Me._txtSenPrin_18.Name = "_txtSenPrin_18"
        Me._txtSenPrin_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_18.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_18.TabIndex = 49
        Me._txtSenPrin_18.TabStop = False
        Me._txtSenPrin_18.Tag = 18
        Me._txtSenPrin_18.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_18
        '
        Me._chkSenPrn2_18.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_18.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkSenPrn2_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_18.Location = New System.Drawing.Point(304, 144)
        Me._chkSenPrn2_18.Name = "_chkSenPrn2_18"
        Me._chkSenPrn2_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_18.Size = New System.Drawing.Size(94, 15)
        Me._chkSenPrn2_18.TabIndex = 48
        Me._chkSenPrn2_18.Tag = 18
        Me._chkSenPrn2_18.Text = "選択授業略称1"
        Me._chkSenPrn2_18.UseVisualStyleBackColor = False
        '
        'FrameA
        '
        Me.FrameA.BackColor = System.Drawing.SystemColors.Control
        Me.FrameA.Controls.Add(Me._txtSenPrin_19)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_19)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_21)
        Me.FrameA.Controls.Add(Me._txtSenPrin_21)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_20)
        Me.FrameA.Controls.Add(Me._txtSenPrin_20)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_17)
        Me.FrameA.Controls.Add(Me._txtSenPrin_17)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_16)
        Me.FrameA.Controls.Add(Me._txtSenPrin_16)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_15)
        Me.FrameA.Controls.Add(Me._txtSenPrin_15)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_14)
        Me.FrameA.Controls.Add(Me._txtSenPrin_14)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_13)
        Me.FrameA.Controls.Add(Me._txtSenPrin_13)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_12)
        Me.FrameA.Controls.Add(Me._txtSenPrin_12)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_11)
        Me.FrameA.Controls.Add(Me._txtSenPrin_11)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_10)
        Me.FrameA.Controls.Add(Me._txtSenPrin_10)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_9)
        Me.FrameA.Controls.Add(Me._txtSenPrin_9)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_8)
        Me.FrameA.Controls.Add(Me._txtSenPrin_8)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_7)
        Me.FrameA.Controls.Add(Me._txtSenPrin_7)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_6)
        Me.FrameA.Controls.Add(Me._txtSenPrin_6)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_5)
        Me.FrameA.Controls.Add(Me._txtSenPrin_5)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_4)
        Me.FrameA.Controls.Add(Me._txtSenPrin_4)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_3)
        Me.FrameA.Controls.Add(Me._txtSenPrin_3)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_2)
        Me.FrameA.Controls.Add(Me._txtSenPrin_2)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_1)
        Me.FrameA.Controls.Add(Me._txtSenPrin_1)
        Me.FrameA.Controls.Add(Me._chkSenPrn2_0)
        Me.FrameA.Controls.Add(Me._txtSenPrin_0)
        Me.FrameA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameA.Location = New System.Drawing.Point(8, 34)
        Me.FrameA.Name = "FrameA"
        Me.FrameA.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameA.Size = New System.Drawing.Size(536, 161)
        Me.FrameA.TabIndex = 2
        Me.FrameA.TabStop = False
        Me.FrameA.Text = "出力項目と順番の指定"
        '
        '_txtSenPrin_19
        '
        Me._txtSenPrin_19.AcceptsReturn = True
        Me._txtSenPrin_19.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_19.CausesValidation = False
        Me._txtSenPrin_19.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_19.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_19.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_19.Location = New System.Drawing.Point(392, 112)
        Me._txtSenPrin_19.MaxLength = 0
        Me._txtSenPrin_19.Name = "_txtSenPrin_19"
        Me._txtSenPrin_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_19.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_19.TabIndex = 51
        Me._txtSenPrin_19.TabStop = False
        Me._txtSenPrin_19.Tag = 19
        Me._txtSenPrin_19.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_19
        '
        Me._chkSenPrn2_19.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_19.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkSenPrn2_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_19.Location = New System.Drawing.Point(424, 112)
        Me._chkSenPrn2_19.Name = "_chkSenPrn2_19"
        Me._chkSenPrn2_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_19.Size = New System.Drawing.Size(107, 15)
        Me._chkSenPrn2_19.TabIndex = 50
        Me._chkSenPrn2_19.Tag = 19
        Me._chkSenPrn2_19.Text = "選択授業略称２"
        Me._chkSenPrn2_19.UseVisualStyleBackColor = False
        '
        '_chkSenPrn2_21
        '
        Me._chkSenPrn2_21.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_21.Location = New System.Drawing.Point(296, 136)
        Me._chkSenPrn2_21.Name = "_chkSenPrn2_21"
        Me._chkSenPrn2_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_21.Size = New System.Drawing.Size(119, 15)
        Me._chkSenPrn2_21.TabIndex = 47
        Me._chkSenPrn2_21.Tag = 21
        Me._chkSenPrn2_21.Text = "科目略称１＋通番"
        Me._chkSenPrn2_21.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_21
        '
        Me._txtSenPrin_21.AcceptsReturn = True
        Me._txtSenPrin_21.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_21.CausesValidation = False
        Me._txtSenPrin_21.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_21.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_21.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_21.Location = New System.Drawing.Point(264, 136)
        Me._txtSenPrin_21.MaxLength = 0
        Me._txtSenPrin_21.Name = "_txtSenPrin_21"
        Me._txtSenPrin_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_21.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_21.TabIndex = 46
        Me._txtSenPrin_21.TabStop = False
        Me._txtSenPrin_21.Tag = 21
        Me._txtSenPrin_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_20
        '
        Me._chkSenPrn2_20.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_20.Location = New System.Drawing.Point(168, 136)
        Me._chkSenPrn2_20.Name = "_chkSenPrn2_20"
        Me._chkSenPrn2_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_20.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_20.TabIndex = 40
        Me._chkSenPrn2_20.Tag = 20
        Me._chkSenPrn2_20.Text = "連続時限数"
        Me._chkSenPrn2_20.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_20
        '
        Me._txtSenPrin_20.AcceptsReturn = True
        Me._txtSenPrin_20.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_20.CausesValidation = False
        Me._txtSenPrin_20.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_20.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_20.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_20.Location = New System.Drawing.Point(136, 136)
        Me._txtSenPrin_20.MaxLength = 0
        Me._txtSenPrin_20.Name = "_txtSenPrin_20"
        Me._txtSenPrin_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_20.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_20.TabIndex = 39
        Me._txtSenPrin_20.TabStop = False
        Me._txtSenPrin_20.Tag = 20
        Me._txtSenPrin_20.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_17
        '
        Me._chkSenPrn2_17.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_17.Location = New System.Drawing.Point(168, 112)
        Me._chkSenPrn2_17.Name = "_chkSenPrn2_17"
        Me._chkSenPrn2_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_17.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_17.TabIndex = 38
        Me._chkSenPrn2_17.Tag = 17
        Me._chkSenPrn2_17.Text = "選択授業名"
        Me._chkSenPrn2_17.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_17
        '
        Me._txtSenPrin_17.AcceptsReturn = True
        Me._txtSenPrin_17.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_17.CausesValidation = False
        Me._txtSenPrin_17.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_17.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_17.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_17.Location = New System.Drawing.Point(136, 112)
        Me._txtSenPrin_17.MaxLength = 0
        Me._txtSenPrin_17.Name = "_txtSenPrin_17"
        Me._txtSenPrin_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_17.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_17.TabIndex = 37
        Me._txtSenPrin_17.TabStop = False
        Me._txtSenPrin_17.Tag = 17
        Me._txtSenPrin_17.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_16
        '
        Me._chkSenPrn2_16.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_16.Location = New System.Drawing.Point(424, 88)
        Me._chkSenPrn2_16.Name = "_chkSenPrn2_16"
        Me._chkSenPrn2_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_16.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_16.TabIndex = 36
        Me._chkSenPrn2_16.Tag = 16
        Me._chkSenPrn2_16.Text = "先生略称2"
        Me._chkSenPrn2_16.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_16
        '
        Me._txtSenPrin_16.AcceptsReturn = True
        Me._txtSenPrin_16.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_16.CausesValidation = False
        Me._txtSenPrin_16.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_16.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_16.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_16.Location = New System.Drawing.Point(392, 88)
        Me._txtSenPrin_16.MaxLength = 0
        Me._txtSenPrin_16.Name = "_txtSenPrin_16"
        Me._txtSenPrin_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_16.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_16.TabIndex = 35
        Me._txtSenPrin_16.TabStop = False
        Me._txtSenPrin_16.Tag = 16
        Me._txtSenPrin_16.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_15
        '
        Me._chkSenPrn2_15.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_15.Location = New System.Drawing.Point(424, 64)
        Me._chkSenPrn2_15.Name = "_chkSenPrn2_15"
        Me._chkSenPrn2_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_15.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_15.TabIndex = 34
        Me._chkSenPrn2_15.Tag = 15
        Me._chkSenPrn2_15.Text = "科目略称2"
        Me._chkSenPrn2_15.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_15
        '
        Me._txtSenPrin_15.AcceptsReturn = True
        Me._txtSenPrin_15.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_15.CausesValidation = False
        Me._txtSenPrin_15.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_15.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_15.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_15.Location = New System.Drawing.Point(392, 64)
        Me._txtSenPrin_15.MaxLength = 0
        Me._txtSenPrin_15.Name = "_txtSenPrin_15"
        Me._txtSenPrin_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_15.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_15.TabIndex = 33
        Me._txtSenPrin_15.TabStop = False
        Me._txtSenPrin_15.Tag = 15
        Me._txtSenPrin_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_14
        '
        Me._chkSenPrn2_14.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_14.Location = New System.Drawing.Point(424, 40)
        Me._chkSenPrn2_14.Name = "_chkSenPrn2_14"
        Me._chkSenPrn2_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_14.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_14.TabIndex = 32
        Me._chkSenPrn2_14.Tag = 14
        Me._chkSenPrn2_14.Text = "教室略称2"
        Me._chkSenPrn2_14.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_14
        '
        Me._txtSenPrin_14.AcceptsReturn = True
        Me._txtSenPrin_14.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_14.CausesValidation = False
        Me._txtSenPrin_14.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_14.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_14.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_14.Location = New System.Drawing.Point(392, 40)
        Me._txtSenPrin_14.MaxLength = 0
        Me._txtSenPrin_14.Name = "_txtSenPrin_14"
        Me._txtSenPrin_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_14.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_14.TabIndex = 31
        Me._txtSenPrin_14.TabStop = False
        Me._txtSenPrin_14.Tag = 14
        Me._txtSenPrin_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_13
        '
        Me._chkSenPrn2_13.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_13.Location = New System.Drawing.Point(424, 16)
        Me._chkSenPrn2_13.Name = "_chkSenPrn2_13"
        Me._chkSenPrn2_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_13.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_13.TabIndex = 30
        Me._chkSenPrn2_13.Tag = 13
        Me._chkSenPrn2_13.Text = "クラス略称2"
        Me._chkSenPrn2_13.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_13
        '
        Me._txtSenPrin_13.AcceptsReturn = True
        Me._txtSenPrin_13.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_13.CausesValidation = False
        Me._txtSenPrin_13.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_13.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_13.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_13.Location = New System.Drawing.Point(392, 16)
        Me._txtSenPrin_13.MaxLength = 0
        Me._txtSenPrin_13.Name = "_txtSenPrin_13"
        Me._txtSenPrin_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_13.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_13.TabIndex = 29
        Me._txtSenPrin_13.TabStop = False
        Me._txtSenPrin_13.Tag = 13
        Me._txtSenPrin_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_12
        '
        Me._chkSenPrn2_12.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_12.Location = New System.Drawing.Point(296, 88)
        Me._chkSenPrn2_12.Name = "_chkSenPrn2_12"
        Me._chkSenPrn2_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_12.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_12.TabIndex = 28
        Me._chkSenPrn2_12.Tag = 12
        Me._chkSenPrn2_12.Text = "先生略称1"
        Me._chkSenPrn2_12.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_12
        '
        Me._txtSenPrin_12.AcceptsReturn = True
        Me._txtSenPrin_12.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_12.CausesValidation = False
        Me._txtSenPrin_12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_12.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_12.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_12.Location = New System.Drawing.Point(264, 88)
        Me._txtSenPrin_12.MaxLength = 0
        Me._txtSenPrin_12.Name = "_txtSenPrin_12"
        Me._txtSenPrin_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_12.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_12.TabIndex = 27
        Me._txtSenPrin_12.TabStop = False
        Me._txtSenPrin_12.Tag = 12
        Me._txtSenPrin_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_11
        '
        Me._chkSenPrn2_11.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_11.Location = New System.Drawing.Point(296, 64)
        Me._chkSenPrn2_11.Name = "_chkSenPrn2_11"
        Me._chkSenPrn2_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_11.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_11.TabIndex = 26
        Me._chkSenPrn2_11.Tag = 11
        Me._chkSenPrn2_11.Text = "科目略称1"
        Me._chkSenPrn2_11.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_11
        '
        Me._txtSenPrin_11.AcceptsReturn = True
        Me._txtSenPrin_11.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_11.CausesValidation = False
        Me._txtSenPrin_11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_11.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_11.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_11.Location = New System.Drawing.Point(264, 64)
        Me._txtSenPrin_11.MaxLength = 0
        Me._txtSenPrin_11.Name = "_txtSenPrin_11"
        Me._txtSenPrin_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_11.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_11.TabIndex = 25
        Me._txtSenPrin_11.TabStop = False
        Me._txtSenPrin_11.Tag = 11
        Me._txtSenPrin_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_10
        '
        Me._chkSenPrn2_10.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_10.Location = New System.Drawing.Point(296, 40)
        Me._chkSenPrn2_10.Name = "_chkSenPrn2_10"
        Me._chkSenPrn2_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_10.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_10.TabIndex = 24
        Me._chkSenPrn2_10.Tag = 10
        Me._chkSenPrn2_10.Text = "教室略称1"
        Me._chkSenPrn2_10.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_10
        '
        Me._txtSenPrin_10.AcceptsReturn = True
        Me._txtSenPrin_10.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_10.CausesValidation = False
        Me._txtSenPrin_10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_10.Location = New System.Drawing.Point(264, 40)
        Me._txtSenPrin_10.MaxLength = 0
        Me._txtSenPrin_10.Name = "_txtSenPrin_10"
        Me._txtSenPrin_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_10.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_10.TabIndex = 23
        Me._txtSenPrin_10.TabStop = False
        Me._txtSenPrin_10.Tag = 10
        Me._txtSenPrin_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_9
        '
        Me._chkSenPrn2_9.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_9.Location = New System.Drawing.Point(296, 16)
        Me._chkSenPrn2_9.Name = "_chkSenPrn2_9"
        Me._chkSenPrn2_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_9.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_9.TabIndex = 22
        Me._chkSenPrn2_9.Tag = 9
        Me._chkSenPrn2_9.Text = "クラス略称1"
        Me._chkSenPrn2_9.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_9
        '
        Me._txtSenPrin_9.AcceptsReturn = True
        Me._txtSenPrin_9.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_9.CausesValidation = False
        Me._txtSenPrin_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_9.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_9.Location = New System.Drawing.Point(264, 16)
        Me._txtSenPrin_9.MaxLength = 0
        Me._txtSenPrin_9.Name = "_txtSenPrin_9"
        Me._txtSenPrin_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_9.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_9.TabIndex = 21
        Me._txtSenPrin_9.TabStop = False
        Me._txtSenPrin_9.Tag = 9
        Me._txtSenPrin_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_8
        '
        Me._chkSenPrn2_8.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_8.Location = New System.Drawing.Point(168, 88)
        Me._chkSenPrn2_8.Name = "_chkSenPrn2_8"
        Me._chkSenPrn2_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_8.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_8.TabIndex = 20
        Me._chkSenPrn2_8.Tag = 8
        Me._chkSenPrn2_8.Text = "先生名称"
        Me._chkSenPrn2_8.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_8
        '
        Me._txtSenPrin_8.AcceptsReturn = True
        Me._txtSenPrin_8.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_8.CausesValidation = False
        Me._txtSenPrin_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_8.Location = New System.Drawing.Point(136, 88)
        Me._txtSenPrin_8.MaxLength = 0
        Me._txtSenPrin_8.Name = "_txtSenPrin_8"
        Me._txtSenPrin_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_8.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_8.TabIndex = 19
        Me._txtSenPrin_8.TabStop = False
        Me._txtSenPrin_8.Tag = 8
        Me._txtSenPrin_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_7
        '
        Me._chkSenPrn2_7.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_7.Location = New System.Drawing.Point(168, 64)
        Me._chkSenPrn2_7.Name = "_chkSenPrn2_7"
        Me._chkSenPrn2_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_7.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_7.TabIndex = 18
        Me._chkSenPrn2_7.Tag = 7
        Me._chkSenPrn2_7.Text = "科目名称"
        Me._chkSenPrn2_7.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_7
        '
        Me._txtSenPrin_7.AcceptsReturn = True
        Me._txtSenPrin_7.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_7.CausesValidation = False
        Me._txtSenPrin_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_7.Location = New System.Drawing.Point(136, 64)
        Me._txtSenPrin_7.MaxLength = 0
        Me._txtSenPrin_7.Name = "_txtSenPrin_7"
        Me._txtSenPrin_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_7.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_7.TabIndex = 17
        Me._txtSenPrin_7.TabStop = False
        Me._txtSenPrin_7.Tag = 7
        Me._txtSenPrin_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_6
        '
        Me._chkSenPrn2_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_6.Location = New System.Drawing.Point(168, 40)
        Me._chkSenPrn2_6.Name = "_chkSenPrn2_6"
        Me._chkSenPrn2_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_6.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_6.TabIndex = 16
        Me._chkSenPrn2_6.Tag = 6
        Me._chkSenPrn2_6.Text = "教室名称"
        Me._chkSenPrn2_6.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_6
        '
        Me._txtSenPrin_6.AcceptsReturn = True
        Me._txtSenPrin_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_6.CausesValidation = False
        Me._txtSenPrin_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_6.Location = New System.Drawing.Point(136, 40)
        Me._txtSenPrin_6.MaxLength = 0
        Me._txtSenPrin_6.Name = "_txtSenPrin_6"
        Me._txtSenPrin_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_6.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_6.TabIndex = 15
        Me._txtSenPrin_6.TabStop = False
        Me._txtSenPrin_6.Tag = 6
        Me._txtSenPrin_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_5
        '
        Me._chkSenPrn2_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_5.Location = New System.Drawing.Point(168, 16)
        Me._chkSenPrn2_5.Name = "_chkSenPrn2_5"
        Me._chkSenPrn2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_5.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_5.TabIndex = 14
        Me._chkSenPrn2_5.Tag = 5
        Me._chkSenPrn2_5.Text = "クラス名称"
        Me._chkSenPrn2_5.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_5
        '
        Me._txtSenPrin_5.AcceptsReturn = True
        Me._txtSenPrin_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_5.CausesValidation = False
        Me._txtSenPrin_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_5.Location = New System.Drawing.Point(136, 16)
        Me._txtSenPrin_5.MaxLength = 0
        Me._txtSenPrin_5.Name = "_txtSenPrin_5"
        Me._txtSenPrin_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_5.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_5.TabIndex = 13
        Me._txtSenPrin_5.TabStop = False
        Me._txtSenPrin_5.Tag = 5
        Me._txtSenPrin_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_4
        '
        Me._chkSenPrn2_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_4.Location = New System.Drawing.Point(40, 88)
        Me._chkSenPrn2_4.Name = "_chkSenPrn2_4"
        Me._chkSenPrn2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_4.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_4.TabIndex = 12
        Me._chkSenPrn2_4.Tag = 4
        Me._chkSenPrn2_4.Text = "授業ＩＤ"
        Me._chkSenPrn2_4.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_4
        '
        Me._txtSenPrin_4.AcceptsReturn = True
        Me._txtSenPrin_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_4.CausesValidation = False
        Me._txtSenPrin_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_4.Location = New System.Drawing.Point(8, 88)
        Me._txtSenPrin_4.MaxLength = 0
        Me._txtSenPrin_4.Name = "_txtSenPrin_4"
        Me._txtSenPrin_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_4.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_4.TabIndex = 11
        Me._txtSenPrin_4.TabStop = False
        Me._txtSenPrin_4.Tag = 4
        Me._txtSenPrin_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_3
        '
        Me._chkSenPrn2_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_3.Location = New System.Drawing.Point(40, 64)
        Me._chkSenPrn2_3.Name = "_chkSenPrn2_3"
        Me._chkSenPrn2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_3.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_3.TabIndex = 10
        Me._chkSenPrn2_3.Tag = 3
        Me._chkSenPrn2_3.Text = "時限"
        Me._chkSenPrn2_3.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_3
        '
        Me._txtSenPrin_3.AcceptsReturn = True
        Me._txtSenPrin_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_3.CausesValidation = False
        Me._txtSenPrin_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_3.Location = New System.Drawing.Point(8, 64)
        Me._txtSenPrin_3.MaxLength = 0
        Me._txtSenPrin_3.Name = "_txtSenPrin_3"
        Me._txtSenPrin_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_3.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_3.TabIndex = 9
        Me._txtSenPrin_3.TabStop = False
        Me._txtSenPrin_3.Tag = 3
        Me._txtSenPrin_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_2
        '
        Me._chkSenPrn2_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_2.Location = New System.Drawing.Point(40, 40)
        Me._chkSenPrn2_2.Name = "_chkSenPrn2_2"
        Me._chkSenPrn2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_2.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_2.TabIndex = 8
        Me._chkSenPrn2_2.Tag = 2
        Me._chkSenPrn2_2.Text = "曜日"
        Me._chkSenPrn2_2.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_2
        '
        Me._txtSenPrin_2.AcceptsReturn = True
        Me._txtSenPrin_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_2.CausesValidation = False
        Me._txtSenPrin_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_2.Location = New System.Drawing.Point(8, 40)
        Me._txtSenPrin_2.MaxLength = 0
        Me._txtSenPrin_2.Name = "_txtSenPrin_2"
        Me._txtSenPrin_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_2.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_2.TabIndex = 7
        Me._txtSenPrin_2.TabStop = False
        Me._txtSenPrin_2.Tag = 2
        Me._txtSenPrin_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_1
        '
        Me._chkSenPrn2_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_1.Location = New System.Drawing.Point(40, 16)
        Me._chkSenPrn2_1.Name = "_chkSenPrn2_1"
        Me._chkSenPrn2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_1.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_1.TabIndex = 6
        Me._chkSenPrn2_1.Tag = 1
        Me._chkSenPrn2_1.Text = "曜日(1文字)"
        Me._chkSenPrn2_1.UseVisualStyleBackColor = False
        '
        '_txtSenPrin_1
        '
        Me._txtSenPrin_1.AcceptsReturn = True
        Me._txtSenPrin_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_1.CausesValidation = False
        Me._txtSenPrin_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_1.Location = New System.Drawing.Point(8, 16)
        Me._txtSenPrin_1.MaxLength = 0
        Me._txtSenPrin_1.Name = "_txtSenPrin_1"
        Me._txtSenPrin_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_1.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_1.TabIndex = 5
        Me._txtSenPrin_1.TabStop = False
        Me._txtSenPrin_1.Tag = 1
        Me._txtSenPrin_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_chkSenPrn2_0
        '
        Me._chkSenPrn2_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn2_0.Location = New System.Drawing.Point(440, 144)
        Me._chkSenPrn2_0.Name = "_chkSenPrn2_0"
        Me._chkSenPrn2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn2_0.Size = New System.Drawing.Size(87, 15)
        Me._chkSenPrn2_0.TabIndex = 4
        Me._chkSenPrn2_0.Tag = 0
        Me._chkSenPrn2_0.UseVisualStyleBackColor = False
        Me._chkSenPrn2_0.Visible = False
        '
        '_txtSenPrin_0
        '
        Me._txtSenPrin_0.AcceptsReturn = True
        Me._txtSenPrin_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtSenPrin_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtSenPrin_0.CausesValidation = False
        Me._txtSenPrin_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtSenPrin_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtSenPrin_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtSenPrin_0.Location = New System.Drawing.Point(408, 144)
        Me._txtSenPrin_0.MaxLength = 0
        Me._txtSenPrin_0.Name = "_txtSenPrin_0"
        Me._txtSenPrin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtSenPrin_0.Size = New System.Drawing.Size(22, 18)
        Me._txtSenPrin_0.TabIndex = 3
        Me._txtSenPrin_0.TabStop = False
        Me._txtSenPrin_0.Tag = 0
        Me._txtSenPrin_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._txtSenPrin_0.Visible = False
        '
        'PrnSet3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(554, 202)
        Me.Controls.Add(Me._txtSenPrin_18)
        Me.Controls.Add(Me._chkSenPrn2_18)
        Me.Controls.Add(Me._comSenPrn2_11)
        Me.Controls.Add(Me._comSenPrn2_10)
        Me.Controls.Add(Me._comPrnSetOK_4)
        Me.Controls.Add(Me._comSenPrn2_3)
        Me.Controls.Add(Me._comSenPrn2_2)
        Me.Controls.Add(Me.FrameA)
        Me.Controls.Add(Me._comPrnSetOK_2)
        Me.Controls.Add(Me._comPrnSetOK_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fmdcPrnSettei3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "学事システム用の時間割出力の設定"
        Me.FrameA.ResumeLayout(False)
        Me.FrameA.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

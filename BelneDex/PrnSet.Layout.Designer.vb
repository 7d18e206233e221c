Partial Class PrnSet
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrnSet))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._comPrnSetOK_5 = New System.Windows.Forms.Button()
        Me._comPrnSetOK_4 = New System.Windows.Forms.Button()
        Me._optSenakuPrn1_56 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_11 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_10 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_6 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_3 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_2 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_1 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_12 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_13 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_54 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_7 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_4 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_55 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_8 = New System.Windows.Forms.RadioButton()
        Me._optSenakuPrn1_5 = New System.Windows.Forms.RadioButton()
        Me._OptsenM_1 = New System.Windows.Forms.RadioButton()
        Me._OptsenM_0 = New System.Windows.Forms.RadioButton()
        Me._OptSen_1 = New System.Windows.Forms.RadioButton()
        Me._OptSen_0 = New System.Windows.Forms.RadioButton()
        Me.ChkScls = New System.Windows.Forms.CheckBox()
        Me.CheckLCNT = New System.Windows.Forms.CheckBox()
        Me._OptionKei_0 = New System.Windows.Forms.RadioButton()
        Me._OptionKei_1 = New System.Windows.Forms.RadioButton()
        Me._OptionKei_2 = New System.Windows.Forms.RadioButton()
        Me.TextKeiMulti = New BelneDex.REMOVEcrlfTextBox()
        Me.setti = New System.Windows.Forms.GroupBox()
        Me._Option2_5 = New System.Windows.Forms.RadioButton()
        Me._Option2_4 = New System.Windows.Forms.RadioButton()
        Me._Option2_2 = New System.Windows.Forms.RadioButton()
        Me._Option2_1 = New System.Windows.Forms.RadioButton()
        Me._Option2_0 = New System.Windows.Forms.RadioButton()
        Me._Option2_3 = New System.Windows.Forms.RadioButton()
        Me.CheckKaku = New System.Windows.Forms.CheckBox()
        Me.CheckPrnALL = New System.Windows.Forms.CheckBox()
        Me.CheckItte = New System.Windows.Forms.CheckBox()
        Me.ChkNaname = New System.Windows.Forms.CheckBox()
        Me._comPrnSetOK_1 = New System.Windows.Forms.Button()
        Me.TextLetter = New BelneDex.REMOVEcrlfTextBox()
        Me._Option1_2 = New System.Windows.Forms.RadioButton()
        Me._Option1_1 = New System.Windows.Forms.RadioButton()
        Me._Option1_0 = New System.Windows.Forms.RadioButton()
        Me.ChkTate = New System.Windows.Forms.CheckBox()
        Me.cmbPrnSet1 = New System.Windows.Forms.ComboBox()
        Me.cmbPrnSet3 = New System.Windows.Forms.ComboBox()
        Me.comPrnSetPrinter = New System.Windows.Forms.Button()
        Me._lblFontSET_2 = New System.Windows.Forms.Label()
        Me._lblFontSET_1 = New System.Windows.Forms.Label()
        Me._Option3_8 = New System.Windows.Forms.RadioButton()
        Me._Option3_6 = New System.Windows.Forms.RadioButton()
        Me._Option3_4 = New System.Windows.Forms.RadioButton()
        Me._Option3_1 = New System.Windows.Forms.RadioButton()
        Me.chkHaBaSize = New System.Windows.Forms.CheckBox()
        Me.CheckSIZE = New System.Windows.Forms.CheckBox()
        Me.comPrnSetFont = New System.Windows.Forms.Button()
        Me._lblFontSET_0 = New System.Windows.Forms.Label()
        Me._lblFontSET_3 = New System.Windows.Forms.Label()
        Me._comPrnSetOK_0 = New System.Windows.Forms.Button()
        Me._chkCls_2 = New System.Windows.Forms.CheckBox()
        Me._chkCls_1 = New System.Windows.Forms.CheckBox()
        Me._chkCls_0 = New System.Windows.Forms.CheckBox()
        Me._chkCls_3 = New System.Windows.Forms.CheckBox()
        Me._txtCls_0 = New System.Windows.Forms.Label()
        Me._txtCls_1 = New System.Windows.Forms.Label()
        Me._txtCls_2 = New System.Windows.Forms.Label()
        Me._txtCls_3 = New System.Windows.Forms.Label()
        Me._chkTea_2 = New System.Windows.Forms.CheckBox()
        Me._chkTea_1 = New System.Windows.Forms.CheckBox()
        Me._chkTea_0 = New System.Windows.Forms.CheckBox()
        Me._chkTea_3 = New System.Windows.Forms.CheckBox()
        Me._txtTea_0 = New System.Windows.Forms.Label()
        Me._txtTea_1 = New System.Windows.Forms.Label()
        Me._txtTea_2 = New System.Windows.Forms.Label()
        Me._txtTea_3 = New System.Windows.Forms.Label()
        Me._chkRom_0 = New System.Windows.Forms.CheckBox()
        Me._chkRom_1 = New System.Windows.Forms.CheckBox()
        Me._chkRom_2 = New System.Windows.Forms.CheckBox()
        Me._chkRom_3 = New System.Windows.Forms.CheckBox()
        Me._txtRom_0 = New System.Windows.Forms.Label()
        Me._txtRom_1 = New System.Windows.Forms.Label()
        Me._txtRom_2 = New System.Windows.Forms.Label()
        Me._txtRom_3 = New System.Windows.Forms.Label()
        Me._chkLsn_3 = New System.Windows.Forms.CheckBox()
        Me._chkLsn_2 = New System.Windows.Forms.CheckBox()
        Me._chkLsn_1 = New System.Windows.Forms.CheckBox()
        Me._chkLsn_0 = New System.Windows.Forms.CheckBox()
        Me._txtLsn_0 = New System.Windows.Forms.Label()
        Me._txtLsn_1 = New System.Windows.Forms.Label()
        Me._txtLsn_2 = New System.Windows.Forms.Label()
        Me._txtLsn_3 = New System.Windows.Forms.Label()
        Me.Frame12 = New System.Windows.Forms.GroupBox()
        Me.PicPreview = New BelneDex.ScrollPrintPreviewControl()
        Me._Command1_6 = New System.Windows.Forms.Button()
        Me._Command2_1 = New System.Windows.Forms.Button()
        Me._Command2_2 = New System.Windows.Forms.Button()
        Me._Command1_5 = New System.Windows.Forms.Button()
        Me._Command1_4 = New System.Windows.Forms.Button()
        Me.CheckZoom = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pdPreview = New System.Drawing.Printing.PrintDocument()
        Me.Frame16 = New System.Windows.Forms.GroupBox()
        Me.Frame15 = New System.Windows.Forms.GroupBox()
        Me.Frame10 = New System.Windows.Forms.GroupBox()
        Me._Label8_2 = New System.Windows.Forms.Label()
        Me._Label8_0 = New System.Windows.Forms.Label()
        Me._Label8_1 = New System.Windows.Forms.Label()
        Me.Frame13 = New System.Windows.Forms.GroupBox()
        Me.CheckKeiN = New System.Windows.Forms.CheckBox()
        Me.CheckKeiL = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame11 = New System.Windows.Forms.GroupBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Frame8 = New System.Windows.Forms.GroupBox()
        Me.Frame9 = New System.Windows.Forms.GroupBox()
        Me.LineScontrol3 = New BelneDex.LineSControl()
        Me.LineSControl2 = New BelneDex.LineSControl()
        Me.LineSControl1 = New BelneDex.LineSControl()
        Me.setti.SuspendLayout()
        Me.Frame12.SuspendLayout()
        Me.Frame16.SuspendLayout()
        Me.Frame15.SuspendLayout()
        Me.Frame10.SuspendLayout()
        Me.Frame13.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame11.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame9.SuspendLayout()
        CType(Me.LineScontrol3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LineSControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LineSControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_comPrnSetOK_5
        '
        Me._comPrnSetOK_5.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_5.Location = New System.Drawing.Point(272, 416)
        Me._comPrnSetOK_5.Name = "_comPrnSetOK_5"
        Me._comPrnSetOK_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_5.Size = New System.Drawing.Size(194, 32)
        Me._comPrnSetOK_5.TabIndex = 117
        Me._comPrnSetOK_5.Tag = 5
        Me._comPrnSetOK_5.Text = "日付や頁、メモなどの印刷設定"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_5, "日付の設定やページやタイトルなどの印字設定を行います")
        Me._comPrnSetOK_5.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_4
        '
        Me._comPrnSetOK_4.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._comPrnSetOK_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_4.Location = New System.Drawing.Point(88, 0)
        Me._comPrnSetOK_4.Name = "_comPrnSetOK_4"
        Me._comPrnSetOK_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_4.Size = New System.Drawing.Size(94, 18)
        Me._comPrnSetOK_4.TabIndex = 113
        Me._comPrnSetOK_4.Tag = 4
        Me._comPrnSetOK_4.Text = "印刷対象の選択"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_4, "印刷対象を指定するウインドウを開きます")
        Me._comPrnSetOK_4.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_56
        '
        Me._optSenakuPrn1_56.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_56.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_56.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._optSenakuPrn1_56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._optSenakuPrn1_56.Location = New System.Drawing.Point(200, 48)
        Me._optSenakuPrn1_56.Name = "_optSenakuPrn1_56"
        Me._optSenakuPrn1_56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_56.Size = New System.Drawing.Size(129, 16)
        Me._optSenakuPrn1_56.TabIndex = 107
        Me._optSenakuPrn1_56.TabStop = True
        Me._optSenakuPrn1_56.Tag = 56
        Me._optSenakuPrn1_56.Text = "授業振替分(教室)印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_56, "振替など変更の有った部分のみの教室の時間割表を指定します")
        Me._optSenakuPrn1_56.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_11
        '
        Me._optSenakuPrn1_11.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._optSenakuPrn1_11.Location = New System.Drawing.Point(200, 15)
        Me._optSenakuPrn1_11.Name = "_optSenakuPrn1_11"
        Me._optSenakuPrn1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_11.Size = New System.Drawing.Size(112, 18)
        Me._optSenakuPrn1_11.TabIndex = 106
        Me._optSenakuPrn1_11.TabStop = True
        Me._optSenakuPrn1_11.Tag = 11
        Me._optSenakuPrn1_11.Text = "教室一覧印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_11, "教室一覧の帳票を指定します")
        Me._optSenakuPrn1_11.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_10
        '
        Me._optSenakuPrn1_10.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._optSenakuPrn1_10.Location = New System.Drawing.Point(200, 32)
        Me._optSenakuPrn1_10.Name = "_optSenakuPrn1_10"
        Me._optSenakuPrn1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_10.Size = New System.Drawing.Size(112, 16)
        Me._optSenakuPrn1_10.TabIndex = 105
        Me._optSenakuPrn1_10.TabStop = True
        Me._optSenakuPrn1_10.Tag = 10
        Me._optSenakuPrn1_10.Text = "教室時間割印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_10, "教室の時間割表を指定します")
        Me._optSenakuPrn1_10.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_6
        '
        Me._optSenakuPrn1_6.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optSenakuPrn1_6.Location = New System.Drawing.Point(200, 128)
        Me._optSenakuPrn1_6.Name = "_optSenakuPrn1_6"
        Me._optSenakuPrn1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_6.Size = New System.Drawing.Size(116, 16)
        Me._optSenakuPrn1_6.TabIndex = 104
        Me._optSenakuPrn1_6.TabStop = True
        Me._optSenakuPrn1_6.Tag = 6
        Me._optSenakuPrn1_6.Text = "残り駒印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_6, "残り駒一覧を指定します")
        Me._optSenakuPrn1_6.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_3
        '
        Me._optSenakuPrn1_3.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optSenakuPrn1_3.Location = New System.Drawing.Point(200, 112)
        Me._optSenakuPrn1_3.Name = "_optSenakuPrn1_3"
        Me._optSenakuPrn1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_3.Size = New System.Drawing.Size(122, 16)
        Me._optSenakuPrn1_3.TabIndex = 103
        Me._optSenakuPrn1_3.TabStop = True
        Me._optSenakuPrn1_3.Tag = 3
        Me._optSenakuPrn1_3.Text = "選択授業設定印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_3, "選択合同展開TT授業の設定を指定します")
        Me._optSenakuPrn1_3.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_2
        '
        Me._optSenakuPrn1_2.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optSenakuPrn1_2.Location = New System.Drawing.Point(200, 96)
        Me._optSenakuPrn1_2.Name = "_optSenakuPrn1_2"
        Me._optSenakuPrn1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_2.Size = New System.Drawing.Size(116, 16)
        Me._optSenakuPrn1_2.TabIndex = 102
        Me._optSenakuPrn1_2.TabStop = True
        Me._optSenakuPrn1_2.Tag = 2
        Me._optSenakuPrn1_2.Text = "ｸﾗｽ授業設定印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_2, "クラス別の授業設定を指定します")
        Me._optSenakuPrn1_2.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_1
        '
        Me._optSenakuPrn1_1.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optSenakuPrn1_1.Location = New System.Drawing.Point(200, 80)
        Me._optSenakuPrn1_1.Name = "_optSenakuPrn1_1"
        Me._optSenakuPrn1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_1.Size = New System.Drawing.Size(122, 16)
        Me._optSenakuPrn1_1.TabIndex = 101
        Me._optSenakuPrn1_1.TabStop = True
        Me._optSenakuPrn1_1.Tag = 1
        Me._optSenakuPrn1_1.Text = "先生授業設定印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_1, "先生別の授業設定を指定します")
        Me._optSenakuPrn1_1.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_12
        '
        Me._optSenakuPrn1_12.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._optSenakuPrn1_12.Location = New System.Drawing.Point(200, 64)
        Me._optSenakuPrn1_12.Name = "_optSenakuPrn1_12"
        Me._optSenakuPrn1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_12.Size = New System.Drawing.Size(112, 16)
        Me._optSenakuPrn1_12.TabIndex = 100
        Me._optSenakuPrn1_12.TabStop = True
        Me._optSenakuPrn1_12.Tag = 12
        Me._optSenakuPrn1_12.Text = "科目一覧印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_12, "科目一覧の帳票を指定します")
        Me._optSenakuPrn1_12.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_13
        '
        Me._optSenakuPrn1_13.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_13.Location = New System.Drawing.Point(16, 96)
        Me._optSenakuPrn1_13.Name = "_optSenakuPrn1_13"
        Me._optSenakuPrn1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_13.Size = New System.Drawing.Size(119, 16)
        Me._optSenakuPrn1_13.TabIndex = 99
        Me._optSenakuPrn1_13.TabStop = True
        Me._optSenakuPrn1_13.Tag = 13
        Me._optSenakuPrn1_13.Text = "ｸﾗｽ先生一覧印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_13, "ｸﾗｽと先生の一覧の帳票を指定します")
        Me._optSenakuPrn1_13.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_54
        '
        Me._optSenakuPrn1_54.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_54.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_54.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._optSenakuPrn1_54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_54.Location = New System.Drawing.Point(16, 128)
        Me._optSenakuPrn1_54.Name = "_optSenakuPrn1_54"
        Me._optSenakuPrn1_54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_54.Size = New System.Drawing.Size(128, 16)
        Me._optSenakuPrn1_54.TabIndex = 98
        Me._optSenakuPrn1_54.TabStop = True
        Me._optSenakuPrn1_54.Tag = 54
        Me._optSenakuPrn1_54.Text = "授業振替分(先生)印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_54, "振替など変更の有った部分のみの先生の時間割表を指定します")
        Me._optSenakuPrn1_54.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_7
        '
        Me._optSenakuPrn1_7.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_7.Location = New System.Drawing.Point(16, 80)
        Me._optSenakuPrn1_7.Name = "_optSenakuPrn1_7"
        Me._optSenakuPrn1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_7.Size = New System.Drawing.Size(112, 16)
        Me._optSenakuPrn1_7.TabIndex = 97
        Me._optSenakuPrn1_7.TabStop = True
        Me._optSenakuPrn1_7.Tag = 7
        Me._optSenakuPrn1_7.Text = "先生一覧印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_7, "先生一覧の帳票を指定します")
        Me._optSenakuPrn1_7.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_4
        '
        Me._optSenakuPrn1_4.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_4.Checked = True
        Me._optSenakuPrn1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_4.Location = New System.Drawing.Point(16, 112)
        Me._optSenakuPrn1_4.Name = "_optSenakuPrn1_4"
        Me._optSenakuPrn1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_4.Size = New System.Drawing.Size(112, 16)
        Me._optSenakuPrn1_4.TabIndex = 96
        Me._optSenakuPrn1_4.TabStop = True
        Me._optSenakuPrn1_4.Tag = 4
        Me._optSenakuPrn1_4.Text = "先生時間割印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_4, "先生の時間割表を指定します")
        Me._optSenakuPrn1_4.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_55
        '
        Me._optSenakuPrn1_55.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_55.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_55.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._optSenakuPrn1_55.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_55.Location = New System.Drawing.Point(16, 56)
        Me._optSenakuPrn1_55.Name = "_optSenakuPrn1_55"
        Me._optSenakuPrn1_55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_55.Size = New System.Drawing.Size(128, 16)
        Me._optSenakuPrn1_55.TabIndex = 95
        Me._optSenakuPrn1_55.TabStop = True
        Me._optSenakuPrn1_55.Tag = 55
        Me._optSenakuPrn1_55.Text = "授業振替分(ｸﾗｽ)印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_55, "振替など変更の有った部分のみのクラスの時間割表を指定します")
        Me._optSenakuPrn1_55.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_8
        '
        Me._optSenakuPrn1_8.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_8.Location = New System.Drawing.Point(16, 24)
        Me._optSenakuPrn1_8.Name = "_optSenakuPrn1_8"
        Me._optSenakuPrn1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_8.Size = New System.Drawing.Size(112, 16)
        Me._optSenakuPrn1_8.TabIndex = 94
        Me._optSenakuPrn1_8.TabStop = True
        Me._optSenakuPrn1_8.Tag = 8
        Me._optSenakuPrn1_8.Text = "クラス一覧印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_8, "クラス一覧の帳票を指定します")
        Me._optSenakuPrn1_8.UseVisualStyleBackColor = False
        '
        '_optSenakuPrn1_5
        '
        Me._optSenakuPrn1_5.BackColor = System.Drawing.SystemColors.Control
        Me._optSenakuPrn1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSenakuPrn1_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._optSenakuPrn1_5.Location = New System.Drawing.Point(16, 40)
        Me._optSenakuPrn1_5.Name = "_optSenakuPrn1_5"
        Me._optSenakuPrn1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSenakuPrn1_5.Size = New System.Drawing.Size(112, 16)
        Me._optSenakuPrn1_5.TabIndex = 93
        Me._optSenakuPrn1_5.TabStop = True
        Me._optSenakuPrn1_5.Tag = 5
        Me._optSenakuPrn1_5.Text = "クラス時間割印刷"
        Me.ToolTip1.SetToolTip(Me._optSenakuPrn1_5, "クラスの時間割表を指定します")
        Me._optSenakuPrn1_5.UseVisualStyleBackColor = False
        '
        '_OptsenM_1
        '
        Me._OptsenM_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptsenM_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptsenM_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._OptsenM_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptsenM_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptsenM_1.Location = New System.Drawing.Point(8, 16)
        Me._OptsenM_1.Name = "_OptsenM_1"
        Me._OptsenM_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptsenM_1.Size = New System.Drawing.Size(209, 12)
        Me._OptsenM_1.TabIndex = 124
        Me._OptsenM_1.TabStop = True
        Me._OptsenM_1.Tag = 1
        Me._OptsenM_1.Text = "明細行で対応する内訳のみ印字"
        Me.ToolTip1.SetToolTip(Me._OptsenM_1, "選択強盗展開TT授業の明細で対応する行の内訳項目だけを印字します")
        Me._OptsenM_1.UseVisualStyleBackColor = False
        '
        '_OptsenM_0
        '
        Me._OptsenM_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptsenM_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptsenM_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._OptsenM_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptsenM_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptsenM_0.Location = New System.Drawing.Point(8, 32)
        Me._OptsenM_0.Name = "_OptsenM_0"
        Me._OptsenM_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptsenM_0.Size = New System.Drawing.Size(217, 12)
        Me._OptsenM_0.TabIndex = 123
        Me._OptsenM_0.TabStop = True
        Me._OptsenM_0.Tag = 0
        Me._OptsenM_0.Text = "小さい文字で内訳先頭から印字"
        Me.ToolTip1.SetToolTip(Me._OptsenM_0, "選択合同展開TT授業の明細を先頭から小さい文字で印字します")
        Me._OptsenM_0.UseVisualStyleBackColor = False
        '
        '_OptSen_1
        '
        Me._OptSen_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptSen_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptSen_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._OptSen_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptSen_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptSen_1.Location = New System.Drawing.Point(128, 32)
        Me._OptSen_1.Name = "_OptSen_1"
        Me._OptSen_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptSen_1.Size = New System.Drawing.Size(113, 12)
        Me._OptSen_1.TabIndex = 121
        Me._OptSen_1.TabStop = True
        Me._OptSen_1.Tag = 1
        Me._OptSen_1.Text = "内訳科目名を印字"
        Me.ToolTip1.SetToolTip(Me._OptSen_1, "選択合同展開TT授業の科目名には明細の科目名を印字します")
        Me._OptSen_1.UseVisualStyleBackColor = False
        '
        '_OptSen_0
        '
        Me._OptSen_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptSen_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptSen_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._OptSen_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptSen_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptSen_0.Location = New System.Drawing.Point(8, 32)
        Me._OptSen_0.Name = "_OptSen_0"
        Me._OptSen_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptSen_0.Size = New System.Drawing.Size(113, 12)
        Me._OptSen_0.TabIndex = 120
        Me._OptSen_0.TabStop = True
        Me._OptSen_0.Tag = 0
        Me._OptSen_0.Text = "選択授業名を印字"
        Me.ToolTip1.SetToolTip(Me._OptSen_0, "選択合同展開TT授業には科目名の欄に選択授業名を印字します")
        Me._OptSen_0.UseVisualStyleBackColor = False
        '
        'ChkScls
        '
        Me.ChkScls.BackColor = System.Drawing.SystemColors.Control
        Me.ChkScls.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkScls.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkScls.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkScls.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ChkScls.Location = New System.Drawing.Point(12, 62)
        Me.ChkScls.Name = "ChkScls"
        Me.ChkScls.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkScls.Size = New System.Drawing.Size(224, 13)
        Me.ChkScls.TabIndex = 112
        Me.ChkScls.Text = "1-1､1-2の複数のｸﾗｽを、1-12と印字"
        Me.ToolTip1.SetToolTip(Me.ChkScls, "チェックすると選択科目の複数のクラスや教室の名称を1-12などと編集して印字します")
        Me.ChkScls.UseVisualStyleBackColor = False
        '
        'CheckLCNT
        '
        Me.CheckLCNT.BackColor = System.Drawing.SystemColors.Control
        Me.CheckLCNT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckLCNT.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckLCNT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckLCNT.Location = New System.Drawing.Point(264, 368)
        Me.CheckLCNT.Name = "CheckLCNT"
        Me.CheckLCNT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckLCNT.Size = New System.Drawing.Size(226, 15)
        Me.CheckLCNT.TabIndex = 108
        Me.CheckLCNT.Text = "カウントしない科目を先生の合計に含めない"
        Me.ToolTip1.SetToolTip(Me.CheckLCNT, "合計時間の表示・印刷に、科目の詳細設定で授業としてカウントしない指定の科目の時間数を含め" &
        "ません")
        Me.CheckLCNT.UseVisualStyleBackColor = False
        '
        '_OptionKei_0
        '
        Me._OptionKei_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptionKei_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionKei_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptionKei_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionKei_0.Location = New System.Drawing.Point(8, 16)
        Me._OptionKei_0.Name = "_OptionKei_0"
        Me._OptionKei_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionKei_0.Size = New System.Drawing.Size(80, 17)
        Me._OptionKei_0.TabIndex = 74
        Me._OptionKei_0.TabStop = True
        Me._OptionKei_0.Tag = 0
        Me._OptionKei_0.Text = "通常の太さ"
        Me.ToolTip1.SetToolTip(Me._OptionKei_0, "罫線の太さを通常に指定します")
        Me._OptionKei_0.UseVisualStyleBackColor = False
        '
        '_OptionKei_1
        '
        Me._OptionKei_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptionKei_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionKei_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptionKei_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionKei_1.Location = New System.Drawing.Point(8, 32)
        Me._OptionKei_1.Name = "_OptionKei_1"
        Me._OptionKei_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionKei_1.Size = New System.Drawing.Size(80, 17)
        Me._OptionKei_1.TabIndex = 73
        Me._OptionKei_1.TabStop = True
        Me._OptionKei_1.Tag = 1
        Me._OptionKei_1.Text = "やや太く"
        Me.ToolTip1.SetToolTip(Me._OptionKei_1, "罫線の太さをやや太くに指定します")
        Me._OptionKei_1.UseVisualStyleBackColor = False
        '
        '_OptionKei_2
        '
        Me._OptionKei_2.BackColor = System.Drawing.SystemColors.Control
        Me._OptionKei_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionKei_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptionKei_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionKei_2.Location = New System.Drawing.Point(8, 48)
        Me._OptionKei_2.Name = "_OptionKei_2"
        Me._OptionKei_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionKei_2.Size = New System.Drawing.Size(80, 17)
        Me._OptionKei_2.TabIndex = 72
        Me._OptionKei_2.TabStop = True
        Me._OptionKei_2.Tag = 2
        Me._OptionKei_2.Text = "太く"
        Me.ToolTip1.SetToolTip(Me._OptionKei_2, "罫線の太さを太く指定します")
        Me._OptionKei_2.UseVisualStyleBackColor = False
        '
        'TextKeiMulti
        '
        Me.TextKeiMulti.AcceptsReturn = True
        Me.TextKeiMulti.BackColor = System.Drawing.SystemColors.Window
        Me.TextKeiMulti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextKeiMulti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextKeiMulti.Location = New System.Drawing.Point(156, 56)
        Me.TextKeiMulti.MaxLength = 0
        Me.TextKeiMulti.Name = "TextKeiMulti"
        Me.TextKeiMulti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextKeiMulti.Size = New System.Drawing.Size(20, 19)
        Me.TextKeiMulti.TabIndex = 71
        Me.TextKeiMulti.Text = "1"
        Me.TextKeiMulti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TextKeiMulti, "罫線の太さの倍率を１～９９で指定します")
        '
        'setti
        '
        Me.setti.BackColor = System.Drawing.Color.Transparent
        Me.setti.Controls.Add(Me._Option2_5)
        Me.setti.Controls.Add(Me._Option2_4)
        Me.setti.Controls.Add(Me._Option2_2)
        Me.setti.Controls.Add(Me._Option2_1)
        Me.setti.Controls.Add(Me._Option2_0)
        Me.setti.Controls.Add(Me._Option2_3)
        Me.setti.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.setti.ForeColor = System.Drawing.Color.Blue
        Me.setti.Location = New System.Drawing.Point(8, 4)
        Me.setti.Name = "setti"
        Me.setti.Padding = New System.Windows.Forms.Padding(0)
        Me.setti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.setti.Size = New System.Drawing.Size(108, 137)
        Me.setti.TabIndex = 24
        Me.setti.TabStop = False
        Me.setti.Text = "印刷設定の切替"
        Me.ToolTip1.SetToolTip(Me.setti, "印刷設定を６種類まで名前を付けて記憶できます。オプションボタンをクリックして切り替え" &
        "ます")
        '
        '_Option2_5
        '
        Me._Option2_5.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_5.ForeColor = System.Drawing.Color.Blue
        Me._Option2_5.Location = New System.Drawing.Point(8, 116)
        Me._Option2_5.Name = "_Option2_5"
        Me._Option2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_5.Size = New System.Drawing.Size(96, 17)
        Me._Option2_5.TabIndex = 30
        Me._Option2_5.Tag = 5
        Me._Option2_5.Text = "印刷設定6"
        Me.ToolTip1.SetToolTip(Me._Option2_5, "ダブルクリックで名称を設定できます")
        Me._Option2_5.UseVisualStyleBackColor = False
        '
        '_Option2_4
        '
        Me._Option2_4.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_4.ForeColor = System.Drawing.Color.Blue
        Me._Option2_4.Location = New System.Drawing.Point(8, 96)
        Me._Option2_4.Name = "_Option2_4"
        Me._Option2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_4.Size = New System.Drawing.Size(96, 17)
        Me._Option2_4.TabIndex = 29
        Me._Option2_4.Tag = 4
        Me._Option2_4.Text = "印刷設定5"
        Me.ToolTip1.SetToolTip(Me._Option2_4, "ダブルクリックで名称を設定できます")
        Me._Option2_4.UseVisualStyleBackColor = False
        '
        '_Option2_2
        '
        Me._Option2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_2.ForeColor = System.Drawing.Color.Blue
        Me._Option2_2.Location = New System.Drawing.Point(8, 56)
        Me._Option2_2.Name = "_Option2_2"
        Me._Option2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_2.Size = New System.Drawing.Size(96, 17)
        Me._Option2_2.TabIndex = 27
        Me._Option2_2.Tag = 2
        Me._Option2_2.Text = "印刷設定3"
        Me.ToolTip1.SetToolTip(Me._Option2_2, "ダブルクリックで名称を設定できます")
        Me._Option2_2.UseVisualStyleBackColor = False
        '
        '_Option2_1
        '
        Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_1.ForeColor = System.Drawing.Color.Blue
        Me._Option2_1.Location = New System.Drawing.Point(8, 36)
        Me._Option2_1.Name = "_Option2_1"
        Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_1.Size = New System.Drawing.Size(96, 17)
        Me._Option2_1.TabIndex = 26
        Me._Option2_1.Tag = 1
        Me._Option2_1.Text = "印刷設定2"
        Me.ToolTip1.SetToolTip(Me._Option2_1, "ダブルクリックで名称を設定できます")
        Me._Option2_1.UseVisualStyleBackColor = False
        '
        '_Option2_0
        '
        Me._Option2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_0.ForeColor = System.Drawing.Color.Blue
        Me._Option2_0.Location = New System.Drawing.Point(8, 16)
        Me._Option2_0.Name = "_Option2_0"
        Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_0.Size = New System.Drawing.Size(96, 17)
        Me._Option2_0.TabIndex = 25
        Me._Option2_0.Tag = 0
        Me._Option2_0.Text = "印刷設定1"
        Me.ToolTip1.SetToolTip(Me._Option2_0, "ダブルクリックで名称を設定できます")
        Me._Option2_0.UseVisualStyleBackColor = False
        '
        '_Option2_3
        '
        Me._Option2_3.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_3.ForeColor = System.Drawing.Color.Blue
        Me._Option2_3.Location = New System.Drawing.Point(8, 76)
        Me._Option2_3.Name = "_Option2_3"
        Me._Option2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_3.Size = New System.Drawing.Size(96, 17)
        Me._Option2_3.TabIndex = 28
        Me._Option2_3.Tag = 3
        Me._Option2_3.Text = "印刷設定4"
        Me.ToolTip1.SetToolTip(Me._Option2_3, "ダブルクリックで名称を設定できます")
        Me._Option2_3.UseVisualStyleBackColor = False
        '
        'CheckKaku
        '
        Me.CheckKaku.BackColor = System.Drawing.SystemColors.Control
        Me.CheckKaku.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckKaku.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckKaku.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckKaku.Location = New System.Drawing.Point(264, 336)
        Me.CheckKaku.Name = "CheckKaku"
        Me.CheckKaku.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckKaku.Size = New System.Drawing.Size(206, 13)
        Me.CheckKaku.TabIndex = 23
        Me.CheckKaku.Text = "確定授業には、先頭に☆をつけて印字"
        Me.ToolTip1.SetToolTip(Me.CheckKaku, "チェックすると確定授業の先頭に☆印を印字します")
        Me.CheckKaku.UseVisualStyleBackColor = False
        '
        'CheckPrnALL
        '
        Me.CheckPrnALL.BackColor = System.Drawing.SystemColors.Control
        Me.CheckPrnALL.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckPrnALL.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckPrnALL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckPrnALL.Location = New System.Drawing.Point(3, 352)
        Me.CheckPrnALL.Name = "CheckPrnALL"
        Me.CheckPrnALL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckPrnALL.Size = New System.Drawing.Size(240, 13)
        Me.CheckPrnALL.TabIndex = 22
        Me.CheckPrnALL.Text = "一覧印刷(時限横軸)で全内訳を複数行で印刷"
        Me.ToolTip1.SetToolTip(Me.CheckPrnALL, "チェックすると選択授業の内訳をかく明細が一行となるように行数を増やして全明細印刷します")
        Me.CheckPrnALL.UseVisualStyleBackColor = False
        '
        'CheckItte
        '
        Me.CheckItte.BackColor = System.Drawing.SystemColors.Control
        Me.CheckItte.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckItte.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckItte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckItte.Location = New System.Drawing.Point(3, 368)
        Me.CheckItte.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckItte.Name = "CheckItte"
        Me.CheckItte.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckItte.Size = New System.Drawing.Size(261, 13)
        Me.CheckItte.TabIndex = 21
        Me.CheckItte.Text = "一手戻しで記憶してる変更した授業を太斜字で印字"
        Me.ToolTip1.SetToolTip(Me.CheckItte, "チェックすると、振替提案などで変更した内容のうち一手戻しに記憶している変更された授業" &
        "を太斜字で印字します")
        Me.CheckItte.UseVisualStyleBackColor = False
        '
        'ChkNaname
        '
        Me.ChkNaname.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNaname.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNaname.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkNaname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkNaname.Location = New System.Drawing.Point(264, 352)
        Me.ChkNaname.Name = "ChkNaname"
        Me.ChkNaname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNaname.Size = New System.Drawing.Size(185, 13)
        Me.ChkNaname.TabIndex = 20
        Me.ChkNaname.Text = "先生禁制などの斜線を印刷しない"
        Me.ToolTip1.SetToolTip(Me.ChkNaname, "チェックすると先生禁制の時間に斜線を印刷しません")
        Me.ChkNaname.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_1
        '
        Me._comPrnSetOK_1.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_1.Location = New System.Drawing.Point(272, 456)
        Me._comPrnSetOK_1.Name = "_comPrnSetOK_1"
        Me._comPrnSetOK_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_1.Size = New System.Drawing.Size(194, 32)
        Me._comPrnSetOK_1.TabIndex = 19
        Me._comPrnSetOK_1.Tag = 1
        Me._comPrnSetOK_1.Text = "対象の選択とプレビュー＆印刷"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_1, "印刷対象を指定してから印刷プレビューのウインドウを開きます")
        Me._comPrnSetOK_1.UseVisualStyleBackColor = False
        '
        'TextLetter
        '
        Me.TextLetter.AcceptsReturn = True
        Me.TextLetter.BackColor = System.Drawing.SystemColors.Window
        Me.TextLetter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextLetter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextLetter.Location = New System.Drawing.Point(32, 56)
        Me.TextLetter.MaxLength = 0
        Me.TextLetter.Name = "TextLetter"
        Me.TextLetter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextLetter.Size = New System.Drawing.Size(23, 19)
        Me.TextLetter.TabIndex = 79
        Me.TextLetter.Text = "3"
        Me.TextLetter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TextLetter, "１～９の半角文字で文字数を指定します")
        '
        '_Option1_2
        '
        Me._Option1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_2.Location = New System.Drawing.Point(8, 43)
        Me._Option1_2.Name = "_Option1_2"
        Me._Option1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_2.Size = New System.Drawing.Size(87, 17)
        Me._Option1_2.TabIndex = 18
        Me._Option1_2.TabStop = True
        Me._Option1_2.Tag = 2
        Me._Option1_2.Text = "略称２を使用"
        Me.ToolTip1.SetToolTip(Me._Option1_2, "一覧などの出力に略称２を使用します")
        Me._Option1_2.UseVisualStyleBackColor = False
        '
        '_Option1_1
        '
        Me._Option1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_1.Location = New System.Drawing.Point(8, 27)
        Me._Option1_1.Name = "_Option1_1"
        Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_1.Size = New System.Drawing.Size(87, 17)
        Me._Option1_1.TabIndex = 17
        Me._Option1_1.TabStop = True
        Me._Option1_1.Tag = 1
        Me._Option1_1.Text = "略称１を使用"
        Me.ToolTip1.SetToolTip(Me._Option1_1, "一覧などの出力に略称１を使用します")
        Me._Option1_1.UseVisualStyleBackColor = False
        '
        '_Option1_0
        '
        Me._Option1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_0.Location = New System.Drawing.Point(8, 12)
        Me._Option1_0.Name = "_Option1_0"
        Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_0.Size = New System.Drawing.Size(86, 17)
        Me._Option1_0.TabIndex = 16
        Me._Option1_0.TabStop = True
        Me._Option1_0.Tag = 0
        Me._Option1_0.Text = "名称を使用"
        Me.ToolTip1.SetToolTip(Me._Option1_0, "一覧などの出力に名称を使用します")
        Me._Option1_0.UseVisualStyleBackColor = False
        '
        'ChkTate
        '
        Me.ChkTate.BackColor = System.Drawing.SystemColors.Control
        Me.ChkTate.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkTate.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkTate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ChkTate.Location = New System.Drawing.Point(3, 336)
        Me.ChkTate.Name = "ChkTate"
        Me.ChkTate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkTate.Size = New System.Drawing.Size(216, 13)
        Me.ChkTate.TabIndex = 14
        Me.ChkTate.Text = "一覧形式印刷で曜日と時限を縦軸にとる"
        Me.ToolTip1.SetToolTip(Me.ChkTate, "横軸と縦軸を入れ替えて、曜日と時限を縦軸にとります")
        Me.ChkTate.UseVisualStyleBackColor = False
        '
        'cmbPrnSet1
        '
        Me.cmbPrnSet1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPrnSet1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPrnSet1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrnSet1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPrnSet1.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30"})
        Me.cmbPrnSet1.Location = New System.Drawing.Point(47, 15)
        Me.cmbPrnSet1.Name = "cmbPrnSet1"
        Me.cmbPrnSet1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPrnSet1.Size = New System.Drawing.Size(51, 18)
        Me.cmbPrnSet1.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.cmbPrnSet1, "上余白（ミリ）")
        '
        'cmbPrnSet3
        '
        Me.cmbPrnSet3.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPrnSet3.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPrnSet3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrnSet3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPrnSet3.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30"})
        Me.cmbPrnSet3.Location = New System.Drawing.Point(47, 48)
        Me.cmbPrnSet3.Name = "cmbPrnSet3"
        Me.cmbPrnSet3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPrnSet3.Size = New System.Drawing.Size(51, 18)
        Me.cmbPrnSet3.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.cmbPrnSet3, "左余白（ミリ）")
        '
        'comPrnSetPrinter
        '
        Me.comPrnSetPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.comPrnSetPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.comPrnSetPrinter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comPrnSetPrinter.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.comPrnSetPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comPrnSetPrinter.Location = New System.Drawing.Point(8, 14)
        Me.comPrnSetPrinter.Name = "comPrnSetPrinter"
        Me.comPrnSetPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comPrnSetPrinter.Size = New System.Drawing.Size(44, 20)
        Me.comPrnSetPrinter.TabIndex = 6
        Me.comPrnSetPrinter.Text = "設定"
        Me.ToolTip1.SetToolTip(Me.comPrnSetPrinter, "プリンタの設定ウインドウを開きます")
        Me.comPrnSetPrinter.UseVisualStyleBackColor = False
        '
        '_lblFontSET_2
        '
        Me._lblFontSET_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._lblFontSET_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFontSET_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblFontSET_2.Location = New System.Drawing.Point(56, 14)
        Me._lblFontSET_2.Name = "_lblFontSET_2"
        Me._lblFontSET_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFontSET_2.Size = New System.Drawing.Size(119, 27)
        Me._lblFontSET_2.TabIndex = 8
        Me._lblFontSET_2.Tag = 2
        Me._lblFontSET_2.Text = "ユーザー定期のサイズ"
        Me._lblFontSET_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblFontSET_2, "用紙サイズ")
        '
        '_lblFontSET_1
        '
        Me._lblFontSET_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._lblFontSET_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFontSET_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblFontSET_1.Location = New System.Drawing.Point(178, 14)
        Me._lblFontSET_1.Name = "_lblFontSET_1"
        Me._lblFontSET_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFontSET_1.Size = New System.Drawing.Size(176, 27)
        Me._lblFontSET_1.TabIndex = 7
        Me._lblFontSET_1.Tag = 1
        Me._lblFontSET_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblFontSET_1, "プリンタ名")
        '
        '_Option3_8
        '
        Me._Option3_8.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Option3_8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option3_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_8.Location = New System.Drawing.Point(287, 51)
        Me._Option3_8.Name = "_Option3_8"
        Me._Option3_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_8.Size = New System.Drawing.Size(63, 12)
        Me._Option3_8.TabIndex = 114
        Me._Option3_8.TabStop = True
        Me._Option3_8.Tag = 8
        Me._Option3_8.Text = "８/ページ"
        Me.ToolTip1.SetToolTip(Me._Option3_8, "時間割形式の時間割を1ページに８つになるようにサイズを調整します")
        Me._Option3_8.UseVisualStyleBackColor = False
        '
        '_Option3_6
        '
        Me._Option3_6.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Option3_6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option3_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_6.Location = New System.Drawing.Point(214, 51)
        Me._Option3_6.Name = "_Option3_6"
        Me._Option3_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_6.Size = New System.Drawing.Size(63, 12)
        Me._Option3_6.TabIndex = 91
        Me._Option3_6.TabStop = True
        Me._Option3_6.Tag = 6
        Me._Option3_6.Text = "６/ページ"
        Me.ToolTip1.SetToolTip(Me._Option3_6, "時間割形式の時間割を1ページに６つになるようにサイズを調整します")
        Me._Option3_6.UseVisualStyleBackColor = False
        '
        '_Option3_4
        '
        Me._Option3_4.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Option3_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option3_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_4.Location = New System.Drawing.Point(140, 51)
        Me._Option3_4.Name = "_Option3_4"
        Me._Option3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_4.Size = New System.Drawing.Size(63, 12)
        Me._Option3_4.TabIndex = 90
        Me._Option3_4.TabStop = True
        Me._Option3_4.Tag = 4
        Me._Option3_4.Text = "４/ページ"
        Me.ToolTip1.SetToolTip(Me._Option3_4, "時間割形式の時間割を1ページに４つになるようにサイズを調整します")
        Me._Option3_4.UseVisualStyleBackColor = False
        '
        '_Option3_1
        '
        Me._Option3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Option3_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_1.Location = New System.Drawing.Point(68, 51)
        Me._Option3_1.Name = "_Option3_1"
        Me._Option3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_1.Size = New System.Drawing.Size(63, 12)
        Me._Option3_1.TabIndex = 89
        Me._Option3_1.TabStop = True
        Me._Option3_1.Tag = 1
        Me._Option3_1.Text = "１/ページ"
        Me.ToolTip1.SetToolTip(Me._Option3_1, "時間割形式の時間割を1ページにひとつになるようにサイズを調整します")
        Me._Option3_1.UseVisualStyleBackColor = False
        '
        'chkHaBaSize
        '
        Me.chkHaBaSize.BackColor = System.Drawing.SystemColors.Control
        Me.chkHaBaSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHaBaSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHaBaSize.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkHaBaSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHaBaSize.Location = New System.Drawing.Point(64, 63)
        Me.chkHaBaSize.Name = "chkHaBaSize"
        Me.chkHaBaSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHaBaSize.Size = New System.Drawing.Size(241, 16)
        Me.chkHaBaSize.TabIndex = 83
        Me.chkHaBaSize.Text = "一覧形式の印刷を用紙幅だけに合わせる"
        Me.ToolTip1.SetToolTip(Me.chkHaBaSize, "フォントサイズを自動計算して一覧の横幅だけを用紙サイズに合わせます")
        Me.chkHaBaSize.UseVisualStyleBackColor = False
        '
        'CheckSIZE
        '
        Me.CheckSIZE.BackColor = System.Drawing.SystemColors.Control
        Me.CheckSIZE.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckSIZE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckSIZE.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckSIZE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckSIZE.Location = New System.Drawing.Point(64, 32)
        Me.CheckSIZE.Name = "CheckSIZE"
        Me.CheckSIZE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckSIZE.Size = New System.Drawing.Size(286, 17)
        Me.CheckSIZE.TabIndex = 82
        Me.CheckSIZE.Text = "フォントサイズを自動調整して印刷を用紙サイズに合わせる"
        Me.ToolTip1.SetToolTip(Me.CheckSIZE, "フォントサイズを自動計算して一覧を一枚に納めます")
        Me.CheckSIZE.UseVisualStyleBackColor = False
        '
        'comPrnSetFont
        '
        Me.comPrnSetFont.BackColor = System.Drawing.SystemColors.Control
        Me.comPrnSetFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.comPrnSetFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comPrnSetFont.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.comPrnSetFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comPrnSetFont.Location = New System.Drawing.Point(8, 14)
        Me.comPrnSetFont.Name = "comPrnSetFont"
        Me.comPrnSetFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comPrnSetFont.Size = New System.Drawing.Size(52, 18)
        Me.comPrnSetFont.TabIndex = 2
        Me.comPrnSetFont.Text = "手動設定"
        Me.ToolTip1.SetToolTip(Me.comPrnSetFont, "フォント設定ウインドウを開きます")
        Me.comPrnSetFont.UseVisualStyleBackColor = False
        '
        '_lblFontSET_0
        '
        Me._lblFontSET_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._lblFontSET_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFontSET_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblFontSET_0.Location = New System.Drawing.Point(150, 14)
        Me._lblFontSET_0.Name = "_lblFontSET_0"
        Me._lblFontSET_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFontSET_0.Size = New System.Drawing.Size(199, 16)
        Me._lblFontSET_0.TabIndex = 4
        Me._lblFontSET_0.Tag = 0
        Me._lblFontSET_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblFontSET_0, "フォント名")
        '
        '_lblFontSET_3
        '
        Me._lblFontSET_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._lblFontSET_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFontSET_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblFontSET_3.Location = New System.Drawing.Point(65, 13)
        Me._lblFontSET_3.Name = "_lblFontSET_3"
        Me._lblFontSET_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFontSET_3.Size = New System.Drawing.Size(79, 16)
        Me._lblFontSET_3.TabIndex = 3
        Me._lblFontSET_3.Tag = 3
        Me._lblFontSET_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblFontSET_3, "フォントサイズ（ポイント）")
        '
        '_comPrnSetOK_0
        '
        Me._comPrnSetOK_0.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_0.Location = New System.Drawing.Point(272, 496)
        Me._comPrnSetOK_0.Name = "_comPrnSetOK_0"
        Me._comPrnSetOK_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_0.Size = New System.Drawing.Size(194, 32)
        Me._comPrnSetOK_0.TabIndex = 0
        Me._comPrnSetOK_0.Tag = 0
        Me._comPrnSetOK_0.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_0, "印刷設定のウインドウを閉じます")
        Me._comPrnSetOK_0.UseVisualStyleBackColor = False
        '
        '_chkCls_2
        '
        Me._chkCls_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkCls_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkCls_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkCls_2.Location = New System.Drawing.Point(35, 64)
        Me._chkCls_2.Name = "_chkCls_2"
        Me._chkCls_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkCls_2.Size = New System.Drawing.Size(67, 15)
        Me._chkCls_2.TabIndex = 63
        Me._chkCls_2.Tag = 2
        Me._chkCls_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkCls_2, "チェックすると授業ＩＤを出力します")
        Me._chkCls_2.UseVisualStyleBackColor = False
        '
        '_chkCls_1
        '
        Me._chkCls_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkCls_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkCls_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkCls_1.Location = New System.Drawing.Point(35, 32)
        Me._chkCls_1.Name = "_chkCls_1"
        Me._chkCls_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkCls_1.Size = New System.Drawing.Size(65, 15)
        Me._chkCls_1.TabIndex = 62
        Me._chkCls_1.Tag = 1
        Me._chkCls_1.Text = "先生名"
        Me.ToolTip1.SetToolTip(Me._chkCls_1, "チェックすると先生名を出力します")
        Me._chkCls_1.UseVisualStyleBackColor = False
        '
        '_chkCls_0
        '
        Me._chkCls_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkCls_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkCls_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkCls_0.Location = New System.Drawing.Point(35, 16)
        Me._chkCls_0.Name = "_chkCls_0"
        Me._chkCls_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkCls_0.Size = New System.Drawing.Size(65, 15)
        Me._chkCls_0.TabIndex = 61
        Me._chkCls_0.Tag = 0
        Me._chkCls_0.Text = "科目名"
        Me.ToolTip1.SetToolTip(Me._chkCls_0, "チェックすると科目名を出力します")
        Me._chkCls_0.UseVisualStyleBackColor = False
        '
        '_chkCls_3
        '
        Me._chkCls_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkCls_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkCls_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkCls_3.Location = New System.Drawing.Point(35, 48)
        Me._chkCls_3.Name = "_chkCls_3"
        Me._chkCls_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkCls_3.Size = New System.Drawing.Size(67, 15)
        Me._chkCls_3.TabIndex = 60
        Me._chkCls_3.Tag = 3
        Me._chkCls_3.Text = "教室名"
        Me.ToolTip1.SetToolTip(Me._chkCls_3, "チェックすると教室名を出力します")
        Me._chkCls_3.UseVisualStyleBackColor = False
        '
        '_txtCls_0
        '
        Me._txtCls_0.BackColor = System.Drawing.Color.White
        Me._txtCls_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtCls_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtCls_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtCls_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtCls_0.Location = New System.Drawing.Point(8, 16)
        Me._txtCls_0.Name = "_txtCls_0"
        Me._txtCls_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCls_0.Size = New System.Drawing.Size(20, 14)
        Me._txtCls_0.TabIndex = 67
        Me._txtCls_0.Tag = 0
        Me._txtCls_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_0, "この順で印字されます")
        '
        '_txtCls_1
        '
        Me._txtCls_1.BackColor = System.Drawing.Color.White
        Me._txtCls_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtCls_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtCls_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtCls_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtCls_1.Location = New System.Drawing.Point(8, 32)
        Me._txtCls_1.Name = "_txtCls_1"
        Me._txtCls_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCls_1.Size = New System.Drawing.Size(20, 14)
        Me._txtCls_1.TabIndex = 66
        Me._txtCls_1.Tag = 1
        Me._txtCls_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_1, "この順で印字されます")
        '
        '_txtCls_2
        '
        Me._txtCls_2.BackColor = System.Drawing.Color.White
        Me._txtCls_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtCls_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtCls_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtCls_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtCls_2.Location = New System.Drawing.Point(8, 64)
        Me._txtCls_2.Name = "_txtCls_2"
        Me._txtCls_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCls_2.Size = New System.Drawing.Size(20, 14)
        Me._txtCls_2.TabIndex = 65
        Me._txtCls_2.Tag = 2
        Me._txtCls_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_2, "この順で印字されます")
        '
        '_txtCls_3
        '
        Me._txtCls_3.BackColor = System.Drawing.Color.White
        Me._txtCls_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtCls_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtCls_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtCls_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtCls_3.Location = New System.Drawing.Point(8, 48)
        Me._txtCls_3.Name = "_txtCls_3"
        Me._txtCls_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCls_3.Size = New System.Drawing.Size(20, 14)
        Me._txtCls_3.TabIndex = 64
        Me._txtCls_3.Tag = 3
        Me._txtCls_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_3, "この順で印字されます")
        '
        '_chkTea_2
        '
        Me._chkTea_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_2.Location = New System.Drawing.Point(35, 64)
        Me._chkTea_2.Name = "_chkTea_2"
        Me._chkTea_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_2.Size = New System.Drawing.Size(67, 15)
        Me._chkTea_2.TabIndex = 54
        Me._chkTea_2.Tag = 2
        Me._chkTea_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkTea_2, "チェックすると授業ＩＤを出力します")
        Me._chkTea_2.UseVisualStyleBackColor = False
        '
        '_chkTea_1
        '
        Me._chkTea_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_1.Location = New System.Drawing.Point(35, 32)
        Me._chkTea_1.Name = "_chkTea_1"
        Me._chkTea_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_1.Size = New System.Drawing.Size(67, 15)
        Me._chkTea_1.TabIndex = 53
        Me._chkTea_1.Tag = 1
        Me._chkTea_1.Text = "クラス名"
        Me.ToolTip1.SetToolTip(Me._chkTea_1, "チェックするとクラス名を出力します")
        Me._chkTea_1.UseVisualStyleBackColor = False
        '
        '_chkTea_0
        '
        Me._chkTea_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_0.Location = New System.Drawing.Point(35, 16)
        Me._chkTea_0.Name = "_chkTea_0"
        Me._chkTea_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_0.Size = New System.Drawing.Size(67, 15)
        Me._chkTea_0.TabIndex = 52
        Me._chkTea_0.Tag = 0
        Me._chkTea_0.Text = "科目名"
        Me.ToolTip1.SetToolTip(Me._chkTea_0, "チェックすると科目名を出力します")
        Me._chkTea_0.UseVisualStyleBackColor = False
        '
        '_chkTea_3
        '
        Me._chkTea_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_3.Location = New System.Drawing.Point(35, 48)
        Me._chkTea_3.Name = "_chkTea_3"
        Me._chkTea_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_3.Size = New System.Drawing.Size(67, 15)
        Me._chkTea_3.TabIndex = 51
        Me._chkTea_3.Tag = 3
        Me._chkTea_3.Text = "教室名"
        Me.ToolTip1.SetToolTip(Me._chkTea_3, "チェックすると教室名を出力します")
        Me._chkTea_3.UseVisualStyleBackColor = False
        '
        '_txtTea_0
        '
        Me._txtTea_0.BackColor = System.Drawing.Color.White
        Me._txtTea_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTea_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtTea_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtTea_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtTea_0.Location = New System.Drawing.Point(8, 16)
        Me._txtTea_0.Name = "_txtTea_0"
        Me._txtTea_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTea_0.Size = New System.Drawing.Size(20, 14)
        Me._txtTea_0.TabIndex = 58
        Me._txtTea_0.Tag = 0
        Me._txtTea_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_0, "この順で印字されます")
        '
        '_txtTea_1
        '
        Me._txtTea_1.BackColor = System.Drawing.Color.White
        Me._txtTea_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTea_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtTea_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtTea_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtTea_1.Location = New System.Drawing.Point(8, 32)
        Me._txtTea_1.Name = "_txtTea_1"
        Me._txtTea_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTea_1.Size = New System.Drawing.Size(20, 14)
        Me._txtTea_1.TabIndex = 57
        Me._txtTea_1.Tag = 1
        Me._txtTea_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_1, "この順で印字されます")
        '
        '_txtTea_2
        '
        Me._txtTea_2.BackColor = System.Drawing.Color.White
        Me._txtTea_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTea_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtTea_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtTea_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtTea_2.Location = New System.Drawing.Point(8, 64)
        Me._txtTea_2.Name = "_txtTea_2"
        Me._txtTea_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTea_2.Size = New System.Drawing.Size(20, 14)
        Me._txtTea_2.TabIndex = 56
        Me._txtTea_2.Tag = 2
        Me._txtTea_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_2, "この順で印字されます")
        '
        '_txtTea_3
        '
        Me._txtTea_3.BackColor = System.Drawing.Color.White
        Me._txtTea_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTea_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtTea_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtTea_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtTea_3.Location = New System.Drawing.Point(8, 48)
        Me._txtTea_3.Name = "_txtTea_3"
        Me._txtTea_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTea_3.Size = New System.Drawing.Size(20, 14)
        Me._txtTea_3.TabIndex = 55
        Me._txtTea_3.Tag = 3
        Me._txtTea_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_3, "この順で印字されます")
        '
        '_chkRom_0
        '
        Me._chkRom_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkRom_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkRom_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkRom_0.Location = New System.Drawing.Point(35, 16)
        Me._chkRom_0.Name = "_chkRom_0"
        Me._chkRom_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkRom_0.Size = New System.Drawing.Size(65, 15)
        Me._chkRom_0.TabIndex = 45
        Me._chkRom_0.Tag = 0
        Me._chkRom_0.Text = "科目名"
        Me.ToolTip1.SetToolTip(Me._chkRom_0, "チェックすると科目名を出力します")
        Me._chkRom_0.UseVisualStyleBackColor = False
        '
        '_chkRom_1
        '
        Me._chkRom_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkRom_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkRom_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkRom_1.Location = New System.Drawing.Point(35, 32)
        Me._chkRom_1.Name = "_chkRom_1"
        Me._chkRom_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkRom_1.Size = New System.Drawing.Size(65, 15)
        Me._chkRom_1.TabIndex = 44
        Me._chkRom_1.Tag = 1
        Me._chkRom_1.Text = "先生名"
        Me.ToolTip1.SetToolTip(Me._chkRom_1, "チェックすると先生名を出力します")
        Me._chkRom_1.UseVisualStyleBackColor = False
        '
        '_chkRom_2
        '
        Me._chkRom_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkRom_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkRom_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkRom_2.Location = New System.Drawing.Point(35, 64)
        Me._chkRom_2.Name = "_chkRom_2"
        Me._chkRom_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkRom_2.Size = New System.Drawing.Size(67, 15)
        Me._chkRom_2.TabIndex = 43
        Me._chkRom_2.Tag = 2
        Me._chkRom_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkRom_2, "チェックすると授業ＩＤを出力します")
        Me._chkRom_2.UseVisualStyleBackColor = False
        '
        '_chkRom_3
        '
        Me._chkRom_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkRom_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkRom_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkRom_3.Location = New System.Drawing.Point(35, 48)
        Me._chkRom_3.Name = "_chkRom_3"
        Me._chkRom_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkRom_3.Size = New System.Drawing.Size(67, 15)
        Me._chkRom_3.TabIndex = 42
        Me._chkRom_3.Tag = 3
        Me._chkRom_3.Text = "クラス名"
        Me.ToolTip1.SetToolTip(Me._chkRom_3, "チェックするとクラス名を出力します")
        Me._chkRom_3.UseVisualStyleBackColor = False
        '
        '_txtRom_0
        '
        Me._txtRom_0.BackColor = System.Drawing.Color.White
        Me._txtRom_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtRom_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtRom_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtRom_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtRom_0.Location = New System.Drawing.Point(8, 16)
        Me._txtRom_0.Name = "_txtRom_0"
        Me._txtRom_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtRom_0.Size = New System.Drawing.Size(20, 14)
        Me._txtRom_0.TabIndex = 49
        Me._txtRom_0.Tag = 0
        Me._txtRom_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_0, "この順で印字されます")
        '
        '_txtRom_1
        '
        Me._txtRom_1.BackColor = System.Drawing.Color.White
        Me._txtRom_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtRom_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtRom_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtRom_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtRom_1.Location = New System.Drawing.Point(8, 32)
        Me._txtRom_1.Name = "_txtRom_1"
        Me._txtRom_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtRom_1.Size = New System.Drawing.Size(20, 14)
        Me._txtRom_1.TabIndex = 48
        Me._txtRom_1.Tag = 1
        Me._txtRom_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_1, "この順で印字されます")
        '
        '_txtRom_2
        '
        Me._txtRom_2.BackColor = System.Drawing.Color.White
        Me._txtRom_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtRom_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtRom_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtRom_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtRom_2.Location = New System.Drawing.Point(8, 64)
        Me._txtRom_2.Name = "_txtRom_2"
        Me._txtRom_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtRom_2.Size = New System.Drawing.Size(20, 14)
        Me._txtRom_2.TabIndex = 47
        Me._txtRom_2.Tag = 2
        Me._txtRom_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_2, "この順で印字されます")
        '
        '_txtRom_3
        '
        Me._txtRom_3.BackColor = System.Drawing.Color.White
        Me._txtRom_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtRom_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtRom_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtRom_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtRom_3.Location = New System.Drawing.Point(8, 48)
        Me._txtRom_3.Name = "_txtRom_3"
        Me._txtRom_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtRom_3.Size = New System.Drawing.Size(20, 14)
        Me._txtRom_3.TabIndex = 46
        Me._txtRom_3.Tag = 3
        Me._txtRom_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_3, "この順で印字されます")
        '
        '_chkLsn_3
        '
        Me._chkLsn_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkLsn_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkLsn_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkLsn_3.Location = New System.Drawing.Point(35, 48)
        Me._chkLsn_3.Name = "_chkLsn_3"
        Me._chkLsn_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkLsn_3.Size = New System.Drawing.Size(67, 15)
        Me._chkLsn_3.TabIndex = 36
        Me._chkLsn_3.Tag = 3
        Me._chkLsn_3.Text = "教室名"
        Me.ToolTip1.SetToolTip(Me._chkLsn_3, "チェックすると教室名を出力します")
        Me._chkLsn_3.UseVisualStyleBackColor = False
        '
        '_chkLsn_2
        '
        Me._chkLsn_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkLsn_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkLsn_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkLsn_2.Location = New System.Drawing.Point(35, 64)
        Me._chkLsn_2.Name = "_chkLsn_2"
        Me._chkLsn_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkLsn_2.Size = New System.Drawing.Size(67, 15)
        Me._chkLsn_2.TabIndex = 35
        Me._chkLsn_2.Tag = 2
        Me._chkLsn_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkLsn_2, "チェックすると授業ＩＤを出力します")
        Me._chkLsn_2.UseVisualStyleBackColor = False
        '
        '_chkLsn_1
        '
        Me._chkLsn_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkLsn_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkLsn_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkLsn_1.Location = New System.Drawing.Point(35, 32)
        Me._chkLsn_1.Name = "_chkLsn_1"
        Me._chkLsn_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkLsn_1.Size = New System.Drawing.Size(65, 15)
        Me._chkLsn_1.TabIndex = 34
        Me._chkLsn_1.Tag = 1
        Me._chkLsn_1.Text = "クラス名"
        Me.ToolTip1.SetToolTip(Me._chkLsn_1, "チェックするとｸﾗｽ名を出力します")
        Me._chkLsn_1.UseVisualStyleBackColor = False
        '
        '_chkLsn_0
        '
        Me._chkLsn_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkLsn_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkLsn_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._chkLsn_0.Location = New System.Drawing.Point(35, 16)
        Me._chkLsn_0.Name = "_chkLsn_0"
        Me._chkLsn_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkLsn_0.Size = New System.Drawing.Size(65, 15)
        Me._chkLsn_0.TabIndex = 33
        Me._chkLsn_0.Tag = 0
        Me._chkLsn_0.Text = "先生名"
        Me.ToolTip1.SetToolTip(Me._chkLsn_0, "チェックすると先生名を出力します")
        Me._chkLsn_0.UseVisualStyleBackColor = False
        '
        '_txtLsn_0
        '
        Me._txtLsn_0.BackColor = System.Drawing.Color.White
        Me._txtLsn_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtLsn_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtLsn_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtLsn_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtLsn_0.Location = New System.Drawing.Point(8, 16)
        Me._txtLsn_0.Name = "_txtLsn_0"
        Me._txtLsn_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtLsn_0.Size = New System.Drawing.Size(20, 14)
        Me._txtLsn_0.TabIndex = 40
        Me._txtLsn_0.Tag = 0
        Me._txtLsn_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_0, "この順で印字されます")
        '
        '_txtLsn_1
        '
        Me._txtLsn_1.BackColor = System.Drawing.Color.White
        Me._txtLsn_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtLsn_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtLsn_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtLsn_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtLsn_1.Location = New System.Drawing.Point(8, 32)
        Me._txtLsn_1.Name = "_txtLsn_1"
        Me._txtLsn_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtLsn_1.Size = New System.Drawing.Size(20, 14)
        Me._txtLsn_1.TabIndex = 39
        Me._txtLsn_1.Tag = 1
        Me._txtLsn_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_1, "この順で印字されます")
        '
        '_txtLsn_2
        '
        Me._txtLsn_2.BackColor = System.Drawing.Color.White
        Me._txtLsn_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtLsn_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtLsn_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtLsn_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtLsn_2.Location = New System.Drawing.Point(8, 64)
        Me._txtLsn_2.Name = "_txtLsn_2"
        Me._txtLsn_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtLsn_2.Size = New System.Drawing.Size(20, 14)
        Me._txtLsn_2.TabIndex = 38
        Me._txtLsn_2.Tag = 2
        Me._txtLsn_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_2, "この順で印字されます")
        '
        '_txtLsn_3
        '
        Me._txtLsn_3.BackColor = System.Drawing.Color.White
        Me._txtLsn_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtLsn_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._txtLsn_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtLsn_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._txtLsn_3.Location = New System.Drawing.Point(8, 48)
        Me._txtLsn_3.Name = "_txtLsn_3"
        Me._txtLsn_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtLsn_3.Size = New System.Drawing.Size(20, 14)
        Me._txtLsn_3.TabIndex = 37
        Me._txtLsn_3.Tag = 3
        Me._txtLsn_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_3, "この順で印字されます")
        '
        'Frame12
        '
        Me.Frame12.BackColor = System.Drawing.Color.Transparent
        Me.Frame12.Controls.Add(Me.PicPreview)
        Me.Frame12.Controls.Add(Me._Command1_6)
        Me.Frame12.Controls.Add(Me._Command2_1)
        Me.Frame12.Controls.Add(Me._Command2_2)
        Me.Frame12.Controls.Add(Me._Command1_5)
        Me.Frame12.Controls.Add(Me._Command1_4)
        Me.Frame12.Controls.Add(Me.CheckZoom)
        Me.Frame12.Controls.Add(Me.Label9)
        Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame12.Location = New System.Drawing.Point(492, 156)
        Me.Frame12.Margin = New System.Windows.Forms.Padding(0)
        Me.Frame12.Name = "Frame12"
        Me.Frame12.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame12.Size = New System.Drawing.Size(347, 392)
        Me.Frame12.TabIndex = 68
        Me.Frame12.TabStop = False
        Me.Frame12.Text = "リアルタイムビュー"
        Me.ToolTip1.SetToolTip(Me.Frame12, "現在の指定された設定に従って印刷イメージを表示します")
        '
        'PicPreview
        '
        Me.PicPreview.AutoZoom = False
        Me.PicPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PicPreview.Location = New System.Drawing.Point(3, 41)
        Me.PicPreview.Margin = New System.Windows.Forms.Padding(0)
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicPreview.Size = New System.Drawing.Size(341, 348)
        Me.PicPreview.TabIndex = 118
        Me.PicPreview.UseAntiAlias = True
        Me.PicPreview.Zoom = 1.0R
        '
        '_Command1_6
        '
        Me._Command1_6.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_6.Enabled = False
        Me._Command1_6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_6.Location = New System.Drawing.Point(296, 19)
        Me._Command1_6.Name = "_Command1_6"
        Me._Command1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_6.Size = New System.Drawing.Size(43, 19)
        Me._Command1_6.TabIndex = 126
        Me._Command1_6.Tag = 6
        Me._Command1_6.Text = "頁TOP"
        Me.ToolTip1.SetToolTip(Me._Command1_6, "リアルタイムビューの表示を１頁戻します")
        Me._Command1_6.UseVisualStyleBackColor = False
        '
        '_Command2_1
        '
        Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_1.Location = New System.Drawing.Point(208, 19)
        Me._Command2_1.Name = "_Command2_1"
        Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_1.Size = New System.Drawing.Size(39, 19)
        Me._Command2_1.TabIndex = 110
        Me._Command2_1.Tag = 1
        Me._Command2_1.Text = "次頁"
        Me.ToolTip1.SetToolTip(Me._Command2_1, "リアルタイムビューの表示を１頁進めます")
        Me._Command2_1.UseVisualStyleBackColor = False
        '
        '_Command2_2
        '
        Me._Command2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_2.Enabled = False
        Me._Command2_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_2.Location = New System.Drawing.Point(248, 19)
        Me._Command2_2.Name = "_Command2_2"
        Me._Command2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_2.Size = New System.Drawing.Size(39, 19)
        Me._Command2_2.TabIndex = 109
        Me._Command2_2.Tag = 2
        Me._Command2_2.Text = "前頁"
        Me.ToolTip1.SetToolTip(Me._Command2_2, "リアルタイムビューの表示を１頁戻します")
        Me._Command2_2.UseVisualStyleBackColor = False
        '
        '_Command1_5
        '
        Me._Command1_5.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_5.Location = New System.Drawing.Point(160, 19)
        Me._Command1_5.Name = "_Command1_5"
        Me._Command1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_5.Size = New System.Drawing.Size(39, 19)
        Me._Command1_5.TabIndex = 88
        Me._Command1_5.Tag = 5
        Me._Command1_5.Text = "縮小"
        Me.ToolTip1.SetToolTip(Me._Command1_5, "リアルタイムビューの表示を縮小します")
        Me._Command1_5.UseVisualStyleBackColor = False
        '
        '_Command1_4
        '
        Me._Command1_4.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_4.Location = New System.Drawing.Point(120, 19)
        Me._Command1_4.Name = "_Command1_4"
        Me._Command1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_4.Size = New System.Drawing.Size(39, 19)
        Me._Command1_4.TabIndex = 87
        Me._Command1_4.Tag = 4
        Me._Command1_4.Text = "拡大"
        Me.ToolTip1.SetToolTip(Me._Command1_4, "リアルタイムビューの表示を拡大します")
        Me._Command1_4.UseVisualStyleBackColor = False
        '
        'CheckZoom
        '
        Me.CheckZoom.BackColor = System.Drawing.SystemColors.Control
        Me.CheckZoom.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckZoom.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckZoom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckZoom.Location = New System.Drawing.Point(8, 21)
        Me.CheckZoom.Name = "CheckZoom"
        Me.CheckZoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckZoom.Size = New System.Drawing.Size(106, 14)
        Me.CheckZoom.TabIndex = 69
        Me.CheckZoom.Text = "一部を拡大表示"
        Me.ToolTip1.SetToolTip(Me.CheckZoom, "チェックを付けるとリアルたくぃむビューの一部を拡大表示します")
        Me.CheckZoom.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Location = New System.Drawing.Point(288, 2)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(35, 12)
        Me.Label9.TabIndex = 128
        Me.Label9.Text = "　1 頁"
        Me.Label9.UseMnemonic = False
        '
        'Frame16
        '
        Me.Frame16.BackColor = System.Drawing.Color.Transparent
        Me.Frame16.Controls.Add(Me._comPrnSetOK_4)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_56)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_11)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_10)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_6)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_3)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_2)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_1)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_12)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_13)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_54)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_7)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_4)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_55)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_8)
        Me.Frame16.Controls.Add(Me._optSenakuPrn1_5)
        Me.Frame16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame16.Location = New System.Drawing.Point(493, 3)
        Me.Frame16.Margin = New System.Windows.Forms.Padding(0)
        Me.Frame16.Name = "Frame16"
        Me.Frame16.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame16.Size = New System.Drawing.Size(347, 150)
        Me.Frame16.TabIndex = 92
        Me.Frame16.TabStop = False
        Me.Frame16.Text = "帳票の選択"
        '
        'Frame15
        '
        Me.Frame15.BackColor = System.Drawing.SystemColors.Control
        Me.Frame15.Controls.Add(Me.Frame10)
        Me.Frame15.Controls.Add(Me._OptSen_1)
        Me.Frame15.Controls.Add(Me._OptSen_0)
        Me.Frame15.Controls.Add(Me.ChkScls)
        Me.Frame15.Controls.Add(Me._Label8_0)
        Me.Frame15.Controls.Add(Me._Label8_1)
        Me.Frame15.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame15.Location = New System.Drawing.Point(5, 393)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame15.Size = New System.Drawing.Size(249, 132)
        Me.Frame15.TabIndex = 111
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "選択授業の印字内容"
        '
        'Frame10
        '
        Me.Frame10.BackColor = System.Drawing.SystemColors.Control
        Me.Frame10.Controls.Add(Me._OptsenM_1)
        Me.Frame10.Controls.Add(Me._OptsenM_0)
        Me.Frame10.Controls.Add(Me._Label8_2)
        Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame10.Location = New System.Drawing.Point(2, 80)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame10.Size = New System.Drawing.Size(244, 49)
        Me.Frame10.TabIndex = 122
        Me.Frame10.TabStop = False
        '
        '_Label8_2
        '
        Me._Label8_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label8_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Label8_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label8_2.Location = New System.Drawing.Point(8, 0)
        Me._Label8_2.Name = "_Label8_2"
        Me._Label8_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_2.Size = New System.Drawing.Size(101, 13)
        Me._Label8_2.TabIndex = 125
        Me._Label8_2.Tag = 2
        Me._Label8_2.Text = "内訳の印字方式"
        '
        '_Label8_0
        '
        Me._Label8_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label8_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Label8_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label8_0.Location = New System.Drawing.Point(8, 16)
        Me._Label8_0.Name = "_Label8_0"
        Me._Label8_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_0.Size = New System.Drawing.Size(65, 13)
        Me._Label8_0.TabIndex = 118
        Me._Label8_0.Tag = 0
        Me._Label8_0.Text = "科目名"
        '
        '_Label8_1
        '
        Me._Label8_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label8_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Label8_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label8_1.Location = New System.Drawing.Point(8, 48)
        Me._Label8_1.Name = "_Label8_1"
        Me._Label8_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_1.Size = New System.Drawing.Size(129, 13)
        Me._Label8_1.TabIndex = 119
        Me._Label8_1.Tag = 1
        Me._Label8_1.Text = "クラス名・教室名"
        '
        'Frame13
        '
        Me.Frame13.BackColor = System.Drawing.Color.Transparent
        Me.Frame13.Controls.Add(Me.CheckKeiN)
        Me.Frame13.Controls.Add(Me.CheckKeiL)
        Me.Frame13.Controls.Add(Me._OptionKei_0)
        Me.Frame13.Controls.Add(Me._OptionKei_1)
        Me.Frame13.Controls.Add(Me._OptionKei_2)
        Me.Frame13.Controls.Add(Me.TextKeiMulti)
        Me.Frame13.Controls.Add(Me.Label2)
        Me.Frame13.Controls.Add(Me.Label3)
        Me.Frame13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame13.Location = New System.Drawing.Point(8, 144)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame13.Size = New System.Drawing.Size(235, 80)
        Me.Frame13.TabIndex = 70
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "罫線と境界の指定"
        '
        'CheckKeiN
        '
        Me.CheckKeiN.BackColor = System.Drawing.SystemColors.Control
        Me.CheckKeiN.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckKeiN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckKeiN.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckKeiN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckKeiN.Location = New System.Drawing.Point(106, 11)
        Me.CheckKeiN.Name = "CheckKeiN"
        Me.CheckKeiN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckKeiN.Size = New System.Drawing.Size(120, 17)
        Me.CheckKeiN.TabIndex = 78
        Me.CheckKeiN.Text = "一覧表の学年境を太く"
        Me.CheckKeiN.UseVisualStyleBackColor = False
        '
        'CheckKeiL
        '
        Me.CheckKeiL.BackColor = System.Drawing.SystemColors.Control
        Me.CheckKeiL.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckKeiL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckKeiL.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckKeiL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckKeiL.Location = New System.Drawing.Point(106, 28)
        Me.CheckKeiL.Name = "CheckKeiL"
        Me.CheckKeiL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckKeiL.Size = New System.Drawing.Size(120, 17)
        Me.CheckKeiL.TabIndex = 77
        Me.CheckKeiL.Text = "一覧表の教科境を太く"
        Me.CheckKeiL.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(144, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(17, 17)
        Me.Label2.TabIndex = 76
        Me.Label2.Text = "×"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(180, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(46, 17)
        Me.Label3.TabIndex = 75
        Me.Label3.Text = "倍の太さ"
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.TextLetter)
        Me.Frame7.Controls.Add(Me._Option1_2)
        Me.Frame7.Controls.Add(Me._Option1_1)
        Me.Frame7.Controls.Add(Me._Option1_0)
        Me.Frame7.Controls.Add(Me.Label5)
        Me.Frame7.Controls.Add(Me.Label4)
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(248, 144)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame7.Size = New System.Drawing.Size(120, 80)
        Me.Frame7.TabIndex = 15
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "印字名称の設定"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(60, 61)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(57, 14)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "文字まで"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "最長"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.cmbPrnSet1)
        Me.Frame3.Controls.Add(Me.cmbPrnSet3)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(374, 144)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(106, 80)
        Me.Frame3.TabIndex = 9
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "余白の設定"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(8, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(38, 11)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "上余白"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(7, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(38, 11)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "左余白"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.comPrnSetPrinter)
        Me.Frame2.Controls.Add(Me._lblFontSET_2)
        Me.Frame2.Controls.Add(Me._lblFontSET_1)
        Me.Frame2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(120, 93)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(359, 48)
        Me.Frame2.TabIndex = 5
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "プリンタの設定"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me._Option3_8)
        Me.Frame1.Controls.Add(Me._Option3_6)
        Me.Frame1.Controls.Add(Me._Option3_4)
        Me.Frame1.Controls.Add(Me._Option3_1)
        Me.Frame1.Controls.Add(Me.chkHaBaSize)
        Me.Frame1.Controls.Add(Me.CheckSIZE)
        Me.Frame1.Controls.Add(Me.comPrnSetFont)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me._lblFontSET_0)
        Me.Frame1.Controls.Add(Me._lblFontSET_3)
        Me.Frame1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(120, 4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(359, 85)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "フォントの設定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 11)
        Me.Label1.TabIndex = 84
        Me.Label1.Text = "自動調整"
        '
        'Frame11
        '
        Me.Frame11.BackColor = System.Drawing.SystemColors.Control
        Me.Frame11.Controls.Add(Me.Frame5)
        Me.Frame11.Controls.Add(Me.Frame4)
        Me.Frame11.Controls.Add(Me.Frame8)
        Me.Frame11.Controls.Add(Me.Frame9)
        Me.Frame11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame11.Location = New System.Drawing.Point(8, 227)
        Me.Frame11.Name = "Frame11"
        Me.Frame11.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame11.Size = New System.Drawing.Size(470, 100)
        Me.Frame11.TabIndex = 31
        Me.Frame11.TabStop = False
        Me.Frame11.Text = "印字される項目と印字順"
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me._chkCls_2)
        Me.Frame5.Controls.Add(Me._chkCls_1)
        Me.Frame5.Controls.Add(Me._chkCls_0)
        Me.Frame5.Controls.Add(Me._chkCls_3)
        Me.Frame5.Controls.Add(Me._txtCls_0)
        Me.Frame5.Controls.Add(Me._txtCls_1)
        Me.Frame5.Controls.Add(Me._txtCls_2)
        Me.Frame5.Controls.Add(Me._txtCls_3)
        Me.Frame5.Enabled = False
        Me.Frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Frame5.Location = New System.Drawing.Point(8, 12)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(107, 82)
        Me.Frame5.TabIndex = 59
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "クラスの帳票"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me._chkTea_2)
        Me.Frame4.Controls.Add(Me._chkTea_1)
        Me.Frame4.Controls.Add(Me._chkTea_0)
        Me.Frame4.Controls.Add(Me._chkTea_3)
        Me.Frame4.Controls.Add(Me._txtTea_0)
        Me.Frame4.Controls.Add(Me._txtTea_1)
        Me.Frame4.Controls.Add(Me._txtTea_2)
        Me.Frame4.Controls.Add(Me._txtTea_3)
        Me.Frame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Frame4.Location = New System.Drawing.Point(124, 12)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(107, 82)
        Me.Frame4.TabIndex = 50
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "先生の帳票"
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me._chkRom_0)
        Me.Frame8.Controls.Add(Me._chkRom_1)
        Me.Frame8.Controls.Add(Me._chkRom_2)
        Me.Frame8.Controls.Add(Me._chkRom_3)
        Me.Frame8.Controls.Add(Me._txtRom_0)
        Me.Frame8.Controls.Add(Me._txtRom_1)
        Me.Frame8.Controls.Add(Me._txtRom_2)
        Me.Frame8.Controls.Add(Me._txtRom_3)
        Me.Frame8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Frame8.Location = New System.Drawing.Point(239, 12)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8.Size = New System.Drawing.Size(107, 82)
        Me.Frame8.TabIndex = 41
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "教室の帳票"
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me._chkLsn_3)
        Me.Frame9.Controls.Add(Me._chkLsn_2)
        Me.Frame9.Controls.Add(Me._chkLsn_1)
        Me.Frame9.Controls.Add(Me._chkLsn_0)
        Me.Frame9.Controls.Add(Me._txtLsn_0)
        Me.Frame9.Controls.Add(Me._txtLsn_1)
        Me.Frame9.Controls.Add(Me._txtLsn_2)
        Me.Frame9.Controls.Add(Me._txtLsn_3)
        Me.Frame9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Frame9.Location = New System.Drawing.Point(354, 12)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(107, 82)
        Me.Frame9.TabIndex = 32
        Me.Frame9.TabStop = False
        Me.Frame9.Text = "科目の帳票"
        '
        'LineScontrol3
        '
        Me.LineScontrol3.BackColor = System.Drawing.Color.Transparent
        Me.LineScontrol3.LineColor = System.Drawing.Color.Red
        Me.LineScontrol3.LineWidth = 2.0!
        Me.LineScontrol3.Location = New System.Drawing.Point(3, 1)
        Me.LineScontrol3.Margin = New System.Windows.Forms.Padding(0)
        Me.LineScontrol3.Name = "LineScontrol3"
        Me.LineScontrol3.Size = New System.Drawing.Size(116, 143)
        Me.LineScontrol3.TabIndex = 115
        Me.LineScontrol3.TabStop = False
        '
        'LineSControl2
        '
        Me.LineSControl2.BackColor = System.Drawing.Color.Transparent
        Me.LineSControl2.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LineSControl2.LineWidth = 2.0!
        Me.LineSControl2.Location = New System.Drawing.Point(490, 0)
        Me.LineSControl2.Margin = New System.Windows.Forms.Padding(0)
        Me.LineSControl2.Name = "LineSControl2"
        Me.LineSControl2.Size = New System.Drawing.Size(354, 156)
        Me.LineSControl2.TabIndex = 118
        Me.LineSControl2.TabStop = False
        '
        'LineSControl1
        '
        Me.LineSControl1.BackColor = System.Drawing.Color.Transparent
        Me.LineSControl1.LineColor = System.Drawing.Color.LimeGreen
        Me.LineSControl1.LineWidth = 2.0!
        Me.LineSControl1.Location = New System.Drawing.Point(0, 388)
        Me.LineSControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.LineSControl1.Name = "LineSControl1"
        Me.LineSControl1.Size = New System.Drawing.Size(259, 142)
        Me.LineSControl1.TabIndex = 120
        Me.LineSControl1.TabStop = False
        '
        'fmdcPrnSettei
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(848, 560)
        Me.Controls.Add(Me._comPrnSetOK_5)
        Me.Controls.Add(Me.Frame16)
        Me.Controls.Add(Me.Frame15)
        Me.Controls.Add(Me.CheckLCNT)
        Me.Controls.Add(Me.Frame13)
        Me.Controls.Add(Me.setti)
        Me.Controls.Add(Me.CheckKaku)
        Me.Controls.Add(Me.CheckPrnALL)
        Me.Controls.Add(Me.CheckItte)
        Me.Controls.Add(Me.ChkNaname)
        Me.Controls.Add(Me._comPrnSetOK_1)
        Me.Controls.Add(Me.Frame7)
        Me.Controls.Add(Me.ChkTate)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me._comPrnSetOK_0)
        Me.Controls.Add(Me.Frame11)
        Me.Controls.Add(Me.Frame12)
        Me.Controls.Add(Me.LineScontrol3)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.LineSControl2)
        Me.Controls.Add(Me.LineSControl1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fmdcPrnSettei"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "印刷設定"
        Me.setti.ResumeLayout(False)
        Me.Frame12.ResumeLayout(False)
        Me.Frame12.PerformLayout()
        Me.Frame16.ResumeLayout(False)
        Me.Frame15.ResumeLayout(False)
        Me.Frame10.ResumeLayout(False)
        Me.Frame13.ResumeLayout(False)
        Me.Frame13.PerformLayout()
        Me.Frame7.ResumeLayout(False)
        Me.Frame7.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame11.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame9.ResumeLayout(False)
        CType(Me.LineScontrol3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LineSControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LineSControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

Partial Class PrnSet1
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrnSet1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommandDate = New System.Windows.Forms.Button()
        Me.CheckSuchi = New System.Windows.Forms.CheckBox()
        Me.ChkScls = New System.Windows.Forms.CheckBox()
        Me._OptSen_0 = New System.Windows.Forms.RadioButton()
        Me._OptSen_1 = New System.Windows.Forms.RadioButton()
        Me._OptsenM_0 = New System.Windows.Forms.RadioButton()
        Me._OptsenM_1 = New System.Windows.Forms.RadioButton()
        Me.CheckPrnALL = New System.Windows.Forms.CheckBox()
        Me.CheckDATE = New System.Windows.Forms.CheckBox()
        Me._comPrnSetOK_4 = New System.Windows.Forms.Button()
        Me.ChkNaname = New System.Windows.Forms.CheckBox()
        Me._OptionMoji_2 = New System.Windows.Forms.RadioButton()
        Me._OptionMoji_1 = New System.Windows.Forms.RadioButton()
        Me._OptionMoji_0 = New System.Windows.Forms.RadioButton()
        Me.CheckMoji = New System.Windows.Forms.CheckBox()
        Me._Option1_2 = New System.Windows.Forms.RadioButton()
        Me._Option1_1 = New System.Windows.Forms.RadioButton()
        Me._Option1_0 = New System.Windows.Forms.RadioButton()
        Me.ChkTate = New System.Windows.Forms.CheckBox()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me._optLetter_6 = New System.Windows.Forms.RadioButton()
        Me._optLetter_5 = New System.Windows.Forms.RadioButton()
        Me._optLetter_4 = New System.Windows.Forms.RadioButton()
        Me._optLetter_3 = New System.Windows.Forms.RadioButton()
        Me._optLetter_2 = New System.Windows.Forms.RadioButton()
        Me._optLetter_1 = New System.Windows.Forms.RadioButton()
        Me._comPrnSetOK_2 = New System.Windows.Forms.Button()
        Me._comPrnSetOK_0 = New System.Windows.Forms.Button()
        Me._chkLsn_0 = New System.Windows.Forms.CheckBox()
        Me._chkLsn_1 = New System.Windows.Forms.CheckBox()
        Me._chkLsn_2 = New System.Windows.Forms.CheckBox()
        Me._chkLsn_3 = New System.Windows.Forms.CheckBox()
        Me._txtLsn_3 = New System.Windows.Forms.Label()
        Me._txtLsn_2 = New System.Windows.Forms.Label()
        Me._txtLsn_1 = New System.Windows.Forms.Label()
        Me._txtLsn_0 = New System.Windows.Forms.Label()
        Me._chkRom_3 = New System.Windows.Forms.CheckBox()
        Me._chkRom_2 = New System.Windows.Forms.CheckBox()
        Me._chkRom_1 = New System.Windows.Forms.CheckBox()
        Me._chkRom_0 = New System.Windows.Forms.CheckBox()
        Me._txtRom_3 = New System.Windows.Forms.Label()
        Me._txtRom_2 = New System.Windows.Forms.Label()
        Me._txtRom_1 = New System.Windows.Forms.Label()
        Me._txtRom_0 = New System.Windows.Forms.Label()
        Me._chkTea_3 = New System.Windows.Forms.CheckBox()
        Me._chkTea_0 = New System.Windows.Forms.CheckBox()
        Me._chkTea_1 = New System.Windows.Forms.CheckBox()
        Me._chkTea_2 = New System.Windows.Forms.CheckBox()
        Me._txtTea_3 = New System.Windows.Forms.Label()
        Me._txtTea_2 = New System.Windows.Forms.Label()
        Me._txtTea_1 = New System.Windows.Forms.Label()
        Me._txtTea_0 = New System.Windows.Forms.Label()
        Me._chkCls_3 = New System.Windows.Forms.CheckBox()
        Me._chkCls_0 = New System.Windows.Forms.CheckBox()
        Me._chkCls_1 = New System.Windows.Forms.CheckBox()
        Me._chkCls_2 = New System.Windows.Forms.CheckBox()
        Me._txtCls_3 = New System.Windows.Forms.Label()
        Me._txtCls_2 = New System.Windows.Forms.Label()
        Me._txtCls_1 = New System.Windows.Forms.Label()
        Me._txtCls_0 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Frame15 = New System.Windows.Forms.GroupBox()
        Me.Frame10 = New System.Windows.Forms.GroupBox()
        Me._Label8_2 = New System.Windows.Forms.Label()
        Me._Label8_1 = New System.Windows.Forms.Label()
        Me._Label8_0 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me._Option3_37 = New System.Windows.Forms.RadioButton()
        Me._Option3_36 = New System.Windows.Forms.RadioButton()
        Me._Option3_35 = New System.Windows.Forms.RadioButton()
        Me._Option3_34 = New System.Windows.Forms.RadioButton()
        Me._Option3_33 = New System.Windows.Forms.RadioButton()
        Me._Option3_32 = New System.Windows.Forms.RadioButton()
        Me._Option3_12 = New System.Windows.Forms.RadioButton()
        Me._Option3_11 = New System.Windows.Forms.RadioButton()
        Me._Option3_8 = New System.Windows.Forms.RadioButton()
        Me._Option3_7 = New System.Windows.Forms.RadioButton()
        Me._Option3_6 = New System.Windows.Forms.RadioButton()
        Me._Option3_10 = New System.Windows.Forms.RadioButton()
        Me._Option3_5 = New System.Windows.Forms.RadioButton()
        Me._Option3_4 = New System.Windows.Forms.RadioButton()
        Me._Option3_3 = New System.Windows.Forms.RadioButton()
        Me._Option3_2 = New System.Windows.Forms.RadioButton()
        Me._Option3_1 = New System.Windows.Forms.RadioButton()
        Me.setti = New System.Windows.Forms.GroupBox()
        Me._Option2_0 = New System.Windows.Forms.RadioButton()
        Me._Option2_1 = New System.Windows.Forms.RadioButton()
        Me._Option2_2 = New System.Windows.Forms.RadioButton()
        Me._Option2_3 = New System.Windows.Forms.RadioButton()
        Me._Option2_4 = New System.Windows.Forms.RadioButton()
        Me._Option2_5 = New System.Windows.Forms.RadioButton()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Frame9 = New System.Windows.Forms.GroupBox()
        Me.Frame8 = New System.Windows.Forms.GroupBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LineSControl1 = New BelneDex.LineSControl()
        Me.LineSControl2 = New BelneDex.LineSControl()
        Me.LineSControl3 = New BelneDex.LineSControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Frame6.SuspendLayout()
        Me.Frame15.SuspendLayout()
        Me.Frame10.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.setti.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame9.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame5.SuspendLayout()
        CType(Me.LineSControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LineSControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LineSControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommandDate
        '
        Me.CommandDate.BackColor = System.Drawing.SystemColors.Control
        Me.CommandDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CommandDate.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CommandDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandDate.Location = New System.Drawing.Point(417, 267)
        Me.CommandDate.Name = "CommandDate"
        Me.CommandDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandDate.Size = New System.Drawing.Size(73, 17)
        Me.CommandDate.TabIndex = 100
        Me.CommandDate.Text = "日付設定"
        Me.ToolTip1.SetToolTip(Me.CommandDate, "日付の設定ウインドウを開きます")
        Me.CommandDate.UseVisualStyleBackColor = False
        '
        'CheckSuchi
        '
        Me.CheckSuchi.BackColor = System.Drawing.SystemColors.Control
        Me.CheckSuchi.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckSuchi.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckSuchi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckSuchi.Location = New System.Drawing.Point(8, 41)
        Me.CheckSuchi.Name = "CheckSuchi"
        Me.CheckSuchi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckSuchi.Size = New System.Drawing.Size(239, 13)
        Me.CheckSuchi.TabIndex = 96
        Me.CheckSuchi.Text = "内訳を省き選択授業名か略称のみを出力"
        Me.ToolTip1.SetToolTip(Me.CheckSuchi, "チェックすると選択科目の名称を小さく印字します")
        Me.CheckSuchi.UseVisualStyleBackColor = False
        '
        'ChkScls
        '
        Me.ChkScls.BackColor = System.Drawing.SystemColors.Control
        Me.ChkScls.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkScls.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkScls.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkScls.Location = New System.Drawing.Point(8, 68)
        Me.ChkScls.Name = "ChkScls"
        Me.ChkScls.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkScls.Size = New System.Drawing.Size(227, 13)
        Me.ChkScls.TabIndex = 95
        Me.ChkScls.Text = "1-1､1-2の複数のｸﾗｽを、1-12と出力"
        Me.ToolTip1.SetToolTip(Me.ChkScls, "チェックすると選択科目の名称を小さく印字します")
        Me.ChkScls.UseVisualStyleBackColor = False
        '
        '_OptSen_0
        '
        Me._OptSen_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptSen_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptSen_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptSen_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptSen_0.Location = New System.Drawing.Point(8, 26)
        Me._OptSen_0.Name = "_OptSen_0"
        Me._OptSen_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptSen_0.Size = New System.Drawing.Size(117, 15)
        Me._OptSen_0.TabIndex = 92
        Me._OptSen_0.TabStop = True
        Me._OptSen_0.Tag = 0
        Me._OptSen_0.Text = "選択授業名を出力"
        Me.ToolTip1.SetToolTip(Me._OptSen_0, "選択合同展開TT授業には科目名の欄に選択授業名を印字します")
        Me._OptSen_0.UseVisualStyleBackColor = False
        '
        '_OptSen_1
        '
        Me._OptSen_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptSen_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptSen_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptSen_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptSen_1.Location = New System.Drawing.Point(128, 26)
        Me._OptSen_1.Name = "_OptSen_1"
        Me._OptSen_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptSen_1.Size = New System.Drawing.Size(117, 15)
        Me._OptSen_1.TabIndex = 91
        Me._OptSen_1.TabStop = True
        Me._OptSen_1.Tag = 1
        Me._OptSen_1.Text = "内訳科目名を出力"
        Me.ToolTip1.SetToolTip(Me._OptSen_1, "選択合同展開TT授業の科目名には明細の科目名を印字します")
        Me._OptSen_1.UseVisualStyleBackColor = False
        '
        '_OptsenM_0
        '
        Me._OptsenM_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptsenM_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptsenM_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptsenM_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptsenM_0.Location = New System.Drawing.Point(8, 31)
        Me._OptsenM_0.Name = "_OptsenM_0"
        Me._OptsenM_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptsenM_0.Size = New System.Drawing.Size(217, 15)
        Me._OptsenM_0.TabIndex = 89
        Me._OptsenM_0.TabStop = True
        Me._OptsenM_0.Tag = 0
        Me._OptsenM_0.Text = "内訳先頭から出力"
        Me.ToolTip1.SetToolTip(Me._OptsenM_0, "選択合同展開TT授業の明細を先頭から小さい文字で印字します")
        Me._OptsenM_0.UseVisualStyleBackColor = False
        '
        '_OptsenM_1
        '
        Me._OptsenM_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptsenM_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptsenM_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptsenM_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptsenM_1.Location = New System.Drawing.Point(8, 16)
        Me._OptsenM_1.Name = "_OptsenM_1"
        Me._OptsenM_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptsenM_1.Size = New System.Drawing.Size(209, 15)
        Me._OptsenM_1.TabIndex = 88
        Me._OptsenM_1.TabStop = True
        Me._OptsenM_1.Tag = 1
        Me._OptsenM_1.Text = "明細行で対応する内訳のみ出力"
        Me.ToolTip1.SetToolTip(Me._OptsenM_1, "選択強盗展開TT授業の明細で対応する行の内訳項目だけを印字します")
        Me._OptsenM_1.UseVisualStyleBackColor = False
        '
        'CheckPrnALL
        '
        Me.CheckPrnALL.BackColor = System.Drawing.SystemColors.Control
        Me.CheckPrnALL.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckPrnALL.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckPrnALL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckPrnALL.Location = New System.Drawing.Point(11, 203)
        Me.CheckPrnALL.Name = "CheckPrnALL"
        Me.CheckPrnALL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckPrnALL.Size = New System.Drawing.Size(306, 14)
        Me.CheckPrnALL.TabIndex = 102
        Me.CheckPrnALL.Text = "時限を横軸にとった一覧出力で内訳を複数行に全て出力する"
        Me.ToolTip1.SetToolTip(Me.CheckPrnALL, "チェックすると曜日と時限を縦軸にとります")
        Me.CheckPrnALL.UseVisualStyleBackColor = False
        '
        'CheckDATE
        '
        Me.CheckDATE.BackColor = System.Drawing.SystemColors.Control
        Me.CheckDATE.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckDATE.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckDATE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckDATE.Location = New System.Drawing.Point(281, 269)
        Me.CheckDATE.Name = "CheckDATE"
        Me.CheckDATE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckDATE.Size = New System.Drawing.Size(161, 13)
        Me.CheckDATE.TabIndex = 101
        Me.CheckDATE.Text = "曜日欄に日付も出力する"
        Me.ToolTip1.SetToolTip(Me.CheckDATE, "チェックする曜日欄に指定の日付を出力します")
        Me.CheckDATE.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_4
        '
        Me._comPrnSetOK_4.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_4.Location = New System.Drawing.Point(299, 329)
        Me._comPrnSetOK_4.Name = "_comPrnSetOK_4"
        Me._comPrnSetOK_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_4.Size = New System.Drawing.Size(185, 27)
        Me._comPrnSetOK_4.TabIndex = 98
        Me._comPrnSetOK_4.Tag = 4
        Me._comPrnSetOK_4.Text = "学事ｼｽﾃﾑ用の出力設定"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_4, "学事システム用出力のファイル設定ウインドウを開きます")
        Me._comPrnSetOK_4.UseVisualStyleBackColor = False
        '
        'ChkNaname
        '
        Me.ChkNaname.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNaname.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNaname.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkNaname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNaname.Location = New System.Drawing.Point(281, 253)
        Me.ChkNaname.Name = "ChkNaname"
        Me.ChkNaname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNaname.Size = New System.Drawing.Size(204, 13)
        Me.ChkNaname.TabIndex = 97
        Me.ChkNaname.Text = "先生禁制の時限に※を出力する"
        Me.ToolTip1.SetToolTip(Me.ChkNaname, "チェックすると先生禁制の時限に※印を出力します")
        Me.ChkNaname.UseVisualStyleBackColor = False
        '
        '_OptionMoji_2
        '
        Me._OptionMoji_2.BackColor = System.Drawing.SystemColors.Control
        Me._OptionMoji_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionMoji_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptionMoji_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionMoji_2.Location = New System.Drawing.Point(171, 236)
        Me._OptionMoji_2.Name = "_OptionMoji_2"
        Me._OptionMoji_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionMoji_2.Size = New System.Drawing.Size(110, 14)
        Me._OptionMoji_2.TabIndex = 96
        Me._OptionMoji_2.TabStop = True
        Me._OptionMoji_2.Tag = 2
        Me._OptionMoji_2.Text = "他(指定文字)"
        Me.ToolTip1.SetToolTip(Me._OptionMoji_2, "先頭に指定文字を付加します")
        Me._OptionMoji_2.UseVisualStyleBackColor = False
        '
        '_OptionMoji_1
        '
        Me._OptionMoji_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptionMoji_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionMoji_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptionMoji_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionMoji_1.Location = New System.Drawing.Point(99, 236)
        Me._OptionMoji_1.Name = "_OptionMoji_1"
        Me._OptionMoji_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionMoji_1.Size = New System.Drawing.Size(70, 14)
        Me._OptionMoji_1.TabIndex = 95
        Me._OptionMoji_1.TabStop = True
        Me._OptionMoji_1.Tag = 1
        Me._OptionMoji_1.Text = "全角空白"
        Me.ToolTip1.SetToolTip(Me._OptionMoji_1, "先頭に全角空白を付加します")
        Me._OptionMoji_1.UseVisualStyleBackColor = False
        '
        '_OptionMoji_0
        '
        Me._OptionMoji_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptionMoji_0.Checked = True
        Me._OptionMoji_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionMoji_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._OptionMoji_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionMoji_0.Location = New System.Drawing.Point(19, 236)
        Me._OptionMoji_0.Name = "_OptionMoji_0"
        Me._OptionMoji_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionMoji_0.Size = New System.Drawing.Size(70, 14)
        Me._OptionMoji_0.TabIndex = 94
        Me._OptionMoji_0.TabStop = True
        Me._OptionMoji_0.Tag = 0
        Me._OptionMoji_0.Text = "半角空白"
        Me.ToolTip1.SetToolTip(Me._OptionMoji_0, "先頭に半角空白を付加します")
        Me._OptionMoji_0.UseVisualStyleBackColor = False
        '
        'CheckMoji
        '
        Me.CheckMoji.BackColor = System.Drawing.SystemColors.Control
        Me.CheckMoji.Checked = True
        Me.CheckMoji.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckMoji.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckMoji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckMoji.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckMoji.Location = New System.Drawing.Point(11, 221)
        Me.CheckMoji.Name = "CheckMoji"
        Me.CheckMoji.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckMoji.Size = New System.Drawing.Size(206, 14)
        Me.CheckMoji.TabIndex = 93
        Me.CheckMoji.Text = "先頭に文字を付加する"
        Me.ToolTip1.SetToolTip(Me.CheckMoji, "チェックすると各項目の先頭に指定文字を付加します")
        Me.CheckMoji.UseVisualStyleBackColor = False
        '
        '_Option1_2
        '
        Me._Option1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_2.Location = New System.Drawing.Point(8, 48)
        Me._Option1_2.Name = "_Option1_2"
        Me._Option1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_2.Size = New System.Drawing.Size(85, 17)
        Me._Option1_2.TabIndex = 13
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
        Me._Option1_1.Location = New System.Drawing.Point(8, 32)
        Me._Option1_1.Name = "_Option1_1"
        Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_1.Size = New System.Drawing.Size(85, 17)
        Me._Option1_1.TabIndex = 12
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
        Me._Option1_0.Location = New System.Drawing.Point(8, 16)
        Me._Option1_0.Name = "_Option1_0"
        Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_0.Size = New System.Drawing.Size(100, 17)
        Me._Option1_0.TabIndex = 11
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
        Me.ChkTate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkTate.Location = New System.Drawing.Point(11, 185)
        Me.ChkTate.Name = "ChkTate"
        Me.ChkTate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkTate.Size = New System.Drawing.Size(198, 14)
        Me.ChkTate.TabIndex = 91
        Me.ChkTate.Text = "一覧で時限を縦軸にとる"
        Me.ToolTip1.SetToolTip(Me.ChkTate, "チェックすると曜日と時限を縦軸にとります")
        Me.ChkTate.UseVisualStyleBackColor = False
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me._optLetter_6)
        Me.Frame6.Controls.Add(Me._optLetter_5)
        Me.Frame6.Controls.Add(Me._optLetter_4)
        Me.Frame6.Controls.Add(Me._optLetter_3)
        Me.Frame6.Controls.Add(Me._optLetter_2)
        Me.Frame6.Controls.Add(Me._optLetter_1)
        Me.Frame6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(331, 181)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(158, 56)
        Me.Frame6.TabIndex = 90
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "出力文字数"
        Me.ToolTip1.SetToolTip(Me.Frame6, "印刷の文字数を指定します")
        '
        '_optLetter_6
        '
        Me._optLetter_6.BackColor = System.Drawing.SystemColors.Control
        Me._optLetter_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLetter_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optLetter_6.Location = New System.Drawing.Point(72, 40)
        Me._optLetter_6.Name = "_optLetter_6"
        Me._optLetter_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLetter_6.Size = New System.Drawing.Size(84, 14)
        Me._optLetter_6.TabIndex = 8
        Me._optLetter_6.TabStop = True
        Me._optLetter_6.Tag = 6
        Me._optLetter_6.Text = "６文字以上"
        Me.ToolTip1.SetToolTip(Me._optLetter_6, "印刷の文字数を指定します")
        Me._optLetter_6.UseVisualStyleBackColor = False
        '
        '_optLetter_5
        '
        Me._optLetter_5.BackColor = System.Drawing.SystemColors.Control
        Me._optLetter_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLetter_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optLetter_5.Location = New System.Drawing.Point(72, 25)
        Me._optLetter_5.Name = "_optLetter_5"
        Me._optLetter_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLetter_5.Size = New System.Drawing.Size(59, 14)
        Me._optLetter_5.TabIndex = 7
        Me._optLetter_5.TabStop = True
        Me._optLetter_5.Tag = 5
        Me._optLetter_5.Text = "５文字"
        Me.ToolTip1.SetToolTip(Me._optLetter_5, "印刷の文字数を指定します")
        Me._optLetter_5.UseVisualStyleBackColor = False
        '
        '_optLetter_4
        '
        Me._optLetter_4.BackColor = System.Drawing.SystemColors.Control
        Me._optLetter_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLetter_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optLetter_4.Location = New System.Drawing.Point(72, 11)
        Me._optLetter_4.Name = "_optLetter_4"
        Me._optLetter_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLetter_4.Size = New System.Drawing.Size(59, 14)
        Me._optLetter_4.TabIndex = 6
        Me._optLetter_4.TabStop = True
        Me._optLetter_4.Tag = 4
        Me._optLetter_4.Text = "４文字"
        Me.ToolTip1.SetToolTip(Me._optLetter_4, "印刷の文字数を指定します")
        Me._optLetter_4.UseVisualStyleBackColor = False
        '
        '_optLetter_3
        '
        Me._optLetter_3.BackColor = System.Drawing.SystemColors.Control
        Me._optLetter_3.Checked = True
        Me._optLetter_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLetter_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optLetter_3.Location = New System.Drawing.Point(8, 40)
        Me._optLetter_3.Name = "_optLetter_3"
        Me._optLetter_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLetter_3.Size = New System.Drawing.Size(59, 14)
        Me._optLetter_3.TabIndex = 5
        Me._optLetter_3.TabStop = True
        Me._optLetter_3.Tag = 3
        Me._optLetter_3.Text = "３文字"
        Me.ToolTip1.SetToolTip(Me._optLetter_3, "印刷の文字数を指定します")
        Me._optLetter_3.UseVisualStyleBackColor = False
        '
        '_optLetter_2
        '
        Me._optLetter_2.BackColor = System.Drawing.SystemColors.Control
        Me._optLetter_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLetter_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optLetter_2.Location = New System.Drawing.Point(8, 25)
        Me._optLetter_2.Name = "_optLetter_2"
        Me._optLetter_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLetter_2.Size = New System.Drawing.Size(59, 14)
        Me._optLetter_2.TabIndex = 4
        Me._optLetter_2.TabStop = True
        Me._optLetter_2.Tag = 2
        Me._optLetter_2.Text = "２文字"
        Me.ToolTip1.SetToolTip(Me._optLetter_2, "印刷の文字数を指定します")
        Me._optLetter_2.UseVisualStyleBackColor = False
        '
        '_optLetter_1
        '
        Me._optLetter_1.BackColor = System.Drawing.SystemColors.Control
        Me._optLetter_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLetter_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optLetter_1.Location = New System.Drawing.Point(8, 11)
        Me._optLetter_1.Name = "_optLetter_1"
        Me._optLetter_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLetter_1.Size = New System.Drawing.Size(59, 14)
        Me._optLetter_1.TabIndex = 3
        Me._optLetter_1.TabStop = True
        Me._optLetter_1.Tag = 1
        Me._optLetter_1.Text = "１文字"
        Me.ToolTip1.SetToolTip(Me._optLetter_1, "印刷の文字数を指定します")
        Me._optLetter_1.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_2
        '
        Me._comPrnSetOK_2.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_2.Location = New System.Drawing.Point(383, 361)
        Me._comPrnSetOK_2.Name = "_comPrnSetOK_2"
        Me._comPrnSetOK_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_2.Size = New System.Drawing.Size(101, 27)
        Me._comPrnSetOK_2.TabIndex = 89
        Me._comPrnSetOK_2.Tag = 2
        Me._comPrnSetOK_2.Text = "テキスト出力"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_2, "テキスト出力対象の指定をしてテキストファイルを出力します")
        Me._comPrnSetOK_2.UseVisualStyleBackColor = False
        '
        '_comPrnSetOK_0
        '
        Me._comPrnSetOK_0.BackColor = System.Drawing.SystemColors.Control
        Me._comPrnSetOK_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comPrnSetOK_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comPrnSetOK_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comPrnSetOK_0.Location = New System.Drawing.Point(299, 361)
        Me._comPrnSetOK_0.Name = "_comPrnSetOK_0"
        Me._comPrnSetOK_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comPrnSetOK_0.Size = New System.Drawing.Size(80, 27)
        Me._comPrnSetOK_0.TabIndex = 88
        Me._comPrnSetOK_0.Tag = 0
        Me._comPrnSetOK_0.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me._comPrnSetOK_0, "設定のウインドウを閉じます")
        Me._comPrnSetOK_0.UseVisualStyleBackColor = False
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
        Me._chkLsn_0.TabIndex = 62
        Me._chkLsn_0.Tag = 0
        Me._chkLsn_0.Text = "先生名"
        Me.ToolTip1.SetToolTip(Me._chkLsn_0, "チェックすると先生名を出力します")
        Me._chkLsn_0.UseVisualStyleBackColor = False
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
        Me._chkLsn_1.TabIndex = 61
        Me._chkLsn_1.Tag = 1
        Me._chkLsn_1.Text = "クラス名"
        Me.ToolTip1.SetToolTip(Me._chkLsn_1, "チェックするとクラス名を出力します")
        Me._chkLsn_1.UseVisualStyleBackColor = False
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
        Me._chkLsn_2.TabIndex = 60
        Me._chkLsn_2.Tag = 2
        Me._chkLsn_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkLsn_2, "チェックすると授業ＩＤを出力します")
        Me._chkLsn_2.UseVisualStyleBackColor = False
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
        Me._chkLsn_3.TabIndex = 59
        Me._chkLsn_3.Tag = 3
        Me._chkLsn_3.Text = "教室名"
        Me.ToolTip1.SetToolTip(Me._chkLsn_3, "チェックすると教室名を出力します")
        Me._chkLsn_3.UseVisualStyleBackColor = False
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
        Me._txtLsn_3.TabIndex = 66
        Me._txtLsn_3.Tag = 3
        Me._txtLsn_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_3, "この順で印字されます")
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
        Me._txtLsn_2.TabIndex = 65
        Me._txtLsn_2.Tag = 2
        Me._txtLsn_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_2, "この順で印字されます")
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
        Me._txtLsn_1.TabIndex = 64
        Me._txtLsn_1.Tag = 1
        Me._txtLsn_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_1, "この順で印字されます")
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
        Me._txtLsn_0.TabIndex = 63
        Me._txtLsn_0.Tag = 0
        Me._txtLsn_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtLsn_0, "この順で印字されます")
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
        Me._chkRom_3.TabIndex = 53
        Me._chkRom_3.Tag = 3
        Me._chkRom_3.Text = "クラス名"
        Me.ToolTip1.SetToolTip(Me._chkRom_3, "チェックするとクラス名を出力します")
        Me._chkRom_3.UseVisualStyleBackColor = False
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
        Me._chkRom_2.TabIndex = 52
        Me._chkRom_2.Tag = 2
        Me._chkRom_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkRom_2, "チェックすると授業ＩＤを出力します")
        Me._chkRom_2.UseVisualStyleBackColor = False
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
        Me._chkRom_1.TabIndex = 51
        Me._chkRom_1.Tag = 1
        Me._chkRom_1.Text = "先生名"
        Me.ToolTip1.SetToolTip(Me._chkRom_1, "チェックすると先生名を出力します")
        Me._chkRom_1.UseVisualStyleBackColor = False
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
        Me._chkRom_0.TabIndex = 50
        Me._chkRom_0.Tag = 0
        Me._chkRom_0.Text = "科目名"
        Me.ToolTip1.SetToolTip(Me._chkRom_0, "チェックすると科目名を出力します")
        Me._chkRom_0.UseVisualStyleBackColor = False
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
        Me._txtRom_3.TabIndex = 57
        Me._txtRom_3.Tag = 3
        Me._txtRom_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_3, "この順で印字されます")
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
        Me._txtRom_2.TabIndex = 56
        Me._txtRom_2.Tag = 2
        Me._txtRom_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_2, "この順で印字されます")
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
        Me._txtRom_1.TabIndex = 55
        Me._txtRom_1.Tag = 1
        Me._txtRom_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_1, "この順で印字されます")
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
        Me._txtRom_0.TabIndex = 54
        Me._txtRom_0.Tag = 0
        Me._txtRom_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtRom_0, "この順で印字されます")
        '
        '_chkTea_3
        '
        Me._chkTea_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_3.Location = New System.Drawing.Point(35, 48)
        Me._chkTea_3.Name = "_chkTea_3"
        Me._chkTea_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_3.Size = New System.Drawing.Size(73, 15)
        Me._chkTea_3.TabIndex = 44
        Me._chkTea_3.Tag = 3
        Me._chkTea_3.Text = "教室名"
        Me.ToolTip1.SetToolTip(Me._chkTea_3, "チェックすると教室名を出力します")
        Me._chkTea_3.UseVisualStyleBackColor = False
        '
        '_chkTea_0
        '
        Me._chkTea_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_0.Location = New System.Drawing.Point(35, 16)
        Me._chkTea_0.Name = "_chkTea_0"
        Me._chkTea_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_0.Size = New System.Drawing.Size(73, 15)
        Me._chkTea_0.TabIndex = 43
        Me._chkTea_0.Tag = 0
        Me._chkTea_0.Text = "科目名"
        Me.ToolTip1.SetToolTip(Me._chkTea_0, "チェックすると科目名を出力します")
        Me._chkTea_0.UseVisualStyleBackColor = False
        '
        '_chkTea_1
        '
        Me._chkTea_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_1.Location = New System.Drawing.Point(35, 32)
        Me._chkTea_1.Name = "_chkTea_1"
        Me._chkTea_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_1.Size = New System.Drawing.Size(73, 15)
        Me._chkTea_1.TabIndex = 42
        Me._chkTea_1.Tag = 1
        Me._chkTea_1.Text = "クラス名"
        Me.ToolTip1.SetToolTip(Me._chkTea_1, "チェックするとクラス名を出力します")
        Me._chkTea_1.UseVisualStyleBackColor = False
        '
        '_chkTea_2
        '
        Me._chkTea_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkTea_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTea_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._chkTea_2.Location = New System.Drawing.Point(35, 64)
        Me._chkTea_2.Name = "_chkTea_2"
        Me._chkTea_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTea_2.Size = New System.Drawing.Size(73, 15)
        Me._chkTea_2.TabIndex = 41
        Me._chkTea_2.Tag = 2
        Me._chkTea_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkTea_2, "チェックすると授業ＩＤを出力します")
        Me._chkTea_2.UseVisualStyleBackColor = False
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
        Me._txtTea_3.TabIndex = 48
        Me._txtTea_3.Tag = 3
        Me._txtTea_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_3, "この順で印字されます")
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
        Me._txtTea_2.TabIndex = 47
        Me._txtTea_2.Tag = 2
        Me._txtTea_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_2, "この順で印字されます")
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
        Me._txtTea_1.TabIndex = 46
        Me._txtTea_1.Tag = 1
        Me._txtTea_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_1, "この順で印字されます")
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
        Me._txtTea_0.TabIndex = 45
        Me._txtTea_0.Tag = 0
        Me._txtTea_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtTea_0, "この順で印字されます")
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
        Me._chkCls_3.TabIndex = 35
        Me._chkCls_3.Tag = 3
        Me._chkCls_3.Text = "教室名"
        Me.ToolTip1.SetToolTip(Me._chkCls_3, "チェックすると教室名を出力します")
        Me._chkCls_3.UseVisualStyleBackColor = False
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
        Me._chkCls_0.TabIndex = 34
        Me._chkCls_0.Tag = 0
        Me._chkCls_0.Text = "科目名"
        Me.ToolTip1.SetToolTip(Me._chkCls_0, "チェックすると科目名を出力します")
        Me._chkCls_0.UseVisualStyleBackColor = False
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
        Me._chkCls_1.TabIndex = 33
        Me._chkCls_1.Tag = 1
        Me._chkCls_1.Text = "先生名"
        Me.ToolTip1.SetToolTip(Me._chkCls_1, "チェックすると先生名を出力します")
        Me._chkCls_1.UseVisualStyleBackColor = False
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
        Me._chkCls_2.TabIndex = 32
        Me._chkCls_2.Tag = 2
        Me._chkCls_2.Text = "授業ＩＤ"
        Me.ToolTip1.SetToolTip(Me._chkCls_2, "チェックすると授業ＩＤを出力します")
        Me._chkCls_2.UseVisualStyleBackColor = False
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
        Me._txtCls_3.TabIndex = 39
        Me._txtCls_3.Tag = 3
        Me._txtCls_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_3, "この順で印字されます")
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
        Me._txtCls_2.TabIndex = 38
        Me._txtCls_2.Tag = 2
        Me._txtCls_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_2, "この順で印字されます")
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
        Me._txtCls_1.TabIndex = 37
        Me._txtCls_1.Tag = 1
        Me._txtCls_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_1, "この順で印字されます")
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
        Me._txtCls_0.TabIndex = 36
        Me._txtCls_0.Tag = 0
        Me._txtCls_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me._txtCls_0, "この順で印字されます")
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBox1.Location = New System.Drawing.Point(3, 15)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(658, 114)
        Me.TextBox1.TabIndex = 109
        Me.ToolTip1.SetToolTip(Me.TextBox1, "右クリックでサブメニュー表示")
        '
        'Frame15
        '
        Me.Frame15.BackColor = System.Drawing.SystemColors.Control
        Me.Frame15.Controls.Add(Me.CheckSuchi)
        Me.Frame15.Controls.Add(Me.ChkScls)
        Me.Frame15.Controls.Add(Me._OptSen_0)
        Me.Frame15.Controls.Add(Me._OptSen_1)
        Me.Frame15.Controls.Add(Me.Frame10)
        Me.Frame15.Controls.Add(Me._Label8_1)
        Me.Frame15.Controls.Add(Me._Label8_0)
        Me.Frame15.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame15.Location = New System.Drawing.Point(16, 258)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame15.Size = New System.Drawing.Size(252, 132)
        Me.Frame15.TabIndex = 106
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "選択授業の出力内容"
        '
        'Frame10
        '
        Me.Frame10.BackColor = System.Drawing.SystemColors.Control
        Me.Frame10.Controls.Add(Me._OptsenM_0)
        Me.Frame10.Controls.Add(Me._OptsenM_1)
        Me.Frame10.Controls.Add(Me._Label8_2)
        Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame10.Location = New System.Drawing.Point(0, 84)
        Me.Frame10.Name = "Frame10"
        Me.Frame10.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame10.Size = New System.Drawing.Size(252, 49)
        Me.Frame10.TabIndex = 87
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
        Me._Label8_2.Size = New System.Drawing.Size(95, 13)
        Me._Label8_2.TabIndex = 90
        Me._Label8_2.Tag = 2
        Me._Label8_2.Text = "内訳の印字方式"
        '
        '_Label8_1
        '
        Me._Label8_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label8_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Label8_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label8_1.Location = New System.Drawing.Point(8, 56)
        Me._Label8_1.Name = "_Label8_1"
        Me._Label8_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_1.Size = New System.Drawing.Size(129, 13)
        Me._Label8_1.TabIndex = 94
        Me._Label8_1.Tag = 1
        Me._Label8_1.Text = "クラス名・教室名"
        '
        '_Label8_0
        '
        Me._Label8_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label8_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Label8_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label8_0.Location = New System.Drawing.Point(8, 14)
        Me._Label8_0.Name = "_Label8_0"
        Me._Label8_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_0.Size = New System.Drawing.Size(65, 13)
        Me._Label8_0.TabIndex = 93
        Me._Label8_0.Tag = 0
        Me._Label8_0.Text = "科目名"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me._Option3_37)
        Me.Frame2.Controls.Add(Me._Option3_36)
        Me.Frame2.Controls.Add(Me._Option3_35)
        Me.Frame2.Controls.Add(Me._Option3_34)
        Me.Frame2.Controls.Add(Me._Option3_33)
        Me.Frame2.Controls.Add(Me._Option3_32)
        Me.Frame2.Controls.Add(Me._Option3_12)
        Me.Frame2.Controls.Add(Me._Option3_11)
        Me.Frame2.Controls.Add(Me._Option3_8)
        Me.Frame2.Controls.Add(Me._Option3_7)
        Me.Frame2.Controls.Add(Me._Option3_6)
        Me.Frame2.Controls.Add(Me._Option3_10)
        Me.Frame2.Controls.Add(Me._Option3_5)
        Me.Frame2.Controls.Add(Me._Option3_4)
        Me.Frame2.Controls.Add(Me._Option3_3)
        Me.Frame2.Controls.Add(Me._Option3_2)
        Me.Frame2.Controls.Add(Me._Option3_1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(495, 5)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(150, 380)
        Me.Frame2.TabIndex = 105
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "出力する形式の選択"
        '
        '_Option3_37
        '
        Me._Option3_37.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_37.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_37.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_37.Location = New System.Drawing.Point(8, 347)
        Me._Option3_37.Name = "_Option3_37"
        Me._Option3_37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_37.Size = New System.Drawing.Size(136, 16)
        Me._Option3_37.TabIndex = 85
        Me._Option3_37.TabStop = True
        Me._Option3_37.Tag = 37
        Me._Option3_37.Text = "学事システム用出力"
        Me._Option3_37.UseVisualStyleBackColor = False
        '
        '_Option3_36
        '
        Me._Option3_36.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_36.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_36.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_36.Location = New System.Drawing.Point(8, 216)
        Me._Option3_36.Name = "_Option3_36"
        Me._Option3_36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_36.Size = New System.Drawing.Size(136, 16)
        Me._Option3_36.TabIndex = 84
        Me._Option3_36.TabStop = True
        Me._Option3_36.Tag = 36
        Me._Option3_36.Text = "授業簡単設定出力"
        Me._Option3_36.UseVisualStyleBackColor = False
        '
        '_Option3_35
        '
        Me._Option3_35.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_35.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_35.Location = New System.Drawing.Point(8, 316)
        Me._Option3_35.Name = "_Option3_35"
        Me._Option3_35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_35.Size = New System.Drawing.Size(136, 16)
        Me._Option3_35.TabIndex = 83
        Me._Option3_35.TabStop = True
        Me._Option3_35.Tag = 35
        Me._Option3_35.Text = "先生名出力"
        Me._Option3_35.UseVisualStyleBackColor = False
        '
        '_Option3_34
        '
        Me._Option3_34.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_34.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Option3_34.Location = New System.Drawing.Point(8, 299)
        Me._Option3_34.Name = "_Option3_34"
        Me._Option3_34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_34.Size = New System.Drawing.Size(136, 16)
        Me._Option3_34.TabIndex = 82
        Me._Option3_34.TabStop = True
        Me._Option3_34.Tag = 34
        Me._Option3_34.Text = "科目名出力"
        Me._Option3_34.UseVisualStyleBackColor = False
        '
        '_Option3_33
        '
        Me._Option3_33.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Option3_33.Location = New System.Drawing.Point(8, 282)
        Me._Option3_33.Name = "_Option3_33"
        Me._Option3_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_33.Size = New System.Drawing.Size(136, 16)
        Me._Option3_33.TabIndex = 81
        Me._Option3_33.TabStop = True
        Me._Option3_33.Tag = 33
        Me._Option3_33.Text = "教室名出力"
        Me._Option3_33.UseVisualStyleBackColor = False
        '
        '_Option3_32
        '
        Me._Option3_32.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_32.Location = New System.Drawing.Point(8, 264)
        Me._Option3_32.Name = "_Option3_32"
        Me._Option3_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_32.Size = New System.Drawing.Size(136, 16)
        Me._Option3_32.TabIndex = 80
        Me._Option3_32.TabStop = True
        Me._Option3_32.Tag = 32
        Me._Option3_32.Text = "クラス名出力"
        Me._Option3_32.UseVisualStyleBackColor = False
        '
        '_Option3_12
        '
        Me._Option3_12.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Option3_12.Location = New System.Drawing.Point(8, 132)
        Me._Option3_12.Name = "_Option3_12"
        Me._Option3_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_12.Size = New System.Drawing.Size(136, 16)
        Me._Option3_12.TabIndex = 79
        Me._Option3_12.TabStop = True
        Me._Option3_12.Tag = 12
        Me._Option3_12.Text = "科目一覧出力"
        Me._Option3_12.UseVisualStyleBackColor = False
        '
        '_Option3_11
        '
        Me._Option3_11.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Option3_11.Location = New System.Drawing.Point(8, 112)
        Me._Option3_11.Name = "_Option3_11"
        Me._Option3_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_11.Size = New System.Drawing.Size(136, 16)
        Me._Option3_11.TabIndex = 78
        Me._Option3_11.TabStop = True
        Me._Option3_11.Tag = 11
        Me._Option3_11.Text = "教室一覧出力"
        Me._Option3_11.UseVisualStyleBackColor = False
        '
        '_Option3_8
        '
        Me._Option3_8.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_8.Location = New System.Drawing.Point(8, 40)
        Me._Option3_8.Name = "_Option3_8"
        Me._Option3_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_8.Size = New System.Drawing.Size(136, 16)
        Me._Option3_8.TabIndex = 77
        Me._Option3_8.TabStop = True
        Me._Option3_8.Tag = 8
        Me._Option3_8.Text = "クラス一覧出力"
        Me._Option3_8.UseVisualStyleBackColor = False
        '
        '_Option3_7
        '
        Me._Option3_7.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_7.Location = New System.Drawing.Point(8, 76)
        Me._Option3_7.Name = "_Option3_7"
        Me._Option3_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_7.Size = New System.Drawing.Size(136, 16)
        Me._Option3_7.TabIndex = 76
        Me._Option3_7.TabStop = True
        Me._Option3_7.Tag = 7
        Me._Option3_7.Text = "先生一覧出力"
        Me._Option3_7.UseVisualStyleBackColor = False
        '
        '_Option3_6
        '
        Me._Option3_6.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_6.Location = New System.Drawing.Point(8, 232)
        Me._Option3_6.Name = "_Option3_6"
        Me._Option3_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_6.Size = New System.Drawing.Size(136, 16)
        Me._Option3_6.TabIndex = 75
        Me._Option3_6.TabStop = True
        Me._Option3_6.Tag = 6
        Me._Option3_6.Text = "残り駒出力"
        Me._Option3_6.UseVisualStyleBackColor = False
        '
        '_Option3_10
        '
        Me._Option3_10.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Option3_10.Location = New System.Drawing.Point(8, 96)
        Me._Option3_10.Name = "_Option3_10"
        Me._Option3_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_10.Size = New System.Drawing.Size(136, 16)
        Me._Option3_10.TabIndex = 74
        Me._Option3_10.TabStop = True
        Me._Option3_10.Tag = 10
        Me._Option3_10.Text = "教室時間割出力"
        Me._Option3_10.UseVisualStyleBackColor = False
        '
        '_Option3_5
        '
        Me._Option3_5.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_5.Location = New System.Drawing.Point(8, 24)
        Me._Option3_5.Name = "_Option3_5"
        Me._Option3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_5.Size = New System.Drawing.Size(136, 16)
        Me._Option3_5.TabIndex = 73
        Me._Option3_5.TabStop = True
        Me._Option3_5.Tag = 5
        Me._Option3_5.Text = "クラス時間割出力"
        Me._Option3_5.UseVisualStyleBackColor = False
        '
        '_Option3_4
        '
        Me._Option3_4.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Option3_4.Location = New System.Drawing.Point(8, 60)
        Me._Option3_4.Name = "_Option3_4"
        Me._Option3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_4.Size = New System.Drawing.Size(136, 16)
        Me._Option3_4.TabIndex = 72
        Me._Option3_4.TabStop = True
        Me._Option3_4.Tag = 4
        Me._Option3_4.Text = "先生時間割出力"
        Me._Option3_4.UseVisualStyleBackColor = False
        '
        '_Option3_3
        '
        Me._Option3_3.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_3.Location = New System.Drawing.Point(8, 200)
        Me._Option3_3.Name = "_Option3_3"
        Me._Option3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_3.Size = New System.Drawing.Size(136, 16)
        Me._Option3_3.TabIndex = 71
        Me._Option3_3.TabStop = True
        Me._Option3_3.Tag = 3
        Me._Option3_3.Text = "選択授業設定出力"
        Me._Option3_3.UseVisualStyleBackColor = False
        '
        '_Option3_2
        '
        Me._Option3_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_2.Location = New System.Drawing.Point(8, 184)
        Me._Option3_2.Name = "_Option3_2"
        Me._Option3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_2.Size = New System.Drawing.Size(136, 16)
        Me._Option3_2.TabIndex = 70
        Me._Option3_2.TabStop = True
        Me._Option3_2.Tag = 2
        Me._Option3_2.Text = "クラス授業設定出力"
        Me._Option3_2.UseVisualStyleBackColor = False
        '
        '_Option3_1
        '
        Me._Option3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option3_1.Location = New System.Drawing.Point(8, 168)
        Me._Option3_1.Name = "_Option3_1"
        Me._Option3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option3_1.Size = New System.Drawing.Size(136, 16)
        Me._Option3_1.TabIndex = 69
        Me._Option3_1.TabStop = True
        Me._Option3_1.Tag = 1
        Me._Option3_1.Text = "先生授業設定出力"
        Me._Option3_1.UseVisualStyleBackColor = False
        '
        'setti
        '
        Me.setti.BackColor = System.Drawing.SystemColors.Control
        Me.setti.Controls.Add(Me._Option2_0)
        Me.setti.Controls.Add(Me._Option2_1)
        Me.setti.Controls.Add(Me._Option2_2)
        Me.setti.Controls.Add(Me._Option2_3)
        Me.setti.Controls.Add(Me._Option2_4)
        Me.setti.Controls.Add(Me._Option2_5)
        Me.setti.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.setti.ForeColor = System.Drawing.Color.Blue
        Me.setti.Location = New System.Drawing.Point(11, 8)
        Me.setti.Name = "setti"
        Me.setti.Padding = New System.Windows.Forms.Padding(0)
        Me.setti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.setti.Size = New System.Drawing.Size(356, 65)
        Me.setti.TabIndex = 99
        Me.setti.TabStop = False
        Me.setti.Text = "設定の選択"
        '
        '_Option2_0
        '
        Me._Option2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_0.Checked = True
        Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_0.ForeColor = System.Drawing.Color.Blue
        Me._Option2_0.Location = New System.Drawing.Point(8, 16)
        Me._Option2_0.Name = "_Option2_0"
        Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_0.Size = New System.Drawing.Size(112, 17)
        Me._Option2_0.TabIndex = 26
        Me._Option2_0.TabStop = True
        Me._Option2_0.Tag = 0
        Me._Option2_0.Text = "出力設定1"
        Me._Option2_0.UseVisualStyleBackColor = False
        '
        '_Option2_1
        '
        Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_1.ForeColor = System.Drawing.Color.Blue
        Me._Option2_1.Location = New System.Drawing.Point(120, 16)
        Me._Option2_1.Name = "_Option2_1"
        Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_1.Size = New System.Drawing.Size(112, 17)
        Me._Option2_1.TabIndex = 25
        Me._Option2_1.TabStop = True
        Me._Option2_1.Tag = 1
        Me._Option2_1.Text = "出力設定2"
        Me._Option2_1.UseVisualStyleBackColor = False
        '
        '_Option2_2
        '
        Me._Option2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_2.ForeColor = System.Drawing.Color.Blue
        Me._Option2_2.Location = New System.Drawing.Point(232, 16)
        Me._Option2_2.Name = "_Option2_2"
        Me._Option2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_2.Size = New System.Drawing.Size(120, 17)
        Me._Option2_2.TabIndex = 24
        Me._Option2_2.TabStop = True
        Me._Option2_2.Tag = 2
        Me._Option2_2.Text = "出力設定3"
        Me._Option2_2.UseVisualStyleBackColor = False
        '
        '_Option2_3
        '
        Me._Option2_3.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_3.ForeColor = System.Drawing.Color.Blue
        Me._Option2_3.Location = New System.Drawing.Point(8, 40)
        Me._Option2_3.Name = "_Option2_3"
        Me._Option2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_3.Size = New System.Drawing.Size(112, 17)
        Me._Option2_3.TabIndex = 23
        Me._Option2_3.TabStop = True
        Me._Option2_3.Tag = 3
        Me._Option2_3.Text = "出力設定4"
        Me._Option2_3.UseVisualStyleBackColor = False
        '
        '_Option2_4
        '
        Me._Option2_4.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_4.ForeColor = System.Drawing.Color.Blue
        Me._Option2_4.Location = New System.Drawing.Point(120, 40)
        Me._Option2_4.Name = "_Option2_4"
        Me._Option2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_4.Size = New System.Drawing.Size(112, 17)
        Me._Option2_4.TabIndex = 22
        Me._Option2_4.TabStop = True
        Me._Option2_4.Tag = 4
        Me._Option2_4.Text = "出力設定5"
        Me._Option2_4.UseVisualStyleBackColor = False
        '
        '_Option2_5
        '
        Me._Option2_5.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_5.ForeColor = System.Drawing.Color.Blue
        Me._Option2_5.Location = New System.Drawing.Point(232, 40)
        Me._Option2_5.Name = "_Option2_5"
        Me._Option2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_5.Size = New System.Drawing.Size(120, 17)
        Me._Option2_5.TabIndex = 21
        Me._Option2_5.TabStop = True
        Me._Option2_5.Tag = 5
        Me._Option2_5.Text = "出力設定6"
        Me._Option2_5.UseVisualStyleBackColor = False
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me._Option1_2)
        Me.Frame7.Controls.Add(Me._Option1_1)
        Me.Frame7.Controls.Add(Me._Option1_0)
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(377, 5)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame7.Size = New System.Drawing.Size(112, 70)
        Me.Frame7.TabIndex = 92
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "名称の設定"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Frame9)
        Me.Frame1.Controls.Add(Me.Frame8)
        Me.Frame1.Controls.Add(Me.Frame4)
        Me.Frame1.Controls.Add(Me.Frame5)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(11, 79)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(476, 100)
        Me.Frame1.TabIndex = 103
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "出力項目と出力順"
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me._chkLsn_0)
        Me.Frame9.Controls.Add(Me._chkLsn_1)
        Me.Frame9.Controls.Add(Me._chkLsn_2)
        Me.Frame9.Controls.Add(Me._chkLsn_3)
        Me.Frame9.Controls.Add(Me._txtLsn_3)
        Me.Frame9.Controls.Add(Me._txtLsn_2)
        Me.Frame9.Controls.Add(Me._txtLsn_1)
        Me.Frame9.Controls.Add(Me._txtLsn_0)
        Me.Frame9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Frame9.Location = New System.Drawing.Point(358, 14)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(114, 82)
        Me.Frame9.TabIndex = 58
        Me.Frame9.TabStop = False
        Me.Frame9.Text = "科目の出力"
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me._chkRom_3)
        Me.Frame8.Controls.Add(Me._chkRom_2)
        Me.Frame8.Controls.Add(Me._chkRom_1)
        Me.Frame8.Controls.Add(Me._chkRom_0)
        Me.Frame8.Controls.Add(Me._txtRom_3)
        Me.Frame8.Controls.Add(Me._txtRom_2)
        Me.Frame8.Controls.Add(Me._txtRom_1)
        Me.Frame8.Controls.Add(Me._txtRom_0)
        Me.Frame8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Frame8.Location = New System.Drawing.Point(240, 14)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8.Size = New System.Drawing.Size(114, 82)
        Me.Frame8.TabIndex = 49
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "教室の出力"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me._chkTea_3)
        Me.Frame4.Controls.Add(Me._chkTea_0)
        Me.Frame4.Controls.Add(Me._chkTea_1)
        Me.Frame4.Controls.Add(Me._chkTea_2)
        Me.Frame4.Controls.Add(Me._txtTea_3)
        Me.Frame4.Controls.Add(Me._txtTea_2)
        Me.Frame4.Controls.Add(Me._txtTea_1)
        Me.Frame4.Controls.Add(Me._txtTea_0)
        Me.Frame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Frame4.Location = New System.Drawing.Point(123, 14)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(114, 82)
        Me.Frame4.TabIndex = 40
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "先生の出力"
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me._chkCls_3)
        Me.Frame5.Controls.Add(Me._chkCls_0)
        Me.Frame5.Controls.Add(Me._chkCls_1)
        Me.Frame5.Controls.Add(Me._chkCls_2)
        Me.Frame5.Controls.Add(Me._txtCls_3)
        Me.Frame5.Controls.Add(Me._txtCls_2)
        Me.Frame5.Controls.Add(Me._txtCls_1)
        Me.Frame5.Controls.Add(Me._txtCls_0)
        Me.Frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Frame5.Location = New System.Drawing.Point(6, 14)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(114, 82)
        Me.Frame5.TabIndex = 31
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "クラスの出力"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(281, 289)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(208, 33)
        Me.Label1.TabIndex = 104
        Me.Label1.Text = "添付の罫線背景色設定用のエクセルブックを利用すると、出力したテキストファイルをエクセルに簡単に読み込むことができます"
        '
        'LineSControl1
        '
        Me.LineSControl1.BackColor = System.Drawing.Color.Transparent
        Me.LineSControl1.BackgroundImage = CType(resources.GetObject("LineSControl1.BackgroundImage"), System.Drawing.Image)
        Me.LineSControl1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LineSControl1.LineWidth = 3.0!
        Me.LineSControl1.Location = New System.Drawing.Point(490, 0)
        Me.LineSControl1.Name = "LineSControl1"
        Me.LineSControl1.Size = New System.Drawing.Size(159, 392)
        Me.LineSControl1.TabIndex = 107
        Me.LineSControl1.TabStop = False
        '
        'LineSControl2
        '
        Me.LineSControl2.BackColor = System.Drawing.Color.Transparent
        Me.LineSControl2.BackgroundImage = CType(resources.GetObject("LineSControl2.BackgroundImage"), System.Drawing.Image)
        Me.LineSControl2.LineColor = System.Drawing.Color.Red
        Me.LineSControl2.LineWidth = 3.0!
        Me.LineSControl2.Location = New System.Drawing.Point(6, 3)
        Me.LineSControl2.Name = "LineSControl2"
        Me.LineSControl2.Size = New System.Drawing.Size(365, 74)
        Me.LineSControl2.TabIndex = 108
        Me.LineSControl2.TabStop = False
        '
        'LineSControl3
        '
        Me.LineSControl3.BackColor = System.Drawing.Color.Transparent
        Me.LineSControl3.BackgroundImage = CType(resources.GetObject("LineSControl3.BackgroundImage"), System.Drawing.Image)
        Me.LineSControl3.LineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LineSControl3.LineWidth = 2.0!
        Me.LineSControl3.Location = New System.Drawing.Point(11, 253)
        Me.LineSControl3.Name = "LineSControl3"
        Me.LineSControl3.Size = New System.Drawing.Size(264, 144)
        Me.LineSControl3.TabIndex = 109
        Me.LineSControl3.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(664, 132)
        Me.GroupBox1.TabIndex = 109
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "テキスト出力のプレビュー"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(664, 532)
        Me.TableLayoutPanel1.TabIndex = 89
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.CommandDate)
        Me.Panel1.Controls.Add(Me.Frame15)
        Me.Panel1.Controls.Add(Me.LineSControl3)
        Me.Panel1.Controls.Add(Me.Frame2)
        Me.Panel1.Controls.Add(Me.CheckPrnALL)
        Me.Panel1.Controls.Add(Me.LineSControl1)
        Me.Panel1.Controls.Add(Me.CheckDATE)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.setti)
        Me.Panel1.Controls.Add(Me.Frame1)
        Me.Panel1.Controls.Add(Me._comPrnSetOK_4)
        Me.Panel1.Controls.Add(Me._comPrnSetOK_0)
        Me.Panel1.Controls.Add(Me.ChkNaname)
        Me.Panel1.Controls.Add(Me._comPrnSetOK_2)
        Me.Panel1.Controls.Add(Me._OptionMoji_2)
        Me.Panel1.Controls.Add(Me.Frame6)
        Me.Panel1.Controls.Add(Me._OptionMoji_1)
        Me.Panel1.Controls.Add(Me.ChkTate)
        Me.Panel1.Controls.Add(Me._OptionMoji_0)
        Me.Panel1.Controls.Add(Me.Frame7)
        Me.Panel1.Controls.Add(Me.CheckMoji)
        Me.Panel1.Controls.Add(Me.LineSControl2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(664, 400)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 400)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(664, 132)
        Me.Panel2.TabIndex = 1
        '
        'PrnSet1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(664, 532)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(8, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrnSet1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "テキスト出力 ＆ 設定"
        Me.Frame6.ResumeLayout(False)
        Me.Frame15.ResumeLayout(False)
        Me.Frame10.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.setti.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame9.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        CType(Me.LineSControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LineSControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LineSControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

Partial Class frmLessonS
    Inherits System.Windows.Forms.Form

    Public WithEvents _Command3_3 As System.Windows.Forms.Button
    Public WithEvents _Command3_2 As System.Windows.Forms.Button
    Public WithEvents _Command3_0 As System.Windows.Forms.Button
    Public WithEvents _Command3_1 As System.Windows.Forms.Button
    Public WithEvents _Picture2_1 As System.Windows.Forms.PictureBox
    Public WithEvents _Picture2_41 As System.Windows.Forms.PictureBox
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _Text1_2 As REMOVEcrlfTextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents comMODE As System.Windows.Forms.Button
    Public WithEvents _txtName_2 As REMOVEcrlfTextBox
    Public WithEvents _txtName_1 As REMOVEcrlfTextBox
    Public WithEvents _txtName_0 As REMOVEcrlfTextBox
    Public WithEvents Picture3 As System.Windows.Forms.PictureBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Check4 As System.Windows.Forms.CheckBox
    Public WithEvents Check2PerDay As System.Windows.Forms.CheckBox
    Public WithEvents PicJ As System.Windows.Forms.PictureBox
    Public WithEvents PicY As System.Windows.Forms.PictureBox
    Public WithEvents lblLesson As System.Windows.Forms.Label
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    'Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLessonS))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblLesson = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command10 = New System.Windows.Forms.Button()
        Me._Command7_3 = New System.Windows.Forms.Button()
        Me._Command7_4 = New System.Windows.Forms.Button()
        Me._Command7_5 = New System.Windows.Forms.Button()
        Me._Command7_6 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me._Command3_2 = New System.Windows.Forms.Button()
        Me._Command3_3 = New System.Windows.Forms.Button()
        Me._Command3_0 = New System.Windows.Forms.Button()
        Me._Command3_1 = New System.Windows.Forms.Button()
        Me._Command3_4 = New System.Windows.Forms.Button()
        Me._Picture2_1 = New System.Windows.Forms.PictureBox()
        Me._Picture2_41 = New System.Windows.Forms.PictureBox()
        Me._Label2_0 = New System.Windows.Forms.Label()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.comMODE = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Picture3 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._txtName_0 = New BelneDex.REMOVEcrlfTextBox()
        Me._txtName_1 = New BelneDex.REMOVEcrlfTextBox()
        Me._txtName_2 = New BelneDex.REMOVEcrlfTextBox()
        Me._Label1_5 = New System.Windows.Forms.Label()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me._Label1_4 = New System.Windows.Forms.Label()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me._Text1_2 = New BelneDex.REMOVEcrlfTextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me._OptGaku_0 = New System.Windows.Forms.RadioButton()
        Me._OptGaku_1 = New System.Windows.Forms.RadioButton()
        Me._OptGaku_2 = New System.Windows.Forms.RadioButton()
        Me._OptGaku_3 = New System.Windows.Forms.RadioButton()
        Me._OptGaku_4 = New System.Windows.Forms.RadioButton()
        Me._OptGaku_5 = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check2DayWKEND = New System.Windows.Forms.CheckBox()
        Me.CheckCareAFTN = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Check2PerDay = New System.Windows.Forms.CheckBox()
        Me.Check2PDEach = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.PicJ = New System.Windows.Forms.PictureBox()
        Me.PicY = New System.Windows.Forms.PictureBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me._Picture2_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Picture2_41, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PicJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(401, 413)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.lblLesson)
        Me.Panel1.Controls.Add(Me.Frame3)
        Me.Panel1.Controls.Add(Me.Command2)
        Me.Panel1.Controls.Add(Me.Frame2)
        Me.Panel1.Controls.Add(Me.Command4)
        Me.Panel1.Controls.Add(Me.Command6)
        Me.Panel1.Controls.Add(Me.Command1)
        Me.Panel1.Controls.Add(Me.comMODE)
        Me.Panel1.Controls.Add(Me.Command5)
        Me.Panel1.Controls.Add(Me.Picture3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.TableLayoutPanel1.SetRowSpan(Me.Panel1, 2)
        Me.Panel1.Size = New System.Drawing.Size(84, 407)
        Me.Panel1.TabIndex = 0
        '
        'lblLesson
        '
        Me.lblLesson.BackColor = System.Drawing.Color.Transparent
        Me.lblLesson.Location = New System.Drawing.Point(72, 89)
        Me.lblLesson.Name = "lblLesson"
        Me.lblLesson.Size = New System.Drawing.Size(9, 9)
        Me.lblLesson.TabIndex = 13
        Me.lblLesson.Text = "0"
        Me.lblLesson.UseMnemonic = False
        Me.lblLesson.Visible = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Command9)
        Me.Frame3.Controls.Add(Me.Command10)
        Me.Frame3.Controls.Add(Me._Command7_3)
        Me.Frame3.Controls.Add(Me._Command7_4)
        Me.Frame3.Controls.Add(Me._Command7_5)
        Me.Frame3.Controls.Add(Me._Command7_6)
        Me.Frame3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame3.Location = New System.Drawing.Point(3, 129)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Size = New System.Drawing.Size(76, 68)
        Me.Frame3.TabIndex = 18
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "手直しﾓｰﾄﾞ"
        Me.Frame3.Visible = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command9.Location = New System.Drawing.Point(5, 20)
        Me.Command9.Name = "Command9"
        Me.Command9.Size = New System.Drawing.Size(65, 20)
        Me.Command9.TabIndex = 60
        Me.Command9.Text = "一手戻し"
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command10.Location = New System.Drawing.Point(5, 42)
        Me.Command10.Name = "Command10"
        Me.Command10.Size = New System.Drawing.Size(65, 18)
        Me.Command10.TabIndex = 61
        Me.Command10.Text = "一手戻しUndo"
        Me.Command10.UseVisualStyleBackColor = False
        '
        '_Command7_3
        '
        Me._Command7_3.Location = New System.Drawing.Point(4, 62)
        Me._Command7_3.Name = "_Command7_3"
        Me._Command7_3.Size = New System.Drawing.Size(32, 17)
        Me._Command7_3.TabIndex = 62
        Me._Command7_3.Tag = 3
        Me._Command7_3.Visible = False
        '
        '_Command7_4
        '
        Me._Command7_4.Location = New System.Drawing.Point(38, 62)
        Me._Command7_4.Name = "_Command7_4"
        Me._Command7_4.Size = New System.Drawing.Size(32, 17)
        Me._Command7_4.TabIndex = 63
        Me._Command7_4.Tag = 4
        Me._Command7_4.Visible = False
        '
        '_Command7_5
        '
        Me._Command7_5.Location = New System.Drawing.Point(4, 80)
        Me._Command7_5.Name = "_Command7_5"
        Me._Command7_5.Size = New System.Drawing.Size(32, 17)
        Me._Command7_5.TabIndex = 64
        Me._Command7_5.Tag = 5
        Me._Command7_5.Visible = False
        '
        '_Command7_6
        '
        Me._Command7_6.Location = New System.Drawing.Point(38, 80)
        Me._Command7_6.Name = "_Command7_6"
        Me._Command7_6.Size = New System.Drawing.Size(32, 17)
        Me._Command7_6.TabIndex = 65
        Me._Command7_6.Tag = 6
        Me._Command7_6.Visible = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Enabled = False
        Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command2.Location = New System.Drawing.Point(8, 87)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(67, 19)
        Me.Command2.TabIndex = 14
        Me.Command2.Text = "手直しへ"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me._Command3_2)
        Me.Frame2.Controls.Add(Me._Command3_3)
        Me.Frame2.Controls.Add(Me._Command3_0)
        Me.Frame2.Controls.Add(Me._Command3_1)
        Me.Frame2.Controls.Add(Me._Command3_4)
        Me.Frame2.Controls.Add(Me._Picture2_1)
        Me.Frame2.Controls.Add(Me._Picture2_41)
        Me.Frame2.Controls.Add(Me._Label2_0)
        Me.Frame2.Controls.Add(Me._Label2_1)
        Me.Frame2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame2.Location = New System.Drawing.Point(2, 129)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.Size = New System.Drawing.Size(78, 153)
        Me.Frame2.TabIndex = 15
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "設定モード"
        Me.ToolTip1.SetToolTip(Me.Frame2, "右の時間割をクリックして設定")
        '
        '_Command3_2
        '
        Me._Command3_2.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command3_2.Location = New System.Drawing.Point(4, 104)
        Me._Command3_2.Name = "_Command3_2"
        Me._Command3_2.Size = New System.Drawing.Size(32, 17)
        Me._Command3_2.TabIndex = 43
        Me._Command3_2.Tag = 2
        Me._Command3_2.Text = "全禁制"
        Me._Command3_2.UseVisualStyleBackColor = False
        '
        '_Command3_3
        '
        Me._Command3_3.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command3_3.Location = New System.Drawing.Point(36, 104)
        Me._Command3_3.Name = "_Command3_3"
        Me._Command3_3.Size = New System.Drawing.Size(32, 17)
        Me._Command3_3.TabIndex = 42
        Me._Command3_3.Tag = 3
        Me._Command3_3.Text = "全解除"
        Me._Command3_3.UseVisualStyleBackColor = False
        '
        '_Command3_0
        '
        Me._Command3_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_0.Location = New System.Drawing.Point(4, 130)
        Me._Command3_0.Name = "_Command3_0"
        Me._Command3_0.Size = New System.Drawing.Size(32, 17)
        Me._Command3_0.TabIndex = 26
        Me._Command3_0.Tag = 0
        Me._Command3_0.Text = "複写"
        Me.ToolTip1.SetToolTip(Me._Command3_0, "右の基本設定を貼付用に記憶します")
        Me._Command3_0.UseVisualStyleBackColor = False
        '
        '_Command3_1
        '
        Me._Command3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_1.Location = New System.Drawing.Point(36, 130)
        Me._Command3_1.Name = "_Command3_1"
        Me._Command3_1.Size = New System.Drawing.Size(32, 17)
        Me._Command3_1.TabIndex = 25
        Me._Command3_1.Tag = 1
        Me._Command3_1.Text = "貼付"
        Me.ToolTip1.SetToolTip(Me._Command3_1, "複写で記憶した内容を貼り付けます")
        Me._Command3_1.UseVisualStyleBackColor = False
        '
        '_Command3_4
        '
        Me._Command3_4.Location = New System.Drawing.Point(4, 86)
        Me._Command3_4.Name = "_Command3_4"
        Me._Command3_4.Size = New System.Drawing.Size(64, 17)
        Me._Command3_4.TabIndex = 44
        Me._Command3_4.Tag = 4
        Me._Command3_4.Visible = False
        '
        '_Picture2_1
        '
        Me._Picture2_1.BackColor = System.Drawing.SystemColors.Window
        Me._Picture2_1.Location = New System.Drawing.Point(24, 72)
        Me._Picture2_1.Name = "_Picture2_1"
        Me._Picture2_1.Size = New System.Drawing.Size(17, 17)
        Me._Picture2_1.TabIndex = 17
        Me._Picture2_1.TabStop = False
        Me._Picture2_1.Tag = 1
        Me.ToolTip1.SetToolTip(Me._Picture2_1, "授業を配置できる時間")
        '
        '_Picture2_41
        '
        Me._Picture2_41.BackColor = System.Drawing.SystemColors.Window
        Me._Picture2_41.Location = New System.Drawing.Point(24, 32)
        Me._Picture2_41.Name = "_Picture2_41"
        Me._Picture2_41.Size = New System.Drawing.Size(17, 17)
        Me._Picture2_41.TabIndex = 16
        Me._Picture2_41.TabStop = False
        Me._Picture2_41.Tag = 33
        Me.ToolTip1.SetToolTip(Me._Picture2_41, "授業は配置できません")
        '
        '_Label2_0
        '
        Me._Label2_0.AutoSize = True
        Me._Label2_0.Location = New System.Drawing.Point(12, 16)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.Size = New System.Drawing.Size(53, 12)
        Me._Label2_0.TabIndex = 30
        Me._Label2_0.Text = "禁制時間"
        '
        '_Label2_1
        '
        Me._Label2_1.AutoSize = True
        Me._Label2_1.Location = New System.Drawing.Point(16, 58)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.Size = New System.Drawing.Size(41, 12)
        Me._Label2_1.TabIndex = 29
        Me._Label2_1.Text = "授業可"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command4.Location = New System.Drawing.Point(8, 26)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(67, 20)
        Me.Command4.TabIndex = 31
        Me.Command4.Text = "次へ"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command6.Location = New System.Drawing.Point(8, 107)
        Me.Command6.Name = "Command6"
        Me.Command6.Size = New System.Drawing.Size(67, 20)
        Me.Command6.TabIndex = 37
        Me.Command6.Text = "カラー設定"
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command1.Location = New System.Drawing.Point(8, 3)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(67, 22)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "閉じる"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'comMODE
        '
        Me.comMODE.BackColor = System.Drawing.SystemColors.Control
        Me.comMODE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comMODE.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.comMODE.Location = New System.Drawing.Point(8, 66)
        Me.comMODE.Name = "comMODE"
        Me.comMODE.Size = New System.Drawing.Size(67, 18)
        Me.comMODE.TabIndex = 3
        Me.comMODE.Text = "上部を隠す"
        Me.comMODE.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command5.Location = New System.Drawing.Point(8, 45)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(67, 20)
        Me.Command5.TabIndex = 32
        Me.Command5.Text = "前へ"
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.SystemColors.Control
        Me.Picture3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Picture3.Location = New System.Drawing.Point(0, 0)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.Size = New System.Drawing.Size(84, 407)
        Me.Picture3.TabIndex = 38
        Me.Picture3.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel3.Controls.Add(Me.TabControl1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(93, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(305, 183)
        Me.Panel3.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(3, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(301, 180)
        Me.TabControl1.TabIndex = 60
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me._txtName_0)
        Me.TabPage1.Controls.Add(Me._txtName_1)
        Me.TabPage1.Controls.Add(Me._txtName_2)
        Me.TabPage1.Controls.Add(Me.Combo1)
        Me.TabPage1.Controls.Add(Me.Combo2)
        Me.TabPage1.Controls.Add(Me._Text1_2)
        Me.TabPage1.Controls.Add(Me.Frame1)
        Me.TabPage1.Controls.Add(Me._Label1_0)
        Me.TabPage1.Controls.Add(Me._Label1_1)
        Me.TabPage1.Controls.Add(Me._Label1_2)
        Me.TabPage1.Controls.Add(Me._Label1_5)
        Me.TabPage1.Controls.Add(Me._Label1_3)
        Me.TabPage1.Controls.Add(Me._Label1_4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 20)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(293, 156)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "基本設定"
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.Location = New System.Drawing.Point(7, 6)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.Size = New System.Drawing.Size(35, 10)
        Me._Label1_0.TabIndex = 4
        Me._Label1_0.Text = "科目名"
        Me._Label1_0.UseMnemonic = False
        '
        '_Label1_1
        '
        Me._Label1_1.AutoSize = True
        Me._Label1_1.Location = New System.Drawing.Point(83, 6)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.Size = New System.Drawing.Size(32, 10)
        Me._Label1_1.TabIndex = 5
        Me._Label1_1.Text = "略称１"
        Me._Label1_1.UseMnemonic = False
        '
        '_Label1_2
        '
        Me._Label1_2.AutoSize = True
        Me._Label1_2.Location = New System.Drawing.Point(159, 6)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.Size = New System.Drawing.Size(32, 10)
        Me._Label1_2.TabIndex = 6
        Me._Label1_2.Text = "略称２"
        Me._Label1_2.UseMnemonic = False
        '
        '_txtName_0
        '
        Me._txtName_0.AcceptsReturn = True
        Me._txtName_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtName_0.Location = New System.Drawing.Point(5, 18)
        Me._txtName_0.MaxLength = 0
        Me._txtName_0.Name = "_txtName_0"
        Me._txtName_0.Size = New System.Drawing.Size(72, 19)
        Me._txtName_0.TabIndex = 0
        Me._txtName_0.Tag = 0
        '
        '_txtName_1
        '
        Me._txtName_1.AcceptsReturn = True
        Me._txtName_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtName_1.Location = New System.Drawing.Point(79, 18)
        Me._txtName_1.MaxLength = 0
        Me._txtName_1.Name = "_txtName_1"
        Me._txtName_1.Size = New System.Drawing.Size(63, 19)
        Me._txtName_1.TabIndex = 1
        Me._txtName_1.Tag = 1
        '
        '_txtName_2
        '
        Me._txtName_2.AcceptsReturn = True
        Me._txtName_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtName_2.Location = New System.Drawing.Point(151, 18)
        Me._txtName_2.MaxLength = 0
        Me._txtName_2.Name = "_txtName_2"
        Me._txtName_2.Size = New System.Drawing.Size(63, 19)
        Me._txtName_2.TabIndex = 2
        Me._txtName_2.Tag = 2
        '
        '_Label1_5
        '
        Me._Label1_5.AutoSize = True
        Me._Label1_5.Location = New System.Drawing.Point(7, 44)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.Size = New System.Drawing.Size(60, 10)
        Me._Label1_5.TabIndex = 11
        Me._Label1_5.Text = "使用特別教室"
        Me._Label1_5.UseMnemonic = False
        '
        '_Label1_3
        '
        Me._Label1_3.AutoSize = True
        Me._Label1_3.Location = New System.Drawing.Point(80, 44)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.Size = New System.Drawing.Size(25, 10)
        Me._Label1_3.TabIndex = 8
        Me._Label1_3.Text = "学年"
        Me._Label1_3.UseMnemonic = False
        '
        '_Label1_4
        '
        Me._Label1_4.AutoSize = True
        Me._Label1_4.Location = New System.Drawing.Point(146, 44)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.Size = New System.Drawing.Size(41, 10)
        Me._Label1_4.TabIndex = 10
        Me._Label1_4.Text = "科・ｺﾒﾝﾄ"
        Me._Label1_4.UseMnemonic = False
        '
        'Combo1
        '
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Combo1.Location = New System.Drawing.Point(5, 56)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(72, 20)
        Me.Combo1.TabIndex = 24
        '
        'Combo2
        '
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Combo2.Location = New System.Drawing.Point(77, 56)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(65, 20)
        Me.Combo2.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.Combo2, "学年を選択します（省略可）")
        '
        '_Text1_2
        '
        Me._Text1_2.AcceptsReturn = True
        Me._Text1_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Text1_2.Location = New System.Drawing.Point(143, 56)
        Me._Text1_2.MaxLength = 0
        Me._Text1_2.Name = "_Text1_2"
        Me._Text1_2.Size = New System.Drawing.Size(71, 19)
        Me._Text1_2.TabIndex = 34
        Me._Text1_2.Tag = 2
        Me.ToolTip1.SetToolTip(Me._Text1_2, "省略可、設定すると並べ替えや選択に利用できます")
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me._OptGaku_0)
        Me.Frame1.Controls.Add(Me._OptGaku_1)
        Me.Frame1.Controls.Add(Me._OptGaku_2)
        Me.Frame1.Controls.Add(Me._OptGaku_3)
        Me.Frame1.Controls.Add(Me._OptGaku_4)
        Me.Frame1.Controls.Add(Me._OptGaku_5)
        Me.Frame1.Location = New System.Drawing.Point(5, 82)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(283, 68)
        Me.Frame1.TabIndex = 35
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "学校"
        '
        '_OptGaku_0
        '
        Me._OptGaku_0.Location = New System.Drawing.Point(8, 18)
        Me._OptGaku_0.Name = "_OptGaku_0"
        Me._OptGaku_0.Size = New System.Drawing.Size(88, 18)
        Me._OptGaku_0.TabIndex = 0
        Me._OptGaku_0.TabStop = True
        Me._OptGaku_0.Tag = 0
        Me._OptGaku_0.Text = "小学"
        '
        '_OptGaku_1
        '
        Me._OptGaku_1.Location = New System.Drawing.Point(98, 18)
        Me._OptGaku_1.Name = "_OptGaku_1"
        Me._OptGaku_1.Size = New System.Drawing.Size(88, 18)
        Me._OptGaku_1.TabIndex = 1
        Me._OptGaku_1.TabStop = True
        Me._OptGaku_1.Tag = 1
        Me._OptGaku_1.Text = "中学"
        '
        '_OptGaku_2
        '
        Me._OptGaku_2.Location = New System.Drawing.Point(188, 18)
        Me._OptGaku_2.Name = "_OptGaku_2"
        Me._OptGaku_2.Size = New System.Drawing.Size(88, 18)
        Me._OptGaku_2.TabIndex = 2
        Me._OptGaku_2.TabStop = True
        Me._OptGaku_2.Tag = 2
        Me._OptGaku_2.Text = "高校"
        '
        '_OptGaku_3
        '
        Me._OptGaku_3.Location = New System.Drawing.Point(8, 42)
        Me._OptGaku_3.Name = "_OptGaku_3"
        Me._OptGaku_3.Size = New System.Drawing.Size(88, 18)
        Me._OptGaku_3.TabIndex = 3
        Me._OptGaku_3.TabStop = True
        Me._OptGaku_3.Tag = 3
        Me._OptGaku_3.Text = "高専"
        '
        '_OptGaku_4
        '
        Me._OptGaku_4.Location = New System.Drawing.Point(98, 42)
        Me._OptGaku_4.Name = "_OptGaku_4"
        Me._OptGaku_4.Size = New System.Drawing.Size(88, 18)
        Me._OptGaku_4.TabIndex = 4
        Me._OptGaku_4.TabStop = True
        Me._OptGaku_4.Tag = 4
        Me._OptGaku_4.Text = "大学"
        '
        '_OptGaku_5
        '
        Me._OptGaku_5.Location = New System.Drawing.Point(188, 42)
        Me._OptGaku_5.Name = "_OptGaku_5"
        Me._OptGaku_5.Size = New System.Drawing.Size(88, 18)
        Me._OptGaku_5.TabIndex = 5
        Me._OptGaku_5.TabStop = True
        Me._OptGaku_5.Tag = 5
        Me._OptGaku_5.Text = "学校以外"
        '
        'TabPage2
        '
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Check1)
        Me.TabPage2.Controls.Add(Me.Check3)
        Me.TabPage2.Controls.Add(Me.Check2DayWKEND)
        Me.TabPage2.Controls.Add(Me.CheckCareAFTN)
        Me.TabPage2.Controls.Add(Me.Check4)
        Me.TabPage2.Controls.Add(Me.Check2PerDay)
        Me.TabPage2.Controls.Add(Me.Check2PDEach)
        Me.TabPage2.Location = New System.Drawing.Point(4, 20)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(293, 156)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "個別オプション"
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Location = New System.Drawing.Point(6, 5)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(130, 14)
        Me.Check1.TabIndex = 44
        Me.Check1.Text = "授業としてカウントしない"
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Location = New System.Drawing.Point(6, 23)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(160, 14)
        Me.Check3.TabIndex = 45
        Me.Check3.Text = "２単位の時二日連続で配置しない"
        '
        'Check2DayWKEND
        '
        Me.Check2DayWKEND.AutoSize = True
        Me.Check2DayWKEND.Location = New System.Drawing.Point(34, 39)
        Me.Check2DayWKEND.Name = "Check2DayWKEND"
        Me.Check2DayWKEND.Size = New System.Drawing.Size(180, 14)
        Me.Check2DayWKEND.TabIndex = 46
        Me.Check2DayWKEND.Text = "週末曜日と週先頭曜日を連続可とする"
        '
        'CheckCareAFTN
        '
        Me.CheckCareAFTN.AutoSize = True
        Me.CheckCareAFTN.Location = New System.Drawing.Point(6, 57)
        Me.CheckCareAFTN.Name = "CheckCareAFTN"
        Me.CheckCareAFTN.Size = New System.Drawing.Size(160, 14)
        Me.CheckCareAFTN.TabIndex = 47
        Me.CheckCareAFTN.Text = "２単位以上の時一つは午前に配置"
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Location = New System.Drawing.Point(34, 73)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(100, 14)
        Me.Check4.TabIndex = 48
        Me.Check4.Text = "２単位の時のみ適用"
        Me.ToolTip1.SetToolTip(Me.Check4, "「２単位以上の時一つは午前に配置」オプションについて、２単位の時のみ適用します。")
        '
        'Check2PerDay
        '
        Me.Check2PerDay.AutoSize = True
        Me.Check2PerDay.Location = New System.Drawing.Point(6, 91)
        Me.Check2PerDay.Name = "Check2PerDay"
        Me.Check2PerDay.Size = New System.Drawing.Size(250, 14)
        Me.Check2PerDay.TabIndex = 49
        Me.Check2PerDay.Text = "一日に２度授業しない指定でも一日に２時限まで配置"
        '
        'Check2PDEach
        '
        Me.Check2PDEach.AutoSize = True
        Me.Check2PDEach.Location = New System.Drawing.Point(34, 107)
        Me.Check2PDEach.Name = "Check2PDEach"
        Me.Check2PDEach.Size = New System.Drawing.Size(170, 14)
        Me.Check2PDEach.TabIndex = 50
        Me.Check2PDEach.Text = "授業可能な日には必ず１単位は配置"
        Me.ToolTip1.SetToolTip(Me.Check2PDEach, "「一日に２度授業しない指定でも一日に２時限まで配置」オプションについて、授業可能な日に必ず１単位配置します。")
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel2.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(93, 192)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(305, 218)
        Me.Panel2.TabIndex = 2
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 95.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.PicJ, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Picture1, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PicY, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.198777!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 94.80122!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(305, 218)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'PicJ
        '
        Me.PicJ.BackColor = System.Drawing.SystemColors.Control
        Me.PicJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicJ.Location = New System.Drawing.Point(0, 14)
        Me.PicJ.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.PicJ.Name = "PicJ"
        Me.PicJ.Size = New System.Drawing.Size(15, 201)
        Me.PicJ.TabIndex = 55
        Me.PicJ.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicJ, "時限をクリックで時限単位に禁制をon/off")
        '
        'PicY
        '
        Me.PicY.BackColor = System.Drawing.SystemColors.Control
        Me.PicY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicY.Location = New System.Drawing.Point(18, 0)
        Me.PicY.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PicY.Name = "PicY"
        Me.PicY.Size = New System.Drawing.Size(284, 11)
        Me.PicY.TabIndex = 54
        Me.PicY.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicY, "曜日をクリックで曜日単位に禁制をon/off　")
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Picture1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Picture1.Location = New System.Drawing.Point(18, 14)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(284, 201)
        Me.Picture1.TabIndex = 12
        Me.Picture1.TabStop = False
        '
        'frmLessonS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(401, 413)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 25)
        Me.Name = "frmLessonS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "科目の詳細"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me._Picture2_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Picture2_41, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.PicJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTenav3))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me._Option4_12 = New System.Windows.Forms.RadioButton()
        Me._Option4_10 = New System.Windows.Forms.RadioButton()
        Me._Option4_7 = New System.Windows.Forms.RadioButton()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me._Check1_0 = New System.Windows.Forms.CheckBox()
        Me._Check1_1 = New System.Windows.Forms.CheckBox()
        Me._Check1_2 = New System.Windows.Forms.CheckBox()
        Me._Check1_3 = New System.Windows.Forms.CheckBox()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.PictIcon2 = New System.Windows.Forms.PictureBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me._Command2_1 = New System.Windows.Forms.Button()
        Me._Command2_0 = New System.Windows.Forms.Button()
        Me._Com1_0 = New System.Windows.Forms.Button()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.Vbar = New System.Windows.Forms.VScrollBar()
        Me.Hbar = New System.Windows.Forms.HScrollBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.PictIcon2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(273, 38)
        Me.Command6.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(301, 105)
        Me.Command6.TabIndex = 22
        Me.Command6.Text = "一手戻し"
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Location = New System.Drawing.Point(273, 150)
        Me.Command8.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(301, 105)
        Me.Command8.TabIndex = 21
        Me.Command8.Text = "一手戻しUndo"
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me._Option4_12)
        Me.Frame4.Controls.Add(Me._Option4_10)
        Me.Frame4.Controls.Add(Me._Option4_7)
        Me.Frame4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(1012, 178)
        Me.Frame4.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(420, 91)
        Me.Frame4.TabIndex = 17
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "文字サイズ"
        '
        '_Option4_12
        '
        Me._Option4_12.BackColor = System.Drawing.SystemColors.Control
        Me._Option4_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option4_12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Option4_12.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option4_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option4_12.Location = New System.Drawing.Point(21, 35)
        Me._Option4_12.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Option4_12.Name = "_Option4_12"
        Me._Option4_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_12.Size = New System.Drawing.Size(119, 42)
        Me._Option4_12.TabIndex = 20
        Me._Option4_12.TabStop = True
        Me._Option4_12.Tag = 12
        Me._Option4_12.Text = "大"
        Me._Option4_12.UseVisualStyleBackColor = False
        '
        '_Option4_10
        '
        Me._Option4_10.BackColor = System.Drawing.SystemColors.Control
        Me._Option4_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option4_10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Option4_10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option4_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option4_10.Location = New System.Drawing.Point(154, 35)
        Me._Option4_10.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Option4_10.Name = "_Option4_10"
        Me._Option4_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_10.Size = New System.Drawing.Size(119, 42)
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
        Me._Option4_7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option4_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option4_7.Location = New System.Drawing.Point(273, 35)
        Me._Option4_7.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Option4_7.Name = "_Option4_7"
        Me._Option4_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_7.Size = New System.Drawing.Size(119, 42)
        Me._Option4_7.TabIndex = 18
        Me._Option4_7.TabStop = True
        Me._Option4_7.Tag = 7
        Me._Option4_7.Text = "小"
        Me._Option4_7.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me._Check1_0)
        Me.Frame3.Controls.Add(Me._Check1_1)
        Me.Frame3.Controls.Add(Me._Check1_2)
        Me.Frame3.Controls.Add(Me._Check1_3)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(592, 10)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(399, 252)
        Me.Frame3.TabIndex = 12
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "表示項目"
        '
        '_Check1_0
        '
        Me._Check1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_0.Checked = True
        Me._Check1_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me._Check1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Check1_0.Location = New System.Drawing.Point(14, 42)
        Me._Check1_0.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Check1_0.Name = "_Check1_0"
        Me._Check1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_0.Size = New System.Drawing.Size(371, 49)
        Me._Check1_0.TabIndex = 16
        Me._Check1_0.Tag = 0
        Me._Check1_0.Text = "先生名/クラス名"
        Me._Check1_0.UseVisualStyleBackColor = False
        '
        '_Check1_1
        '
        Me._Check1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_1.Checked = True
        Me._Check1_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me._Check1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Check1_1.Location = New System.Drawing.Point(14, 94)
        Me._Check1_1.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Check1_1.Name = "_Check1_1"
        Me._Check1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_1.Size = New System.Drawing.Size(280, 49)
        Me._Check1_1.TabIndex = 15
        Me._Check1_1.Tag = 1
        Me._Check1_1.Text = "科目(選択)名"
        Me._Check1_1.UseVisualStyleBackColor = False
        '
        '_Check1_2
        '
        Me._Check1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Check1_2.Location = New System.Drawing.Point(14, 196)
        Me._Check1_2.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Check1_2.Name = "_Check1_2"
        Me._Check1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_2.Size = New System.Drawing.Size(259, 49)
        Me._Check1_2.TabIndex = 14
        Me._Check1_2.Tag = 2
        Me._Check1_2.Text = "授業ID"
        Me._Check1_2.UseVisualStyleBackColor = False
        '
        '_Check1_3
        '
        Me._Check1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Check1_3.Location = New System.Drawing.Point(14, 147)
        Me._Check1_3.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Check1_3.Name = "_Check1_3"
        Me._Check1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_3.Size = New System.Drawing.Size(371, 49)
        Me._Check1_3.TabIndex = 13
        Me._Check1_3.Tag = 3
        Me._Check1_3.Text = "教室名/クラス名"
        Me._Check1_3.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Location = New System.Drawing.Point(998, 18)
        Me.Command9.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(210, 63)
        Me.Command9.TabIndex = 11
        Me.Command9.Text = "横幅一杯"
        Me.Command9.UseVisualStyleBackColor = False
        '
        'PictIcon2
        '
        Me.PictIcon2.BackColor = System.Drawing.SystemColors.Window
        Me.PictIcon2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictIcon2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PictIcon2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PictIcon2.Location = New System.Drawing.Point(1880, 10)
        Me.PictIcon2.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.PictIcon2.Name = "PictIcon2"
        Me.PictIcon2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PictIcon2.Size = New System.Drawing.Size(63, 35)
        Me.PictIcon2.TabIndex = 10
        Me.PictIcon2.TabStop = False
        Me.PictIcon2.Visible = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Location = New System.Drawing.Point(1214, 18)
        Me.Command7.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(210, 63)
        Me.Command7.TabIndex = 9
        Me.Command7.Text = "全体表示"
        Me.Command7.UseVisualStyleBackColor = False
        '
        '_Command2_1
        '
        Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_1.Location = New System.Drawing.Point(1214, 88)
        Me._Command2_1.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Command2_1.Name = "_Command2_1"
        Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_1.Size = New System.Drawing.Size(210, 56)
        Me._Command2_1.TabIndex = 8
        Me._Command2_1.Tag = 1
        Me._Command2_1.Text = ">>|"
        Me._Command2_1.UseVisualStyleBackColor = False
        '
        '_Command2_0
        '
        Me._Command2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_0.Location = New System.Drawing.Point(998, 88)
        Me._Command2_0.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Command2_0.Name = "_Command2_0"
        Me._Command2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_0.Size = New System.Drawing.Size(210, 56)
        Me._Command2_0.TabIndex = 7
        Me._Command2_0.Tag = 0
        Me._Command2_0.Text = "|<<"
        Me._Command2_0.UseVisualStyleBackColor = False
        '
        '_Com1_0
        '
        Me._Com1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Com1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Com1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Com1_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Com1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Com1_0.Location = New System.Drawing.Point(18, 38)
        Me._Com1_0.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me._Com1_0.Name = "_Com1_0"
        Me._Com1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Com1_0.Size = New System.Drawing.Size(259, 147)
        Me._Com1_0.TabIndex = 6
        Me._Com1_0.Tag = 0
        Me._Com1_0.Text = "閉じる"
        Me._Com1_0.UseVisualStyleBackColor = False
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.Pic1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pic1.ForeColor = System.Drawing.Color.Black
        Me.Pic1.Location = New System.Drawing.Point(7, 291)
        Me.Pic1.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Pic1.MinimumSize = New System.Drawing.Size(30, 30)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pic1.Size = New System.Drawing.Size(2608, 1169)
        Me.Pic1.TabIndex = 5
        Me.Pic1.TabStop = False
        Me.Pic1.Tag = 0
        '
        'Vbar
        '
        Me.Vbar.Cursor = System.Windows.Forms.Cursors.Default
        Me.Vbar.Location = New System.Drawing.Point(2622, 284)
        Me.Vbar.Maximum = 32776
        Me.Vbar.Name = "Vbar"
        Me.Vbar.Size = New System.Drawing.Size(17, 427)
        Me.Vbar.TabIndex = 4
        Me.Vbar.Value = 1
        '
        'Hbar
        '
        Me.Hbar.Cursor = System.Windows.Forms.Cursors.Default
        Me.Hbar.Location = New System.Drawing.Point(0, 1467)
        Me.Hbar.Maximum = 32776
        Me.Hbar.Name = "Hbar"
        Me.Hbar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hbar.Size = New System.Drawing.Size(371, 17)
        Me.Hbar.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(18, 186)
        Me.Button1.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(259, 63)
        Me.Button1.TabIndex = 23
        Me.Button1.Tag = 0
        Me.Button1.Text = "タイル表示へ"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Hbar, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Pic1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Vbar, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(2639, 1484)
        Me.TableLayoutPanel1.TabIndex = 24
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Controls.Add(Me._Com1_0)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me._Command2_0)
        Me.Panel1.Controls.Add(Me.Command6)
        Me.Panel1.Controls.Add(Me._Command2_1)
        Me.Panel1.Controls.Add(Me.Command8)
        Me.Panel1.Controls.Add(Me.Command7)
        Me.Panel1.Controls.Add(Me.Frame4)
        Me.Panel1.Controls.Add(Me.PictIcon2)
        Me.Panel1.Controls.Add(Me.Frame3)
        Me.Panel1.Controls.Add(Me.Command9)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(2631, 276)
        Me.Panel1.TabIndex = 5
        '
        'frmTenav3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(336.0!, 336.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(2639, 1484)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 25)
        Me.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.MinimumSize = New System.Drawing.Size(1036, 490)
        Me.Name = "frmTenav3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "関連情報の一覧表示"
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        CType(Me.PictIcon2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' A new form is built after the old one is disposed, so the window can be reopened after
    ''' closing.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmTenav3
        Get
            ' The shared field holds one live form, so every access while that form is open
            ' returns the same object.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTenav3
            End If
            Return _instance
        End Get
    End Property
    'クリック枠の取得
    Private Function fRGuide(ByRef i As Integer, ByRef j As Integer, ByRef intSJ As Integer, ByRef Js As Integer) As Integer
        ' The ByRef arguments are only read here and never written back to the caller.
        Dim DD, HH, RN, MM, iFC, RoomNo As Integer
        ' In both arrays slot 0 is not a slot but the count, and slots 1 to the count hold
        ' matching day and hour pairs.
        Dim intDnum(50), intHnum(50) As Integer
        Dim i1, j1 As Integer
        ' Every early GoTo 1400 returns this 0.
        fRGuide = 0
        ' Because True is -1 in VB, -(i <> 0) is 1 for any nonzero i and 0 for i = 0, so column 0
        ' always maps to index 0. For example, i = 3 and Xstart = 5 give 7.
        i1 = (i + Xstart - 1) * -(i <> 0)
        ' DD and HH are the day and hour of the clicked column, read at the same index as i1.
        DD = intNarabiD((i + Xstart - 1) * -(i <> 0))
        HH = intNarabiH((i + Xstart - 1) * -(i <> 0))
        RN = 0
        Array.Clear(intDnum, 0, intDnum.Length)
        Array.Clear(intHnum, 0, intHnum.Length)
        ' An intSJ of 1 reads the lesson from JUGYO, and any other value reads it from Sentaku,
        ' both at index Js.
        If intSJ = 1 Then
            For MM = 1 To JUGYO(Js).numMAX
                ' RN becomes 1 when any of the lesson's entries falls on the clicked day and hour.
                If DD = JUGYO(Js).intDnum(MM) And
                                HH = JUGYO(Js).intHnum(MM) Then
                    RN = 1
                End If
                ' Only entries with a positive day and hour are recorded, so three such entries
                ' leave intDnum(0) at 3.
                If JUGYO(Js).intDnum(MM) > 0 And JUGYO(Js).intHnum(MM) > 0 Then
                    intDnum(0) = intDnum(0) + 1
                    intDnum(intDnum(0)) = JUGYO(Js).intDnum(MM)
                    intHnum(intDnum(0)) = JUGYO(Js).intHnum(MM)
                End If
            Next

        Else
            ' This loop builds the same match flag and slot list from Sentaku.
            For MM = 1 To Sentaku(Js).numMAX
                If DD = Sentaku(Js).intDnum(MM) And
                        HH = Sentaku(Js).intHnum(MM) Then
                    RN = 1
                End If
                If Sentaku(Js).intDnum(MM) > 0 And Sentaku(Js).intHnum(MM) > 0 Then
                    intDnum(0) = intDnum(0) + 1
                    intDnum(intDnum(0)) = Sentaku(Js).intDnum(MM)
                    intHnum(intDnum(0)) = Sentaku(Js).intHnum(MM)
                End If
            Next
        End If
        ' The result stays 0 unless the clicked slot is the TeDDS slot or one of the lesson's own
        ' scheduled slots.
        If (DD <> TeDDS.sDD Or HH <> TeDDS.sHH) And RN = 0 Then GoTo 1400
1388:
        ' Same mapping as the column: row 0 maps to index 0, otherwise j + Ystart - 1.
        j1 = (j + Ystart - 1) * -(j <> 0)
        ' vRoomNo(0, 0) is the last valid row index. Rows past it, or columns past 224, return 0.
        If j1 > vRoomNo(0, 0) Or i1 > 224 Then             '修正

            GoTo 1400
        End If
        ' Row 1 of vRoomNo maps the clicked row to the room number used by the capacity checks
        ' below.
        RoomNo = vRoomNo(1, j1)
        ' A status not listed below is returned unchanged as the guide code.
        iFC = TenaARI.iNM(DD, HH)
        ' For example, status 0 gives 10, 25 gives 6, and 99 gives 0, the same value the early
        ' exits return.
        Select Case TenaARI.iNM(DD, HH)
            Case 0 '0:×0   7:コース選択中 
                iFC = 10
            Case 10, 11 '10:見た目通り変更可　11:見た目通り変更不可
                iFC = 33
            Case 20, 22 '20:入られる変更可 
                ' Modes 2 and 5 give a different code from every other TeachTeNaMode value.
                If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                    iFC = 18
                Else
                    iFC = 26
                End If
            Case 21, 62, 63 '21:変更可　63:変更不可(オリジナルデータ)
                ' Gives 10 only while the room holds fewer entries than its intLEN and its option
                ' flag for the slot is 1.
                If InRoom2020(RoomNo).DDHH(DD)(HH).intNum(0) < Room(RoomNo).intLEN And Room(RoomNo).iOPT.iNM(DD, HH) = 1 Then
                    iFC = 10
                Else
                    iFC = 25
                End If
            Case 24
                If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                    iFC = 22
                Else
                    ' Outside modes 2 and 5, this writes status 21 back into TenaARI, so later
                    ' clicks on this slot take the 21 branch.
                    TenaARI.iNM(DD, HH) = 21
                    iFC = 25
                End If
            Case 25
                iFC = 6
            Case 27 '　当該時間帯の当該教員、クラスを空けて十分な授業時数がある
                ' Code 18 needs both mode 2 or 5 and gintOSIDASI at 0; failing either gives 3.
                If (TeachTeNaMode = 2 Or TeachTeNaMode = 5) And gintOSIDASI = 0 Then
                    iFC = 18
                Else
                    iFC = 3
                End If
            Case 30 '30:配置教員判定で講師以外''
                ' This is the same room capacity and option test as in the 21 branch.
                If InRoom2020(RoomNo).DDHH(DD)(HH).intNum(0) < Room(RoomNo).intLEN And Room(RoomNo).iOPT.iNM(DD, HH) = 1 Then
                    iFC = 10
                Else
                    iFC = 25
                End If
            Case 31, 32, 33
                ' Statuses 31 to 33, 36 to 40, 42 and 43 all give 34, while 35 alone gives 35.
                iFC = 34
            Case 35
                iFC = 35
            Case 36
                iFC = 34
            Case 37
                iFC = 34
            Case 38
                iFC = 34
            Case 39
                iFC = 34
            Case 40
                iFC = 34
            Case 42  'SQL代行対応
                iFC = 34
            Case 43  'SQL代行対応
                iFC = 34
            Case 51 ' SQLｲﾝｻｰﾄ 
                ' Statuses 51 to 54 all give 24.
                iFC = 24
            Case 52 ' SQLｲﾝｻｰﾄ 
                iFC = 24
            Case 53 ' SQLｲﾝｻｰﾄ 
                iFC = 24
            Case 54 ' SQLｲﾝｻｰﾄ 
                iFC = 24
            Case 99 ''都合により授業できない日
                iFC = 0
        End Select
        ' Only this path sets a nonzero result; the GoTo exits skip it and keep the 0 set at the
        ' start.
        fRGuide = iFC
1400:
    End Function


End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRoomS
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Picture3 As System.Windows.Forms.PictureBox
    Public WithEvents lblRoom As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _txtName_0 As REMOVEcrlfTextBox
    Public WithEvents _txtName_1 As REMOVEcrlfTextBox
    Public WithEvents _txtName_2 As REMOVEcrlfTextBox
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents TextLEN As REMOVEcrlfTextBox
    Public WithEvents PicY As System.Windows.Forms.PictureBox
    Public WithEvents PicJ As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRoomS))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Picture3 = New System.Windows.Forms.PictureBox()
        Me.lblRoom = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._txtName_0 = New BelneDex.REMOVEcrlfTextBox()
        Me._txtName_1 = New BelneDex.REMOVEcrlfTextBox()
        Me._txtName_2 = New BelneDex.REMOVEcrlfTextBox()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me.TextLEN = New BelneDex.REMOVEcrlfTextBox()
        Me.PicY = New System.Windows.Forms.PictureBox()
        Me.PicJ = New System.Windows.Forms.PictureBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command1.Location = New System.Drawing.Point(6, 3)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(67, 22)
        Me.Command1.TabIndex = 4
        Me.Command1.Text = "閉じる"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command4.Location = New System.Drawing.Point(6, 27)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(67, 20)
        Me.Command4.TabIndex = 5
        Me.Command4.Text = "次へ"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command5.Location = New System.Drawing.Point(6, 48)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(67, 20)
        Me.Command5.TabIndex = 6
        Me.Command5.Text = "前へ"
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Enabled = False
        Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command2.Location = New System.Drawing.Point(6, 74)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(67, 20)
        Me.Command2.TabIndex = 7
        Me.Command2.Text = "手直しへ"
        Me.ToolTip1.SetToolTip(Me.Command2, "禁制の設定と、配置済みの授業の表示を切り替えます")
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command7.Location = New System.Drawing.Point(6, 96)
        Me.Command7.Name = "Command7"
        Me.Command7.Size = New System.Drawing.Size(67, 20)
        Me.Command7.TabIndex = 8
        Me.Command7.Text = "カラー設定"
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.SystemColors.Control
        Me.Picture3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Picture3.Location = New System.Drawing.Point(6, 118)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.Size = New System.Drawing.Size(67, 14)
        Me.Picture3.TabIndex = 8
        Me.Picture3.TabStop = False
        '
        'lblRoom
        '
        Me.lblRoom.BackColor = System.Drawing.Color.Transparent
        Me.lblRoom.Location = New System.Drawing.Point(60, 140)
        Me.lblRoom.Name = "lblRoom"
        Me.lblRoom.Size = New System.Drawing.Size(9, 9)
        Me.lblRoom.TabIndex = 9
        Me.lblRoom.Text = "0"
        Me.lblRoom.UseMnemonic = False
        Me.lblRoom.Visible = False
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.Location = New System.Drawing.Point(7, 4)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.Size = New System.Drawing.Size(41, 12)
        Me._Label1_0.TabIndex = 10
        Me._Label1_0.Text = "教室名"
        Me._Label1_0.UseMnemonic = False
        '
        '_Label1_1
        '
        Me._Label1_1.AutoSize = True
        Me._Label1_1.Location = New System.Drawing.Point(83, 4)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.Size = New System.Drawing.Size(37, 12)
        Me._Label1_1.TabIndex = 11
        Me._Label1_1.Text = "略称１"
        Me._Label1_1.UseMnemonic = False
        '
        '_Label1_2
        '
        Me._Label1_2.AutoSize = True
        Me._Label1_2.Location = New System.Drawing.Point(153, 4)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.Size = New System.Drawing.Size(37, 12)
        Me._Label1_2.TabIndex = 12
        Me._Label1_2.Text = "略称２"
        Me._Label1_2.UseMnemonic = False
        '
        '_txtName_0
        '
        Me._txtName_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtName_0.Location = New System.Drawing.Point(5, 18)
        Me._txtName_0.Name = "_txtName_0"
        Me._txtName_0.Size = New System.Drawing.Size(72, 19)
        Me._txtName_0.TabIndex = 0
        Me._txtName_0.Tag = 0
        '
        '_txtName_1
        '
        Me._txtName_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtName_1.Location = New System.Drawing.Point(81, 18)
        Me._txtName_1.Name = "_txtName_1"
        Me._txtName_1.Size = New System.Drawing.Size(66, 19)
        Me._txtName_1.TabIndex = 1
        Me._txtName_1.Tag = 1
        '
        '_txtName_2
        '
        Me._txtName_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtName_2.Location = New System.Drawing.Point(151, 18)
        Me._txtName_2.Name = "_txtName_2"
        Me._txtName_2.Size = New System.Drawing.Size(66, 19)
        Me._txtName_2.TabIndex = 2
        Me._txtName_2.Tag = 2
        '
        '_Label1_3
        '
        Me._Label1_3.AutoSize = True
        Me._Label1_3.Location = New System.Drawing.Point(223, 4)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.Size = New System.Drawing.Size(57, 12)
        Me._Label1_3.TabIndex = 13
        Me._Label1_3.Text = "同時収容数"
        Me._Label1_3.UseMnemonic = False
        '
        'TextLEN
        '
        Me.TextLEN.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextLEN.Location = New System.Drawing.Point(225, 18)
        Me.TextLEN.Name = "TextLEN"
        Me.TextLEN.Size = New System.Drawing.Size(40, 19)
        Me.TextLEN.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.TextLEN, "同じ時限にこの教室で行える授業の数")
        '
        'PicY
        '
        Me.PicY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicY.Margin = New System.Windows.Forms.Padding(0)
        Me.PicY.Name = "PicY"
        Me.PicY.TabStop = False
        '
        'PicJ
        '
        Me.PicJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicJ.Margin = New System.Windows.Forms.Padding(0)
        Me.PicJ.Name = "PicJ"
        Me.PicJ.TabStop = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Picture1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Picture1.Margin = New System.Windows.Forms.Padding(0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picture1, "禁制の設定ではクリックで授業を置けない時限のon/offを切り替えます")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Command1)
        Me.Panel1.Controls.Add(Me.Command4)
        Me.Panel1.Controls.Add(Me.Command5)
        Me.Panel1.Controls.Add(Me.Command2)
        Me.Panel1.Controls.Add(Me.Command7)
        Me.Panel1.Controls.Add(Me.Picture3)
        Me.Panel1.Controls.Add(Me.lblRoom)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(80, 330)
        Me.Panel1.TabIndex = 20
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._Label1_0)
        Me.Panel2.Controls.Add(Me._Label1_1)
        Me.Panel2.Controls.Add(Me._Label1_2)
        Me.Panel2.Controls.Add(Me._txtName_0)
        Me.Panel2.Controls.Add(Me._txtName_1)
        Me.Panel2.Controls.Add(Me._txtName_2)
        Me.Panel2.Controls.Add(Me._Label1_3)
        Me.Panel2.Controls.Add(Me.TextLEN)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(340, 42)
        Me.Panel2.TabIndex = 21
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PicY, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PicJ, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Picture1, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 0, 4, 4)
        Me.TableLayoutPanel1.TabIndex = 22
        '
        'frmRoomS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(420, 330)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 25)
        Me.Name = "frmRoomS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "教室の詳細"
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

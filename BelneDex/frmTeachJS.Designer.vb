<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTeachJS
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
    Public WithEvents CheckSS As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LblTeach As System.Windows.Forms.Label
    Public WithEvents grdJyu As System.Windows.Forms.DataGridView
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTeachJS))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.CheckSS = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblTeach = New System.Windows.Forms.Label()
        Me.grdJyu = New System.Windows.Forms.DataGridView()
        CType(Me.grdJyu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.Location = New System.Drawing.Point(4, 4)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(56, 20)
        Me.Command1.TabIndex = 1
        Me.Command1.Text = "閉じる"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command4.Location = New System.Drawing.Point(64, 4)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(40, 18)
        Me.Command4.TabIndex = 2
        Me.Command4.Text = "次へ"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command5.Location = New System.Drawing.Point(107, 4)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(40, 18)
        Me.Command5.TabIndex = 3
        Me.Command5.Text = "前へ"
        Me.Command5.UseVisualStyleBackColor = False
        '
        'CheckSS
        '
        Me.CheckSS.BackColor = System.Drawing.SystemColors.Control
        Me.CheckSS.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckSS.Location = New System.Drawing.Point(12, 27)
        Me.CheckSS.Name = "CheckSS"
        Me.CheckSS.Size = New System.Drawing.Size(297, 17)
        Me.CheckSS.TabIndex = 4
        Me.CheckSS.Text = "選択合同展開ＴＴ授業の内訳を複数行で全て表示する"
        Me.CheckSS.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(160, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "合計授業時間"
        '
        'LblTeach
        '
        Me.LblTeach.BackColor = System.Drawing.Color.Transparent
        Me.LblTeach.Location = New System.Drawing.Point(16, 56)
        Me.LblTeach.Name = "LblTeach"
        Me.LblTeach.Size = New System.Drawing.Size(9, 9)
        Me.LblTeach.TabIndex = 6
        Me.LblTeach.Text = "0"
        Me.LblTeach.UseMnemonic = False
        Me.LblTeach.Visible = False
        '
        'grdJyu
        '
        Me.grdJyu.AllowUserToAddRows = False
        Me.grdJyu.AllowUserToDeleteRows = False
        Me.grdJyu.AllowUserToResizeRows = False
        Me.grdJyu.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdJyu.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdJyu.ColumnHeadersVisible = False
        Me.grdJyu.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grdJyu.Location = New System.Drawing.Point(4, 48)
        Me.grdJyu.Name = "grdJyu"
        Me.grdJyu.ReadOnly = True
        Me.grdJyu.RowHeadersVisible = False
        Me.grdJyu.RowTemplate.Height = 21
        Me.grdJyu.Size = New System.Drawing.Size(376, 237)
        Me.grdJyu.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.grdJyu, "行をダブルクリックすると授業や選択・合同・展開・ＴＴ授業のウインドウを開きます")
        '
        'frmTeachJS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(384, 289)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.CheckSS)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grdJyu)
        Me.Controls.Add(Me.LblTeach)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 25)
        Me.Name = "frmTeachJS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "先生の詳細"
        CType(Me.grdJyu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMerOption
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CheckDB As System.Windows.Forms.CheckBox
    Public WithEvents Checkdbl As System.Windows.Forms.CheckBox
    Public WithEvents CheckSAdd As System.Windows.Forms.CheckBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents CheckT As System.Windows.Forms.CheckBox
    Public WithEvents CheckL As System.Windows.Forms.CheckBox
    Public WithEvents CheckR As System.Windows.Forms.CheckBox
    Public WithEvents CheckC As System.Windows.Forms.CheckBox
    Public WithEvents CheckAdd As System.Windows.Forms.CheckBox
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Picture1_0 As System.Windows.Forms.Panel
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMerOption))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckDB = New System.Windows.Forms.CheckBox
        Me.Checkdbl = New System.Windows.Forms.CheckBox
        Me.CheckSAdd = New System.Windows.Forms.CheckBox
        Me.CheckT = New System.Windows.Forms.CheckBox
        Me.CheckL = New System.Windows.Forms.CheckBox
        Me.CheckR = New System.Windows.Forms.CheckBox
        Me.CheckC = New System.Windows.Forms.CheckBox
        Me.CheckAdd = New System.Windows.Forms.CheckBox
        Me.Command1 = New System.Windows.Forms.Button
        Me._Picture1_0 = New System.Windows.Forms.Panel
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Picture1_0.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckDB
        '
        Me.CheckDB.BackColor = System.Drawing.SystemColors.Control
        Me.CheckDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckDB.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckDB.Location = New System.Drawing.Point(16, 168)
        Me.CheckDB.Name = "CheckDB"
        Me.CheckDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckDB.Size = New System.Drawing.Size(297, 17)
        Me.CheckDB.TabIndex = 10
        Me.CheckDB.Text = "結合の結果、同時限に重複する授業は、残り駒にする"
        Me.ToolTip1.SetToolTip(Me.CheckDB, "チェックをつけると有効になります")
        Me.CheckDB.UseVisualStyleBackColor = False
        '
        'Checkdbl
        '
        Me.Checkdbl.BackColor = System.Drawing.SystemColors.Control
        Me.Checkdbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkdbl.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Checkdbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkdbl.Location = New System.Drawing.Point(16, 152)
        Me.Checkdbl.Name = "Checkdbl"
        Me.Checkdbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkdbl.Size = New System.Drawing.Size(297, 17)
        Me.Checkdbl.TabIndex = 9
        Me.Checkdbl.Text = "結合の結果、同時限に重複して配置される場合に警告する"
        Me.ToolTip1.SetToolTip(Me.Checkdbl, "チェックをつけると有効になります")
        Me.Checkdbl.UseVisualStyleBackColor = False
        '
        'CheckSAdd
        '
        Me.CheckSAdd.BackColor = System.Drawing.SystemColors.Control
        Me.CheckSAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckSAdd.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckSAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckSAdd.Location = New System.Drawing.Point(16, 56)
        Me.CheckSAdd.Name = "CheckSAdd"
        Me.CheckSAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckSAdd.Size = New System.Drawing.Size(281, 17)
        Me.CheckSAdd.TabIndex = 8
        Me.CheckSAdd.Text = "結合処理で、同じ名称の選択授業は追加しない"
        Me.ToolTip1.SetToolTip(Me.CheckSAdd, "チェックをつけると有効になります")
        Me.CheckSAdd.UseVisualStyleBackColor = False
        '
        'CheckT
        '
        Me.CheckT.BackColor = System.Drawing.SystemColors.Control
        Me.CheckT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckT.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckT.Location = New System.Drawing.Point(16, 128)
        Me.CheckT.Name = "CheckT"
        Me.CheckT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckT.Size = New System.Drawing.Size(273, 17)
        Me.CheckT.TabIndex = 6
        Me.CheckT.Text = "同じ名前の先生は同一の先生として扱う"
        Me.ToolTip1.SetToolTip(Me.CheckT, "チェックをつけると有効になります")
        Me.CheckT.UseVisualStyleBackColor = False
        '
        'CheckL
        '
        Me.CheckL.BackColor = System.Drawing.SystemColors.Control
        Me.CheckL.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckL.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckL.Location = New System.Drawing.Point(16, 112)
        Me.CheckL.Name = "CheckL"
        Me.CheckL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckL.Size = New System.Drawing.Size(273, 17)
        Me.CheckL.TabIndex = 5
        Me.CheckL.Text = "同じ名前の科目は同一の科目として扱う"
        Me.ToolTip1.SetToolTip(Me.CheckL, "チェックをつけると有効になります")
        Me.CheckL.UseVisualStyleBackColor = False
        '
        'CheckR
        '
        Me.CheckR.BackColor = System.Drawing.SystemColors.Control
        Me.CheckR.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckR.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckR.Location = New System.Drawing.Point(16, 96)
        Me.CheckR.Name = "CheckR"
        Me.CheckR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckR.Size = New System.Drawing.Size(273, 17)
        Me.CheckR.TabIndex = 4
        Me.CheckR.Text = "同じ名前の教室は同一の教室として扱う"
        Me.ToolTip1.SetToolTip(Me.CheckR, "チェックをつけると有効になります")
        Me.CheckR.UseVisualStyleBackColor = False
        '
        'CheckC
        '
        Me.CheckC.BackColor = System.Drawing.SystemColors.Control
        Me.CheckC.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckC.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckC.Location = New System.Drawing.Point(16, 80)
        Me.CheckC.Name = "CheckC"
        Me.CheckC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckC.Size = New System.Drawing.Size(249, 17)
        Me.CheckC.TabIndex = 3
        Me.CheckC.Text = "同じ名前のクラスは同一のクラスとして扱う"
        Me.ToolTip1.SetToolTip(Me.CheckC, "チェックをつけると有効になります")
        Me.CheckC.UseVisualStyleBackColor = False
        '
        'CheckAdd
        '
        Me.CheckAdd.BackColor = System.Drawing.SystemColors.Control
        Me.CheckAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckAdd.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckAdd.Location = New System.Drawing.Point(16, 40)
        Me.CheckAdd.Name = "CheckAdd"
        Me.CheckAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckAdd.Size = New System.Drawing.Size(281, 17)
        Me.CheckAdd.TabIndex = 2
        Me.CheckAdd.Text = "結合処理で、全く同じ内容の授業は追加しない"
        Me.ToolTip1.SetToolTip(Me.CheckAdd, "チェックをつけると有効になります")
        Me.CheckAdd.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(224, 4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(73, 25)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "閉じる"
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_Picture1_0
        '
        Me._Picture1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture1_0.Controls.Add(Me._Label1_0)
        Me._Picture1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Picture1_0.Location = New System.Drawing.Point(8, 4)
        Me._Picture1_0.Name = "_Picture1_0"
        Me._Picture1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture1_0.Size = New System.Drawing.Size(81, 25)
        Me._Picture1_0.TabIndex = 0
        Me._Picture1_0.TabStop = True
        Me._Picture1_0.Tag = 0
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.Color.Transparent
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(8, 7)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(53, 12)
        Me._Label1_0.TabIndex = 1
        Me._Label1_0.Tag = 0
        Me._Label1_0.Text = "結合処理"
        '
        'frmMerOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(311, 198)
        Me.Controls.Add(Me.CheckDB)
        Me.Controls.Add(Me.Checkdbl)
        Me.Controls.Add(Me.CheckSAdd)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.CheckT)
        Me.Controls.Add(Me.CheckL)
        Me.Controls.Add(Me.CheckR)
        Me.Controls.Add(Me.CheckC)
        Me.Controls.Add(Me.CheckAdd)
        Me.Controls.Add(Me._Picture1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Name = "frmMOption"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "結合オプション設定"
        Me._Picture1_0.ResumeLayout(False)
        Me._Picture1_0.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class

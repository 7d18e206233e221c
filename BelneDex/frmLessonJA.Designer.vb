<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLessonJA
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents _Command3_3 As System.Windows.Forms.Button
    Public WithEvents _Command3_2 As System.Windows.Forms.Button
    Public WithEvents _Command3_1 As System.Windows.Forms.Button
    Public WithEvents _Command3_0 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLessonJA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command6 = New System.Windows.Forms.Button()
        Me._Command3_3 = New System.Windows.Forms.Button()
        Me._Command3_2 = New System.Windows.Forms.Button()
        Me._Command3_1 = New System.Windows.Forms.Button()
        Me._Command3_0 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(74, 4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(50, 20)
        Me.Command6.TabIndex = 6
        Me.Command6.Text = "検 索"
        Me.ToolTip1.SetToolTip(Me.Command6, "科目名称を検索し検索文字列が含まれている科目の詳細ウインドウを開きます")
        Me.Command6.UseVisualStyleBackColor = False
        '
        '_Command3_3
        '
        Me._Command3_3.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command3_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command3_3.Location = New System.Drawing.Point(296, 4)
        Me._Command3_3.Name = "_Command3_3"
        Me._Command3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command3_3.Size = New System.Drawing.Size(50, 20)
        Me._Command3_3.TabIndex = 4
        Me._Command3_3.Tag = "3"
        Me._Command3_3.Text = "縮 小"
        Me._Command3_3.UseVisualStyleBackColor = False
        '
        '_Command3_2
        '
        Me._Command3_2.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command3_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command3_2.Location = New System.Drawing.Point(240, 4)
        Me._Command3_2.Name = "_Command3_2"
        Me._Command3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command3_2.Size = New System.Drawing.Size(50, 20)
        Me._Command3_2.TabIndex = 3
        Me._Command3_2.Tag = "2"
        Me._Command3_2.Text = "拡 大"
        Me._Command3_2.UseVisualStyleBackColor = False
        '
        '_Command3_1
        '
        Me._Command3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command3_1.Location = New System.Drawing.Point(184, 4)
        Me._Command3_1.Name = "_Command3_1"
        Me._Command3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command3_1.Size = New System.Drawing.Size(50, 20)
        Me._Command3_1.TabIndex = 2
        Me._Command3_1.Tag = "1"
        Me._Command3_1.Text = "前 頁"
        Me._Command3_1.UseVisualStyleBackColor = False
        '
        '_Command3_0
        '
        Me._Command3_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command3_0.Location = New System.Drawing.Point(128, 4)
        Me._Command3_0.Name = "_Command3_0"
        Me._Command3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command3_0.Size = New System.Drawing.Size(50, 20)
        Me._Command3_0.TabIndex = 1
        Me._Command3_0.Tag = "0"
        Me._Command3_0.Text = "次 頁"
        Me._Command3_0.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(4, 4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(65, 20)
        Me.Command1.TabIndex = 0
        Me.Command1.Text = "閉じる"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'frmLessonJA
        '
        Me.AcceptButton = Me._Command3_0
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(380, 245)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me._Command3_3)
        Me.Controls.Add(Me._Command3_2)
        Me.Controls.Add(Me._Command3_1)
        Me.Controls.Add(Me._Command3_0)
        Me.Controls.Add(Me.Command1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 25)
        Me.Name = "frmLessonJA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "科目別の授業"
        Me.ResumeLayout(False)

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNOKORI
#Region "Windows フォーム デザイナによって生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
		Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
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
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents _Command2_4 As System.Windows.Forms.Button
    Public WithEvents _Command2_3 As System.Windows.Forms.Button
    Public WithEvents _Command2_2 As System.Windows.Forms.Button
    Public WithEvents _Command2_1 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です
    '変更するには、Windows フォーム デザイナを使用して行ってください。
    Public Command2() As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command3 = New System.Windows.Forms.Button()
        Me._Command2_4 = New System.Windows.Forms.Button()
        Me._Command2_3 = New System.Windows.Forms.Button()
        Me._Command2_2 = New System.Windows.Forms.Button()
        Me._Command2_1 = New System.Windows.Forms.Button()
        Me._Command2_0 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.grdNokori = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.grdNokori, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(67, 3)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(73, 25)
        Me.Command3.TabIndex = 6
        Me.Command3.Text = "残り駒処理"
        Me.ToolTip1.SetToolTip(Me.Command3, "残り駒の駒入れを一巡だけ試行します")
        Me.Command3.UseVisualStyleBackColor = False
        '
        '_Command2_4
        '
        Me._Command2_4.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_4.Location = New System.Drawing.Point(371, 3)
        Me._Command2_4.Name = "_Command2_4"
        Me._Command2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_4.Size = New System.Drawing.Size(55, 25)
        Me._Command2_4.TabIndex = 5
        Me._Command2_4.Tag = 4
        Me._Command2_4.Text = "先生順"
        Me.ToolTip1.SetToolTip(Me._Command2_4, "残り駒を先生順に並べ替えます")
        Me._Command2_4.UseVisualStyleBackColor = False
        '
        '_Command2_3
        '
        Me._Command2_3.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_3.Location = New System.Drawing.Point(316, 3)
        Me._Command2_3.Name = "_Command2_3"
        Me._Command2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_3.Size = New System.Drawing.Size(55, 25)
        Me._Command2_3.TabIndex = 4
        Me._Command2_3.Tag = 3
        Me._Command2_3.Text = "科目順"
        Me.ToolTip1.SetToolTip(Me._Command2_3, "残り駒を科目順に並べ替えます")
        Me._Command2_3.UseVisualStyleBackColor = False
        '
        '_Command2_2
        '
        Me._Command2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_2.Location = New System.Drawing.Point(261, 3)
        Me._Command2_2.Name = "_Command2_2"
        Me._Command2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_2.Size = New System.Drawing.Size(55, 25)
        Me._Command2_2.TabIndex = 3
        Me._Command2_2.Tag = 2
        Me._Command2_2.Text = "教室順"
        Me.ToolTip1.SetToolTip(Me._Command2_2, "残り駒を教室順に並べ替えます")
        Me._Command2_2.UseVisualStyleBackColor = False
        '
        '_Command2_1
        '
        Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_1.Location = New System.Drawing.Point(206, 3)
        Me._Command2_1.Name = "_Command2_1"
        Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_1.Size = New System.Drawing.Size(55, 25)
        Me._Command2_1.TabIndex = 2
        Me._Command2_1.Tag = 1
        Me._Command2_1.Text = "クラス順"
        Me.ToolTip1.SetToolTip(Me._Command2_1, "残り駒をクラス順に並べ替えます")
        Me._Command2_1.UseVisualStyleBackColor = False
        '
        '_Command2_0
        '
        Me._Command2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_0.Location = New System.Drawing.Point(426, 3)
        Me._Command2_0.Name = "_Command2_0"
        Me._Command2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_0.Size = New System.Drawing.Size(50, 25)
        Me._Command2_0.TabIndex = 9
        Me._Command2_0.Tag = "0"
        Me._Command2_0.Text = "授業種別"
        Me.ToolTip1.SetToolTip(Me._Command2_0, "残り駒を先生順に並べ替えます")
        Me._Command2_0.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(140, 3)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(61, 25)
        Me.Command4.TabIndex = 7
        Me.Command4.Text = "ｵﾌﾟｼｮﾝ"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(3, 3)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(60, 25)
        Me.Command1.TabIndex = 0
        Me.Command1.Text = "閉じる"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'grdNokori
        '
        Me.grdNokori.AllowUserToAddRows = False
        Me.grdNokori.AllowUserToDeleteRows = False
        Me.grdNokori.AllowUserToResizeRows = False
        Me.grdNokori.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdNokori.ColumnHeadersVisible = False
        Me.grdNokori.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdNokori.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grdNokori.Location = New System.Drawing.Point(3, 40)
        Me.grdNokori.Name = "grdNokori"
        Me.grdNokori.RowHeadersVisible = False
        Me.grdNokori.RowTemplate.Height = 21
        Me.grdNokori.Size = New System.Drawing.Size(497, 333)
        Me.grdNokori.TabIndex = 8
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.grdNokori, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(503, 376)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.Command1)
        Me.Panel1.Controls.Add(Me._Command2_0)
        Me.Panel1.Controls.Add(Me._Command2_1)
        Me.Panel1.Controls.Add(Me._Command2_2)
        Me.Panel1.Controls.Add(Me.Command4)
        Me.Panel1.Controls.Add(Me._Command2_3)
        Me.Panel1.Controls.Add(Me.Command3)
        Me.Panel1.Controls.Add(Me._Command2_4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(497, 31)
        Me.Panel1.TabIndex = 0
        '
        'frmNOKORI
        '
        Me.AcceptButton = Me.Command1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(503, 376)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 25)
        Me.Name = "frmNOKORI"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "現在の残り駒"
        CType(Me.grdNokori, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grdNokori As System.Windows.Forms.DataGridView
    Public WithEvents _Command2_0 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreView
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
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
    Public WithEvents _Command1_0 As System.Windows.Forms.Button
    Public WithEvents _Command1_1 As System.Windows.Forms.Button
    Public WithEvents _Command1_2 As System.Windows.Forms.Button
    Public WithEvents _Command1_3 As System.Windows.Forms.Button
    Public WithEvents _Command1_4 As System.Windows.Forms.Button
    Public WithEvents _Command1_5 As System.Windows.Forms.Button
    Public WithEvents CheckZoom As System.Windows.Forms.CheckBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents setti As System.Windows.Forms.GroupBox
    Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_5 As System.Windows.Forms.RadioButton
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents _Command2_2 As System.Windows.Forms.Button
    Public WithEvents _Command2_1 As System.Windows.Forms.Button
    Public WithEvents _Command2_0 As System.Windows.Forms.Button
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents PicPreview As ScrollPrintPreviewControl
    Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreView))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me._Command1_0 = New System.Windows.Forms.Button
        Me._Command1_1 = New System.Windows.Forms.Button
        Me._Command1_2 = New System.Windows.Forms.Button
        Me._Command1_3 = New System.Windows.Forms.Button
        Me._Command1_4 = New System.Windows.Forms.Button
        Me._Command1_5 = New System.Windows.Forms.Button
        Me.CheckZoom = New System.Windows.Forms.CheckBox
        Me.Command3 = New System.Windows.Forms.Button
        Me.setti = New System.Windows.Forms.GroupBox
        Me._Option2_0 = New System.Windows.Forms.RadioButton
        Me._Option2_1 = New System.Windows.Forms.RadioButton
        Me._Option2_2 = New System.Windows.Forms.RadioButton
        Me._Option2_3 = New System.Windows.Forms.RadioButton
        Me._Option2_4 = New System.Windows.Forms.RadioButton
        Me._Option2_5 = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me._Command2_2 = New System.Windows.Forms.Button
        Me._Command2_1 = New System.Windows.Forms.Button
        Me._Command2_0 = New System.Windows.Forms.Button
        Me.Command11 = New System.Windows.Forms.Button
        Me.PicPreview = New BelneDex.ScrollPrintPreviewControl
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.setti.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '_Command1_0
        '
        Me._Command1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_0.Location = New System.Drawing.Point(23, 184)
        Me._Command1_0.Name = "_Command1_0"
        Me._Command1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_0.Size = New System.Drawing.Size(17, 17)
        Me._Command1_0.TabIndex = 31
        Me._Command1_0.Tag = 0
        Me._Command1_0.Text = "∧"
        Me._Command1_0.UseVisualStyleBackColor = False
        '
        '_Command1_1
        '
        Me._Command1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_1.Location = New System.Drawing.Point(23, 208)
        Me._Command1_1.Name = "_Command1_1"
        Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_1.Size = New System.Drawing.Size(17, 17)
        Me._Command1_1.TabIndex = 30
        Me._Command1_1.Tag = 1
        Me._Command1_1.Text = "∨"
        Me._Command1_1.UseVisualStyleBackColor = False
        '
        '_Command1_2
        '
        Me._Command1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_2.Location = New System.Drawing.Point(4, 195)
        Me._Command1_2.Name = "_Command1_2"
        Me._Command1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_2.Size = New System.Drawing.Size(17, 17)
        Me._Command1_2.TabIndex = 29
        Me._Command1_2.Tag = 2
        Me._Command1_2.Text = "＜"
        Me._Command1_2.UseVisualStyleBackColor = False
        '
        '_Command1_3
        '
        Me._Command1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_3.Location = New System.Drawing.Point(44, 195)
        Me._Command1_3.Name = "_Command1_3"
        Me._Command1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_3.Size = New System.Drawing.Size(17, 17)
        Me._Command1_3.TabIndex = 28
        Me._Command1_3.Tag = 3
        Me._Command1_3.Text = "＞"
        Me._Command1_3.UseVisualStyleBackColor = False
        '
        '_Command1_4
        '
        Me._Command1_4.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_4.Location = New System.Drawing.Point(71, 184)
        Me._Command1_4.Name = "_Command1_4"
        Me._Command1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_4.Size = New System.Drawing.Size(17, 17)
        Me._Command1_4.TabIndex = 27
        Me._Command1_4.Tag = 4
        Me._Command1_4.Text = "拡"
        Me._Command1_4.UseVisualStyleBackColor = False
        '
        '_Command1_5
        '
        Me._Command1_5.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_5.Location = New System.Drawing.Point(71, 208)
        Me._Command1_5.Name = "_Command1_5"
        Me._Command1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_5.Size = New System.Drawing.Size(17, 17)
        Me._Command1_5.TabIndex = 26
        Me._Command1_5.Tag = 5
        Me._Command1_5.Text = "縮"
        Me._Command1_5.UseVisualStyleBackColor = False
        '
        'CheckZoom
        '
        Me.CheckZoom.BackColor = System.Drawing.SystemColors.Control
        Me.CheckZoom.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckZoom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckZoom.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckZoom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckZoom.Location = New System.Drawing.Point(5, 168)
        Me.CheckZoom.Name = "CheckZoom"
        Me.CheckZoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckZoom.Size = New System.Drawing.Size(91, 14)
        Me.CheckZoom.TabIndex = 25
        Me.CheckZoom.Text = "一部を拡大表示"
        Me.CheckZoom.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(9, 136)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(81, 25)
        Me.Command3.TabIndex = 24
        Me.Command3.Text = "全画面表示"
        Me.Command3.UseVisualStyleBackColor = False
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
        Me.setti.Controls.Add(Me.Label9)
        Me.setti.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.setti.ForeColor = System.Drawing.SystemColors.ControlText
        Me.setti.Location = New System.Drawing.Point(3, 231)
        Me.setti.Name = "setti"
        Me.setti.Padding = New System.Windows.Forms.Padding(0)
        Me.setti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.setti.Size = New System.Drawing.Size(92, 177)
        Me.setti.TabIndex = 23
        Me.setti.TabStop = False
        Me.setti.Text = "印刷設定の選択"
        '
        '_Option2_0
        '
        Me._Option2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_0.Location = New System.Drawing.Point(8, 16)
        Me._Option2_0.Name = "_Option2_0"
        Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_0.Size = New System.Drawing.Size(80, 20)
        Me._Option2_0.TabIndex = 10
        Me._Option2_0.Tag = 0
        Me._Option2_0.Text = "印刷設定1"
        Me._Option2_0.UseVisualStyleBackColor = False
        '
        '_Option2_1
        '
        Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_1.Location = New System.Drawing.Point(8, 41)
        Me._Option2_1.Name = "_Option2_1"
        Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_1.Size = New System.Drawing.Size(80, 20)
        Me._Option2_1.TabIndex = 9
        Me._Option2_1.Tag = 1
        Me._Option2_1.Text = "印刷設定2"
        Me._Option2_1.UseVisualStyleBackColor = False
        '
        '_Option2_2
        '
        Me._Option2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_2.Location = New System.Drawing.Point(8, 66)
        Me._Option2_2.Name = "_Option2_2"
        Me._Option2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_2.Size = New System.Drawing.Size(80, 20)
        Me._Option2_2.TabIndex = 8
        Me._Option2_2.Tag = 2
        Me._Option2_2.Text = "印刷設定3"
        Me._Option2_2.UseVisualStyleBackColor = False
        '
        '_Option2_3
        '
        Me._Option2_3.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option2_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_3.Location = New System.Drawing.Point(8, 90)
        Me._Option2_3.Name = "_Option2_3"
        Me._Option2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_3.Size = New System.Drawing.Size(80, 20)
        Me._Option2_3.TabIndex = 7
        Me._Option2_3.Tag = 3
        Me._Option2_3.Text = "印刷設定4"
        Me._Option2_3.UseVisualStyleBackColor = False
        '
        '_Option2_4
        '
        Me._Option2_4.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option2_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_4.Location = New System.Drawing.Point(8, 115)
        Me._Option2_4.Name = "_Option2_4"
        Me._Option2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_4.Size = New System.Drawing.Size(80, 20)
        Me._Option2_4.TabIndex = 6
        Me._Option2_4.Tag = 4
        Me._Option2_4.Text = "印刷設定5"
        Me._Option2_4.UseVisualStyleBackColor = False
        '
        '_Option2_5
        '
        Me._Option2_5.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option2_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_5.Location = New System.Drawing.Point(8, 140)
        Me._Option2_5.Name = "_Option2_5"
        Me._Option2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_5.Size = New System.Drawing.Size(80, 20)
        Me._Option2_5.TabIndex = 5
        Me._Option2_5.Tag = 5
        Me._Option2_5.Text = "印刷設定6"
        Me._Option2_5.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Location = New System.Drawing.Point(40, 165)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(30, 10)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "　1 頁"
        Me.Label9.UseMnemonic = False
        '
        '_Command2_2
        '
        Me._Command2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_2.Enabled = False
        Me._Command2_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_2.Location = New System.Drawing.Point(9, 104)
        Me._Command2_2.Name = "_Command2_2"
        Me._Command2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_2.Size = New System.Drawing.Size(81, 25)
        Me._Command2_2.TabIndex = 22
        Me._Command2_2.Tag = 2
        Me._Command2_2.Text = "前頁"
        Me._Command2_2.UseVisualStyleBackColor = False
        '
        '_Command2_1
        '
        Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_1.Location = New System.Drawing.Point(9, 72)
        Me._Command2_1.Name = "_Command2_1"
        Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_1.Size = New System.Drawing.Size(81, 25)
        Me._Command2_1.TabIndex = 21
        Me._Command2_1.Tag = 1
        Me._Command2_1.Text = "次頁"
        Me._Command2_1.UseVisualStyleBackColor = False
        '
        '_Command2_0
        '
        Me._Command2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command2_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Command2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command2_0.Location = New System.Drawing.Point(9, 40)
        Me._Command2_0.Name = "_Command2_0"
        Me._Command2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command2_0.Size = New System.Drawing.Size(81, 25)
        Me._Command2_0.TabIndex = 20
        Me._Command2_0.Tag = 0
        Me._Command2_0.Text = "印刷"
        Me._Command2_0.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Location = New System.Drawing.Point(9, 8)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(81, 25)
        Me.Command11.TabIndex = 19
        Me.Command11.Text = "閉じる"
        Me.Command11.UseVisualStyleBackColor = False
        '
        'PicPreview
        '
        Me.PicPreview.BackgroundImage = CType(resources.GetObject("PicPreview.BackgroundImage"), System.Drawing.Image)
        Me.PicPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicPreview.Location = New System.Drawing.Point(0, 0)
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.Size = New System.Drawing.Size(767, 456)
        Me.PicPreview.TabIndex = 23
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(874, 460)
        Me.TableLayoutPanel1.TabIndex = 24
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me._Command1_0)
        Me.Panel1.Controls.Add(Me.Command11)
        Me.Panel1.Controls.Add(Me._Command1_1)
        Me.Panel1.Controls.Add(Me._Command2_0)
        Me.Panel1.Controls.Add(Me._Command1_2)
        Me.Panel1.Controls.Add(Me._Command2_1)
        Me.Panel1.Controls.Add(Me._Command1_3)
        Me.Panel1.Controls.Add(Me._Command2_2)
        Me.Panel1.Controls.Add(Me._Command1_4)
        Me.Panel1.Controls.Add(Me.setti)
        Me.Panel1.Controls.Add(Me._Command1_5)
        Me.Panel1.Controls.Add(Me.Command3)
        Me.Panel1.Controls.Add(Me.CheckZoom)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(99, 456)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PicPreview)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(105, 2)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(767, 456)
        Me.Panel2.TabIndex = 1
        '
        'frmPreView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(874, 460)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 25)
        Me.Name = "frmPreView"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "印刷 ＆ プレビュー"
        Me.setti.ResumeLayout(False)
        Me.setti.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

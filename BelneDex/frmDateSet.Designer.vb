<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDateSet
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _Command2_3 As System.Windows.Forms.Button
	Public WithEvents _Command_0 As System.Windows.Forms.Button
	Public WithEvents _Command_1 As System.Windows.Forms.Button
	Public WithEvents _Command_2 As System.Windows.Forms.Button
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _Command2_1 As System.Windows.Forms.Button
	Public WithEvents _Command2_2 As System.Windows.Forms.Button
	Public WithEvents Text4 As REMOVEcrlfTextBox
	Public WithEvents GridYoubi As System.Windows.Forms.DataGridView
	Public WithEvents GridJigen As System.Windows.Forms.DataGridView
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public Command_Renamed As System.Windows.Forms.Button()
	Public Command2 As System.Windows.Forms.Button()
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDateSet))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._Command_0 = New System.Windows.Forms.Button
		Me._Command_1 = New System.Windows.Forms.Button
		Me._Command_2 = New System.Windows.Forms.Button
		Me._Command2_3 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me._Command2_1 = New System.Windows.Forms.Button
		Me._Command2_2 = New System.Windows.Forms.Button
		Me.Text4 = New REMOVEcrlfTextBox
		Me.GridYoubi = New System.Windows.Forms.DataGridView
		Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.GridJigen = New System.Windows.Forms.DataGridView
		Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		CType(Me.GridYoubi, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridJigen, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_Command_0
		'
		Me._Command_0.BackColor = System.Drawing.SystemColors.Control
		Me._Command_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command_0.Location = New System.Drawing.Point(8, 40)
		Me._Command_0.Name = "_Command_0"
		Me._Command_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command_0.Size = New System.Drawing.Size(94, 25)
		Me._Command_0.TabIndex = 11
		Me._Command_0.Tag = 0
		Me._Command_0.Text = "日"
		Me.ToolTip1.SetToolTip(Me._Command_0, "日付のみを自動設定")
		Me._Command_0.UseVisualStyleBackColor = False
		'
		'_Command_1
		'
		Me._Command_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command_1.Location = New System.Drawing.Point(8, 96)
		Me._Command_1.Name = "_Command_1"
		Me._Command_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command_1.Size = New System.Drawing.Size(94, 25)
		Me._Command_1.TabIndex = 10
		Me._Command_1.Tag = 1
		Me._Command_1.Text = "日(曜日)"
		Me.ToolTip1.SetToolTip(Me._Command_1, "日付と曜日を自動設定")
		Me._Command_1.UseVisualStyleBackColor = False
		'
		'_Command_2
		'
		Me._Command_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command_2.Location = New System.Drawing.Point(8, 152)
		Me._Command_2.Name = "_Command_2"
		Me._Command_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command_2.Size = New System.Drawing.Size(94, 25)
		Me._Command_2.TabIndex = 9
		Me._Command_2.Tag = 2
		Me._Command_2.Text = "月/日(曜日)"
		Me.ToolTip1.SetToolTip(Me._Command_2, "月と日付と曜日を自動設定")
		Me._Command_2.UseVisualStyleBackColor = False
		'
		'_Command2_3
		'
		Me._Command2_3.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_3.Location = New System.Drawing.Point(8, 328)
		Me._Command2_3.Name = "_Command2_3"
		Me._Command2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_3.Size = New System.Drawing.Size(141, 25)
		Me._Command2_3.TabIndex = 15
		Me._Command2_3.TabStop = False
		Me._Command2_3.Tag = 3
		Me._Command2_3.Text = "基本設定に戻して終了"
		Me._Command2_3.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me._Command_0)
		Me.Frame1.Controls.Add(Me._Command_1)
		Me.Frame1.Controls.Add(Me._Command_2)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(270, 48)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(111, 185)
		Me.Frame1.TabIndex = 8
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "日付の簡単設定"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(6, 136)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(100, 17)
		Me.Label6.TabIndex = 14
		Me.Label6.Text = "月日+曜日: 11/30(火)"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(8, 80)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(94, 17)
		Me.Label5.TabIndex = 13
		Me.Label5.Text = "日付+曜日:  30(火)"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 24)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(81, 17)
		Me.Label2.TabIndex = 12
		Me.Label2.Text = "日付のみ: 　30"
		'
		'_Command2_1
		'
		Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_1.Location = New System.Drawing.Point(264, 328)
		Me._Command2_1.Name = "_Command2_1"
		Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_1.Size = New System.Drawing.Size(94, 25)
		Me._Command2_1.TabIndex = 2
		Me._Command2_1.Tag = 1
		Me._Command2_1.Text = "設定終了"
		Me._Command2_1.UseVisualStyleBackColor = False
		'
		'_Command2_2
		'
		Me._Command2_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command2_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_2.Location = New System.Drawing.Point(160, 328)
		Me._Command2_2.Name = "_Command2_2"
		Me._Command2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_2.Size = New System.Drawing.Size(94, 25)
		Me._Command2_2.TabIndex = 1
		Me._Command2_2.TabStop = False
		Me._Command2_2.Tag = 2
		Me._Command2_2.Text = "キャンセル"
		Me._Command2_2.UseVisualStyleBackColor = False
		'
		'Text4
		'
		Me.Text4.AcceptsReturn = True
		Me.Text4.BackColor = System.Drawing.SystemColors.Window
		Me.Text4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text4.Location = New System.Drawing.Point(336, 16)
		Me.Text4.MaxLength = 40
		Me.Text4.Name = "Text4"
		Me.Text4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text4.Size = New System.Drawing.Size(49, 19)
		Me.Text4.TabIndex = 0
		Me.Text4.TabStop = False
		Me.Text4.Visible = False
		'
		'GridYoubi
		'
		Me.GridYoubi.AllowUserToAddRows = False
		Me.GridYoubi.AllowUserToDeleteRows = False
		Me.GridYoubi.AllowUserToResizeColumns = False
		Me.GridYoubi.AllowUserToResizeRows = False
		Me.GridYoubi.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.GridYoubi.ColumnHeadersVisible = False
		Me.GridYoubi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.GridYoubi.DefaultCellStyle = DataGridViewCellStyle1
		Me.GridYoubi.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.GridYoubi.Location = New System.Drawing.Point(8, 40)
		Me.GridYoubi.Name = "GridYoubi"
		Me.GridYoubi.ReadOnly = True
		Me.GridYoubi.RowHeadersVisible = False
		Me.GridYoubi.Size = New System.Drawing.Size(121, 280)
		Me.GridYoubi.TabIndex = 3
		'
		'DataGridViewTextBoxColumn1
		'
		Me.DataGridViewTextBoxColumn1.HeaderText = "Column1"
		Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
		Me.DataGridViewTextBoxColumn1.ReadOnly = True
		'
		'GridJigen
		'
		Me.GridJigen.AllowUserToAddRows = False
		Me.GridJigen.AllowUserToDeleteRows = False
		Me.GridJigen.AllowUserToResizeRows = False
		Me.GridJigen.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.GridJigen.ColumnHeadersVisible = False
		Me.GridJigen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
		Me.GridJigen.Location = New System.Drawing.Point(136, 40)
		Me.GridJigen.Name = "GridJigen"
		Me.GridJigen.RowHeadersVisible = False
		Me.GridJigen.Size = New System.Drawing.Size(129, 280)
		Me.GridJigen.TabIndex = 4
		'
		'Column1
		'
		Me.Column1.HeaderText = "Column1"
		Me.Column1.Name = "Column1"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(136, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(121, 17)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "使用する日付と曜日"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(16, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(105, 17)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "基本設定の曜日"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(280, 256)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(90, 57)
		Me.Label4.TabIndex = 5
		Me.Label4.Text = "修正する箇所をダブルクリックして入力してください"
		'
		'frmDateSet
		'
		Me.AcceptButton = Me._Command2_1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(388, 378)
		Me.Controls.Add(Me._Command2_3)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me._Command2_1)
		Me.Controls.Add(Me._Command2_2)
		Me.Controls.Add(Me.Text4)
		Me.Controls.Add(Me.GridYoubi)
		Me.Controls.Add(Me.GridJigen)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label4)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 25)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDateSet"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "日付の設定"
		Me.Frame1.ResumeLayout(False)
		CType(Me.GridYoubi, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridJigen, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
End Class

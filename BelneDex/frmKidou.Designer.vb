<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKidou
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Timer2 As System.Windows.Forms.Timer
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents _Command1_3 As System.Windows.Forms.Button
	Public WithEvents _Command1_2 As System.Windows.Forms.Button
	Public WithEvents _Command1_1 As System.Windows.Forms.Button
	Public WithEvents _Command1_0 As System.Windows.Forms.Button
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKidou))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Combo1 = New System.Windows.Forms.ComboBox()
		Me._Command1_3 = New System.Windows.Forms.Button()
		Me._Command1_2 = New System.Windows.Forms.Button()
		Me._Command1_0 = New System.Windows.Forms.Button()
		Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
		Me._Command1_1 = New System.Windows.Forms.Button()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.LinePControl1 = New BelneDex.LinePControl()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.LinePControl1.SuspendLayout()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'Combo1
		'
		Me.Combo1.BackColor = System.Drawing.SystemColors.Window
		Me.TableLayoutPanel1.SetColumnSpan(Me.Combo1, 2)
		Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Combo1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo1.Location = New System.Drawing.Point(6, 68)
		Me.Combo1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
		Me.Combo1.Name = "Combo1"
		Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo1.Size = New System.Drawing.Size(910, 37)
		Me.Combo1.TabIndex = 5
		Me.ToolTip1.SetToolTip(Me.Combo1, "クリックしてファイルを選択します")
		'_Command1_3
		'
		Me._Command1_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me._Command1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_3.Dock = System.Windows.Forms.DockStyle.Fill
		Me._Command1_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_3.Location = New System.Drawing.Point(924, 62)
		Me._Command1_3.Margin = New System.Windows.Forms.Padding(2, 0, 6, 6)
		Me._Command1_3.Name = "_Command1_3"
		Me._Command1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_3.Size = New System.Drawing.Size(454, 56)
		Me._Command1_3.TabIndex = 4
		Me._Command1_3.Tag = 3
		Me._Command1_3.Text = "閉じる"
		Me.ToolTip1.SetToolTip(Me._Command1_3, "このウインドウを閉じます")
		Me._Command1_3.UseVisualStyleBackColor = False
		'_Command1_2
		'
		Me._Command1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		Me._Command1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_2.Dock = System.Windows.Forms.DockStyle.Fill
		Me._Command1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_2.Location = New System.Drawing.Point(924, 6)
		Me._Command1_2.Margin = New System.Windows.Forms.Padding(2, 6, 6, 0)
		Me._Command1_2.Name = "_Command1_2"
		Me._Command1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_2.Size = New System.Drawing.Size(454, 56)
		Me._Command1_2.TabIndex = 3
		Me._Command1_2.Tag = 2
		Me._Command1_2.Text = "時間割を指定して開く"
		Me.ToolTip1.SetToolTip(Me._Command1_2, "時間割ファイルを選択してオープンします")
		Me._Command1_2.UseVisualStyleBackColor = False
		'_Command1_0
		'
		Me._Command1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me._Command1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_0.Dock = System.Windows.Forms.DockStyle.Fill
		Me._Command1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_0.Location = New System.Drawing.Point(6, 6)
		Me._Command1_0.Margin = New System.Windows.Forms.Padding(6, 6, 2, 0)
		Me._Command1_0.Name = "_Command1_0"
		Me._Command1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_0.Size = New System.Drawing.Size(453, 56)
		Me._Command1_0.TabIndex = 1
		Me._Command1_0.Tag = 0
		Me._Command1_0.Text = "新規時間割の作成"
		Me.ToolTip1.SetToolTip(Me._Command1_0, "あたらしく時間割を作ります")
		Me._Command1_0.UseVisualStyleBackColor = False
		'Timer2
		'
		Me.Timer2.Interval = 1000
		'_Command1_1
		'
		Me._Command1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_1.Dock = System.Windows.Forms.DockStyle.Fill
		Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command1_1.Location = New System.Drawing.Point(463, 6)
		Me._Command1_1.Margin = New System.Windows.Forms.Padding(2, 6, 2, 0)
		Me._Command1_1.Name = "_Command1_1"
		Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_1.Size = New System.Drawing.Size(457, 56)
		Me._Command1_1.TabIndex = 2
		Me._Command1_1.Tag = 1
		Me._Command1_1.Text = "直前の時間割を開く"
		Me._Command1_1.UseVisualStyleBackColor = False
		'Timer1
		'
		Me.Timer1.Interval = 1000
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(8, 132)
		Me.Picture1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(1372, 1006)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.Picture1.TabIndex = 0
		Me.Picture1.TabStop = False
		'LinePControl1
		'
		Me.LinePControl1.BackColor = System.Drawing.Color.Transparent
		Me.LinePControl1.BackgroundImage = CType(resources.GetObject("LinePControl1.BackgroundImage"), System.Drawing.Image)
		Me.LinePControl1.Controls.Add(Me.TableLayoutPanel1)
		Me.LinePControl1.Dock = System.Windows.Forms.DockStyle.Top
		Me.LinePControl1.LineColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.LinePControl1.LineWidth = 4!
		Me.LinePControl1.Location = New System.Drawing.Point(0, 0)
		Me.LinePControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.LinePControl1.Name = "LinePControl1"
		Me.LinePControl1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.LinePControl1.Size = New System.Drawing.Size(1392, 132)
		Me.LinePControl1.TabIndex = 122
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.ColumnCount = 3
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.TableLayoutPanel1.Controls.Add(Me._Command1_0, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Combo1, 0, 1)
		Me.TableLayoutPanel1.Controls.Add(Me._Command1_1, 1, 0)
		Me.TableLayoutPanel1.Controls.Add(Me._Command1_3, 2, 1)
		Me.TableLayoutPanel1.Controls.Add(Me._Command1_2, 2, 0)
		Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 4)
		Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(1384, 124)
		Me.TableLayoutPanel1.TabIndex = 0
		'
		'frmKidou
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1392, 1144)
		Me.ControlBox = False
		Me.Controls.Add(Me.LinePControl1)
		Me.Controls.Add(Me.Picture1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 4)
		Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmKidou"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.LinePControl1.ResumeLayout(False)
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Public WithEvents LinePControl1 As LinePControl
#End Region 
End Class

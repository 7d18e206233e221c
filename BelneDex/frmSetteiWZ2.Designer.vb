<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetteiWZ2
	Inherits System.Windows.Forms.Form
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents ComboNEN As System.Windows.Forms.ComboBox
	Public WithEvents ComAdd As System.Windows.Forms.Button
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents TextName As System.Windows.Forms.TextBox
	Public WithEvents grdJyu As System.Windows.Forms.DataGridView
	Public WithEvents colKamoku As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colKamokuNo As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colSensei As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colSenseiNo As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colTanni As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colSen As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colSenNo As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colClass As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colJyugyo As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents colNen As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents LblCount As System.Windows.Forms.Label
	Public WithEvents ComRead As System.Windows.Forms.Button
	Public WithEvents ComSave As System.Windows.Forms.Button
	Public WithEvents ComToroku As System.Windows.Forms.Button
	Public WithEvents ComCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.ComboNEN = New System.Windows.Forms.ComboBox()
		Me.ComAdd = New System.Windows.Forms.Button()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.TextName = New System.Windows.Forms.TextBox()
		Me.grdJyu = New System.Windows.Forms.DataGridView()
		Me.colKamoku = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colKamokuNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colSensei = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colSenseiNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colTanni = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colSen = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colSenNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colClass = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colJyugyo = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colNen = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.LblCount = New System.Windows.Forms.Label()
		Me.ComRead = New System.Windows.Forms.Button()
		Me.ComSave = New System.Windows.Forms.Button()
		Me.ComToroku = New System.Windows.Forms.Button()
		Me.ComCancel = New System.Windows.Forms.Button()
		CType(Me.grdJyu, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 6)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(640, 30)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "学年を選んで［授業の追加］で先生・科目・クラスを指定すると、一覧に授業が加わります。一覧を確認・修正してから［登録］で授業をまとめて登録します。"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 44)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(36, 18)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "学年"
		'
		'ComboNEN
		'
		Me.ComboNEN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboNEN.Location = New System.Drawing.Point(46, 40)
		Me.ComboNEN.Name = "ComboNEN"
		Me.ComboNEN.Size = New System.Drawing.Size(90, 20)
		Me.ComboNEN.TabIndex = 2
		'
		'ComAdd
		'
		Me.ComAdd.Location = New System.Drawing.Point(144, 38)
		Me.ComAdd.Name = "ComAdd"
		Me.ComAdd.Size = New System.Drawing.Size(100, 25)
		Me.ComAdd.TabIndex = 3
		Me.ComAdd.Text = "授業の追加"
		Me.ComAdd.UseVisualStyleBackColor = True
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(256, 44)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(190, 18)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "選択・合同・展開・ＴＴ授業名"
		'
		'TextName
		'
		Me.TextName.Location = New System.Drawing.Point(448, 40)
		Me.TextName.Name = "TextName"
		Me.TextName.Size = New System.Drawing.Size(200, 19)
		Me.TextName.TabIndex = 5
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
		Me.grdJyu.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKamoku, Me.colKamokuNo, Me.colSensei, Me.colSenseiNo, Me.colTanni, Me.colSen, Me.colSenNo, Me.colClass, Me.colJyugyo, Me.colNen})
		Me.grdJyu.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystrokeOrF2
		Me.grdJyu.Location = New System.Drawing.Point(8, 70)
		Me.grdJyu.Name = "grdJyu"
		Me.grdJyu.RowHeadersWidth = 24
		Me.grdJyu.RowTemplate.Height = 21
		Me.grdJyu.Size = New System.Drawing.Size(640, 290)
		Me.grdJyu.TabIndex = 6
		'
		'colKamoku
		'
		Me.colKamoku.HeaderText = "科目"
		Me.colKamoku.Name = "colKamoku"
		Me.colKamoku.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colKamoku.Width = 90
		'
		'colKamokuNo
		'
		Me.colKamokuNo.HeaderText = "科目番号"
		Me.colKamokuNo.Name = "colKamokuNo"
		Me.colKamokuNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colKamokuNo.Width = 40
		Me.colKamokuNo.ReadOnly = True
		Me.colKamokuNo.Visible = False
		'
		'colSensei
		'
		Me.colSensei.HeaderText = "先生"
		Me.colSensei.Name = "colSensei"
		Me.colSensei.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colSensei.Width = 90
		'
		'colSenseiNo
		'
		Me.colSenseiNo.HeaderText = "先生番号"
		Me.colSenseiNo.Name = "colSenseiNo"
		Me.colSenseiNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colSenseiNo.Width = 40
		Me.colSenseiNo.ReadOnly = True
		Me.colSenseiNo.Visible = False
		'
		'colTanni
		'
		Me.colTanni.HeaderText = "時数"
		Me.colTanni.Name = "colTanni"
		Me.colTanni.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colTanni.Width = 50
		'
		'colSen
		'
		Me.colSen.HeaderText = "選択・合同名"
		Me.colSen.Name = "colSen"
		Me.colSen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colSen.Width = 100
		Me.colSen.ReadOnly = True
		'
		'colSenNo
		'
		Me.colSenNo.HeaderText = "選択番号"
		Me.colSenNo.Name = "colSenNo"
		Me.colSenNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colSenNo.Width = 40
		Me.colSenNo.ReadOnly = True
		Me.colSenNo.Visible = False
		'
		'colClass
		'
		Me.colClass.HeaderText = "クラス"
		Me.colClass.Name = "colClass"
		Me.colClass.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colClass.Width = 110
		'
		'colJyugyo
		'
		Me.colJyugyo.HeaderText = "授業名"
		Me.colJyugyo.Name = "colJyugyo"
		Me.colJyugyo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colJyugyo.Width = 90
		'
		'colNen
		'
		Me.colNen.HeaderText = "学年"
		Me.colNen.Name = "colNen"
		Me.colNen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.colNen.Width = 60
		'
		'LblCount
		'
		Me.LblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.LblCount.Location = New System.Drawing.Point(8, 372)
		Me.LblCount.Name = "LblCount"
		Me.LblCount.Size = New System.Drawing.Size(300, 18)
		Me.LblCount.TabIndex = 7
		'
		'ComRead
		'
		Me.ComRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ComRead.Location = New System.Drawing.Point(332, 368)
		Me.ComRead.Name = "ComRead"
		Me.ComRead.Size = New System.Drawing.Size(75, 25)
		Me.ComRead.TabIndex = 8
		Me.ComRead.Text = "読 込"
		Me.ComRead.UseVisualStyleBackColor = True
		'
		'ComSave
		'
		Me.ComSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ComSave.Location = New System.Drawing.Point(412, 368)
		Me.ComSave.Name = "ComSave"
		Me.ComSave.Size = New System.Drawing.Size(75, 25)
		Me.ComSave.TabIndex = 9
		Me.ComSave.Text = "保 存"
		Me.ComSave.UseVisualStyleBackColor = True
		'
		'ComToroku
		'
		Me.ComToroku.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ComToroku.Location = New System.Drawing.Point(492, 368)
		Me.ComToroku.Name = "ComToroku"
		Me.ComToroku.Size = New System.Drawing.Size(75, 25)
		Me.ComToroku.TabIndex = 10
		Me.ComToroku.Text = "登 録"
		Me.ComToroku.UseVisualStyleBackColor = True
		'
		'ComCancel
		'
		Me.ComCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ComCancel.Location = New System.Drawing.Point(573, 368)
		Me.ComCancel.Name = "ComCancel"
		Me.ComCancel.Size = New System.Drawing.Size(75, 25)
		Me.ComCancel.TabIndex = 11
		Me.ComCancel.Text = "ｷｬﾝｾﾙ"
		Me.ComCancel.UseVisualStyleBackColor = True
		'
		'frmSetteiWZ2
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(656, 400)
		Me.Controls.Add(Me.ComCancel)
		Me.Controls.Add(Me.ComToroku)
		Me.Controls.Add(Me.ComSave)
		Me.Controls.Add(Me.ComRead)
		Me.Controls.Add(Me.LblCount)
		Me.Controls.Add(Me.grdJyu)
		Me.Controls.Add(Me.TextName)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.ComAdd)
		Me.Controls.Add(Me.ComboNEN)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.MinimizeBox = False
		Me.Name = "frmSetteiWZ2"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "授業の簡単設定"
		CType(Me.grdJyu, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class

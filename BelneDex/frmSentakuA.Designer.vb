<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSentakuA
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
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
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Check4 As System.Windows.Forms.CheckBox
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents _Check3_5 As System.Windows.Forms.CheckBox
	Public WithEvents _Check3_4 As System.Windows.Forms.CheckBox
	Public WithEvents _Check3_3 As System.Windows.Forms.CheckBox
	Public WithEvents _Check3_2 As System.Windows.Forms.CheckBox
	Public WithEvents _Check3_1 As System.Windows.Forms.CheckBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command11 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents _Command3_3 As System.Windows.Forms.Button
	Public WithEvents _Command3_2 As System.Windows.Forms.Button
	Public WithEvents _Command3_1 As System.Windows.Forms.Button
	Public WithEvents _Command3_0 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSentakuA))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command6 = New System.Windows.Forms.Button
		Me.Check4 = New System.Windows.Forms.CheckBox
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me._Check3_5 = New System.Windows.Forms.CheckBox
		Me._Check3_4 = New System.Windows.Forms.CheckBox
		Me._Check3_3 = New System.Windows.Forms.CheckBox
		Me._Check3_2 = New System.Windows.Forms.CheckBox
		Me._Check3_1 = New System.Windows.Forms.CheckBox
		Me.Check1 = New System.Windows.Forms.CheckBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Command11 = New System.Windows.Forms.Button
		Me.Command5 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me._Command3_3 = New System.Windows.Forms.Button
		Me._Command3_2 = New System.Windows.Forms.Button
		Me._Command3_1 = New System.Windows.Forms.Button
		Me._Command3_0 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Location = New System.Drawing.Point(6, 36)
		Me.Command6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(75, 30)
		Me.Command6.TabIndex = 19
		Me.Command6.Text = "検 索"
		Me.ToolTip1.SetToolTip(Me.Command6, "選択授業名を検索し検索文字列が含まれている最初に見つけた選択合同展開TT授業を選択し選択授業設定ウインドウを開きます")
		Me.Command6.UseVisualStyleBackColor = False
		Me.Check4.BackColor = System.Drawing.SystemColors.Control
		Me.Check4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Check4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check4.Location = New System.Drawing.Point(444, 51)
		Me.Check4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Check4.Name = "Check4"
		Me.Check4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check4.Size = New System.Drawing.Size(162, 21)
		Me.Check4.TabIndex = 18
		Me.Check4.Text = "横長タイルで表示"
		Me.ToolTip1.SetToolTip(Me.Check4, "タイルのサイズを横長で表示します")
		Me.Check4.UseVisualStyleBackColor = False
		Me.Check2.BackColor = System.Drawing.SystemColors.Control
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(444, 6)
		Me.Check2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(160, 21)
		Me.Check2.TabIndex = 17
		Me.Check2.Text = "名称にｶﾗｰを使用"
		Me.ToolTip1.SetToolTip(Me.Check2, "選択授業名にｶﾗｰを使用して文字表示します")
		Me.Check2.UseVisualStyleBackColor = False
		Me._Check3_5.BackColor = System.Drawing.SystemColors.Control
		Me._Check3_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check3_5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Check3_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Check3_5.Location = New System.Drawing.Point(166, 24)
		Me._Check3_5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Check3_5.Name = "_Check3_5"
		Me._Check3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check3_5.Size = New System.Drawing.Size(78, 21)
		Me._Check3_5.TabIndex = 16
		Me._Check3_5.Tag = "5"
		Me._Check3_5.Text = "教室"
		Me.ToolTip1.SetToolTip(Me._Check3_5, "チェックのある項目を文字で表示します")
		Me._Check3_5.UseVisualStyleBackColor = False
		Me._Check3_4.BackColor = System.Drawing.SystemColors.Control
		Me._Check3_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check3_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Check3_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Check3_4.Location = New System.Drawing.Point(87, 48)
		Me._Check3_4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Check3_4.Name = "_Check3_4"
		Me._Check3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check3_4.Size = New System.Drawing.Size(84, 21)
		Me._Check3_4.TabIndex = 15
		Me._Check3_4.Tag = "4"
		Me._Check3_4.Text = "クラス"
		Me.ToolTip1.SetToolTip(Me._Check3_4, "チェックのある項目を文字で表示します")
		Me._Check3_4.UseVisualStyleBackColor = False
		Me._Check3_3.BackColor = System.Drawing.SystemColors.Control
		Me._Check3_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check3_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Check3_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Check3_3.Location = New System.Drawing.Point(87, 24)
		Me._Check3_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Check3_3.Name = "_Check3_3"
		Me._Check3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check3_3.Size = New System.Drawing.Size(84, 21)
		Me._Check3_3.TabIndex = 14
		Me._Check3_3.Tag = "3"
		Me._Check3_3.Text = "科目"
		Me.ToolTip1.SetToolTip(Me._Check3_3, "チェックのある項目を文字で表示します")
		Me._Check3_3.UseVisualStyleBackColor = False
		Me._Check3_2.BackColor = System.Drawing.SystemColors.Control
		Me._Check3_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check3_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Check3_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Check3_2.Location = New System.Drawing.Point(6, 48)
		Me._Check3_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Check3_2.Name = "_Check3_2"
		Me._Check3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check3_2.Size = New System.Drawing.Size(84, 21)
		Me._Check3_2.TabIndex = 13
		Me._Check3_2.Tag = "2"
		Me._Check3_2.Text = "先生"
		Me.ToolTip1.SetToolTip(Me._Check3_2, "チェックのある項目を文字で表示します")
		Me._Check3_2.UseVisualStyleBackColor = False
		Me._Check3_1.BackColor = System.Drawing.SystemColors.Control
		Me._Check3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Check3_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Check3_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Check3_1.Location = New System.Drawing.Point(6, 24)
		Me._Check3_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Check3_1.Name = "_Check3_1"
		Me._Check3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Check3_1.Size = New System.Drawing.Size(87, 21)
		Me._Check3_1.TabIndex = 12
		Me._Check3_1.Tag = "1"
		Me._Check3_1.Text = "授業ＩＤ"
		Me.ToolTip1.SetToolTip(Me._Check3_1, "チェックのある項目を文字で表示します")
		Me._Check3_1.UseVisualStyleBackColor = False
		Me.Check1.BackColor = System.Drawing.SystemColors.Control
		Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.Location = New System.Drawing.Point(444, 28)
		Me.Check1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Check1.Name = "Check1"
		Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check1.Size = New System.Drawing.Size(122, 21)
		Me.Check1.TabIndex = 7
		Me.Check1.Text = "属性表示"
		Me.ToolTip1.SetToolTip(Me.Check1, "登録内容などを文字で表示します")
		Me.Check1.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me._Check3_5)
		Me.Frame1.Controls.Add(Me._Check3_4)
		Me.Frame1.Controls.Add(Me._Check3_3)
		Me.Frame1.Controls.Add(Me._Check3_2)
		Me.Frame1.Controls.Add(Me._Check3_1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(600, 0)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(254, 74)
		Me.Frame1.TabIndex = 11
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "表示項目"
		Me.Command11.BackColor = System.Drawing.SystemColors.Control
		Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command11.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command11.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command11.Location = New System.Drawing.Point(180, 39)
		Me.Command11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command11.Name = "Command11"
		Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command11.Size = New System.Drawing.Size(100, 30)
		Me.Command11.TabIndex = 10
		Me.Command11.Text = "授業ＩＤ設定"
		Me.Command11.UseVisualStyleBackColor = False
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Location = New System.Drawing.Point(84, 39)
		Me.Command5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(94, 30)
		Me.Command5.TabIndex = 9
		Me.Command5.Text = "削除"
		Me.Command5.UseVisualStyleBackColor = False
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Location = New System.Drawing.Point(180, 6)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(100, 30)
		Me.Command4.TabIndex = 8
		Me.Command4.Text = "並べ替え"
		Me.Command4.UseVisualStyleBackColor = False
		Me._Command3_3.BackColor = System.Drawing.SystemColors.Control
		Me._Command3_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command3_3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command3_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command3_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command3_3.Location = New System.Drawing.Point(363, 39)
		Me._Command3_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Command3_3.Name = "_Command3_3"
		Me._Command3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command3_3.Size = New System.Drawing.Size(72, 30)
		Me._Command3_3.TabIndex = 5
		Me._Command3_3.Tag = "3"
		Me._Command3_3.Text = "縮小"
		Me._Command3_3.UseVisualStyleBackColor = False
		Me._Command3_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command3_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command3_2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command3_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command3_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command3_2.Location = New System.Drawing.Point(363, 6)
		Me._Command3_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Command3_2.Name = "_Command3_2"
		Me._Command3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command3_2.Size = New System.Drawing.Size(72, 30)
		Me._Command3_2.TabIndex = 4
		Me._Command3_2.Tag = "2"
		Me._Command3_2.Text = "拡大"
		Me._Command3_2.UseVisualStyleBackColor = False
		Me._Command3_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command3_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command3_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command3_1.Location = New System.Drawing.Point(286, 39)
		Me._Command3_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Command3_1.Name = "_Command3_1"
		Me._Command3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command3_1.Size = New System.Drawing.Size(72, 30)
		Me._Command3_1.TabIndex = 3
		Me._Command3_1.Tag = "1"
		Me._Command3_1.Text = "前頁"
		Me._Command3_1.UseVisualStyleBackColor = False
		Me._Command3_0.BackColor = System.Drawing.SystemColors.Control
		Me._Command3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me._Command3_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command3_0.Location = New System.Drawing.Point(286, 6)
		Me._Command3_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._Command3_0.Name = "_Command3_0"
		Me._Command3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command3_0.Size = New System.Drawing.Size(72, 30)
		Me._Command3_0.TabIndex = 2
		Me._Command3_0.Tag = "0"
		Me._Command3_0.Text = "次頁"
		Me._Command3_0.UseVisualStyleBackColor = False
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(84, 6)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(94, 30)
		Me.Command2.TabIndex = 1
		Me.Command2.Text = "追加"
		Me.Command2.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Command1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(6, 6)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(75, 30)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "閉じる"
		Me.Command1.UseVisualStyleBackColor = False
		Me.AcceptButton = Me._Command3_0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(144!, 144!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(897, 420)
		Me.Controls.Add(Me.Command6)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Command11)
		Me.Controls.Add(Me.Command5)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Check1)
		Me.Controls.Add(Me._Command3_3)
		Me.Controls.Add(Me._Command3_2)
		Me.Controls.Add(Me._Command3_1)
		Me.Controls.Add(Me._Command3_0)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Check4)
		Me.Controls.Add(Me.Check2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 25)
		Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Name = "frmSentakuA"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
		Me.Text = "選択・合同・展開・ＴＴ授業一覧"
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

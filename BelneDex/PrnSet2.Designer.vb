<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrnSet2
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Windows フォーム デザイナ サポートに必要です。
		InitializeComponent()
		Me.MdiParent = mdi2020.Instance
		mdi2020.Instance.Show()
	End Sub
	'フォームは Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _comHTML_15 As System.Windows.Forms.Button
	Public WithEvents _comHTML_14 As System.Windows.Forms.Button
	Public WithEvents _comHTML_20 As System.Windows.Forms.Button
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents CheckFRAME As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ComboSize As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents TextHome As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents ComClose As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._comHTML_15 = New System.Windows.Forms.Button()
		Me._comHTML_14 = New System.Windows.Forms.Button()
		Me._comHTML_20 = New System.Windows.Forms.Button()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.CheckFRAME = New System.Windows.Forms.CheckBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.ComboSize = New System.Windows.Forms.ComboBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.TextHome = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.ComClose = New System.Windows.Forms.Button()
		Me.Frame1.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me._comHTML_15)
		Me.Frame1.Controls.Add(Me._comHTML_14)
		Me.Frame1.Controls.Add(Me._comHTML_20)
		Me.Frame1.Location = New System.Drawing.Point(8, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(380, 56)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "HTMLファイルに出力する時間割（対象の選択へ）"
		'
		'_comHTML_15
		'
		Me._comHTML_15.Location = New System.Drawing.Point(12, 20)
		Me._comHTML_15.Name = "_comHTML_15"
		Me._comHTML_15.Size = New System.Drawing.Size(112, 26)
		Me._comHTML_15.TabIndex = 0
		Me._comHTML_15.Tag = 15
		Me._comHTML_15.Text = "クラス時間割"
		Me._comHTML_15.UseVisualStyleBackColor = True
		'
		'_comHTML_14
		'
		Me._comHTML_14.Location = New System.Drawing.Point(134, 20)
		Me._comHTML_14.Name = "_comHTML_14"
		Me._comHTML_14.Size = New System.Drawing.Size(112, 26)
		Me._comHTML_14.TabIndex = 1
		Me._comHTML_14.Tag = 14
		Me._comHTML_14.Text = "先生時間割"
		Me._comHTML_14.UseVisualStyleBackColor = True
		'
		'_comHTML_20
		'
		Me._comHTML_20.Location = New System.Drawing.Point(256, 20)
		Me._comHTML_20.Name = "_comHTML_20"
		Me._comHTML_20.Size = New System.Drawing.Size(112, 26)
		Me._comHTML_20.TabIndex = 2
		Me._comHTML_20.Tag = 20
		Me._comHTML_20.Text = "教室時間割"
		Me._comHTML_20.UseVisualStyleBackColor = True
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(Me.CheckFRAME)
		Me.Frame2.Controls.Add(Me.Label1)
		Me.Frame2.Controls.Add(Me.ComboSize)
		Me.Frame2.Controls.Add(Me.Label2)
		Me.Frame2.Controls.Add(Me.TextHome)
		Me.Frame2.Location = New System.Drawing.Point(8, 70)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(380, 108)
		Me.Frame2.TabIndex = 1
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "HTMLファイルの設定"
		'
		'CheckFRAME
		'
		Me.CheckFRAME.Location = New System.Drawing.Point(12, 20)
		Me.CheckFRAME.Name = "CheckFRAME"
		Me.CheckFRAME.Size = New System.Drawing.Size(356, 20)
		Me.CheckFRAME.TabIndex = 0
		Me.CheckFRAME.Text = "フレームを使い、左の一覧から時間割を選べるようにする"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 50)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(130, 18)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "文字の大きさ"
		'
		'ComboSize
		'
		Me.ComboSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboSize.Location = New System.Drawing.Point(150, 46)
		Me.ComboSize.Name = "ComboSize"
		Me.ComboSize.Size = New System.Drawing.Size(80, 20)
		Me.ComboSize.TabIndex = 2
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(12, 78)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(130, 18)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "「戻る」のリンク先"
		'
		'TextHome
		'
		Me.TextHome.Location = New System.Drawing.Point(150, 74)
		Me.TextHome.Name = "TextHome"
		Me.TextHome.Size = New System.Drawing.Size(218, 19)
		Me.TextHome.TabIndex = 4
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(8, 186)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(270, 30)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "※対象を選んだあとで、出力先のHTMLファイル名を指定します。"
		'
		'ComClose
		'
		Me.ComClose.Location = New System.Drawing.Point(288, 186)
		Me.ComClose.Name = "ComClose"
		Me.ComClose.Size = New System.Drawing.Size(100, 26)
		Me.ComClose.TabIndex = 3
		Me.ComClose.Text = "閉じる"
		Me.ComClose.UseVisualStyleBackColor = True
		'
		'PrnSet2
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.ComClose
		Me.ClientSize = New System.Drawing.Size(396, 222)
		Me.Controls.Add(Me.ComClose)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "PrnSet2"
		Me.Text = "HTMLファイル出力設定　＆　出力"
		Me.Frame1.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrnFrm4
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _OptJun_0 As System.Windows.Forms.RadioButton
	Public WithEvents _OptJun_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptJun_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptJun_3 As System.Windows.Forms.RadioButton
	Public WithEvents _OptJun_4 As System.Windows.Forms.RadioButton
	Public WithEvents _comSenPrn4_0 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn4_1 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn4_5 As System.Windows.Forms.Button
	Public OptJun() As System.Windows.Forms.RadioButton
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._OptJun_0 = New System.Windows.Forms.RadioButton()
		Me._OptJun_1 = New System.Windows.Forms.RadioButton()
		Me._OptJun_2 = New System.Windows.Forms.RadioButton()
		Me._OptJun_3 = New System.Windows.Forms.RadioButton()
		Me._OptJun_4 = New System.Windows.Forms.RadioButton()
		Me._comSenPrn4_0 = New System.Windows.Forms.Button()
		Me._comSenPrn4_1 = New System.Windows.Forms.Button()
		Me._comSenPrn4_5 = New System.Windows.Forms.Button()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(300, 28)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "残り駒を並べる順番を選んでください。"
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me._OptJun_0)
		Me.Frame1.Controls.Add(Me._OptJun_1)
		Me.Frame1.Controls.Add(Me._OptJun_2)
		Me.Frame1.Controls.Add(Me._OptJun_3)
		Me.Frame1.Controls.Add(Me._OptJun_4)
		Me.Frame1.Location = New System.Drawing.Point(8, 40)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(180, 140)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "並べる順番"
		'
		'_OptJun_0
		'
		Me._OptJun_0.Location = New System.Drawing.Point(16, 20)
		Me._OptJun_0.Name = "_OptJun_0"
		Me._OptJun_0.Size = New System.Drawing.Size(150, 20)
		Me._OptJun_0.TabIndex = 0
		Me._OptJun_0.Tag = 0
		Me._OptJun_0.Text = "授業種別"
		'
		'_OptJun_1
		'
		Me._OptJun_1.Location = New System.Drawing.Point(16, 42)
		Me._OptJun_1.Name = "_OptJun_1"
		Me._OptJun_1.Size = New System.Drawing.Size(150, 20)
		Me._OptJun_1.TabIndex = 1
		Me._OptJun_1.Tag = 1
		Me._OptJun_1.Text = "クラス順"
		'
		'_OptJun_2
		'
		Me._OptJun_2.Location = New System.Drawing.Point(16, 64)
		Me._OptJun_2.Name = "_OptJun_2"
		Me._OptJun_2.Size = New System.Drawing.Size(150, 20)
		Me._OptJun_2.TabIndex = 2
		Me._OptJun_2.Tag = 2
		Me._OptJun_2.Text = "教室順"
		'
		'_OptJun_3
		'
		Me._OptJun_3.Location = New System.Drawing.Point(16, 86)
		Me._OptJun_3.Name = "_OptJun_3"
		Me._OptJun_3.Size = New System.Drawing.Size(150, 20)
		Me._OptJun_3.TabIndex = 3
		Me._OptJun_3.Tag = 3
		Me._OptJun_3.Text = "科目順"
		'
		'_OptJun_4
		'
		Me._OptJun_4.Location = New System.Drawing.Point(16, 108)
		Me._OptJun_4.Name = "_OptJun_4"
		Me._OptJun_4.Size = New System.Drawing.Size(150, 20)
		Me._OptJun_4.TabIndex = 4
		Me._OptJun_4.Tag = 4
		Me._OptJun_4.Text = "先生順"
		'
		'_comSenPrn4_0
		'
		Me._comSenPrn4_0.Location = New System.Drawing.Point(200, 48)
		Me._comSenPrn4_0.Name = "_comSenPrn4_0"
		Me._comSenPrn4_0.Size = New System.Drawing.Size(108, 24)
		Me._comSenPrn4_0.TabIndex = 2
		Me._comSenPrn4_0.Tag = 0
		Me._comSenPrn4_0.Text = "印刷"
		Me._comSenPrn4_0.UseVisualStyleBackColor = True
		'
		'_comSenPrn4_5
		'
		Me._comSenPrn4_5.Location = New System.Drawing.Point(200, 78)
		Me._comSenPrn4_5.Name = "_comSenPrn4_5"
		Me._comSenPrn4_5.Size = New System.Drawing.Size(108, 24)
		Me._comSenPrn4_5.TabIndex = 3
		Me._comSenPrn4_5.Tag = 5
		Me._comSenPrn4_5.Text = "適用して戻る"
		Me._comSenPrn4_5.UseVisualStyleBackColor = True
		'
		'_comSenPrn4_1
		'
		Me._comSenPrn4_1.Location = New System.Drawing.Point(200, 108)
		Me._comSenPrn4_1.Name = "_comSenPrn4_1"
		Me._comSenPrn4_1.Size = New System.Drawing.Size(108, 24)
		Me._comSenPrn4_1.TabIndex = 4
		Me._comSenPrn4_1.Tag = 1
		Me._comSenPrn4_1.Text = "ｷｬﾝｾﾙ"
		Me._comSenPrn4_1.UseVisualStyleBackColor = True
		'
		'PrnFrm4
		'
		Me.AcceptButton = Me._comSenPrn4_0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me._comSenPrn4_1
		Me.ClientSize = New System.Drawing.Size(320, 190)
		Me.Controls.Add(Me._comSenPrn4_1)
		Me.Controls.Add(Me._comSenPrn4_5)
		Me.Controls.Add(Me._comSenPrn4_0)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "fmdcNokoriPrn"
		Me.Text = "残り駒　印刷順指定"
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrnSetT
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
	Public WithEvents FrameDATE As System.Windows.Forms.GroupBox
	Public WithEvents CheckDATE As System.Windows.Forms.CheckBox
	Public WithEvents CommandDate As System.Windows.Forms.Button
	Public WithEvents FramePage As System.Windows.Forms.GroupBox
	Public WithEvents CheckNoPage As System.Windows.Forms.CheckBox
	Public WithEvents CheckPageN As System.Windows.Forms.CheckBox
	Public WithEvents CheckPageP As System.Windows.Forms.CheckBox
	Public WithEvents CheckPageT As System.Windows.Forms.CheckBox
	Public WithEvents FrameCMT As System.Windows.Forms.GroupBox
	Public WithEvents CheckCMT As System.Windows.Forms.CheckBox
	Public WithEvents TextCMT As System.Windows.Forms.TextBox
	Public WithEvents CheckKobetu As System.Windows.Forms.CheckBox
	Public WithEvents CommandOK As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.FrameDATE = New System.Windows.Forms.GroupBox()
		Me.CheckDATE = New System.Windows.Forms.CheckBox()
		Me.CommandDate = New System.Windows.Forms.Button()
		Me.FramePage = New System.Windows.Forms.GroupBox()
		Me.CheckNoPage = New System.Windows.Forms.CheckBox()
		Me.CheckPageN = New System.Windows.Forms.CheckBox()
		Me.CheckPageP = New System.Windows.Forms.CheckBox()
		Me.CheckPageT = New System.Windows.Forms.CheckBox()
		Me.FrameCMT = New System.Windows.Forms.GroupBox()
		Me.CheckCMT = New System.Windows.Forms.CheckBox()
		Me.TextCMT = New System.Windows.Forms.TextBox()
		Me.CheckKobetu = New System.Windows.Forms.CheckBox()
		Me.CommandOK = New System.Windows.Forms.Button()
		Me.FrameDATE.SuspendLayout()
		Me.FramePage.SuspendLayout()
		Me.FrameCMT.SuspendLayout()
		Me.SuspendLayout()
		'
		'FrameDATE
		'
		Me.FrameDATE.Controls.Add(Me.CheckDATE)
		Me.FrameDATE.Controls.Add(Me.CommandDate)
		Me.FrameDATE.Location = New System.Drawing.Point(8, 8)
		Me.FrameDATE.Name = "FrameDATE"
		Me.FrameDATE.Size = New System.Drawing.Size(360, 52)
		Me.FrameDATE.TabIndex = 0
		Me.FrameDATE.TabStop = False
		Me.FrameDATE.Text = "日付"
		'
		'CheckDATE
		'
		Me.CheckDATE.Location = New System.Drawing.Point(12, 20)
		Me.CheckDATE.Name = "CheckDATE"
		Me.CheckDATE.Size = New System.Drawing.Size(230, 20)
		Me.CheckDATE.TabIndex = 0
		Me.CheckDATE.Text = "曜日の代わりに日付を印刷する"
		'
		'CommandDate
		'
		Me.CommandDate.Location = New System.Drawing.Point(250, 18)
		Me.CommandDate.Name = "CommandDate"
		Me.CommandDate.Size = New System.Drawing.Size(100, 24)
		Me.CommandDate.TabIndex = 1
		Me.CommandDate.Text = "日付の設定"
		Me.CommandDate.UseVisualStyleBackColor = True
		'
		'FramePage
		'
		Me.FramePage.Controls.Add(Me.CheckNoPage)
		Me.FramePage.Controls.Add(Me.CheckPageN)
		Me.FramePage.Controls.Add(Me.CheckPageP)
		Me.FramePage.Controls.Add(Me.CheckPageT)
		Me.FramePage.Location = New System.Drawing.Point(8, 66)
		Me.FramePage.Name = "FramePage"
		Me.FramePage.Size = New System.Drawing.Size(360, 112)
		Me.FramePage.TabIndex = 1
		Me.FramePage.TabStop = False
		Me.FramePage.Text = "タイトルと頁"
		'
		'CheckNoPage
		'
		Me.CheckNoPage.Location = New System.Drawing.Point(12, 20)
		Me.CheckNoPage.Name = "CheckNoPage"
		Me.CheckNoPage.Size = New System.Drawing.Size(330, 20)
		Me.CheckNoPage.TabIndex = 0
		Me.CheckNoPage.Text = "印刷する見出しを選ぶ（選ばない項目は印刷しない）"
		'
		'CheckPageN
		'
		Me.CheckPageN.Location = New System.Drawing.Point(32, 42)
		Me.CheckPageN.Name = "CheckPageN"
		Me.CheckPageN.Size = New System.Drawing.Size(310, 20)
		Me.CheckPageN.TabIndex = 1
		Me.CheckPageN.Text = "タイトル（時間割名）"
		'
		'CheckPageP
		'
		Me.CheckPageP.Location = New System.Drawing.Point(32, 64)
		Me.CheckPageP.Name = "CheckPageP"
		Me.CheckPageP.Size = New System.Drawing.Size(310, 20)
		Me.CheckPageP.TabIndex = 2
		Me.CheckPageP.Text = "ページ番号"
		'
		'CheckPageT
		'
		Me.CheckPageT.Location = New System.Drawing.Point(32, 86)
		Me.CheckPageT.Name = "CheckPageT"
		Me.CheckPageT.Size = New System.Drawing.Size(310, 20)
		Me.CheckPageT.TabIndex = 3
		Me.CheckPageT.Text = "「先生名」などの見出し"
		'
		'FrameCMT
		'
		Me.FrameCMT.Controls.Add(Me.CheckCMT)
		Me.FrameCMT.Controls.Add(Me.TextCMT)
		Me.FrameCMT.Controls.Add(Me.CheckKobetu)
		Me.FrameCMT.Location = New System.Drawing.Point(8, 184)
		Me.FrameCMT.Name = "FrameCMT"
		Me.FrameCMT.Size = New System.Drawing.Size(360, 120)
		Me.FrameCMT.TabIndex = 2
		Me.FrameCMT.TabStop = False
		Me.FrameCMT.Text = "メモ"
		'
		'CheckCMT
		'
		Me.CheckCMT.Location = New System.Drawing.Point(12, 20)
		Me.CheckCMT.Name = "CheckCMT"
		Me.CheckCMT.Size = New System.Drawing.Size(330, 20)
		Me.CheckCMT.TabIndex = 0
		Me.CheckCMT.Text = "時間割の下にメモを印刷する"
		'
		'TextCMT
		'
		Me.TextCMT.Location = New System.Drawing.Point(32, 44)
		Me.TextCMT.Name = "TextCMT"
		Me.TextCMT.Size = New System.Drawing.Size(310, 19)
		Me.TextCMT.TabIndex = 1
		'
		'CheckKobetu
		'
		Me.CheckKobetu.Location = New System.Drawing.Point(12, 70)
		Me.CheckKobetu.Name = "CheckKobetu"
		Me.CheckKobetu.Size = New System.Drawing.Size(330, 40)
		Me.CheckKobetu.TabIndex = 2
		Me.CheckKobetu.Text = "タイトルとメモを時間割ごとに印刷する（チェックなしはページに１つ）"
		'
		'CommandOK
		'
		Me.CommandOK.Location = New System.Drawing.Point(268, 312)
		Me.CommandOK.Name = "CommandOK"
		Me.CommandOK.Size = New System.Drawing.Size(100, 26)
		Me.CommandOK.TabIndex = 3
		Me.CommandOK.Text = "閉じる"
		Me.CommandOK.UseVisualStyleBackColor = True
		'
		'PrnSetT
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.CommandOK
		Me.ClientSize = New System.Drawing.Size(376, 346)
		Me.Controls.Add(Me.CommandOK)
		Me.Controls.Add(Me.FrameCMT)
		Me.Controls.Add(Me.FramePage)
		Me.Controls.Add(Me.FrameDATE)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "PrnSetT"
		Me.Text = "日付や頁、メモなどの印刷設定"
		Me.FrameDATE.ResumeLayout(False)
		Me.FramePage.ResumeLayout(False)
		Me.FrameCMT.ResumeLayout(False)
		Me.FrameCMT.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class

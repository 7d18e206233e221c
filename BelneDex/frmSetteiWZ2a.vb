Option Strict Off
Option Explicit On
''' <summary>
''' The lesson simple-setup step taken instead of frmSetteiWZ2 when lessons are already registered.
''' It asks whether to keep them, then goes on to frmSetteiWZ2. "戻る" returns DialogResult.Cancel.
''' </summary>
Public Class frmSetteiWZ2a

	Private Shared _instance As frmSetteiWZ2a

	Public Shared ReadOnly Property Instance() As frmSetteiWZ2a
		Get
			' A disposed form cannot be shown again, so a new one is made.
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSetteiWZ2a()
			Return _instance
		End Get
	End Property

	Private Sub frmSetteiWZ2a_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Label1.Text = "授業がすでに登録されています（授業 " & Define.gintJyugyo & "、選択・合同・展開・ＴＴ授業 " & Define.gintSJyugyo & "）。" & vbCrLf & "簡単設定の授業をどのように登録しますか。"
		_OptTouroku_0.Checked = True
	End Sub

	Private Sub ComTUGI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComTUGI.Click
		If _OptTouroku_1.Checked Then
			If MsgBox("登録済みの授業をすべて削除します。よろしいですか", MsgBoxStyle.YesNo, "確認") <> MsgBoxResult.Yes Then Exit Sub
			' The same deletion the names wizard offers when it ends.
			Define.gintJyugyo = 0
			Define.gintSJyugyo = 0
			Define.gintUpdateFlg = 1
			Call AIgogo.sJSLHRsetALL()
			Call MainAndSub.sJSSETALL(False) ' 可変リストの更新
		End If
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub

	Private Sub frmSetteiWZ2a_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Only 次へ goes on; the lesson grid is shown modally, so the caller gets OK after it closes.
		If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
			Me.Visible = False
			JKantan.KYomuFlg = 0
			frmSetteiWZ2.Instance.ShowDialog(mdi2020.Instance)
		End If
	End Sub
End Class

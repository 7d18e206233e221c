Option Strict Off
Option Explicit On
''' <summary>
''' Picks the band number shown in one cell of the band slide dialog (frmObisasikae). The caller
''' sets gintSelDD and gintSelHH both to the cell's current band number (0 = empty). On change,
''' gintSelHH gets the chosen number and 0 empties the cell; otherwise both stay equal.
''' </summary>
Partial Public Class frmObiDayHourSet
	Inherits System.Windows.Forms.Form

	Private modeFLG As Short 'キャンセルフラグ
	Private updateFLG As Short

	Private Shared _instance As frmObiDayHourSet

	Public Shared ReadOnly Property Instance() As frmObiDayHourSet
		Get
			' A closed form is disposed, so a new one is built.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmObiDayHourSet()
			End If
			Return _instance
		End Get
	End Property

	'------------コンボボックスが操作されたとき
	Private Sub ComboObi_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboObi.TextChanged
		updateFLG = 1
	End Sub

	'------------ボタンをクリックした時
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_2.Click
		' Tag 1 is the change button and stores without asking; Tag 2 is cancel and skips both the
		' prompt and the store.
		modeFLG = eventSender.Tag
		Me.Close()
	End Sub

	'-----------フォームロード---------------
	Private Sub frmObiDayHourSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim intI As Integer
		Dim DD, HH As Integer

		ComboObi.Enabled = False

		'-------------コンボボックスの初期化
		ComboObi.Items.Clear()
		ComboObi.Items.Insert(0, "帯無し")
		' Items start at index 1, so SelectedIndex equals the band number. Each band shows the day
		' and period it comes from in the base timetable (gintobiNum).
		For intI = 1 To gintObiMax
			ComboObi.Items.Insert(intI, CStr(intI))
			For DD = 1 To gintDay
				For HH = 1 To gintHour
					If gintobiNum(DD, HH) = intI Then
						ComboObi.Items(intI) = CStr(intI) & "（" & Trim(gstrDay(DD)) & "　" & Trim(gstrHour(HH)) & "）"
					End If
				Next HH
			Next DD
		Next intI
		' A number past the end of the list is not selected, leaving -1; at closing -1 changes
		' nothing.
		If gintSelHH >= 0 And gintSelHH < ComboObi.Items.Count Then
			ComboObi.SelectedIndex = gintSelHH
		End If

		ComboObi.Enabled = True

		' The TextChanged raised by the selection above is not a change by the user.
		modeFLG = 0
		updateFLG = 0

		CenterToParent()
	End Sub

	'------------フォームの終了処理
	Private Sub frmObiDayHourSet_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		If modeFLG = 0 And updateFLG = 1 Then
			' MsgBox returns 6 for Yes, 7 for No and 2 for Cancel. Cancel keeps the dialog open,
			' Yes is turned into mode 1 so the choice is stored, and No leaves 7 so nothing is.
			modeFLG = MsgBox("帯の番号を変更しますか", MsgBoxStyle.YesNoCancel, "終了")
			Select Case modeFLG
				Case 2
					eventArgs.Cancel = True
					modeFLG = 0
					Exit Sub
				Case 6
					modeFLG = 1
			End Select
		End If

		If modeFLG = 1 And ComboObi.SelectedIndex >= 0 Then
			gintSelHH = ComboObi.SelectedIndex
		End If
	End Sub

End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Lets the user pick which of the parts in a full room is pushed out by a move proposal.
''' subRSel fills TENAOSI.TeTable(1..gintTeTableMAX) with the room's parts in the push-out format
''' of TeOSI and sets gintiOSI to the proposal entry being applied. Choosing a row writes it over
''' TeOSI(gintiOSI), so the caller pushes out that part instead. Cancel keeps the proposed one.
''' </summary>
Partial Public Class frmRSel
	Inherits System.Windows.Forms.Form

	Private Shared _instance As frmRSel

	Public Shared ReadOnly Property Instance() As frmRSel
		Get
			' A closed form is disposed, so a new one is built.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmRSel()
			End If
			Return _instance
		End Get
	End Property

	Private Sub frmRSel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer

		List1.Items.Clear()
		' The rows share one room; its name is taken from the first row.
		If TENAOSI.TeTable(1).intRR > 0 And TENAOSI.TeTable(1).intRR <= gintRoom Then
			Label1.Text = "教室「" & Trim(Room(TENAOSI.TeTable(1).intRR).strName) & "」から押し出す授業を選んでください"
		End If
		For i = 1 To TENAOSI.gintTeTableMAX
			List1.Items.Add(fstrRow(TENAOSI.TeTable(i)))
		Next i
		' The part the proposal would push out is selected first; = compares intSJ, intNum and
		' intJnum.
		List1.SelectedIndex = 0
		For i = 1 To TENAOSI.gintTeTableMAX
			If TENAOSI.TeTable(i) = TENAOSI.TeOSI(TENAOSI.gintiOSI) Then
				List1.SelectedIndex = i - 1
				Exit For
			End If
		Next i
	End Sub

	''' <summary>
	''' One list line: class, subject and teacher of a lesson, or the elective's name, followed by
	''' the day, the first period and the number of periods of the part.
	''' </summary>
	Private Function fstrRow(ByVal tbl As TENAOSI.tblTEIAN) As String
		Dim strRow As String
		If tbl.intSJ = 1 Then
			With JUGYO(tbl.intNum).CRLT(0)
				strRow = Trim(Class_Renamed(.intC).strName) & "　" & Trim(Lesson(.intL).strName) & "　" & Trim(Teach(.intT).strName)
			End With
		Else
			strRow = "選択　" & MainAndSub.fstrSSName(tbl.intNum, tbl.intJnum, 0, 0, tbl.intRR)
		End If
		strRow = strRow & "　（" & Trim(gstrDay(tbl.intSDD)) & "　" & Trim(gstrHour(tbl.intSHH))
		If tbl.intLEN > 1 Then strRow = strRow & "から" & tbl.intLEN & "時限"
		Return strRow & "）"
	End Function

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If List1.SelectedIndex >= 0 Then
			TENAOSI.TeOSI(TENAOSI.gintiOSI) = TENAOSI.TeTable(List1.SelectedIndex + 1).Clones()
		End If
		Me.Close()
	End Sub

	Private Sub List1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.DoubleClick
		Command1_Click(Command1, New System.EventArgs())
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
End Class

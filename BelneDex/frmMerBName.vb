Option Strict Off
Option Explicit On
''' <summary>
''' Split dialog of menuBUN_Click. The checked days go to the new file (ketugou.BunMDay) and the
''' other days stay in this timetable (ketugou.BunGDay). Index 0 of each table is its new day
''' count, index d the new number of old day d, 0 dropping the day. The output file is set in
''' ketugou.gstrMDataPathName and gstrMDataFileName. Closing without the split button leaves
''' ketugou.iMODE at 1 (cancelled).
''' </summary>
Partial Public Class frmMerBName
	Inherits System.Windows.Forms.Form

	Private modeFLG As Integer '0:未操作 1:キャンセル 2:分割

	Private Shared _instance As frmMerBName

	Public Shared ReadOnly Property Instance() As frmMerBName
		Get
			' A closed form is disposed, so a new one is built.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmMerBName()
			End If
			Return _instance
		End Get
	End Property

	Private Sub frmMerBName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim d As Integer
		modeFLG = 0
		' The days checked in the last split are checked again.
		ListDay.Items.Clear()
		For d = 1 To gintDay
			ListDay.Items.Add(Trim(gstrDay(d)), ketugou.BunDayFLG(d) > 0)
		Next d
	End Sub

	'------------出力先ファイルの指定
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim strFile As String
		' The current file's extension picks the default format of the output file.
		strFile = fstrGetPathName(-12, gstrDataFileName)
		If strFile <> "" Then Text1.Text = strFile
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click
		Dim d As Integer
		' Tag 0 is Cancel and Tag 1 is Split, as set in the designer.
		Select Case CInt(eventSender.Tag)
			Case 0
				modeFLG = 1
				Me.Close()
			Case 1
				If ListDay.CheckedItems.Count = 0 Then
					MsgBox("別のファイルに出力する曜日にチェックをつけてください", MsgBoxStyle.Information, "時間割の分割")
					Exit Sub
				End If
				If Trim(Text1.Text) = "" Then Command2_Click(Command2, New System.EventArgs())
				If Trim(Text1.Text) = "" Then Exit Sub

				Array.Clear(ketugou.BunDayFLG, 0, ketugou.BunDayFLG.Length)
				Array.Clear(ketugou.BunMDay, 0, ketugou.BunMDay.Length)
				Array.Clear(ketugou.BunGDay, 0, ketugou.BunGDay.Length)
				' Example: 6 days with Thursday to Saturday checked give BunMDay 3,0,0,0,1,2,3 and
				' BunGDay 3,1,2,3,0,0,0.
				For d = 1 To gintDay
					If ListDay.GetItemChecked(d - 1) Then
						ketugou.BunDayFLG(d) = 1
						ketugou.BunMDay(0) = ketugou.BunMDay(0) + 1
						ketugou.BunMDay(d) = ketugou.BunMDay(0)
					Else
						ketugou.BunGDay(0) = ketugou.BunGDay(0) + 1
						ketugou.BunGDay(d) = ketugou.BunGDay(0)
					End If
				Next d
				SeparatePathAndFile(Trim(Text1.Text), ketugou.gstrMDataPathName, ketugou.gstrMDataFileName)
				modeFLG = 2
				Me.Close()
		End Select
	End Sub

	Private Sub frmMerBName_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Every way of closing other than the split button counts as cancel.
		If modeFLG <> 2 Then ketugou.iMODE = 1
	End Sub
End Class

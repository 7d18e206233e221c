' Lets the user pick rooms by checkbox and give each picked room an order position, then builds a
' work array in position order that a summary label uses to pair rooms with teachers and lessons.
' Checking a room appends it at position intTjunMax+1. Unchecking it, or clearing its box, removes
' it and closes the gap. Typing a number moves it and shifts the rooms in between. After each
' change sworkSet rebuilds WKintPrnOptRoom and then lblPaint redraws the label, so both must
' follow any edit to gintSenRoom. Closing through the OK button needs 1 to 32 checked rooms and
' opens frmJClassSEL; a close with closetype 2 refreshes frmJyugyo instead.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmJRoomSEL
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Tells FormClosing how to finish: 1 is the OK path, 2 (the default, so the window's close box
	''' also takes it) is the cancel path, and 3 cancels the close once and falls back to 2.
	''' </summary>
	Dim closetype As Integer = 2
	
	Dim WidthMax As Integer
	
	''' <summary>
	''' PageNow, PagePer and PageMax drive paging: room i sits on page Int((i-1)/PagePer)+1, and
	''' only PageNow's rows are visible.
	''' </summary>
	Dim PageNow As Integer
	
	Dim PageLow As Integer
	
	Dim PageMax As Integer
	
	Dim PagePer As Integer
	
	Dim teaRes As Integer
	
	''' <summary>
	''' Highest order position currently in use; a newly checked room gets this plus one, and typed
	''' positions are clamped to it.
	''' </summary>
	Dim intTjunMax As Integer
	
	Private Shared _instance As frmJRoomSEL
	''' <summary>
	''' Creates a new form whenever the previous one is missing or disposed, so state held in fields
	''' does not survive a disposed form.
	''' </summary>
	Public Shared ReadOnly Property Instance As frmJRoomSEL
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmJRoomSEL
			End If

			Return _instance
		End Get
	End Property
	
	'教師Noがそこより上だったら一個ずつさげる
	'上がっていくときは一さげる
	Private Sub gintSenRoomR(ByVal iTD As Integer)
		Dim i As Integer
		Dim iJUNN As Integer
		Dim iJUNN2 As Integer
		
		' Example moving up: positions 1 to 5, and the room at 4 is typed as 2. Rooms at 2 and 3
		' become 3 and 4, and this room takes 2.
		If prin.gintSenRoom(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then 
			iJUNN = Val(txtSenPrin(iTD).Text)
			iJUNN2 = prin.gintSenRoom(iTD).iJUN
			For i = 1 To Define.gintRoom
				If prin.gintSenRoom(i).FLG = 1 Then 
					If prin.gintSenRoom(i).iJUN >= iJUNN And prin.gintSenRoom(i).iJUN < iJUNN2 Then 
						prin.gintSenRoom(i).iJUN = prin.gintSenRoom(i).iJUN + 1
						txtSenPrin(i).Text = CStr(prin.gintSenRoom(i).iJUN)
					End If
				End If
			Next 
			prin.gintSenRoom(iTD).iJUN = iJUNN
		ElseIf prin.gintSenRoom(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then 
			iJUNN = prin.gintSenRoom(iTD).iJUN
			iJUNN2 = Val(txtSenPrin(iTD).Text)
			For i = 1 To Define.gintRoom
				If prin.gintSenRoom(i).FLG = 1 Then 
					If prin.gintSenRoom(i).iJUN > iJUNN And prin.gintSenRoom(i).iJUN <= iJUNN2 Then 
						prin.gintSenRoom(i).iJUN = prin.gintSenRoom(i).iJUN - 1
						txtSenPrin(i).Text = CStr(prin.gintSenRoom(i).iJUN)
					End If
				End If
			Next 
			prin.gintSenRoom(iTD).iJUN = iJUNN2
		End If
	End Sub
	
	'削除された時の処理
	Private Sub gintSenRoomD(ByVal iTD As Integer)
		Dim i As Integer
		Dim itmp As Integer
		Dim iMax As Integer
		
		' The removed room is zeroed before the loop, so it is not itself shifted. Example:
		' positions 1 to 4 with position 2 removed; rooms at 3 and 4 become 2 and 3, and
		' intTjunMax becomes 3.
		itmp = gintSenRoom(iTD).iJUN
		gintSenRoom(iTD).iJUN = 0
		gintSenRoom(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		iMax = 0
		
		For i = 1 To gintRoom
			If itmp <= gintSenRoom(i).iJUN Then
				gintSenRoom(i).iJUN = gintSenRoom(i).iJUN - 1
			End If
			If gintSenRoom(i).iJUN > iMax Then
				iMax = gintSenRoom(i).iJUN
			End If
			If gintSenRoom(i).iJUN > 0 Then
				txtSenPrin(i).Text = CStr(gintSenRoom(i).iJUN)
			Else
				txtSenPrin(i).Text = ""
			End If
		Next 
		' Recomputed from the survivors rather than decremented, so it always equals the largest
		' remaining position.
		intTjunMax = iMax
		
	End Sub
	
	'WKintPrnOptRoomをセット
	Private Sub sworkSet()
		Dim s As Integer
		Dim i As Integer
		Dim n As Integer
		
		' ReDim without Preserve starts every slot empty, so a position with no matching room
		' leaves its slot empty.
		ReDim WKintPrnOptRoom(gintRoom + 1)
		
		n = intTjunMax
		' At most 32 positions are carried over; with 40 rooms ordered, only positions 1 to 32
		' reach the work array. This matches the 32 limit in the OK button check.
		If n > 32 Then
			n = 32
		End If
		
		
		' Slot s gets a copy of the room whose order number is s, with iNum set to that room's
		' index. Positions above the passed count are cleared, and slot 0's iNum holds the count.
		For s = 1 To gintRoom
			If s > n Then
				WKintPrnOptRoom(s).FLG = 0
				WKintPrnOptRoom(s).iNum = 0
				GoTo NextS
			End If
			For i = 1 To gintRoom
				If gintSenRoom(i).iJUN = s Then
					WKintPrnOptRoom(s) = gintSenRoom(i).Clones
					WKintPrnOptRoom(s).iNum = i
					Exit For
				End If
			Next 
NextS: 
		Next 
		' intTjunMaxMAX keeps the largest count ever passed, across calls.
		If n > intTjunMaxMAX Then
			intTjunMaxMAX = n
		End If
		
		WKintPrnOptRoom(0).iNum = n
	End Sub
	
	''' <summary>
	''' Builds the label as "Teacher(Lesson:Room)" entries joined by "、". Teacher k is paired with
	''' room slot k and with the next lesson. The last teacher also takes every remaining lesson.
	''' Example with 2 teachers, 3 lessons and 2 rooms: " T1(L1:R1)、T2(L2:R2、L3:R2)".
	''' </summary>
	Private Sub lblPaint()
		Dim Isen As Integer
		Dim iles As Integer
		Dim strTmp2 As String
		'先生
		iles = 1
		LblTeach.Text = " "
		strTmp2 = ""
		For Isen = 1 To WKintPrnOptTeach(0).iNum
			' When there are more teachers than rooms, strTmp2 keeps the previous room's text
			' instead of being cleared.
			If Isen <= WKintPrnOptRoom(0).iNum Then
				strTmp2 = ":" & Trim(Room(WKintPrnOptRoom(Isen).iNum).strName)
			End If
			If Isen <> WKintPrnOptTeach(0).iNum Then
				LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(Isen).iNum).strName) & "(" & Trim(Lesson(WKintPrnOptLesson(iles).iNum).strName) & strTmp2 & ")"
				LblTeach.Text = LblTeach.Text & "、"
			Else
				If iles < WKintPrnOptLesson(0).iNum Then
					LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(Isen).iNum).strName) & "("
					' This inner loop reuses iles as its counter and starts at Isen, not at the
					' current lesson index. When it ends, iles is past the lesson count, so the
					' increment below does nothing.
					For iles = Isen To WKintPrnOptLesson(0).iNum
						LblTeach.Text = LblTeach.Text & Trim(Lesson(WKintPrnOptLesson(iles).iNum).strName)
						If iles < WKintPrnOptLesson(0).iNum Then
							LblTeach.Text = LblTeach.Text & strTmp2 & "、"
						End If
					Next 
					LblTeach.Text = LblTeach.Text & strTmp2 & ")"
				Else
					LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(Isen).iNum).strName) & "(" & Trim(Lesson(WKintPrnOptLesson(iles).iNum).strName) & strTmp2 & ")"
				End If
			End If
			If iles < WKintPrnOptLesson(0).iNum Then
				iles = iles + 1
			End If
		Next 
	End Sub
	
	
	''' <summary>
	''' Index 0 is the template control and is ignored. Busy stops re-entry while this handler's own
	''' updates raise further events.
	''' </summary>
	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = CInt(eventSender.Tag)
		Static Busy As Boolean
		If Index = 0 Then
			Exit Sub
		End If
		If Busy = True Then
			Exit Sub
		End If
		Busy = True
		If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
			gintSenRoom(Index).FLG = 1
			' A room that already had a position gets it back. Otherwise it is appended after the
			' current last position.
			If gintSenRoom(Index).iJUN > 0 Then
				txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			Else
				intTjunMax = intTjunMax + 1
				gintSenRoom(Index).iJUN = intTjunMax
				txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			End If
			chkSenPrn1(Index).Text = Trim(VB.Left(Room(Index).strName, 6))
		Else
			chkSenPrn1(Index).Text = Trim(VB.Left(Room(Index).strName, 6))
			gintSenRoomD(Index)
		End If
		sworkSet()
		lblPaint()
		Busy = False
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Call subHELPOpen("html/05045m9e.htm")
	End Sub
	
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
		Dim cnt As Integer
		Dim i As Integer
		Select Case CInt(eventSender.Tag)
			Case 0
				cnt = 0
				' Only indexes 1 to gintRoom are counted; index 0 is the template.
				For i = 1 To gintRoom
					If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
						cnt = cnt + 1
					End If
				Next 
				If cnt = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				If cnt > 32 Then
					MsgBox("選択されている科目の数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				closetype = 1
				Me.Close()
			Case 1
				Select Case MsgBox("授業の登録をキャンセルしますか", MsgBoxStyle.YesNo, "授業の新規登録")
					Case MsgBoxResult.Yes, MsgBoxResult.Ok
						closetype = 2
						Me.Close()
					Case MsgBoxResult.No, MsgBoxResult.Cancel
						' The form stays open with closetype 3, so FormClosing cancels the next
						' close attempt once and resets closetype to 2.
						closetype = 3
				End Select
			Case 2
				For i = 1 To gintRoom
					' Each state change raises CheckStateChanged, so Check all assigns positions
					' in room index order after any rooms already ordered.
					chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
				Next 
			Case 3
				For i = 1 To gintRoom
					chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next 
			Case 4
				' Example with PagePer 20 and 45 rooms: page 3 shows rooms 41 to 45, and the next
				' click wraps to page 1.
				For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If i > gintRoom Then
						Exit For
					End If
					chkSenPrn1(i).Visible = False
					txtSenPrin(i).Visible = False
				Next 
				PageNow = PageNow + 1
				If PageMax < PageNow Then
					PageNow = 1
				End If
				For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If i > gintRoom Then
						Exit For
					End If
					chkSenPrn1(i).Visible = True
					txtSenPrin(i).Visible = True
				Next 
				System.Windows.Forms.Application.DoEvents()
		End Select
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub frmJRoomSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The control arrays are rebuilt for gintRoom entries each time, with the designer's
		' controls kept as element 0.
		ReDim chkSenPrn1(0)
		comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
		ReDim txtSenPrin(0)
		intTjunMax = 0
		CheckBoxARM(chkSenPrn1, gintRoom)
		chkSenPrn1(0) = _chkSenPrn1_0
		TextBoxARM(txtSenPrin, gintRoom)
		txtSenPrin(0) = _txtSenPrin_0
		' ReDim without Preserve clears every room's flag and position on each load, which matches
		' resetting intTjunMax to 0.
		ReDim gintSenRoom(gintRoom + 1)
		
		ReDim WKintPrnOptRoom(gintRoom + 1)
		WKintPrnOptRoom(0).iNum = 0
		
		comSenPrn1(5).Visible = False
		Select Case gintPrnBANGO
			Case 1, 4 'デフォールトブルー
			Case 7 '新みやび
			Case 41
				Command1.Left = 360
				comSenPrn1(5).Visible = True
			Case Else
		End Select
		
		
		PageNow = 1
		' The layout routine frmJRoomSELchkbox is handed over inside a Task.
		DialogDesign(Me, 554, 500, 500, 800, chkSenPrn1, _comSenPrn1_4, 10, gintRoom, New Task(Sub()
								frmJRoomSELchkbox()
		End Sub),  _
			PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
		Me.Controls.AddRange(chkSenPrn1)
		Me.Controls.AddRange(txtSenPrin)
		' The handlers are attached in code because these controls are created at run time and
		' have no Handles clause.
		ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
		ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
		ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
		ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)
		Call lblPaint()
		
	End Sub
	
	
	Private Sub frmJRoomSELchkbox()
		Dim i As Integer
		For i = 1 To gintRoom
			If gintLColorFlg = 0 Then
				chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(i).lngColor)
			End If
			' Rows are placed in twips and divided by 15 to get pixels. There are 20 rows per
			' column inside a page. Example: i=23 with PagePer 40 gives row 3, so the top is
			' (3*250+800)/15, about 103, divided by GSngSysFntHRatio.
			chkSenPrn1(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 250 + 800) / GSngSysFntHRatio)
			' The same i=23 lands in column 2, so the left edge is (2*1700-1000)/15 = 160 before
			' scaling.
			chkSenPrn1(i).Left = CInt(1 / 15 * ((Int(((i - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio)
			chkSenPrn1(i).Text = Trim(Room(i).strName)
			chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			chkSenPrn1(i).TabIndex = i
			chkSenPrn1(i).Height = 13
			' Names of 6 or more characters get a tooltip and a font 2 points smaller. Names of 9
			' or more lose another 1.5 points.
			If Len(Trim(Room(i).strName)) >= 6 Then
				ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Room(i).strName))
				chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
				If Len(Trim(Room(i).strName)) >= 9 Then
					chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
				End If
			End If
			
			txtSenPrin(i).Width = txtSenPrin(0).Width
			txtSenPrin(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 250 + 800) / GSngSysFntHRatio)
			' The order box sits immediately to the left of its checkbox.
			txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			txtSenPrin(i).TabIndex = i
			txtSenPrin(i).Height = 13
			' A stored position outside 1 to gintRoom is treated as no position.
			If gintSenRoom(i).iJUN > 0 And gintSenRoom(i).iJUN <= gintRoom Then
				txtSenPrin(i).Text = CStr(gintSenRoom(i).iJUN)
			Else
				gintSenRoom(i).iJUN = 0
				txtSenPrin(i).Text = ""
			End If
			chkSenPrn1(i).CheckState = gintSenRoom(i).FLG
		Next 
	End Sub
	
	''' <summary>
	''' Checkbox states are copied into FLG before every close branch, even when the close is then
	''' cancelled.
	''' </summary>
	Private Sub frmJRoomSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim i As Integer
		Dim cnt As Integer
		
		cnt = 0
		For i = 1 To Define.gintRoom
			If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				gintSenRoom(i).FLG = 1
				cnt = cnt + 1
			Else
				gintSenRoom(i).FLG = 0
			End If
		Next 
		If closetype = 2 Then
			Call frmJyugyo.Instance.grdJyu_ALL()
			Call frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
			' The cancel path re-enables mdi2020.
			mdi2020.Instance.Enabled = True
		ElseIf closetype = 3 Then 
			eventArgs.Cancel = True
			closetype = 2
		Else
			If cnt = 0 Then
				MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
				eventArgs.Cancel = True
			Else
				Call sworkSet()
				Me.Visible = False
				Call frmJyugyo.Instance.grdJyu_ALL()
				Call frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
				' The work array is rebuilt before the next dialog opens. That dialog opens
				' modally, owned by mdi2020.
				frmJClassSEL.Instance.ShowDialog(mdi2020.Instance)
			End If
		End If
	End Sub
	
	
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = CInt(eventSender.Tag)
		Static Busy As Boolean
		If Busy = True Then
			Exit Sub
		End If
		Busy = True
		' Entering an empty box checks its room, which appends it through CheckStateChanged and
		' gives it a position to edit.
		If txtSenPrin(Index).Text = "" Then
			chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
		End If
		
		' With no accept or cancel button, Enter and Esc reach KeyPress instead of clicking OK or
		' Cancel; txtSenPrin_Leave restores both.
		AcceptButton = Nothing
		CancelButton = Nothing
		
		Call Text_Sel(txtSenPrin(Index))
		Busy = False
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = CInt(eventSender.Tag)
		If KeyAscii = 13 Then
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			
			comSenPrn1(0).Focus()
		ElseIf KeyAscii = 27 Then 
			' Esc puts back the stored position and commits it, so the typed value is discarded.
			txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			
			comSenPrn1(0).Focus()
		End If
		' Setting the key to Chr(0) and marking it handled keeps Enter and Esc from being typed
		' into the box.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = CInt(eventSender.Tag)
		Static Busy As Boolean
		If Busy = True Then
			Exit Sub
		End If
		Busy = True
		' StrConv Narrow turns full-width digits into half-width ones, so Val reads them. Text
		' that is not a number gives Val 0 and is clamped to 1.
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)
		If txtSenPrin(Index).Text = "" Then
			' Clearing a box unchecks its room, and CheckStateChanged then removes it and closes
			' the gap.
			chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
			GoTo NextS
		End If
		' A position outside 1 to the last one in use is clamped to the nearest end.
		If Val(txtSenPrin(Index).Text) > intTjunMax Then
			txtSenPrin(Index).Text = CStr(intTjunMax)
		ElseIf Val(txtSenPrin(Index).Text) < 1 Then
			txtSenPrin(Index).Text = "1"
		End If
		Call gintSenRoomR(Index)
		
NextS: 
		AcceptButton = comSenPrn1(0)
		CancelButton = comSenPrn1(1)
		
		Call sworkSet()
		Call lblPaint()
		Busy = False
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub frmJRoomSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' The run-time controls, including element 0 of each array, are disposed together with the
		' form.
		Array.ForEach(chkSenPrn1, Sub(cbox)
																cbox.Dispose()
																End Sub)
		Array.ForEach(txtSenPrin, Sub(tbox)
																tbox.Dispose()
																End Sub)
	End Sub
	

End Class

' Builds a one-line preview of how an elective's assignment label will look, and keeps the order
' numbers of the label-item checkboxes consistent. The preview routine walks the electives in
' order and builds a label for each class/room/lesson/teacher entry. Each piece of the label goes
' at the position typed in its txtS box, in the form picked by that item's option-button group.
' The first label that the Option1 filter accepts is shown in lblJIGPrV. The checkbox handler
' enables the matching option group, saves the box state, renumbers the txtJ positions in intJflg
' and then calls PreViewmake.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmJID
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

	'------------------------------------------------------------
	'           ワーク割当を表示する場所に表示
	'------------------------------------------------------------
	Private Sub sJIDSpreV()
		
		Dim intS, intJ, x, y As Integer
		Dim strPre, strb, strJIG, strW1 As String
		Dim intS0, intR1, intL2, intT2 As Integer
		Dim strJT, strR1Prv, strL2Prv As String
		Dim strT2Prv As String
		Dim ob As Object
		Dim strTemp As String
		Dim strRes As String
		
		' Stays empty until some entry passes the Option1 filter, and an empty result is also what
		' the label gets when nothing passes.
		strRes = ""
		
		' 選択科目数をカウントする
		
		intS0 = 0
		' intS0 counts the ticked chkS boxes, which sets how many label positions (1 through intS0
		' + 1) are visited later.
		For intS = 0 To 5
			
			If chkS(intS).CheckState = System.Windows.Forms.CheckState.Checked Then
				
				intS0 = intS0 + 1
				
			End If
			
		Next intS
		
		' 授業数分繰り返し
		
		For intJ = 1 To gintSJyugyo
			
			' The combined strings are rebuilt for every elective, so nothing from the previous
			' elective carries over.
			strJT = "" : strb = "" : strR1Prv = "" : strL2Prv = "" : strT2Prv = ""
			
			'授業１コマ分の枠を作る。
			'学級表示がある場合
			If CShort("0" & Trim(txtS(0).Text)) > 0 And Optsc(11).Checked = True Then
				' strPre holds the previous class name, strJIG the value from prin.fstrSepa for
				' the first two distinct classes, and strW1 the piece to append for the current
				' entry.
				strJIG = ""
				strPre = ""
				strW1 = ""
				For x = 1 To Sentaku(intJ).intCRLTMAX
					'クラスの１コマ中の２クラス目以降を作る。
					If strPre <> Trim(Class_Renamed(Sentaku(intJ).CRLT(x).intC).strName) Then
						'２クラス合同の場合、最初のクラスを作っておく。
						If strJIG = "" And strPre <> "" Then
							' Set only once, when the second distinct class name appears, from the
							' previous name and the current one; later classes reuse it through
							' fstrHead.
							strJIG = prin.fstrSepa(strPre, Class_Renamed(Sentaku(intJ).CRLT(x).intC).strName)
						End If
						' 前のクラスと異なったら
						If strb = "" Then
							' strb is still empty only for the first class added, which keeps its
							' full trimmed name.
							strW1 = Trim(Class_Renamed(Sentaku(intJ).CRLT(x).intC).strName)
						Else
							
							strW1 = prin.fstrHead(Class_Renamed(Sentaku(intJ).CRLT(x).intC).strName, strJIG)
							
							' A class index already seen in an earlier entry of this elective adds
							' nothing, so each class appears once in the combined string.
							For y = 1 To x - 1
								If Sentaku(intJ).CRLT(x).intC = Sentaku(intJ).CRLT(y).intC Then
									strW1 = ""
									Exit For
								End If
							Next y
						End If
						
						' The name is recorded even when strW1 was blanked, so a repeated class
						' does not count as a change of class next time.
						strPre = Trim(Class_Renamed(Sentaku(intJ).CRLT(x).intC).strName)
						strb = strb & Trim(strW1)
					End If
				Next x
			End If
			'クラス選択フラグ．
			If CShort("0" & Trim(txtS(0).Text)) > 0 And Optsc(13).Checked = True Then
				' Joins the strName2 of every distinct class in the elective, in entry order, with
				' no separator.
				For x = 1 To Sentaku(intJ).intCRLTMAX
					strW1 = Trim(Class_Renamed(Sentaku(intJ).CRLT(x).intC).strName2)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intC = Sentaku(intJ).CRLT(y).intC Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					strb = strb & Trim(strW1)
				Next x
			End If
			'教室表示がある場合
			If CShort("0" & Trim(txtS(1).Text)) > 0 And Optsr(12).Checked = True Then
				
				strJIG = ""
				strPre = ""
				strW1 = ""
				For x = 1 To Sentaku(intJ).intCRLTMAX
					' Removes ASCII hyphens, full-width hyphens and the long-vowel mark from the
					' room name before it is passed to fstrMoji.
					ob = Split(Room(Sentaku(intJ).CRLT(x).intR).strName, "-")
					strTemp = Trim(Join(ob, ""))
					ob = Split(strTemp, "－")
					strTemp = Trim(Join(ob, ""))
					ob = Split(strTemp, "ー")
					strTemp = Trim(Join(ob, ""))
					' Two spaces are appended before fstrMoji, so a name that is empty after
					' stripping still gives it some characters to work on.
					strW1 = strTemp & "  "
					strW1 = fstrMoji(strW1, 2, 1)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intR = Sentaku(intJ).CRLT(y).intR Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					' A room index repeated within the elective adds nothing, and the pieces are
					' joined without a separator.
					strR1Prv = strR1Prv & Trim(strW1)
				Next x
			End If
			'教室選択フラグ．
			If CShort("0" & Trim(txtS(1).Text)) > 0 And Optsr(13).Checked = True Then
				For x = 1 To Sentaku(intJ).intCRLTMAX
					strW1 = Trim(Room(Sentaku(intJ).CRLT(x).intR).strName2)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intR = Sentaku(intJ).CRLT(y).intR Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					strR1Prv = strR1Prv & Trim(strW1)
				Next x
			End If
			'選択科目（レッスン）がある場合
			If CShort("0" & Trim(txtS(2).Text)) > 0 And Optsl(12).Checked = True Then
				
				strJIG = ""
				strPre = ""
				strW1 = ""
				For x = 1 To Sentaku(intJ).intCRLTMAX
					' Same pattern as the rooms, without the hyphen stripping: each distinct
					' lesson name, padded, passed through fstrMoji and joined.
					strW1 = Lesson(Sentaku(intJ).CRLT(x).intL).strName & "  "
					strW1 = fstrMoji(strW1, 2, 1)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intL = Sentaku(intJ).CRLT(y).intL Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					strL2Prv = strL2Prv & Trim(strW1)
				Next x
			End If
			' レッスン選択フラグ．
			If CShort("0" & Trim(txtS(2).Text)) > 0 And Optsl(13).Checked = True Then
				For x = 1 To Sentaku(intJ).intCRLTMAX
					strW1 = Trim(Lesson(Sentaku(intJ).CRLT(x).intL).strName2)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intL = Sentaku(intJ).CRLT(y).intL Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					strL2Prv = strL2Prv & Trim(strW1)
				Next x
			End If
			'教師の選択科目がある場合
			If CShort("0" & Trim(txtS(3).Text)) > 0 And Optst(12).Checked = True Then
				
				strJIG = ""
				strPre = ""
				strW1 = ""
				
				For x = 1 To Sentaku(intJ).intCRLTMAX
					' Each distinct teacher name, padded and passed through fstrMoji, appended to
					' strT2Prv.
					strW1 = Teach(Sentaku(intJ).CRLT(x).intT).strName & "  "
					strW1 = fstrMoji(strW1, 2, 1)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intT = Sentaku(intJ).CRLT(y).intT Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					strT2Prv = strT2Prv & Trim(strW1)
				Next x
			End If
			If CShort("0" & Trim(txtS(3).Text)) > 0 And Optst(13).Checked = True Then
				For x = 1 To Sentaku(intJ).intCRLTMAX
					strW1 = Trim(Teach(Sentaku(intJ).CRLT(x).intT).strName2)
					If x > 1 Then
						For y = 1 To x - 1
							If Sentaku(intJ).CRLT(x).intT = Sentaku(intJ).CRLT(y).intT Then
								strW1 = ""
								Exit For
							End If
						Next y
					End If
					strT2Prv = strT2Prv & Trim(strW1)
				Next x
			End If
			
			' One label is built per entry of the elective, and the scan stops at the first entry
			' whose label passes the filter.
			For y = 1 To Sentaku(intJ).intCRLTMAX
				
				strJT = ""
				intS = Sentaku(intJ).CRLT(y).intC
				intR1 = Sentaku(intJ).CRLT(y).intR
				intL2 = Sentaku(intJ).CRLT(y).intL
				intT2 = Sentaku(intJ).CRLT(y).intT
				
				' Each position number comes from CShort("0" & text), so an empty box gives 0 and
				' that item never matches a position; "3" becomes "03", which is 3. Items sharing
				' a position are appended in the fixed order class, room, lesson, teacher,
				' elective, free text.
				For x = 1 To intS0 + 1
					'学年クラスの表示
					If x = CShort("0" & Trim(txtS(0).Text)) Then
						If Optsc(0).Checked Then
							strJT = strJT & Trim(Class_Renamed(intS).strName)
						ElseIf Optsc(1).Checked Then 
							strJT = strJT & Trim(Class_Renamed(intS).strName1)
						ElseIf Optsc(2).Checked Then 
							strJT = strJT & Trim(Class_Renamed(intS).strName2)
						ElseIf Optsc(3).Checked Then 
							' The two spaces keep Right valid for short names: "A12" gives "12",
							' while "5" gives " 5", which is trimmed to "5".
							strJT = strJT & Trim(VB.Right("  " & Trim(Class_Renamed(intS).strName), 2))
						ElseIf Optsc(4).Checked Then 
							strJT = strJT & Trim(VB.Right(" " & Trim(Class_Renamed(intS).strName), 1))
						ElseIf Optsc(11).Checked = True Or Optsc(13).Checked = True Then 
							strJT = strJT & Trim(strb)
						End If
					End If
					'教室の表示
					If x = CShort("0" & Trim(txtS(1).Text)) Then
						If Optsr(0).Checked Then
							strJT = strJT & Trim(Room(intR1).strName)
						ElseIf Optsr(1).Checked Then 
							strJT = strJT & Trim(Room(intR1).strName1)
						ElseIf Optsr(2).Checked Then 
							strJT = strJT & Trim(Room(intR1).strName2)
						ElseIf Optsr(3).Checked Then 
							strJT = strJT & Trim(VB.Right("  " & Trim(Room(intR1).strName), 2))
						ElseIf Optsr(6).Checked Then 
							strJT = strJT & fstrMoji(Room(intR1).strName, 2, 1)
						ElseIf Optsr(12).Checked = True Or Optsr(13).Checked = True Then 
							strJT = strJT & Trim(strR1Prv)
						End If
					End If
					'レッスンの表示
					If x = CShort("0" & Trim(txtS(2).Text)) Then
						If Optsl(0).Checked Then
							strJT = strJT & Trim(Lesson(intL2).strName)
						ElseIf Optsl(1).Checked Then 
							strJT = strJT & Trim(Lesson(intL2).strName1)
						ElseIf Optsl(2).Checked Then 
							strJT = strJT & Trim(Lesson(intL2).strName2)
						ElseIf Optsl(6).Checked Then 
							strJT = strJT & fstrMoji(Lesson(intL2).strName, 2, 1)
						ElseIf Optsl(7).Checked Then 
							' The trailing space lets Left work on an empty name; the result " "
							' is trimmed to an empty string.
							strJT = strJT & Trim(VB.Left(Trim(Lesson(intL2).strName) & " ", 1))
						ElseIf Optsl(12).Checked = True Or Optsl(13).Checked = True Then 
							strJT = strJT & Trim(strL2Prv)
						End If
					End If
					'教師の表示
					If x = CShort("0" & Trim(txtS(3).Text)) Then
						If Optst(0).Checked Then
							strJT = strJT & Trim(Teach(intT2).strName)
						ElseIf Optst(1).Checked Then 
							strJT = strJT & Trim(Teach(intT2).strName1)
						ElseIf Optst(2).Checked Then 
							strJT = strJT & Trim(Teach(intT2).strName2)
						ElseIf Optst(6).Checked Then 
							strJT = strJT & fstrMoji(Teach(intT2).strName, 2, 1)
						ElseIf Optst(7).Checked Then 
							strJT = strJT & Trim(VB.Left(Trim(Teach(intT2).strName) & " ", 1))
						ElseIf Optst(12).Checked = True Or Optst(13).Checked = True Then 
							strJT = strJT & Trim(strT2Prv)
						End If
					End If
					'選択科目の表示
					If x = CShort("0" & Trim(txtS(4).Text)) Then
						If Optss(0).Checked Then
							' senLetters caps the elective name length for these three forms.
							strJT = strJT & VB.Left(Sentaku(intJ).strName, senLetters)
						ElseIf Optss(1).Checked Then 
							strJT = strJT & VB.Left(Sentaku(intJ).strName1, senLetters)
						ElseIf Optss(2).Checked Then 
							strJT = strJT & VB.Left(Sentaku(intJ).strName2, senLetters)
						ElseIf Optss(3).Checked Then 
							' With a trimmed length of 7 and senLetters of 3, the Else branch
							' keeps the first 4 characters. Names no longer than senLetters go
							' through fstrMoji instead.
							If Len(Trim(Sentaku(intJ).strName)) <= senLetters Then
								strJT = strJT & fstrMoji(Sentaku(intJ).strName, 1, 1)
							Else
								strJT = strJT & VB.Left(Sentaku(intJ).strName, Len(Trim(Sentaku(intJ).strName)) - senLetters)
							End If
						ElseIf Optss(4).Checked Then 
							If Len(Trim(Sentaku(intJ).strName1)) <= senLetters Then
								strJT = strJT & fstrMoji(Sentaku(intJ).strName1, 1, 1)
							Else
								strJT = strJT & VB.Left(Sentaku(intJ).strName1, Len(Trim(Sentaku(intJ).strName1)) - senLetters)
							End If
						ElseIf Optss(5).Checked Then 
							If Len(Trim(Sentaku(intJ).strName2)) <= senLetters Then
								strJT = strJT & fstrMoji(Sentaku(intJ).strName2, 1, 1)
							Else
								strJT = strJT & VB.Left(Sentaku(intJ).strName2, Len(Trim(Sentaku(intJ).strName2)) - senLetters)
							End If
						End If
					End If
					' The free text in TextS is inserted at the position typed in txtS(5).
					If x = CShort("0" & Trim(txtS(5).Text)) Then strJT = strJT & TextS.Text
				Next x
				' The label is accepted when Option1(0), (1) or (4) is set, or when (2) is set and
				' this is elective giJIDSS, or when (3) is set and the entry's lesson index equals
				' the comboL selection. Option1(5) clears the result.
				If Option1(0).Checked Or Option1(1).Checked Or (Option1(2).Checked And intJ = giJIDSS) Or (Option1(3).Checked AndAlso Sentaku(intJ).CRLT(y).intL = comboL.SelectedIndex) Or Option1(4).Checked Then
					strRes = strJT
				ElseIf Option1(5).Checked Then 
					strRes = ""
				End If
				
				If strRes <> "" Then Exit For
				
			Next y
			
			' Leaves the elective loop once a label has been accepted, so later electives are
			' never examined.
			If strRes <> "" Then Exit For
			
		Next intJ
		
		lblJIGPrV.Text = strRes
		
	End Sub
	'-- チェックボックス選択処理  *********************************
	
	
	Private Sub chkJ_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkJ_4.CheckStateChanged, _chkJ_0.CheckStateChanged, _chkJ_1.CheckStateChanged, _chkJ_2.CheckStateChanged, _chkJ_3.CheckStateChanged
		
		'オブジェクトを取得
		If Not SFin Then Exit Sub
		
		' Tag holds the control-array index, converted late-bound because Option Strict is Off.
		Dim Index As Integer = eventSender.Tag
		
		If Not chkJ(Index).Enabled Then Exit Sub
		
		Dim intW, y As Integer
		Dim intJcnt As Integer
		
		intJcnt = 0
		For intW = 0 To 4
			If chkJ(intW).CheckState = System.Windows.Forms.CheckState.Checked Then intJcnt = intJcnt + 1
		Next intW
		' Only changes made while the form is visible are written to the settings store.
		If Me.Visible Then SaveSetting("belneDexT", "JID", "chkJ" & Trim(Index), CStr(chkJ(Index).CheckState))
		Select Case Index
			Case 0
				Dim V As Object
				' Nothing slots in the control array are skipped, and every other option in the
				' group follows the checkbox's state.
				For	Each V In Optjc
					If chkJ(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not V Is Nothing Then V.Enabled = True
					Else
						If Not V Is Nothing Then V.Enabled = False
					End If
				Next V
			Case 1
				Dim V As Object
				For	Each V In Optjr
					If chkJ(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not V Is Nothing Then V.Enabled = True
					Else
						If Not V Is Nothing Then V.Enabled = False
					End If
				Next V
			Case 2
				Dim V As Object
				For	Each V In Optjl
					If chkJ(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not V Is Nothing Then V.Enabled = True
					Else
						If Not V Is Nothing Then V.Enabled = False
					End If
				Next V
			Case 3
				Dim V As Object
				For	Each V In Optjt
					If chkJ(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not V Is Nothing Then V.Enabled = True
					Else
						If Not V Is Nothing Then V.Enabled = False
					End If
				Next V
			Case 4
				If chkJ(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
					TextJ.Enabled = True
				Else
					TextJ.Enabled = False
				End If
		End Select
		' intJflg(0) is the count of numbers handed out and intJflg(i + 1) is box i's number. A
		' newly checked box with no number gets count + 1.
		If Trim(txtJ(Index).Text) = "" And chkJ(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
			intJflg(Index + 1) = intJflg(0) + 1
			intJflg(0) = intJflg(0) + 1
			txtJ(Index).Text = CStr(intJflg(0))
		Else
			' Otherwise the box's number is released and every higher number moves down one. For
			' example, boxes 0, 2 and 3 numbered 1, 2 and 3: unchecking box 2 frees number 2, and
			' box 3 becomes 2.
			intJcnt = CShort("0" & txtJ(Index).Text)
			txtJ(Index).Text = ""
			intJflg(Index + 1) = 0
			intJflg(0) = intJflg(0) - 1
			y = 1
			' The loop visits all five number slots; the released slot is now 0, so it is never
			' decremented.
			Do 
				If intJflg(y) > intJcnt Then
					intJflg(y) = intJflg(y) - 1
					If intJflg(y) > 0 Then
						txtJ(y - 1).Text = CStr(intJflg(y))
					Else
						txtJ(y - 1).Text = ""
					End If
				End If
				y = y + 1
			Loop While y <= 5
		End If
		
		' Rebuilds the preview after the numbering has changed.
		PreViewmake()
	End Sub
End Class

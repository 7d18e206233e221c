' A dialog for choosing lessons: the user ticks a lesson, gives it an hours count (0 to 30) and a
' 1-based rank, and the checkboxes are laid out in columns across several pages. Each change
' updates the shared arrays: gintSenLesson holds each lesson's flag and rank, and gintKTANI holds
' its hours. sworkSet then rebuilds WKintPrnOptLesson in rank order, capped at 32 entries.
' lblPaint shows that list next to the teachers. On close, closetype decides the outcome: 1
' rebuilds the list and opens frmKClassSEL modally, 2 re-enables the main window, and -1 blocks
' the close once.
Option Strict Off
Option Explicit On
Public Class frmKLessonSEL
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Control arrays indexed by lesson number from 1 to gintLesson. Slot 0 holds the designer
	''' control, whose font, height and width are scaled to size every other element.
	''' </summary>
	Public chkSenPrn1() As System.Windows.Forms.CheckBox
	Public comSenPrn1() As Button
	Public txtSenPrin() As REMOVEcrlfTextBox
	Public Option4() As System.Windows.Forms.RadioButton
	
	
	''' <summary>
	''' 1 means go on to the next step, 2 means abandon, and -1 means the user declined to cancel.
	''' Because the default is 2, closing the window directly counts as abandoning.
	''' </summary>
	Dim closetype As Integer = 2
	
	
	
	Dim WidthMax As Integer
	
	
	''' <summary>
	''' Paging state shared with DialogDesigner.DialogDesign. PagePer is the number of lessons per
	''' page and PageNow is the 1-based page being shown.
	''' </summary>
	Dim PagePer As Integer
	Dim PageMax As Integer
	Dim PageLow As Integer
	Dim PageNow As Integer
	
	''' <summary>
	''' Rows per column, computed as 20 + 2*(10 - font ratio): ratio 7 gives 26, ratio 10 gives 20,
	''' and ratio 13 gives 14.
	''' </summary>
	Dim LowPer As Integer
	Dim teaRes As Integer
	
	''' <summary>
	''' Also acts as the count of ranked lessons. A newly ticked lesson gets intTjunMax + 1, and
	''' gintSenlessonD recomputes it.
	''' </summary>
	Dim intTjunMax As Integer ' 順位の最大値
	
	Private Shared _instance As frmKLessonSEL
	''' <summary>
	''' Creates a new form when none exists or the previous one has been disposed, for example after
	''' it was closed.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmKLessonSEL
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmKLessonSEL()
			End If
			
			Return _instance
		End Get
	End Property
	''' <summary>
	''' Moves lesson iTD to the rank typed in its box and shifts the checked lessons in between by
	''' one, so ranks stay 1..n with no repeats. For example, moving rank 4 to 2 turns ranks 2 and 3
	''' into 3 and 4. The half-open range leaves iTD's own rank out of the shift.
	''' </summary>
	Private Sub gintSenlessonR(ByVal iTD As Integer)
		Dim iTJUN, To_Renamed, Form_Renamed As Integer
		
		' 更新のため順位を変更する必要が生じた場合の処理を行う
		' 
		If gintSenLesson(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			
			Form_Renamed = Val(txtSenPrin(iTD).Text)
			To_Renamed = gintSenLesson(iTD).iJUN
			
			For iTJUN = 1 To gintLesson
				If gintSenLesson(iTJUN).FLG = 1 Then
					If gintSenLesson(iTJUN).iJUN >= Form_Renamed And gintSenLesson(iTJUN).iJUN < To_Renamed Then
						gintSenLesson(iTJUN).iJUN = gintSenLesson(iTJUN).iJUN + 1
						txtSenPrin(iTJUN).Text = CStr(gintSenLesson(iTJUN).iJUN)
					End If
				End If
			Next iTJUN
			gintSenLesson(iTD).iJUN = Form_Renamed
			
		ElseIf gintSenLesson(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
			
			' Moving down, for example from 2 to 4: ranks 3 and 4 become 2 and 3. The range (From,
			' To] again skips the lesson's own rank.
			Form_Renamed = gintSenLesson(iTD).iJUN
			To_Renamed = Val(txtSenPrin(iTD).Text)
			
			For iTJUN = 1 To gintLesson
				If gintSenLesson(iTJUN).FLG = 1 Then
					If gintSenLesson(iTJUN).iJUN > Form_Renamed And gintSenLesson(iTJUN).iJUN <= To_Renamed Then
						gintSenLesson(iTJUN).iJUN = gintSenLesson(iTJUN).iJUN - 1
						txtSenPrin(iTJUN).Text = CStr(gintSenLesson(iTJUN).iJUN)
					End If
				End If
			Next iTJUN
			gintSenLesson(iTD).iJUN = To_Renamed
		End If
	End Sub
	''' <summary>
	''' Unticks lesson iTD, clears its rank, and closes the gap by decrementing every rank at or
	''' above the removed one. For example, with ranks 1, 2, 3, removing 2 turns 3 into 2, and
	''' intTjunMax is recomputed as 2.
	''' </summary>
	Private Sub gintSenlessonD(ByVal iTD As Integer)
		Dim Form_Renamed, iTJUN As Integer
		
		Form_Renamed = gintSenLesson(iTD).iJUN
		
		gintSenLesson(iTD).iJUN = 0
		gintSenLesson(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		
		intTjunMax = 0
		For iTJUN = 1 To gintLesson
			If Form_Renamed <= gintSenLesson(iTJUN).iJUN Then
				gintSenLesson(iTJUN).iJUN = gintSenLesson(iTJUN).iJUN - 1
				txtSenPrin(iTJUN).Text = CStr(gintSenLesson(iTJUN).iJUN)
			End If
			If gintSenLesson(iTJUN).iJUN > intTjunMax Then intTjunMax = gintSenLesson(iTJUN).iJUN
		Next iTJUN
	End Sub
	''' <summary>
	''' Slot k receives a copy of the lesson ranked k, and its iNum is set to that lesson's index.
	''' Slots past the cap of 32 are cleared. Slot 0's iNum stores the count, and intTjunMaxMAX
	''' keeps the largest count seen.
	''' </summary>
	Private Sub sworkSet()
		
		Dim ibusyomax, ibusyo, iJunMax As Integer
		ReDim WKintPrnOptLesson(gintLesson + 1)
		iJunMax = intTjunMax
		If iJunMax > 32 Then iJunMax = 32
		For ibusyo = 1 To gintLesson
			If ibusyo <= iJunMax Then
				For ibusyomax = 1 To gintLesson
					If gintSenLesson(ibusyomax).iJUN = ibusyo Then
						WKintPrnOptLesson(ibusyo) = gintSenLesson(ibusyomax).Clones
						WKintPrnOptLesson(ibusyo).iNum = ibusyomax
						Exit For
					End If
				Next ibusyomax
			Else
				WKintPrnOptLesson(ibusyo).FLG = 0
				WKintPrnOptLesson(ibusyo).iNum = 0
			End If
		Next ibusyo
		If iJunMax > intTjunMaxMAX Then intTjunMaxMAX = iJunMax
		WKintPrnOptLesson(0).iNum = iJunMax
	End Sub
	''' <summary>
	''' Lists each teacher followed by the lesson at the same position in parentheses, separated by
	''' "、". A teacher beyond the lesson count repeats the last lesson name, because tiNum11 keeps
	''' its previous value.
	''' </summary>
	Private Sub lblPaint()
		Dim tiNum11 As String
		Dim iTEA As Integer
		tiNum11 = ""
		LblTeach.Text = " "
		For iTEA = 1 To WKintPrnOptTeach(0).iNum
			If iTEA <= WKintPrnOptLesson(0).iNum Then
				tiNum11 = Trim(Lesson(WKintPrnOptLesson(iTEA).iNum).strName)
			End If
			LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(iTEA).iNum).strName)
			If tiNum11 <> "" Then LblTeach.Text = LblTeach.Text & "(" & tiNum11 & ")"
			If iTEA <> WKintPrnOptTeach(0).iNum Then LblTeach.Text = LblTeach.Text & "、"
		Next 
	End Sub
	
	''' <summary>
	''' The lesson index comes from the control's Tag, and the template at index 0 is ignored. The
	''' static Busy flag stops re-entry when this handler sets CheckState itself.
	''' </summary>
	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		Dim fsize As Integer
		Dim n As String
		Static Busy As Boolean
		
		Dim Index As Integer = CInt(CType(eventSender, System.Windows.Forms.Control).Tag)
		n = ""
		If Index = 0 Then Exit Sub
		If Busy Then Exit Sub
		Busy = True
		
		If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
			gintSenLesson(Index).FLG = 1
			If gintKTANI(Index) = 0 Then
				gintKTANI(Index) = 3
			End If
			
			
			' Prompts again until the value is within 0..30. StrConv Narrow turns full-width
			' digits such as "１２" into 12. An empty answer gives 0, which ends the loop, and the
			' tick is then undone below.
			fsize = -1
			On Error Resume Next
			While fsize < 0 Or fsize > 30
				n = InhInputBox("単位数（時間数）を入力してください", "科目別の時数指定", CStr(gintKTANI(Index)), -1, -1)
				
				If n <> "" Then
					fsize = Val("0" & StrConv(Trim(n), VbStrConv.Narrow, 0))
				Else
					fsize = 0
				End If
			End While
			If n <> "" Then
				gintKTANI(Index) = fsize
			Else
				chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
				chkSenPrn1(Index).Text = Trim(Strings.Left(Lesson(Index).strName, 6))
				gintSenLesson(Index).FLG = 0
				Busy = False
				Exit Sub
			End If
			
			' A lesson that already has a rank keeps it; otherwise it is appended after the
			' current last rank.
			If gintSenLesson(Index).iJUN > 0 Then
				txtSenPrin(Index).Text = CStr(gintSenLesson(Index).iJUN)
			Else
				intTjunMax = intTjunMax + 1
				gintSenLesson(Index).iJUN = intTjunMax
				txtSenPrin(Index).Text = CStr(gintSenLesson(Index).iJUN)
			End If
			chkSenPrn1(Index).Text = Trim(Strings.Left(Lesson(Index).strName, 6)) & "(" & CStr(gintKTANI(Index)) & ")"
		Else
			
			chkSenPrn1(Index).Text = Trim(Strings.Left(Lesson(Index).strName, 6))
			gintSenlessonD(Index)
		End If
		sworkSet()
		
		lblPaint()
		
		
		Busy = False
		
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		subHELPOpen("html/05045m9e.htm")
	End Sub
	
	''' <summary>
	''' Ticks every lesson whose name contains the search text; InStr's nonzero position counts as
	''' True. Each tick fires chkSenPrn1_CheckStateChanged, which asks for hours for each match.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Static Busy As Boolean
		If Busy Then Exit Sub
		Busy = True
		
		On Error Resume Next
		If gintLesson > 0 Then
			Dim strKTANI As String
			Dim lngKcnt, i As Integer
			
			lngKcnt = 0
			strKTANI = InhInputBox("検索する科目名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "", -1, -1)
			If strKTANI <> "" Then
				For i = 1 To gintLesson
					If InStr(Trim(Lesson(i).strName), Trim(strKTANI)) Then
						lngKcnt = 1
						chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
					End If
				Next 
				If lngKcnt = 0 Then
					MsgBox("[" & strKTANI & "]を含む科目が見つかりませんでした", MsgBoxStyle.Critical, "科目名称の検索")
				End If
			End If
		End If
		Busy = False
	End Sub
	
	''' <summary>
	''' The buttons are told apart by Tag: 0 is Next, 1 is Cancel, 2 ticks all, 3 unticks all, and 4
	''' cycles the page. Each tick or untick from 2 and 3 runs the check handler.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
		
		Dim chksum, iTEA As Integer
		
		Dim Index As Integer = CInt(CType(eventSender, System.Windows.Forms.Control).Tag)
		Select Case Index
			
			
			
			Case 0 ' 次へ
				
				chksum = 0
				For iTEA = 1 To gintLesson
					If chkSenPrn1(iTEA).CheckState = System.Windows.Forms.CheckState.Checked Then
						chksum = chksum + 1
					End If
				Next iTEA
				
				If chksum = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
				Else
					
					' This limit of 32 matches the cap used in sworkSet and in FormClosing.
					If chksum > 32 Then
						MsgBox("選択されている科目の数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
						
					Else
						closetype = 1
						Me.Close()
					End If
					
				End If
				
			Case 1 'キャンセル
				Select Case MsgBox("登録をキャンセルしますか", MsgBoxStyle.YesNo, "授業・選択授業の新規登録")
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2
						Me.Close()
					' Leaves the form open. FormClosing then cancels the next close attempt once
					' and resets closetype to 2.
					Case MsgBoxResult.Cancel, MsgBoxResult.No
						closetype = -1
				End Select
				
				
			Case 2
				For iTEA = 1 To gintLesson
					chkSenPrn1(iTEA).CheckState = System.Windows.Forms.CheckState.Checked
				Next iTEA
			Case 3
				For iTEA = 1 To gintLesson
					chkSenPrn1(iTEA).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next iTEA
				
			Case 4 ' 表示頁
				
				
				
				
				' Hides the current page's items. For example, with PagePer 40 and PageNow 2 that
				' is lessons 41..80. The page then advances and wraps to 1 after PageMax.
				For iTEA = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If iTEA > gintLesson Then
						Exit For
					End If
					chkSenPrn1(iTEA).Visible = False
					txtSenPrin(iTEA).Visible = False
				Next iTEA
				
				PageNow = PageNow + 1
				
				If PageMax < PageNow Then PageNow = 1
				
				
				For iTEA = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If iTEA > gintLesson Then
						Exit For
					End If
					chkSenPrn1(iTEA).Visible = True
					txtSenPrin(iTEA).Visible = True
				Next iTEA
		End Select
		
	End Sub
	
	
	''' <summary>
	''' Builds the control arrays, reads the saved font ratio (default 10), lays out the form
	''' through DialogDesign, shows the teachers and wires the handlers. The handlers are attached
	''' in code because the arrays are created at run time.
	''' </summary>
	Private Sub frmKLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		
		Dim iTEA As Integer
		
		comSenPrn1 = New Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
		' Indexed by font ratio, so only slots 7, 10 and 13 hold buttons. That is why the ratio is
		' checked before indexing.
		Option4 = New System.Windows.Forms.RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
		
		
		CntMake.CheckBoxARM(chkSenPrn1, gintLesson)
		CntMake.TextBoxARM(txtSenPrin, gintLesson)
		
		chkSenPrn1(0) = _chkSenPrn1_0
		txtSenPrin(0) = _txtSenPrin_0
		
		intTjunMax = 0
		' Resets every lesson's flag and rank each time the form loads.
		ReDim gintSenLesson(gintLesson + 1)
		
		comSenPrn1(5).Visible = False
		gintFontRatioL = CShort(GetSetting("belneDexT", "SIZE", "FontRatioL", "10"))
		If gintFontRatioL = 13 Or gintFontRatioL = 10 Or gintFontRatioL = 7 Then
			Option4(gintFontRatioL).Checked = True
		End If
		LowPer = 20 + 2 * (10 - gintFontRatioL)
		
		
		' Only a value of 41 changes the layout: it shows the sixth button and moves Command1.
		Select Case gintPrnBANGO
			Case 4
				
				
			Case 7
			Case 41
				Command1.Left = 360
				comSenPrn1(5).Visible = True
		End Select
		PageNow = 1
		
		DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, _
            chkSenPrn1, _comSenPrn1_4, gintFontRatioL, gintLesson, _
                                    New Task(Sub() frmKLessonSELchkbox(True)), PageLow, LowPer, PagePer, PageMax, _
                                    WidthMax, PageNow, True)
		
		LblTeach.Text = " "
		
		For iTEA = 1 To WKintPrnOptTeach(0).iNum
			
			LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(iTEA).iNum).strName)
			
			If iTEA <> WKintPrnOptTeach(0).iNum Then
				LblTeach.Text = LblTeach.Text & "、"
			End If
		Next iTEA
		
		ControlCheckStateChanged(chkSenPrn1, New EventHandler(AddressOf chkSenPrn1_CheckStateChanged))
		
		ControlEnter(txtSenPrin, New EventHandler(AddressOf Me.txtSenPrin_Enter))
		ControlKeyPress(txtSenPrin, New KeyPressEventHandler(AddressOf Me.txtSenPrin_KeyPress))
		ControlLeave(txtSenPrin, New EventHandler(AddressOf Me.txtSenPrin_Leave))
		
		Me.Controls.AddRange(txtSenPrin)
		Me.Controls.AddRange(chkSenPrn1)
	End Sub
	''' <summary>
	''' Places lesson i on a grid where row = (i-1) mod PagePer mod LowPer and column = Int(((i-1)
	''' mod PagePer) / LowPer). For example, with PagePer 60 and LowPer 20, lesson 45 lands in row
	''' 4, column 2. Coordinates are divided by 15 to turn twips into pixels.
	''' </summary>
	Private Sub frmKLessonSELchkbox(ByVal firsttime As Boolean)
		Dim iTei As Integer
		
		For iTei = 1 To gintLesson
			
			If gintLColorFlg = 0 Then
				chkSenPrn1(iTei).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn1(iTei).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(iTei).lngColor)
			End If
			chkSenPrn1(iTei).Top = CInt(1 / 15 * (((iTei - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 1000) / GSngSysFntHRatio)
			' In VB, True equals -1, so the divisor becomes LowPer - 1 only when the ratio is 7.
			chkSenPrn1(iTei).Left = CInt(1 / 15 * (Int(((iTei - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioL = 7)) * 20 + 700) / GSngSysFntHRatio)
			If firsttime Then chkSenPrn1(iTei).Text = Trim(Lesson(iTei).strName)
			' Shown only when the lesson's page, Int((i-1)/PagePer)+1, is the current one.
			chkSenPrn1(iTei).Visible = Int((iTei - 1) / PagePer) + 1 = PageNow
			chkSenPrn1(iTei).TabIndex = iTei
			chkSenPrn1(iTei).Height = CInt(15 * gintFontRatioL / 10)
			txtSenPrin(iTei).Font = NFontSize(txtSenPrin(iTei).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioL / 10)
			txtSenPrin(iTei).Height = CInt(txtSenPrin(0).Height * gintFontRatioL / 10)
			txtSenPrin(iTei).Width = CInt(txtSenPrin(0).Width * (10 + gintFontRatioL) / 20)
			chkSenPrn1(iTei).Font = NFontSize(chkSenPrn1(iTei).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioL / 10)
			chkSenPrn1(iTei).Height = CInt(chkSenPrn1(0).Height * gintFontRatioL / 10)
			' Each True term subtracts -1 times its factor. A ratio other than 10 adds 50, and a
			' ratio of 13 adds 250 more, for a total of +300.
			chkSenPrn1(iTei).Width = CInt(chkSenPrn1(0).Width * gintFontRatioL / 10 - (gintFontRatioL <> 10) * 50 - (gintFontRatioL = 13) * 250)
			' Names of 6 or more characters get a tooltip and a font 2 points smaller; names of 9
			' or more lose another 1.5 points.
			If Len(Trim(Lesson(iTei).strName)) >= 6 Then
				Me.ToolTip1.SetToolTip(chkSenPrn1(iTei), Trim(Lesson(iTei).strName))
				chkSenPrn1(iTei).Font = NFontSize(chkSenPrn1(iTei).Font, chkSenPrn1(iTei).Font.SizeInPoints - 2)
				If Len(Trim(Lesson(iTei).strName)) >= 9 Then
					chkSenPrn1(iTei).Font = NFontSize(chkSenPrn1(iTei).Font, chkSenPrn1(iTei).Font.SizeInPoints - 1.5)
				End If
			End If
			txtSenPrin(iTei).Top = CInt(1 / 15 * (((iTei - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 1000) / GSngSysFntHRatio)
			txtSenPrin(iTei).Left = chkSenPrn1(iTei).Left - txtSenPrin(iTei).Width
			txtSenPrin(iTei).Visible = Int((iTei - 1) / PagePer) + 1 = PageNow
			txtSenPrin(iTei).TabIndex = iTei
			txtSenPrin(iTei).Height = CInt(15 * gintFontRatioL / 10 / GSngSysFntHRatio)
			' A rank outside 1..gintLesson is reset to 0 and shown blank.
			If gintSenLesson(iTei).iJUN > 0 And gintSenLesson(iTei).iJUN <= gintLesson Then
				txtSenPrin(iTei).Text = CStr(gintSenLesson(iTei).iJUN)
			Else
				gintSenLesson(iTei).iJUN = 0
				txtSenPrin(iTei).Text = ""
			End If
			chkSenPrn1(iTei).CheckState = gintSenLesson(iTei).FLG
		Next 
	End Sub
	''' <summary>
	''' Repeats the layout with firsttime False, so captions that already show hours are kept.
	''' </summary>
	Private Sub frmKLessonSEL_Paint(ByVal eventSender As System.Object)
		
		DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, _
            chkSenPrn1, _comSenPrn1_4, gintFontRatioL, gintLesson, _
                                    New Task(Sub() frmKLessonSELchkbox(False)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
		
	End Sub
	
	
	''' <summary>
	''' Copies the tick state into the FLG fields before acting on closetype. A Next with nothing
	''' ticked is refused.
	''' </summary>
	Private Sub frmKLessonSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		
		'全授業に順位を割り付ける
		
		
		
		If closetype = -1 Then
			eventArgs.Cancel = True
			closetype = 2
		Else
			
			
			
			Dim cnt, iTEA2 As Integer
			cnt = 0
			For iTEA2 = 1 To gintLesson
				
				If chkSenPrn1(iTEA2).CheckState = System.Windows.Forms.CheckState.Checked Then
					gintSenLesson(iTEA2).FLG = 1
					cnt = cnt + 1
				Else
					gintSenLesson(iTEA2).FLG = 0
				End If
			Next iTEA2
			If closetype = 2 Then
				mdi2020.Instance.Enabled = True
			Else
				If cnt = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					eventArgs.Cancel = True
				Else
					
					Dim ibusyomax, ibusyo As Integer
					ReDim WKintPrnOptLesson(gintLesson + 1)
					
					' Here intTjunMax itself is capped at 32, unlike sworkSet, which caps a local
					' copy.
					If intTjunMax > 32 Then intTjunMax = 32
					
					For ibusyo = 1 To gintLesson
						If ibusyo <= intTjunMax Then
							For ibusyomax = 1 To gintLesson
								If gintSenLesson(ibusyomax).iJUN = ibusyo Then
									WKintPrnOptLesson(ibusyo) = gintSenLesson(ibusyomax).Clones
									WKintPrnOptLesson(ibusyo).iNum = ibusyomax
									Exit For
								End If
							Next ibusyomax
						Else
							WKintPrnOptLesson(ibusyo).FLG = 0
							WKintPrnOptLesson(ibusyo).iNum = 0
						End If
					Next ibusyo
					If intTjunMax > intTjunMaxMAX Then intTjunMaxMAX = intTjunMax
					WKintPrnOptLesson(0).iNum = intTjunMax
					' The form is hidden while frmKClassSEL runs modally over the main window.
					Me.Visible = False
					
					frmKClassSEL.Instance.ShowDialog(mdi2020.Instance)
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' The Tag holds the ratio (7, 10 or 13), which is saved under the same key that Load reads.
	''' </summary>
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_7.CheckedChanged, _Option4_10.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = CInt(eventSender.Tag)
			
			gintFontRatioL = Index
			SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))
			
			LowPer = 20 + 2 * (10 - gintFontRatioL)
			' Columns needed = Int(n/LowPer)+1, each 1700/LowPer*20 twips wide, plus 1668. The
			' total is divided by the form width in twips. For example, 50 lessons at LowPer 20
			' need 6768 twips, which is under one page of a 600-pixel form (9000 twips), so
			' PageMax is 1.
			PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
			frmKLessonSEL_Paint(Me)
			
		End If
	End Sub
	
	
	''' <summary>
	''' Entering an empty rank box ticks the lesson, which prompts for hours and assigns a rank.
	''' Accept and Cancel buttons are cleared so that Enter and Esc reach KeyPress; Leave restores
	''' them.
	''' </summary>
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		
		Static Busy As Boolean
		Dim Index As Integer = CInt(CType(eventSender, System.Windows.Forms.Control).Tag)
		
		If Busy Then Exit Sub
		Busy = True
		
		
		If txtSenPrin(Index).Text = "" Then
			
			chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
			
		End If
		
		Me.AcceptButton = Nothing
		Me.CancelButton = Nothing
		
		Call Text_Sel(txtSenPrin(Index))
		
		Busy = False
		
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Enter commits the rank through Leave. Esc first restores the stored rank and then commits.
	''' Both move focus to Next, and a KeyChar of 0 with Handled set drops the key.
	''' </summary>
	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = CInt(CType(eventSender, System.Windows.Forms.Control).Tag)
		If KeyAscii = 13 Then
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			comSenPrn1(0).Focus()
		ElseIf KeyAscii = 27 Then 
			txtSenPrin(Index).Text = CStr(gintSenLesson(Index).iJUN)
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			comSenPrn1(0).Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Converts full-width digits to narrow ones. A blank box unticks the lesson, which removes its
	''' rank. Values above intTjunMax are clamped, so 9 becomes 5 when there are five ranks. Values
	''' below 1, including non-numeric text, restore the stored rank before reordering.
	''' </summary>
	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Static Busy As Boolean
		Dim Index As Integer = CInt(CType(eventSender, System.Windows.Forms.Control).Tag)
		
		If Busy Then Exit Sub
		Busy = True
		
		
		
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow, 0)
		If txtSenPrin(Index).Text = "" Then
			chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			If Val(txtSenPrin(Index).Text) > intTjunMax Then
				txtSenPrin(Index).Text = CStr(intTjunMax)
			ElseIf Val(txtSenPrin(Index).Text) < 1 Then
				txtSenPrin(Index).Text = CStr(gintSenLesson(Index).iJUN)
			End If
			gintSenlessonR((Index))
		End If
		Me.AcceptButton = _comSenPrn1_0
		Me.CancelButton = _comSenPrn1_1
		
		
		sworkSet()
		
		lblPaint()
		
		Busy = False
		
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Disposes every element of both arrays, including the index-0 designer controls.
	''' </summary>
	Private Sub frmKLessonSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		Array.ForEach(txtSenPrin, Sub(tBox As REMOVEcrlfTextBox) tBox.Dispose())
		Array.ForEach(chkSenPrn1, Sub(cBox As CheckBox) cBox.Dispose())
	End Sub
End Class

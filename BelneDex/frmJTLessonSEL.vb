' Lets the user pick lessons by checkbox, give each picked lesson an hour count, and record the
' order of picking, then passes that ordered list on to frmJTClassSEL. Each lesson owns checkbox
' index equal to its lesson number, and gintSenLesson(n).iJUN holds its pick order (0 when
' unpicked). Checking or unchecking a box updates the order and rebuilds WKintPrnOptLesson through
' sworkSet. The closetype field decides what FormClosing does: go on to class selection, return to
' the lesson grid, or stay open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmJTLessonSEL
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' 1 = proceed to class selection, 2 = cancel back to frmJyugyo (also what the window close box
	''' does), 3 = cancel the next close once.
	''' </summary>
	Dim closetype As Integer = 2
	Dim WidthMax As Integer
	''' <summary>
	''' Boxes per page, rows per column, current 1-based page and page count; DialogDesign fills
	''' several of these by reference.
	''' </summary>
	Dim PagePer As Integer
	Dim PageMax As Integer
	Dim PageLow As Integer
	Dim PageNow As Integer
	Dim LowPer As Integer
	Dim teaRes As Integer
	''' <summary>
	''' Highest pick order currently handed out; a newly checked lesson gets this plus one.
	''' </summary>
	Dim intTjunMax As Integer
	
	Public Option4() As System.Windows.Forms.RadioButton
	
	Public chkSenPrn1() As System.Windows.Forms.CheckBox
	Public comSenPrn1() As System.Windows.Forms.Button
	Private Shared _instance As frmJTLessonSEL
	Public Shared ReadOnly Property Instance() As frmJTLessonSEL
		Get
			' Recreated after disposal, so a closed form is never reused.
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmJTLessonSEL
			Return _instance
		End Get
	End Property
	
	''' <summary>
	''' Removes a lesson from the pick order and closes the gap. Example: orders 1,2,3 and the
	''' lesson at 2 is removed, so 3 becomes 2 and intTjunMax drops to 2.
	''' </summary>
	Private Sub gintSenlessonD(ByVal iTD As Integer)
		Dim Q, intD, intJUNmax As Integer
		
		intD = gintSenLesson(iTD).iJUN
		gintSenLesson(iTD).iJUN = 0
		gintSenLesson(iTD).FLG = 0
		intJUNmax = 0
		For Q = 1 To gintLesson
			If intD > gintSenLesson(Q).iJUN Then
			Else
				gintSenLesson(Q).iJUN = gintSenLesson(Q).iJUN - 1
			End If
			If gintSenLesson(Q).iJUN > intJUNmax Then
				intJUNmax = gintSenLesson(Q).iJUN
			End If
		Next 
		intTjunMax = intJUNmax
	End Sub
	
	''' <summary>
	''' Rebuilds WKintPrnOptLesson so slot Q holds the lesson picked Q-th, with iNum set to that
	''' lesson's number. At most 32 slots are filled, matching the OK button's limit, and slot 0's
	''' iNum carries the filled count. intTjunMaxMAX keeps the largest count seen.
	''' </summary>
	Private Sub sworkSet()
		Dim Q, W, intN As Integer
		ReDim WKintPrnOptLesson(gintLesson + 1)
		intN = intTjunMax
		If intN > 32 Then
			intN = 32
		End If
		For Q = 1 To gintLesson
			If Q <= intN Then
				For W = 1 To gintLesson
					If gintSenLesson(W).iJUN = Q Then
						
						WKintPrnOptLesson(Q) = gintSenLesson(W).Clones
                        WKintPrnOptLesson(Q).iNum = W
						
						Exit For
					End If
				Next 
			Else
				WKintPrnOptLesson(Q).FLG = 0
				WKintPrnOptLesson(Q).iNum = 0
			End If
		Next 
		
		If intN > intTjunMaxMAX Then
			intTjunMaxMAX = intN
		End If
		WKintPrnOptLesson(0).iNum = intN
	End Sub

	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		Dim intKRT As Integer
		Dim strTMP As String
		' Static guard: setting CheckState inside this handler raises the event again, and the
		' guard makes that nested call return at once.
		Static gstrCHK As Boolean
		Static gintKTANI_Let As Integer
		
		intKRT = eventSender.Tag
		
		
		If intKRT = 0 Then
			Exit Sub
		End If
		
		If gstrCHK Then
			Exit Sub
		End If
		
		gstrCHK = True
		
		Dim KRTcnt As Integer
		
		If chkSenPrn1(intKRT).CheckState = CheckState.Checked Then
			gintSenLesson(intKRT).FLG = 1
			
			' An unset hour count takes the last value entered, or 3 the first time.
			If gintKTANI(intKRT) = Nothing Then
				If gintKTANI_Let = Nothing Then
					gintKTANI(intKRT) = 3
					gintKTANI_Let = 3
				Else
					gintKTANI(intKRT) = gintKTANI_Let
				End If
			End If
			
			KRTcnt = -1
			On Error Resume Next
			' Keeps asking until the value lies in 0..30. The "0" prefix makes blank or
			' non-numeric text parse as 0, and full-width digits are narrowed first, so "１２" gives
			' 12.
			Do While 0 > KRTcnt Or KRTcnt > 30
				strTMP = InhInputBox("新しい単位数（時間数）を入力してください", "科目別の時数指定", CStr(gintKTANI(intKRT)))
				If strTMP <> "" Then
					KRTcnt = Val("0" & StrConv(Trim(strTMP), VbStrConv.Narrow))
				Else
					KRTcnt = 0
					
				End If
			Loop 
			
			' An empty answer (including a cancelled prompt) backs out the check entirely.
			If strTMP <> "" Then
				gintKTANI(intKRT) = KRTcnt
				gintKTANI_Let = KRTcnt
			Else
				chkSenPrn1(intKRT).CheckState = System.Windows.Forms.CheckState.Unchecked
				gintSenLesson(intKRT).FLG = 0
				gstrCHK = False
				Exit Sub
			End If
			
			' A lesson that already holds an order keeps it; otherwise it is appended at the end.
			If gintSenLesson(intKRT).iJUN > 0 Then
			Else
				intTjunMax = intTjunMax + 1
				gintSenLesson(intKRT).iJUN = intTjunMax
			End If
			' The label shows at most six name characters plus the hour count, e.g. "Mathem(4)".
			chkSenPrn1(intKRT).Text = Trim(VB.Left(Lesson(intKRT).strName, 6)) & "(" & gintKTANI(intKRT) & ")"
		Else
			chkSenPrn1(intKRT).Text = Trim(VB.Left(Lesson(intKRT).strName, 6))
			Call gintSenlessonD(intKRT)
		End If
		Call sworkSet()
		gstrCHK = False
		
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Call subHELPOpen("html/05045m9e.htm")
	End Sub
	
	''' <summary>
	''' Checks every enabled lesson whose trimmed name contains the search text. Each check raises
	''' the checkbox handler, so the hour prompt appears once per match.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		
		Dim Q As Integer
		Dim strKEY As String
		
		Static cmdSem As Boolean
		
		If cmdSem Then
			Exit Sub
		End If
		
		cmdSem = True
		
		On Error Resume Next
		If gintLesson > 0 Then
			
			Dim OTop As Integer
			
			OTop = 0
			strKEY = InhInputBox("検索する科目名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "")
			If strKEY <> "" Then
				For Q = 1 To gintLesson
					If InStr(Trim(Lesson(Q).strName), Trim(strKEY)) Then
						If chkSenPrn1(Q).Enabled Then
							OTop = 1
							chkSenPrn1(Q).CheckState = CheckState.Checked
						End If
					End If
				Next 
				If OTop = 0 Then
					MsgBox("[" & strKEY & "]を含む科目が見つかりませんでした", MsgBoxStyle.Critical, "科目名称の検索")
				End If
			End If
		End If
		
		cmdSem = False
		
	End Sub
	
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click

		Dim intKENSU, B As Integer
		
		' Button Tag picks the action: 0 OK, 1 cancel, 2 check all enabled, 3 uncheck all, 4 next
		' page.
		Select Case CInt(eventSender.Tag)
			
			Case 0
				intKENSU = 0
				For B = 1 To gintLesson
					If chkSenPrn1(B).CheckState = CheckState.Checked Then
						intKENSU = intKENSU + 1
					End If
				Next 
				If intKENSU = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
				End If
				' Over 32 is refused because sworkSet keeps only 32 ordered lessons.
				If intKENSU > 32 Then
					MsgBox("選択されている科目の数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                End If
				closetype = 1
				Me.Close()
				
			Case 1
				Select Case MsgBox("授業の登録をキャンセルしますか", MsgBoxStyle.YesNo, "授業の新規登録")
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2
						Me.Close()
					Case MsgBoxResult.Cancel, MsgBoxResult.No
						' Leaves the form open and makes the next close attempt be cancelled once.
						closetype = 3
				End Select
			Case 2
				For B = 1 To gintLesson
					If chkSenPrn1(B).Enabled Then
						chkSenPrn1(B).CheckState = CheckState.Checked
					End If
				Next 
			Case 3
				For B = 1 To gintLesson
					chkSenPrn1(B).CheckState = CheckState.Unchecked
				Next 
				
			Case 4
				' Hides the current page and shows the next, wrapping to page 1 after PageMax.
				' With 40 per page on page 2, boxes 41..80 hide and 81..120 show, stopping at
				' gintLesson.
				For B = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If B > gintLesson Then Exit For
					chkSenPrn1(B).Visible = False
				Next 
				PageNow = PageNow + 1
				If PageMax < PageNow Then PageNow = 1
				For B = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If B > gintLesson Then Exit For
					chkSenPrn1(B).Visible = True
				Next 
				
		End Select

	End Sub
	
	Private Sub frmJTLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim Q As Integer
		
		' Sparse array indexed by font ratio, so Option4(7), Option4(10) and Option4(13) select
		' the matching radio button.
		Option4 = New System.Windows.Forms.RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
		ReDim chkSenPrn1(-1)
		comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
		
		Call CntMake.CheckBoxARM(chkSenPrn1, gintLesson)
		' Slot 0 is the designer checkbox; its font and size are the baseline that the layout
		' scales.
		chkSenPrn1(0) = _chkSenPrn1_0
		
		intTjunMax = 0
		ReDim gintSenLesson(gintLesson + 1)
		' Preserve keeps hour counts from earlier uses, while pick state is reset.
		ReDim Preserve gintKTANI(gintLesson + 1)
		
		comSenPrn1(5).Visible = False
		
		Select Case gintPrnBANGO
			Case 1, 4, 7
			Case 41
				Command1.Left = 360
				comSenPrn1(5).Visible = True
		End Select
		
		gintFontRatioL = CShort(GetSetting("belneDexT", "SIZE", "FontRatioL", 10))
		
		If gintFontRatioL = 13 Or gintFontRatioL = 10 Or gintFontRatioL = 7 Then
			Option4(gintFontRatioL).Checked = True
		End If
		
		' Rows per column: ratio 7 gives 26, 10 gives 20, 13 gives 14.
		LowPer = 20 + 2 * (10 - gintFontRatioL)
		PageNow = 1
		
		DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(Sub() frmJTLessonSELchkbox(True)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
		
		' Only lessons referenced as CRLT(0).intL by some JUGYO entry become selectable.
		For Q = 1 To gintJyugyo
			If JUGYO(Q).CRLT(0).intL > 0 And JUGYO(Q).CRLT(0).intL <= gintLesson Then
				chkSenPrn1(JUGYO(Q).CRLT(0).intL).Enabled = True
			End If
		Next 
		
		Me.Controls.AddRange(chkSenPrn1)
		
			' The handler is wired last, after the boxes have been added to the form.
			Call ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
			
	End Sub
	
	''' <summary>
	''' Lays out and styles each checkbox; firsttime also resets text and disables the box.
	''' Positions are twips divided by 15 into pixels, then by gsngSysFntHRatio.
	''' </summary>
	Private Sub frmJTLessonSELchkbox(ByVal firsttime As Boolean)
		
		Dim Q As Integer
		
		For Q = 1 To gintLesson
            If gintLColorFlg = 0 Then
                chkSenPrn1(Q).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(Q).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Q).lngColor)
            End If

            ' Row within the column. At ratio 10 (LowPer 20), row r sits at (r*280+1000)/15 pixels
            ' before the system ratio is applied.
            chkSenPrn1(Q).Top = 1 / 15 * (((Q - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 1000) / gsngSysFntHRatio

            ' VB True is -1, so at ratio 7 the column spacing divides by LowPer-1 rather than
            ' LowPer.
            chkSenPrn1(Q).Left = 1 / 15 * (Int(((Q - 1) Mod PagePer) / LowPer) * 1700 / CType(LowPer + (gintFontRatioL = 7), Short) * 20 + 700) / gsngSysFntHRatio

            If firsttime = True Then
                chkSenPrn1(Q).Text = Trim(Lesson(Q).strName)
            End If

            chkSenPrn1(Q).Visible = Int((Q - 1) / PagePer) + 1 = PageNow
            If firsttime = True Then
                chkSenPrn1(Q).Enabled = False
            End If
            chkSenPrn1(Q).TabIndex = Q
            chkSenPrn1(Q).Height = 15 * gintFontRatioL / 10
            chkSenPrn1(Q).Font = NFontSize(chkSenPrn1(Q).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioL / 10)
            chkSenPrn1(Q).Height = chkSenPrn1(0).Height * gintFontRatioL / 10

            ' True is -1, so this adds 50 for ratios other than 10 and 280 more at ratio 13.
            chkSenPrn1(Q).Width = chkSenPrn1(0).Width * gintFontRatioL / 10 - (gintFontRatioL <> 10) * 50 - (gintFontRatioL = 13) * 280

            ' Long names get a tooltip with the full name and a smaller font: 2 points less at six
            ' or more characters, another 1.5 at nine or more.
            If Len(Trim(Lesson(Q).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(Q), Trim(Lesson(Q).strName))
                chkSenPrn1(Q).Font = NFontSize(chkSenPrn1(Q).Font, chkSenPrn1(Q).Font.SizeInPoints - 2)
                If Len(Trim(Lesson(Q).strName)) >= 9 Then
                    chkSenPrn1(Q).Font = NFontSize(chkSenPrn1(Q).Font, chkSenPrn1(Q).Font.SizeInPoints - 1.5)
                End If
            End If
            chkSenPrn1(Q).CheckState = gintSenLesson(Q).FLG
        Next

    End Sub

    ''' <summary>
    ''' Not an event handler; it is called after a font change to re-run the layout without
    ''' resetting text or enabled state.
    ''' </summary>
    Private Sub frmJTLessonSEL_Paint(ByVal eventSender As Object)

        Call DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(Sub() frmJTLessonSELchkbox(False)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

    End Sub
	
	Private Sub frmJTLessonSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		
		Dim Q, intJyunbanSuu As Integer
		
		' Cancels this close only and restores the default.
		If closetype = 3 Then
            eventArgs.Cancel = True
            closetype = 2
        Else
            intJyunbanSuu = 0
            For Q = 1 To gintLesson

                If chkSenPrn1(Q).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintSenLesson(Q).FLG = 1
                    intJyunbanSuu = intJyunbanSuu + 1
                Else
                    gintSenLesson(Q).FLG = 0
                End If

            Next

            ' Cancel path: refresh the lesson grid and re-enable the main window.
            If closetype = 2 Then
                frmJyugyo.Instance.grdJyu_ALL()
                Call frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
                mdi2020.Instance.Enabled = True
            Else
                If intJyunbanSuu = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    eventArgs.Cancel = True
                    Exit Sub
                End If

                Call sworkSet()

                ' The form is hidden, not closed, while class selection runs modally; the close
                ' completes after that dialog returns.
                Me.Visible = False
                frmJTClassSEL.Instance.ShowDialog(mdi2020.Instance)

            End If

            Application.DoEvents()
        End If

    End Sub
	
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
		If eventSender.Checked Then
			
			gintFontRatioL = eventSender.Tag
			SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))
			LowPer = 20 + 2 * (10 - gintFontRatioL)
			' Column count times column width in twips plus a 1668 margin, divided by form width
			' in twips. For 100 lessons at ratio 10: (6*1700+1668)/12000 on an 800-pixel form
			' gives 1 page.
			PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
			
			Call frmJTLessonSEL_Paint(Me)
			
		End If
	End Sub

    Private Sub frmJTLessonSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The boxes were created at run time, so they are disposed here, including slot 0.
        System.Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
    End Sub
End Class

' Lets the user check which lessons to act on and give each checked lesson a position number,
' spread over pages of check boxes with a text box beside each. The position numbers live in
' prin.gintSenLesson (FLG for checked, iJUN for position) and stay a run from 1 to intTjunMax:
' checking appends, unchecking closes the gap, and typing a number moves the lesson and shifts
' those between. Load builds the control arrays, lays them out through DialogDesigner and enables
' only lessons that appear in class records. FormClosing acts on closetype: it returns to the
' lesson grid, keeps the form open, or copies the numbered lessons into prin.WKintPrnOptLesson and
' opens frmJClassDSEL.
Option Strict Off
Option Explicit On
Partial Public Class frmJLessonDSEL
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Close mode read by FormClosing: 1 after Next, 2 to finish and return to the grid (also the
	''' default, so the window's close box lands here), 3 to cancel the close once.
	''' </summary>
	Dim closetype As Integer = 2

    ''' <summary>
    ''' Paging values passed to DialogDesigner and used by the layout: LowPer is rows per column,
    ''' PagePer is boxes per page, PageNow is the shown page from 1 to PageMax.
    ''' </summary>
    Dim WidthMax As Integer
	Dim PagePer As Integer
	Dim PageMax As Integer
	Dim PageLow As Integer
	Dim PageNow As Integer
	Dim LowPer As Integer
    Dim teaRes As Integer '先生選択
	''' <summary>
	''' Highest position number handed out so far; a newly checked lesson gets one more than this.
	''' </summary>
	Dim intTjunMax As Integer

    Private Shared _instance As frmJLessonDSEL
    ''' <summary>
    ''' Returns the single open form, making a new one whenever the previous one has been disposed
    ''' by closing.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmJLessonDSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJLessonDSEL()
            End If
            Return _instance
        End Get
    End Property


	''' <summary>
	''' Moves lesson iTD from its stored position to the number now in its text box, shifting the
	''' lessons in between by one. Example: moving from 5 to 2 turns positions 2, 3, 4 into 3, 4, 5;
	''' moving from 2 to 5 turns 3, 4, 5 into 2, 3, 4. Only checked lessons shift, and iTD itself is
	''' left out of the loops by the strict bound on its old number. Callers clamp the text to
	''' 1..intTjunMax first.
	''' </summary>
	Private Sub gintSenlessonR(ByVal iTD As Integer)

        'iTD 授業通し番号

		Dim WKTD As Integer
		Dim WKM As Integer
		Dim WKN As Integer
		If prin.gintSenLesson(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			WKM = Val(txtSenPrin(iTD).Text)
			WKN = prin.gintSenLesson(iTD).iJUN

			For WKTD = 1 To Define.gintLesson
				If prin.gintSenLesson(WKTD).FLG = 1 Then
					If prin.gintSenLesson(WKTD).iJUN >= WKM And prin.gintSenLesson(WKTD).iJUN < WKN Then
						prin.gintSenLesson(WKTD).iJUN = prin.gintSenLesson(WKTD).iJUN + 1
						txtSenPrin(WKTD).Text = CStr(prin.gintSenLesson(WKTD).iJUN)
					End If
				End If
			Next WKTD
			prin.gintSenLesson(iTD).iJUN = WKM
		ElseIf prin.gintSenLesson(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
			WKM = prin.gintSenLesson(iTD).iJUN
			WKN = Val(txtSenPrin(iTD).Text)
			For WKTD = 1 To Define.gintLesson
				If prin.gintSenLesson(WKTD).FLG = 1 Then
					If prin.gintSenLesson(WKTD).iJUN > WKM And prin.gintSenLesson(WKTD).iJUN <= WKN Then
						prin.gintSenLesson(WKTD).iJUN = prin.gintSenLesson(WKTD).iJUN - 1
						txtSenPrin(WKTD).Text = CStr(prin.gintSenLesson(WKTD).iJUN)
					End If
				End If
			Next WKTD
			prin.gintSenLesson(iTD).iJUN = WKN
		End If
	End Sub


	''' <summary>
	''' Takes lesson iTD out of the order. Its number is zeroed first so it is not decremented, then
	''' every entry numbered at or above the removed one moves down by one. Example: removing 3 from
	''' 1..5 turns 4 and 5 into 3 and 4, and intTjunMax becomes 4.
	''' </summary>
	Private Sub gintSenlessonD(ByVal iTD As Integer)

		Dim WKTD As Integer
		Dim WKM As Integer
		Dim WKN As Integer
		WKM = prin.gintSenLesson(iTD).iJUN
		prin.gintSenLesson(iTD).iJUN = 0
		prin.gintSenLesson(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		WKN = 0
		For WKTD = 1 To Define.gintLesson
			If WKM <= prin.gintSenLesson(WKTD).iJUN Then
				prin.gintSenLesson(WKTD).iJUN = prin.gintSenLesson(WKTD).iJUN - 1
				txtSenPrin(WKTD).Text = CStr(prin.gintSenLesson(WKTD).iJUN)
			End If
			' The new maximum is found in the same pass.
			If WKN < prin.gintSenLesson(WKTD).iJUN Then WKN = prin.gintSenLesson(WKTD).iJUN
		Next WKTD
		intTjunMax = WKN
	End Sub

	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' The array index is carried in Tag; index 0 is the template control from the designer and
		' is ignored.
		Dim Index As Integer = CInt(eventSender.Tag)
		If Index = 0 Then Exit Sub


        If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            prin.gintSenLesson(Index).FLG = 1
            ' A lesson that still has a number keeps it when rechecked; otherwise it goes to the
            ' end of the order.
            If prin.gintSenLesson(Index).iJUN > 0 Then
                txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
            Else
                intTjunMax = intTjunMax + 1
                prin.gintSenLesson(Index).iJUN = intTjunMax
                txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
            End If
        Else
            gintSenlessonD(Index)
        End If

        System.Windows.Forms.Application.DoEvents()
    End Sub


	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		subHELPOpen("html/05045m9g.htm")
	End Sub

	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

		' Static flag stops a second click from starting another search while the input box is up.
		Static PushFlg As Boolean
		Dim kensaku As String
		Dim I, flg As Integer

		If PushFlg = True Then Exit Sub

		PushFlg = True

		On Error Resume Next
        If Define.gintLesson > 0 Then

            flg = 0
            kensaku = FenteRio.InhInputBox("検索する科目名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "", -1, -1)
            If kensaku <> "" Then
                For I = 1 To Define.gintLesson
                    If InStr(Trim(Define.Lesson(I).strName), Trim(kensaku)) <> 0 Then
                        ' Disabled boxes are skipped, so only lessons with class data can be
                        ' checked. Checking fires CheckStateChanged, which numbers the matches in
                        ' index order.
                        If chkSenPrn1(I).Enabled = True Then
                            flg = 1
                            chkSenPrn1(I).CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    End If
                Next I
                If flg = 0 Then
                    MsgBox("[" & kensaku & "]" & "を含む科目が見つかりませんでした", MsgBoxStyle.Critical, "科目名称の検索")
                End If
            End If
        End If

		PushFlg = False
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim I As Integer
        Select Case Index
            Case 0 '次へ

                I = 0
                ' Next refuses to close unless at least one box is checked.
                For intLCount As Integer = 1 To Define.gintLesson
                    If chkSenPrn1(intLCount).CheckState = System.Windows.Forms.CheckState.Checked Then
                        I = I + 1
                    End If
                Next
                If I = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                End If

                ' FormClosing, not this handler, builds the selection and opens the next dialog.
                closetype = 1
                Me.Close()

            Case 1 'キャンセル
                Select Case MsgBox("授業の削除を終わりますか", MsgBoxStyle.YesNo, "授業の削除")
                    Case MsgBoxResult.Yes, MsgBoxResult.Ok
                        closetype = 2 'OK
                        Me.Close()
                    Case MsgBoxResult.No, MsgBoxResult.Cancel
                        ' Stays open: FormClosing cancels the close that the button's
                        ' DialogResult starts, then falls back to 2.
                        closetype = 3 'cancel
                End Select
            Case 2 '全選択
                ' Select all checks only enabled boxes, while clear all unchecks every box, and
                ' each change renumbers through CheckStateChanged.
                For intLCount As Integer = 1 To Define.gintLesson
                    If chkSenPrn1(intLCount).Enabled = True Then
                        chkSenPrn1(intLCount).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next

            Case 3 '全解除
                For intLCount As Integer = 1 To Define.gintLesson
                    chkSenPrn1(intLCount).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next

            Case 4
                ' Page forward: hide the boxes of the current page, advance, wrapping from PageMax
                ' back to 1, and show the new page. Example: with PagePer 40 on page 1, boxes 1 to
                ' 40 hide and 41 to 80 show, cut off at gintLesson.
                For intLCount As Integer = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If intLCount > Define.gintLesson Then Exit For

                    chkSenPrn1(intLCount).Visible = False
                    txtSenPrin(intLCount).Visible = False
                Next
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For intLCount As Integer = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If intLCount > Define.gintLesson Then Exit For

                    chkSenPrn1(intLCount).Visible = True
                    txtSenPrin(intLCount).Visible = True
                Next
                System.Windows.Forms.Application.DoEvents()


        End Select
        System.Windows.Forms.Application.DoEvents()

    End Sub


	Private Sub frmJLessonDSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim I, j As Integer

		' Option4 is indexed by the font ratio it selects (7, 10 or 13), so the other slots stay
		' empty.
		ReDim Option4(13)
		Option4(7) = Me._Option4_7
		Option4(10) = Me._Option4_10
		Option4(13) = Me._Option4_13
		ReDim chkSenPrn1(-1)
		ReDim comSenPrn1(5)
		comSenPrn1(0) = Me._comSenPrn1_0
		comSenPrn1(1) = Me._comSenPrn1_1
		comSenPrn1(2) = Me._comSenPrn1_2
		comSenPrn1(3) = Me._comSenPrn1_3
		comSenPrn1(4) = Me._comSenPrn1_4
		comSenPrn1(5) = Me._comSenPrn1_5
		ReDim txtSenPrin(-1)
		' The runtime arrays hold gintLesson boxes from index 1; slot 0 is replaced by the
		' designer control, which later code uses as the size template.
		CntMake.CheckBoxARM(chkSenPrn1, Define.gintLesson)
		CntMake.TextBoxARM(txtSenPrin, Define.gintLesson)

		chkSenPrn1(0) = _chkSenPrn1_0

		txtSenPrin(0) = _txtSenPrin_0
		intTjunMax = 0

		' Reallocated without Preserve, so any earlier selection and numbering is dropped when the
		' form loads.
		ReDim prin.gintSenLesson(Define.gintLesson + 1)
		comSenPrn1(5).Visible = False

		' Only print number 41 shows the sixth button and moves the help button; the other listed
		' cases change nothing.
		Select Case prin.gintPrnBANGO
			Case 1
			Case 4
			Case 7
			Case 41
				Command1.Left = 360
                comSenPrn1(5).Visible = True
		End Select


        ' The stored font ratio defaults to 10; only 7, 10 and 13 have a radio button to mark.
        Define.gintFontRatioL = GetSetting("belneDexT", "SIZE", "FontRatioL", 10)
		Select Case Define.gintFontRatioL
			Case 7, 10, 13
                Option4(Define.gintFontRatioL).Checked = True
		End Select

        ' Rows per column shrink as the font grows: 26 at ratio 7, 20 at 10, 14 at 13.
        LowPer = 20 + 2 * (10 - Define.gintFontRatioL)
		PageNow = 1

		DialogDesigner.DialogDesign( _
		Me, _
		554, 500, 1000, 1200, _
		chkSenPrn1, _
		_comSenPrn1_4, _
		Define.gintFontRatioL, _
		Define.gintLesson, _
		New Task(Sub()

                     ' With first set to True every box and text box is disabled, so a lesson is
                     ' usable only if the teacher loop below enables it.
                     frmJLessonDSELchkbox(True)

                 End Sub), _
		PageLow, _
		LowPer, _
		PagePer, _
		PageMax, _
		WidthMax, _
		PageNow, _
		True _
		)

		LblTeach.Text = " "
		' Builds the teacher caption, joined with "、" except after the slot whose index equals the
		' count stored in slot 0. It also enables the lesson of each class record whose first CRLT
		' entry has intT equal to the slot index, skipping lesson numbers outside 1..gintLesson.
		For I = 1 To Define.gintTeach
			If prin.WKintPrnOptTeach(I).iNum > 0 Then
				LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(I).iNum).strName)
				If I <> prin.WKintPrnOptTeach(0).iNum Then LblTeach.Text = LblTeach.Text & "、"
				'授業データをチェック
				For j = 1 To Define.gintJyugyo
					If Define.JUGYO(j).CRLT(0).intT = I Then
						If Define.JUGYO(j).CRLT(0).intL > 0 And Define.JUGYO(j).CRLT(0).intL <= Define.gintLesson Then
							chkSenPrn1(Define.JUGYO(j).CRLT(0).intL).Enabled = True
							txtSenPrin(Define.JUGYO(j).CRLT(0).intL).Enabled = True
						End If
					End If
				Next j
			End If
		Next I

		CntMake.ReduceTextLength(chkSenPrn1, 16)
		'ARMコントロールのイベントマッピング

		Me.Controls.AddRange(chkSenPrn1)
		Me.Controls.AddRange(txtSenPrin)

		Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)

		Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
		Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
		Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)

	End Sub

	''' <summary>
	''' Lays out, sizes and restores every lesson's check box and text box. Sizes are computed in
	''' twips, divided by 15 for pixels and scaled by the system font ratio. With first False the
	''' enabled states are kept, which lets the repaint after a font change reuse this method.
	''' </summary>
	Private Sub frmJLessonDSELchkbox(ByVal first As Boolean)
		Dim I As Integer
		For I = 1 To Define.gintLesson
			If Define.gintLColorFlg = 0 Then
				chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Lesson(I).lngColor)
			End If
            ' Row is the position within the page modulo LowPer. Example: LowPer 20, PagePer 40, I
            ' = 22 gives row 1, so 1 × 280 / 20 × 20 + 1000 = 1280 twips, about 85 pixels before
            ' the font ratio.
            chkSenPrn1(I).Top = (1 / 15) * ((((I - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 1000) / Define.GSngSysFntHRatio
            ' Column is the position within the page divided by LowPer. At ratio 7 the comparison
            ' adds True (−1), so the divisor is 25 instead of 26. Example: column 1 at LowPer 20
            ' gives 1700 + 700 = 2400 twips, 160 pixels.
            chkSenPrn1(I).Left = (1 / 15) * (Int(((I - 1) Mod PagePer) / LowPer) * 1700 / CShort(LowPer + (Define.gintFontRatioL = 7)) * 20 + 700) / Define.GSngSysFntHRatio
			chkSenPrn1(I).Text = Trim(Define.Lesson(I).strName)
            ' A box is visible only when its page, Int((I − 1) / PagePer) + 1, is the current
            ' page.
            chkSenPrn1(I).Visible = CBool(Int((I - 1) / PagePer) + 1 = PageNow)
            If first = True Then
                chkSenPrn1(I).Enabled = False
            End If
            chkSenPrn1(I).TabIndex = I
            chkSenPrn1(I).Height = 15 * Define.gintFontRatioL / 10 / Define.GSngSysFntHRatio
            txtSenPrin(I).Font = FenteRio.NFontSize(txtSenPrin(I).Font, (CSng(txtSenPrin(0).Font.SizeInPoints * Define.gintFontRatioL / 10)))
            txtSenPrin(I).Height = txtSenPrin(0).Height * Define.gintFontRatioL / 10
            txtSenPrin(I).Width = txtSenPrin(0).Width * (10 + Define.gintFontRatioL) / 20

            chkSenPrn1(I).Font = FenteRio.NFontSize(chkSenPrn1(I).Font, (CSng(chkSenPrn1(0).Font.SizeInPoints * Define.gintFontRatioL / 10)))
			' This height, scaled from the template box, replaces the one set a few lines above;
			' the same holds for the text box height set again further down.
			chkSenPrn1(I).Height = chkSenPrn1(0).Height * Define.gintFontRatioL / 10
            If (Define.gintFontRatioL = 13) Then
                chkSenPrn1(I).Width = chkSenPrn1(0).Width * Define.gintFontRatioL / 10 + 50 + 280
            ElseIf Define.gintFontRatioL <> 10 Then
                chkSenPrn1(I).Width = chkSenPrn1(0).Width * Define.gintFontRatioL / 10 + 50
            Else
                chkSenPrn1(I).Width = chkSenPrn1(0).Width * Define.gintFontRatioL / 10
            End If

			' Long names get a tooltip and a smaller font: 2 points less from 6 characters, and
			' 1.5 less again from 9.
			If Len(Trim(Define.Lesson(I).strName)) >= 6 Then
				ToolTip1.SetToolTip(chkSenPrn1(I), Trim(Define.Lesson(I).strName))
                chkSenPrn1(I).Font = FenteRio.NFontSize(chkSenPrn1(I).Font, (CSng(chkSenPrn1(I).Font.SizeInPoints - 2)))
                If Len(Trim(Define.Lesson(I).strName)) >= 9 Then
                    chkSenPrn1(I).Font = FenteRio.NFontSize(chkSenPrn1(I).Font, (CSng(chkSenPrn1(I).Font.SizeInPoints - 1.5)))
                End If
            End If

            txtSenPrin(I).Top = (1 / 15) * ((((I - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 1000) / Define.GSngSysFntHRatio
            ' The text box sits directly left of its check box.
            txtSenPrin(I).Left = chkSenPrn1(I).Left - txtSenPrin(I).Width

            txtSenPrin(I).Visible = CBool(Int((I - 1) / PagePer) + 1 = PageNow)
            If first = True Then
                txtSenPrin(I).Enabled = False
            End If
            txtSenPrin(I).TabIndex = I
            txtSenPrin(I).Height = 15 * Define.gintFontRatioL / 10 / Define.GSngSysFntHRatio

            ' A stored number outside 1..gintLesson is reset to 0 and shown blank.
            If prin.gintSenLesson(I).iJUN > 0 And prin.gintSenLesson(I).iJUN <= Define.gintLesson Then
                txtSenPrin(I).Text = CStr(prin.gintSenLesson(I).iJUN)
            Else
                prin.gintSenLesson(I).iJUN = 0
                txtSenPrin(I).Text = ""
            End If
            ' FLG of 0 or 1 maps straight onto Unchecked or Checked.
            chkSenPrn1(I).CheckState = prin.gintSenLesson(I).FLG

        Next I

    End Sub
    ''' <summary>
    ''' Not a Paint event handler: called by hand after a font change to rerun DialogDesigner and
    ''' relay the boxes, with layout suspended meanwhile.
    ''' </summary>
    Private Sub frmJLessonDSEL_Paint(ByVal eventSender As System.Object)

        Me.SuspendLayout()

        DialogDesigner.DialogDesign( _
    Me, _
    554, 500, 1000, 1200, _
    chkSenPrn1, _
    _comSenPrn1_4, _
    Define.gintFontRatioL, _
    Define.gintLesson, _
    New Task(Sub()

                 frmJLessonDSELchkbox(False)

             End Sub), _
    PageLow, _
    LowPer, _
    PagePer, _
    PageMax, _
    WidthMax, _
    PageNow, _
    True _
    )


        Me.ResumeLayout(True)
    End Sub

    Private Sub frmJLessonDSEL_FormClosing(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim WKTD As Integer
        Dim WKG As Integer

        WKG = 0

        ' The check boxes are the final word on FLG, whichever close mode follows.
        For WKTD = 1 To Define.gintLesson
            If chkSenPrn1(WKTD).CheckState <> System.Windows.Forms.CheckState.Checked Then
                prin.gintSenLesson(WKTD).FLG = 0
            Else
                prin.gintSenLesson(WKTD).FLG = 1
                WKG = WKG + 1
            End If
        Next
        ' Mode 2 refreshes the lesson grid and re-enables the main window.
        If closetype = 2 Then
            frmJyugyo.Instance.grdJyu_ALL()
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            mdi2020.Instance.Enabled = True
        ElseIf closetype = 3 Then
            eventArgs.Cancel = True
            closetype = 2
        ElseIf WKG = 0 Then   '確認』  何も選択されていない
            MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
            eventArgs.Cancel = True
        Else

            'フォームが閉じられる前の処理を記述する
            ReDim prin.WKintPrnOptLesson(Define.gintLesson + 1)
            ' Numbered lessons are cloned with iNum set to their lesson index, while others get
            ' FLG and iNum set to 0. Slot 0 carries the highest position number as the count for
            ' the next step.
            For WKTD = 1 To Define.gintLesson
                If prin.gintSenLesson(WKTD).iJUN > 0 Then
                    prin.WKintPrnOptLesson(WKTD) = prin.gintSenLesson(WKTD).Clones()
                    prin.WKintPrnOptLesson(WKTD).iNum = WKTD
                Else
                    prin.WKintPrnOptLesson(WKTD).FLG = 0
                    prin.WKintPrnOptLesson(WKTD).iNum = 0
                End If
            Next
            If intTjunMax > Define.intTjunMaxMAX Then
                Define.intTjunMaxMAX = intTjunMax
            End If
            prin.WKintPrnOptLesson(0).iNum = intTjunMax

            ' The form hides and the grid is refreshed before the class dialog opens modally over
            ' the main window. The close finishes only after that dialog returns.
            Me.Visible = False
            frmJyugyo.Instance.grdJyu_ALL()
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            frmJClassDSEL.Instance.ShowDialog(mdi2020.Instance)

        End If
    End Sub

    Private Sub Option4_CheckedChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        Dim Index As Integer = CInt(eventSender.Tag)


        ' Tag holds the ratio (7, 10 or 13). The choice is saved, then the rows per column and the
        ' page count are recomputed before relaying out.
        If eventSender.Checked Then
            Define.gintFontRatioL = Index
            SaveSetting("belneDexT", "SIZE", "FontRatioL", Define.gintFontRatioL)

            LowPer = 20 + 2 * (10 - Define.gintFontRatioL)
            ' Columns needed, times 1700 / LowPer × 20, plus 1668 twips, divided by the form width
            ' in twips, plus one. Example: 100 lessons at LowPer 20 give 6 columns and 11868
            ' twips; a 554-pixel form is 8310 twips, so 1.43 + 1 truncates to 2 pages.
            PageMax = CInt(Int(((Int(Define.gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1))

            frmJLessonDSEL_Paint(Me)


        End If
    End Sub

    Dim InEnter As Boolean 'イベント ロック用
    Private Sub txtSenPrin_Enter(eventSender As System.Object, eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        ' Guard against re-entry while checking the box below sets the text through
        ' CheckStateChanged.
        If InEnter Then Exit Sub
        InEnter = True

        ' Entering an empty box checks its lesson, which appends it to the order.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Accept and Cancel buttons are cleared so Enter and Esc reach KeyPress instead of Next
        ' and Cancel; Leave restores them.
        AcceptButton = Nothing
        CancelButton = Nothing

        MainAndSub.Text_Sel(txtSenPrin(Index))

        InEnter = False
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub txtSenPrin_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)
        ' Enter commits the typed number and Esc first puts back the stored number. Both then
        ' commit through Leave and move focus to Next. A key set to 0 is swallowed as handled.
        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        ElseIf KeyAscii = 27 Then
            txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Dim InLeave As Boolean 'イベント ロック用

    Private Sub txtSenPrin_Leave(eventSender As System.Object, eventArgs As System.EventArgs)
        Dim Index As Integer = CInt(eventSender.Tag)

        ' Guard against re-entry while unchecking fires CheckStateChanged and renumbering writes
        ' other text boxes.
        If InLeave Then Exit Sub
        InLeave = True

        ' Full-width digits are narrowed so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow) '半角変換

        ' Clearing the text unchecks the lesson, which removes it and closes the gap.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            ' Numbers above intTjunMax are clamped to it, and anything below 1, including text Val
            ' reads as 0, reverts to the stored number. Example: with 1..4 in use, typing 9 in the
            ' box holding 2 gives 4, and 3 and 4 move to 2 and 3.
            If Val(txtSenPrin(Index).Text) > intTjunMax Then
                txtSenPrin(Index).Text = CStr(intTjunMax)
            ElseIf Val(txtSenPrin(Index).Text) < 1 Then
                txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
            End If
            gintSenlessonR(Index)
        End If

        AcceptButton = comSenPrn1(0)
        CancelButton = comSenPrn1(1)

        InLeave = False
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub frmJLessonDSEL_FormClosed(sender As System.Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The runtime arrays, template slot 0 included, are disposed once the form has closed.
        Array.ForEach(chkSenPrn1, Sub(cbox As CheckBox) cbox.Dispose())
        Array.ForEach(txtSenPrin, Sub(tbox As REMOVEcrlfTextBox) tbox.Dispose())

    End Sub
End Class

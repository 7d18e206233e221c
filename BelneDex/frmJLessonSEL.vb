' Lets the user pick the lessons for a new class registration. Each lesson has a checkbox and a
' text box that shows its position in the chosen order. gintSenLesson holds each lesson's selected
' flag and position, and intTjunMax holds the highest position handed out so far. Checking,
' unchecking, typing a position or searching all renumber the positions, then rebuild
' WKintPrnOptLesson through sworkSet and redraw the teacher label. On OK, FormClosing hands that
' ordered list on and opens the room or class selection dialog; closetype tells it which button
' ended the form.
Option Strict Off
Option Explicit On
Partial Public Class frmJLessonSEL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sized to 13 and indexed by the font ratio itself (7, 10 or 13), so Option4(gintFontRatioL)
    ''' selects the matching radio button directly.
    ''' </summary>
    Public Option4() As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Slot 0 is the designer control, used as the size and font template; slots 1 to gintLesson
    ''' each match one Lesson entry, and the handlers ignore Index 0.
    ''' </summary>
    Public chkSenPrn1() As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Ordered by Tag: 0 OK, 1 Cancel, 2 select all, 3 clear all, 4 next page, 5 shown only when
    ''' gintPrnBANGO is 41.
    ''' </summary>
    Public comSenPrn1() As System.Windows.Forms.Button
    ''' <summary>
    ''' Moves lesson iTD to the position typed in its text box and shifts the other selected lessons
    ''' by one to close the gap. Moving from 5 to 2 turns selected positions 2, 3 and 4 into 3, 4
    ''' and 5, then sets iTD to 2. Moving from 2 to 5 turns 3, 4 and 5 into 2, 3 and 4, then sets
    ''' iTD to 5. The moved lesson is never shifted itself, because its old position is equal to the
    ''' excluded end of the range.
    ''' </summary>
    Private Sub gintSenlessonR(ByVal iTD As Integer)

        Dim j As Integer
        Dim iX As Integer
        Dim iY As Integer

        If gintSenLesson(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then

            iY = Val(txtSenPrin(iTD).Text)
            iX = gintSenLesson(iTD).iJUN

            For j = 1 To gintLesson
                If gintSenLesson(j).FLG = 1 Then
                    If gintSenLesson(j).iJUN >= iY And gintSenLesson(j).iJUN < iX Then
                        gintSenLesson(j).iJUN = gintSenLesson(j).iJUN + 1
                        txtSenPrin(j).Text = gintSenLesson(j).iJUN
                    End If
                End If
            Next j

            gintSenLesson(iTD).iJUN = iY

        ElseIf gintSenLesson(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then

            iY = gintSenLesson(iTD).iJUN
            iX = Val(txtSenPrin(iTD).Text)

            For j = 1 To gintLesson
                If gintSenLesson(j).FLG = 1 Then
                    If gintSenLesson(j).iJUN > iY And gintSenLesson(j).iJUN <= iX Then
                        gintSenLesson(j).iJUN = gintSenLesson(j).iJUN - 1
                        txtSenPrin(j).Text = gintSenLesson(j).iJUN
                    End If
                End If
            Next j

            gintSenLesson(iTD).iJUN = iX

        End If

    End Sub
    ''' <summary>
    ''' Same layout as chkSenPrn1: slot 0 is the template, and slot i shows lesson i's position, or
    ''' is blank when it has none.
    ''' </summary>
    Public txtSenPrin() As REMOVEcrlfTextBox
    ''' <summary>
    ''' Removes lesson iTD from the order and closes the gap. It also recomputes intTjunMax from
    ''' what remains. With positions 1 to 5 and iTD at 3, positions 4 and 5 become 3 and 4, and
    ''' intTjunMax becomes 4. Every text box is refreshed, and a position of 0 shows as blank.
    ''' </summary>
    Private Sub gintSenlessonD(ByVal iTD As Integer)

        Dim j As Integer
        Dim iX As Integer
        Dim iMax As Integer

        iX = gintSenLesson(iTD).iJUN
        gintSenLesson(iTD).iJUN = 0
        gintSenLesson(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        iMax = 0

        For j = 1 To gintLesson
            If iX <= gintSenLesson(j).iJUN Then
                gintSenLesson(j).iJUN = gintSenLesson(j).iJUN - 1
            End If
            If gintSenLesson(j).iJUN > iMax Then
                iMax = gintSenLesson(j).iJUN
            End If
            If gintSenLesson(j).iJUN > 0 Then
                txtSenPrin(j).Text = gintSenLesson(j).iJUN
            Else
                txtSenPrin(j).Text = ""
            End If
        Next j

        intTjunMax = iMax

    End Sub
    ''' <summary>
    ''' Rebuilds WKintPrnOptLesson in position order. Slot j holds a clone of the lesson at position
    ''' j, with iNum set to that lesson's index. Slots beyond the cap get FLG and iNum cleared. Slot
    ''' 0's iNum holds the count. intTjunMaxMAX only ever grows here, so it keeps the largest count
    ''' seen.
    ''' </summary>
    Private Sub sworkSet()

        Dim i As Integer
        Dim j As Integer
        Dim iCap As Integer

        ReDim WKintPrnOptLesson(gintLesson + 1)

        ' The cap is kept in iCap, so at most 32 positions are copied. This is the
        ' same limit the Next button checks.
        iCap = intTjunMax
        If iCap > 32 Then iCap = 32
        For j = 1 To gintLesson
            If j <= iCap Then
                For i = 1 To gintLesson
                    If gintSenLesson(i).iJUN = j Then
                        WKintPrnOptLesson(j) = gintSenLesson(i).Clones
                        WKintPrnOptLesson(j).iNum = i
                        Exit For
                    End If
                Next i
            Else
                WKintPrnOptLesson(j).FLG = 0
                WKintPrnOptLesson(j).iNum = 0
            End If
        Next j

        If iCap > intTjunMaxMAX Then
            intTjunMaxMAX = iCap
        End If

        WKintPrnOptLesson(0).iNum = iCap

    End Sub
    ''' <summary>
    ''' Lists each teacher in WKintPrnOptTeach, joined by "、". The teacher at slot i is followed in
    ''' brackets by the lesson at position i, while i is within the lesson count. strSUB is not
    ''' cleared between passes, so teachers past the lesson count reuse the last lesson name.
    ''' </summary>
    Private Sub lblPaint()

        Dim i As Integer
        Dim strSUB As String

        strSUB = ""

        LblTeach.Text = " "
        For i = 1 To WKintPrnOptTeach(0).iNum
            If i <= WKintPrnOptLesson(0).iNum Then
                strSUB = Trim$(Lesson(WKintPrnOptLesson(i).iNum).strName)
            End If
            LblTeach.Text = LblTeach.Text & Trim$(Teach(WKintPrnOptTeach(i).iNum).strName)
            If strSUB <> "" Then
                LblTeach.Text = LblTeach.Text & "(" & strSUB & ")"
            End If
            If i <> WKintPrnOptTeach(0).iNum Then
                LblTeach.Text = LblTeach.Text & "、"
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Index comes from the control's Tag. The static busyFlg stops the nested event that fires
    ''' when this handler sets CheckState itself. Checking a box asks for the unit count and repeats
    ''' until the value is in 0 to 30. A blank reply undoes the check. A lesson that has no position
    ''' yet is placed after the current last one.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim Index As Integer = eventSender.Tag

        Dim j As Integer
        Dim strInput As String
        Static busyFlg As Boolean

        If Index = 0 Then Exit Sub
        If busyFlg = True Then Exit Sub
        busyFlg = True

        If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then

            gintSenLesson(Index).FLG = 1

            If gintKTANI(Index) = 0 Then gintKTANI(Index) = 3          '単位数を入力するInputBoxを表示するが

            j = -1
            ' Val("0" & ...) turns non-numeric input into 0. StrConv with 8 first narrows
            ' full-width digits so that they parse.
            On Error Resume Next
            Do While j < 0 Or j > 30
                strInput = InhInputBox("単位数（時間数）を入力してください", "科目別の時数指定", gintKTANI(Index), -1, -1)
                If strInput <> "" Then
                    j = Val("0" & StrConv(Trim(strInput), 8))                 '数字にできないときはＯとする
                Else
                    j = 0
                End If
            Loop
            If strInput <> "" Then
                gintKTANI(Index) = j
            Else
                chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                gintSenLesson(Index).FLG = 0
                busyFlg = False
                Exit Sub
            End If
            If gintSenLesson(Index).iJUN > 0 Then
                txtSenPrin(Index).Text = gintSenLesson(Index).iJUN
            Else
                intTjunMax = intTjunMax + 1
                gintSenLesson(Index).iJUN = intTjunMax
                txtSenPrin(Index).Text = gintSenLesson(Index).iJUN
            End If
            ' The caption keeps at most six characters of the name plus the unit count.
            ' frmJLessonSEL_Paint relays out with firsttime False so this caption is not
            ' overwritten.
            chkSenPrn1(Index).text = Trim(VB.Left$(Lesson(Index).strName, 6)) & "(" & gintKTANI(Index) & ")"

        Else
            chkSenPrn1(Index).text = Trim(VB.Left$(Lesson(Index).strName, 6))
            Call gintSenlessonD(Index)
        End If

        Call sworkSet()
        Call lblPaint()

        busyFlg = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' 1 means OK was pressed. 2 means cancel, and is also the default, so closing from the title
    ''' bar is handled as cancel. 3 makes the next FormClosing cancel itself once and reset the
    ''' value to 2.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    Dim PagePer As Integer
    Dim PageMax As Integer
    Dim PageLow As Integer
    Dim PageNow As Integer
    Dim LowPer As Integer
    Dim teaRes As Integer

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05045m9e.htm")
    End Sub

    ''' <summary>
    ''' Checks every lesson whose trimmed name contains the trimmed search text. Each box that
    ''' changes state raises chkSenPrn1_CheckStateChanged, so the unit-count prompt appears for
    ''' every newly matched lesson. Boxes that are already checked are left unchanged and are not
    ''' prompted again.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

        Dim Index As Integer
        Dim j As Integer

        Dim strinStr As String
        Static BusyFg As Boolean

        If BusyFg = True Then Exit Sub
        BusyFg = True
        On Error Resume Next

        If gintLesson > 0 Then
            j = 0
            strinStr = InhInputBox("検索する科目名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "", -1, -1)
            If strinStr <> "" Then
                For Index = 1 To gintLesson
                    If InStr(Trim$(Lesson(Index).strName), Trim$(strinStr)) <> 0 Then
                        j = 1
                        chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next Index
                If j = 0 Then
                    MsgBox("[" & strinStr & "]" & "を含む科目が見つかりませんでした", vbCritical, "科目名称の検索")
                End If
            End If
        End If
        BusyFg = False

    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click

        Dim i As Integer
        Dim j As Integer
        Dim intTq As Short

        Select Case CInt(eventSender.Tag)

            '----- ＯＫの場合の処理

            Case 0

                ' The count is read from the checkboxes, not from gintSenLesson flags. A selection
                ' is accepted only if it has 1 to 32 lessons.
                i = 0
                For j = 1 To gintLesson
                    If chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked Then
                        i = i + 1
                    End If
                Next j

                If i = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", vbOKOnly, "対象を選択してください")
                    Exit Sub
                End If

                If i > 32 Then
                    MsgBox("選択されている科目の数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", vbOKOnly, "対象を選択してください")
                    Exit Sub
                End If

                closetype = 1
                Me.Close()

                '----- キャンセルの場合の処理

            Case 1
                intTq = MsgBox("授業の登録をキャンセルしますか", vbYesNo, "授業の新規登録")
                Select Case intTq
                    Case vbOK, vbYes : closetype = 2 : Me.Close()
                    ' No Close is called here, so closetype stays 3 until the next close attempt,
                    ' which FormClosing then cancels.
                    Case vbCancel, vbNo : closetype = 3

                End Select

                '----- 全選択の場合の処理

            Case 2
                ' Each change fires the CheckStateChanged handler, so selecting all prompts for a
                ' unit count on every unchecked lesson.
                For j = 1 To gintLesson
                    chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked
                Next j

                '----- 全解除の場合の処理

            Case 3
                For j = 1 To gintLesson
                    chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next j

                '▼ｶｽﾀﾑ
                '----- 表示ページ切り替えの場合の処理

            Case 4
                ' Pages hold PagePer lessons each. With PagePer 40 on page 1, lessons 1 to 40 are
                ' hidden and 41 to 80 are shown. Moving past PageMax wraps back to page 1.
                For j = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If j > gintLesson Then Exit For
                    chkSenPrn1(j).Visible = 0
                    txtSenPrin(j).Visible = 0
                Next j
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                For j = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If j > gintLesson Then Exit For
                    chkSenPrn1(j).Visible = 1
                    txtSenPrin(j).Visible = 1
                Next j
                '▲ｶｽﾀﾑ
        End Select

    End Sub
    ''' <summary>
    ''' Sets up the control arrays, clears all selections while keeping unit counts in gintKTANI,
    ''' restores the saved font ratio and runs the layout. The handlers are attached only after the
    ''' dynamic controls are added to the form.
    ''' </summary>
    Private Sub frmJLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ReDim Option4(13)
        Option4(7) = _Option4_7
        Option4(10) = _Option4_10
        Option4(13) = _Option4_13

        comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}

        ReDim chkSenPrn1(-1)
        Call CntMake.CheckBoxARM(chkSenPrn1, gintLesson)
        chkSenPrn1(0) = _chkSenPrn1_0

        ReDim txtSenPrin(-1)
        Call CntMake.TextBoxARM(txtSenPrin, gintLesson)
        txtSenPrin(0) = _txtSenPrin_0


        intTjunMax = 0

        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' This ReDim clears all flags and positions, so each opening starts with nothing selected.
        ' The Preserve on gintKTANI keeps unit counts entered in earlier sessions.
        ReDim gintSenLesson(gintLesson + 1)

        ReDim Preserve gintKTANI(gintLesson + 1)


        comSenPrn1(5).Visible = False

        Select Case gintPrnBANGO

            Case 1, 4

            Case 7

            Case 41
                Command1.Left = 360
                comSenPrn1(5).Visible = True

            Case Else

        End Select

        ' Only 7, 10 and 13 have radio buttons. Another stored value is still used as the ratio
        ' but selects no button.
        gintFontRatioL = CShort(GetSetting("belneDexT", "SIZE", "FontRatioL", 10))
        If gintFontRatioL = 13 Or gintFontRatioL = 10 Or gintFontRatioL = 7 Then
            Option4(gintFontRatioL).Checked = True
        End If

        ' Rows per column grow as the font shrinks: ratio 7 gives 26, 10 gives 20 and 13 gives 14.
        LowPer = 20 + 2 * (10 - gintFontRatioL)


        PageNow = 1

        ' Layout is passed as a Task around frmJLessonSELchkbox(True), so captions are set from
        ' full lesson names on this first pass.
        Call DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, Me._comSenPrn1_4, gintFontRatioL, gintLesson, New System.Threading.Tasks.Task(Sub() Call frmJLessonSELchkbox(True)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        LblTeach.Text = " "
        Dim j As Integer
        For j = 1 To WKintPrnOptTeach(0).iNum
            LblTeach.Text = LblTeach.Text & Trim$(Teach(WKintPrnOptTeach(j).iNum).strName)
            If j <> WKintPrnOptTeach(0).iNum Then
                LblTeach.Text = LblTeach.Text & "、"
            End If
        Next j

        CntMake.ReduceTextLength(chkSenPrn1, 16)


        Controls.AddRange(chkSenPrn1)
        Controls.AddRange(txtSenPrin)
        Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
        Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)

    End Sub
    ''' <summary>
    ''' Places, sizes and colours each lesson's checkbox and text box, and syncs them with
    ''' gintSenLesson. Positions are in twips and divided by 15 and the system font ratio. Row is
    ''' (i-1) Mod PagePer Mod LowPer, and column is ((i-1) Mod PagePer) \ LowPer. At ratio 10 with
    ''' LowPer 20, lesson 21 goes in column 1, so Left is (1700 + 700) / 15 = 160 before the ratio
    ''' divide.
    ''' </summary>
    Private Sub frmJLessonSELchkbox(firsttime As Boolean)
        Dim i As Integer
        For i = 1 To gintLesson
            If gintTColorFlg = 0 Then
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(i).lngColor)
            End If
            chkSenPrn1(i).Top = (280 * ((i - 1) Mod PagePer Mod LowPer) / LowPer * 20 + 1000) / 15 / GSngSysFntHRatio
            ' A True comparison is -1, so at ratio 7 the column spacing divides by LowPer - 1.
            chkSenPrn1(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioL = 7)) * 20 + 700) / 15 / GSngSysFntHRatio
            If firsttime Then chkSenPrn1(i).Text = Trim(Lesson(i).strName)
            chkSenPrn1(i).Visible = (Int((i - 1) / PagePer) + 1 = PageNow)

            chkSenPrn1(i).TabIndex = i


            txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioL / 10)

            txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + gintFontRatioL) / 20

            chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioL / 10)

            chkSenPrn1(i).Height = chkSenPrn1(0).Height * gintFontRatioL / 10

            ' The same -1 rule makes this width larger, not smaller. It adds 50 for any ratio
            ' other than 10, and 280 more at 13.
            chkSenPrn1(i).Width = chkSenPrn1(0).Width * gintFontRatioL / 10 - (gintFontRatioL <> 10) * 50 - (gintFontRatioL = 13) * 280


            ' Long names get a tooltip with the full name. The font is shrunk by 2 points at six
            ' or more characters and by another 1.5 at nine or more.
            If Len(Trim$(Lesson(i).strName)) >= 6 Then
                Me.ToolTip1.SetToolTip(chkSenPrn1(i), Trim$(Lesson(i).strName))

                chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                'フォントサイズを2fonts down 
                If Len(Trim$(Lesson(i).strName)) >= 9 Then
                    chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If

            End If

            txtSenPrin(i).Top = (280 * ((i - 1) Mod PagePer Mod LowPer) / LowPer * 20 + 1000) / 15 / GSngSysFntHRatio
            txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width

            txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            txtSenPrin(i).TabIndex = i

            txtSenPrin(i).Height = 15 * gintFontRatioL / 10 / GSngSysFntHRatio


            ' Positions outside 1 to gintLesson are reset to 0 and shown blank.
            If gintSenLesson(i).iJUN > 0 And gintSenLesson(i).iJUN <= gintLesson Then
                txtSenPrin(i).Text = gintSenLesson(i).iJUN
            Else
                gintSenLesson(i).iJUN = &H0S
                txtSenPrin(i).Text = ""
            End If
            chkSenPrn1(i).CheckState = gintSenLesson(i).FLG
        Next
    End Sub

    ''' <summary>
    ''' Relays out the whole dialog after a font ratio change. Layout is suspended around it so the
    ''' controls are not redrawn one by one. firsttime is False, so captions that carry unit counts
    ''' are kept.
    ''' </summary>
    Private Sub frmJLessonSEL_Paint(ByVal eventSender As System.Object)
        Me.SuspendLayout()
        Call DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, Me._comSenPrn1_4, gintFontRatioL, gintLesson, New System.Threading.Tasks.Task(Sub() Call frmJLessonSELchkbox(False)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        Me.ResumeLayout(True)

    End Sub

    ''' <summary>
    ''' First copies every checkbox state into gintSenLesson.FLG. Cancel refreshes frmJyugyo and
    ''' re-enables the main window. OK needs at least one lesson, builds the ordered work list,
    ''' hides this form and opens the next modal dialog while this form is still closing. Check1
    ''' chooses room selection; otherwise the room arrays are reset with a count of 0 and class
    ''' selection opens.
    ''' </summary>
    Private Sub frmJLessonSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim i As Integer
        Dim iCount As Integer

        iCount = 0
        For i = 1 To gintLesson
            If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                gintSenLesson(i).FLG = 1
                iCount = iCount + 1
            Else
                gintSenLesson(i).FLG = 0
            End If
        Next i

        If closetype = 2 Then
            Call frmJyugyo.Instance.grdJyu_ALL()

            Call frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            mdi2020.Instance.Enabled = True

        ElseIf closetype = 3 Then
            eventArgs.Cancel = True
            closetype = 2
        Else

            If iCount = 0 Then
                MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", vbOKOnly, "対象を選択してください")
                eventArgs.Cancel = True
                Exit Sub
            End If

            Call sworkSet()

            Call frmJyugyo.Instance.grdJyu_ALL()

            Call frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)

            Me.Visible = False

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then

                Me.Visible = False
                frmJRoomSEL.Instance.ShowDialog(mdi2020.Instance)

            Else

                ReDim gintSenRoom(gintRoom + 1)
                ReDim WKintPrnOptRoom(gintRoom + 1)

                WKintPrnOptRoom(0).iNum = 0
                frmJClassSEL.Instance.ShowDialog(mdi2020.Instance)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Unchecking the previous radio button raises this too, so only the newly checked one acts.
    ''' Its Tag holds the ratio, which is saved and used to recompute the rows and page count before
    ''' the relayout. For example, with 50 lessons, ratio 10 and width 600: Int((3 * 1700 / 20 * 20
    ''' + 1668) / 9000 + 1) gives PageMax 1.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_10.CheckedChanged, _Option4_13.CheckedChanged, _Option4_7.CheckedChanged

        Dim Index As Integer = eventSender.Tag

        If eventSender.Checked Then
            gintFontRatioL = Index

            SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))

            LowPer = 20 + 2 * (10 - gintFontRatioL)
            PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)

            Call frmJLessonSEL_Paint(Me)

        End If
    End Sub

    ''' <summary>
    ''' Entering an empty box checks its lesson, which asks for units and assigns the next position.
    ''' AcceptButton and CancelButton are cleared so that Enter and Esc reach KeyPress instead of
    ''' closing the form; Leave restores them.
    ''' </summary>
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim Index As Integer = eventSender.Tag

        Static busyFlg As Boolean

        If busyFlg = True Then Exit Sub
        busyFlg = True

        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If

        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing

        Call Text_Sel(txtSenPrin(Index))

        busyFlg = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Enter applies the typed position, and Esc first puts back the stored position. Both then
    ''' move focus to OK, which raises Leave again. That second pass finds the text already matching
    ''' the stored position, so nothing moves. The key is cleared and marked handled so that it is
    ''' not inserted.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)


        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag

        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        ElseIf KeyAscii = 27 Then '   KeyESC
            txtSenPrin(Index).Text = gintSenLesson(Index).iJUN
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
    ''' Narrows full-width input before checking it. A blank box unchecks the lesson, which removes
    ''' its position. A value above intTjunMax is clamped, so with a maximum of 5 an entry of 9
    ''' becomes 5. A value below 1, including non-numeric text, restores the old position. The rest
    ''' are then renumbered, and the work list and label are rebuilt.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim Index As Integer = eventSender.Tag

        Static busyFlg As Boolean

        If busyFlg = True Then Exit Sub
        busyFlg = True

        Me.txtSenPrin(Index).Text = StrConv((Me.txtSenPrin(Index).Text), 8)
        If Me.txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            If Val((Me.txtSenPrin(Index).Text)) > intTjunMax Then
                Me.txtSenPrin(Index).Text = CStr(intTjunMax)
            ElseIf Val((Me.txtSenPrin(Index).Text)) < 1 Then
                Me.txtSenPrin(Index).Text = CStr(gintSenLesson(Index).iJUN)
            End If
            Call gintSenlessonR(Index)
        End If

        Me.AcceptButton = comSenPrn1(0)
        Me.CancelButton = comSenPrn1(1)

        Call sworkSet()
        Call lblPaint()

        busyFlg = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' The highest position in use. A newly checked lesson without a position gets this plus one.
    ''' </summary>
    Dim intTjunMax As Integer

    ''' <summary>
    ''' Disposes every control in both arrays, including the designer template in slot 0.
    ''' </summary>
    Private Sub frmJLessonSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
        Array.ForEach(txtSenPrin, Sub(tbox) tbox.Dispose())
    End Sub
#Region "Provide a parameterless constructor and form instance"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Private Shared _instance As frmJLessonSEL
    ''' <summary>
    ''' A new form is built whenever the old one is missing or disposed. Each dialog opened after a
    ''' close therefore starts with fresh control arrays.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmJLessonSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJLessonSEL()
            End If
            Return _instance
        End Get
    End Property
#End Region
End Class

' Draws one lesson's day-by-hour grid into Picture1's image and handles the form's controls that
' edit that lesson's record, Lesson(lNO). Picture1_Paint takes each cell's code from
' Lesson(lNO).iOPT.iNM. In 手直し mode (JyuFLG = 1) it may replace that code from the placement held
' in InLesson2020, then paints the cell and overlays red mask lines, a blue line, names and entry
' counts. Every edit handler keeps one order: it adds to TesuCNT and ItteCount and calls
' sItteL(lNO) before Lesson(lNO) changes, then writes the field and repaints. PicY's MouseDown
' sets the shared iMBDown flag, and the PicY and PicJ MouseUp handlers toggle blocked periods only
' while it is 1, then clear it. lNO is taken from gintLNO on load and moved by Command4 and
' Command5, and it selects the lesson that every handler reads and writes.
Option Strict Off
Option Explicit On
Partial Public Class frmLessonS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public so that other windows and this form's handlers can repaint the grid; eventSender is
    ''' not read. Columns are days 1 to gintDay and rows are hours 1 to gintHour. All drawing goes
    ''' into Picture1.Image, not onto the screen.
    ''' </summary>
    Public Sub Picture1_Paint(ByVal eventSender As Object)

        ' pX and pY are the painted cell size and pXX and pYY the pitch between cells. With a
        ' width of 700 and 7 days the pitch is 100 × 0.98 = 98 and the cell 100 × 0.96 = 96.
        ' Column 2 then starts at 98 + 4.9 = 102.9 and ends at 198.9, and column 3 starts at
        ' 200.9, leaving a 2-pixel gap.
        pX = (Picture1.ClientRectangle.Width / CDbl(gintDay)) * 0.96
        pXX = (Picture1.ClientSize.Width / CDbl(gintDay)) * 0.98
        pY = (Picture1.ClientRectangle.Height / CDbl(gintHour)) * 0.92
        pYY = (Picture1.ClientSize.Height / CDbl(gintHour)) * 0.98
        ' fonSZ turns half a row height from pixels into points (1.333 is 96/72), so two text
        ' lines fit in one cell. fonSZW is that half row in pixels, used below as the offset of
        ' the second line. With pY = 46 that gives fonSZ ≈ 17.25 and fonSZW = 23.
        fonSZ = pY / 2 / 1.333!
        fonSZW = pY / 2!
        ' A window too small to show the grid (Picture1 of no height) draws nothing, as frmMark does.
        If Not ClsP(Picture1) Then Exit Sub
        Dim GRAPHICS_1 As System.Drawing.Graphics

        Dim I As Integer, iD As Integer, x As Single, y As Single


        Dim iii As Integer
        Dim iii2 As Integer
        Dim CN As Integer
        Dim CNT As Integer
        Dim iiiK As Integer
        Dim CH As String
        Dim iC As Single
        Dim iR As Single
        Dim LaneW As Single

        ' Pen width shared by every red and blue line drawn over the cells.
        LaneW = 2
        ' Needs Picture1.Image to be set already. The Graphics object is disposed at the end of
        ' the method.
        GRAPHICS_1 = Drawing.Graphics.FromImage(Picture1.Image)
        ' Set once per paint. The small count at the cell corner shrinks the font and then
        ' restores this size, so later cells keep it.
        Picture1.Font = CFontSize(Picture1.Font, fonSZ)
        For I = 1 To gintDay
            ' A 5% margin of the pitch sits left of each cell and above it. With pXX = 98 the
            ' first cell starts at x = 4.9.
            x = (pXX * (I - 1)) + (pXX * 0.05)
            For iD = 1 To gintHour
                y = (pYY * (iD - 1)) + (pYY * 0.05)
                ' The lesson's own option code picks the cell colour. Codes 90 and 91 are drawn
                ' with colour 33, the blocked swatch's colour, and 99 with colour 49.
                iii = Lesson(lNO).iOPT.iNM(I, iD)
                iii2 = 0
                ' The number of entries placed in this slot, used only for the count marks near
                ' the end of the loop.
                CNT = InLesson2020(lNO).DDHH(I)(iD).intNum(0)
                Select Case iii
                    Case 90, 91
                        iii = 33
                    Case 99
                        iii = 49

                End Select

                ' In 手直し mode the placed entry's intHOPT(1) can replace the colour. Codes 0 to 9
                ' keep the option colour. The 10 and 20 groups set iii2 to 1, the 30 and 40 groups
                ' set it to 2, and 90, 91 and 99 map as above with iii2 left at 0. iii2 is passed
                ' to sItteModosiTZN further down.
                If JyuFLG = 1 Then
                    Select Case InLesson2020(lNO).DDHH(I)(iD).intHOPT(1)
                        Case 0, 1, 2, 3
                        Case 4, 5, 6, 7, 8, 9

                        Case 10
                            iii = 2
                            iii2 = 1
                        Case 11, 12, 13
                            iii = 58
                            iii2 = 1
                        Case 20
                            iii = 6
                            iii2 = 1
                        Case 21, 22, 23
                            iii = 62
                            iii2 = 1
                        Case 30
                            iii = 3
                            iii2 = 2

                        Case 31, 32, 33
                            iii = 59
                            iii2 = 2

                        Case 40
                            iii = 4
                            iii2 = 2
                        Case 41, 42, 43
                            iii = 60
                            iii2 = 2
                        Case 90, 91
                            iii = 33

                        Case 99 'ADD 2004/10/07 
                            iii = 49
                    End Select
                End If

                ' Fills the cell at (x, y), sized pX by pY, with the colour for the chosen code.
                ' The overlays below are drawn on top of it.
                PRcaMaker(ClsO(iii), GRAPHICS_1, x, y, pX, pY)
                If JyuFLG = 1 Then

                    ' gintMASK.iNM(0, 0) works as an overall switch, and the cell's own entry must
                    ' also be positive. The line runs from top-left to bottom-right.
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(I, iD) > 0 Then

                        Call POLNMaker(GRAPHICS_1, x, y, x + pX, y + pY, RGB(255, 0, 0), LaneW) 'ADD 2006/04/22

                    End If
                    ' The teacher check draws the opposite diagonal, so a cell that also passes
                    ' the mask test above shows a red X.
                    If fTeachMASKCheck(InLesson2020(lNO).DDHH(I)(iD).intNum(1), InLesson2020(lNO).DDHH(I)(iD).intHOPT(1), InLesson2020(lNO).DDHH(I)(iD).intKnum(1)) <> 0 Then
                        Call POLNMaker(GRAPHICS_1, x + pX, y, x, y + pY, RGB(255, 0, 0), LaneW) 'ADD 2006/04/22
                    End If
                    ' The class check and the lesson check below both draw the same horizontal
                    ' midline, so a cell that passes either shows one line.
                    If fClassMASKCheck(InLesson2020(lNO).DDHH(I)(iD).intNum(1), InLesson2020(lNO).DDHH(I)(iD).intHOPT(1), InLesson2020(lNO).DDHH(I)(iD).intKnum(1)) <> 0 Then
                        Call POLNMaker(GRAPHICS_1, x + pX, y + pY / 2, x, y + pY / 2, RGB(255, 0, 0), LaneW) 'ADD 2006/04/22
                    End If
                    If (gintLessonMASK > 0) And (Lesson(lNO).optMASK > 0) Or fLessonMASKCheck(InLesson2020(lNO).DDHH(I)(iD).intNum(1), InLesson2020(lNO).DDHH(I)(iD).intHOPT(1), InLesson2020(lNO).DDHH(I)(iD).intKnum(1)) <> 0 Then
                        'ライン追加 APPEND ID 2000
                        Call POLNMaker(GRAPHICS_1, x + pX, y + pY / 2, x, y + pY / 2, RGB(255, 0, 0), LaneW) 'ADD 2006/04/22
                    End If

                End If

                ' iii is reused here. The colour code has already been painted, so the result of
                ' sItteModosiTZN for the placed entry replaces it. When that result is positive
                ' and gintItteView is on, a blue diagonal is drawn from top-left to bottom-right.
                iiiK = InLesson2020(lNO).DDHH(I)(iD).intNum(1)
                iii = sItteModosiTZN(iii2, iiiK, 0, I, iD, False, 0)
                If (gintItteView > 0) And (iii > 0) Then
                    'ライン追加 APPEND ID 2002
                    Call PRLNMaker(GRAPHICS_1, x, y, x + pX, y + pY, RGB(0, 0, 255), LaneW) 'ADD 2006/04/22
                End If

                ' Text is drawn only in 手直し mode. Codes above 29 (the 30, 40 and 90 groups) name
                ' the Sentaku entry CN and let picPrnSentakuT draw its second line. Other codes
                ' take the class and the teacher from JUGYO(CN).CRLT(0). Each colour flag left at
                ' 0 means black.
                If JyuFLG = 1 Then
                    If InLesson2020(lNO).DDHH(I)(iD).intHOPT(1) > 29 Then
                        CN = InLesson2020(lNO).DDHH(I)(iD).intNum(1)
                        If gintSColorFlg = 0 Then
                            ' FromOle(0) is black.
                            Picture1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Picture1.ForeColor = ColorTranslator.FromOle(Sentaku(CN).lngColor)
                        End If

                        CH = Trim(Sentaku(CN).strName)

                        iC = (pXX * (I - 1)) + (pXX * 0.05)
                        iR = (pYY * (iD - 1)) + (pYY * 0.05)

                        Call PSTRMaker(iC, iR, Picture1.Font, Picture1.ForeColor, GRAPHICS_1, CH)

                        iC = (pXX * (I - 1)) + (pXX * 0.05)
                        ' The second line starts fonSZW, half a row, below the first line.
                        iR = (pYY * (iD - 1)) + 0 + fonSZW + (pYY * 0.05)
                        colorSet.picPrnSentakuT(Picture1, CN, InLesson2020(lNO).DDHH(I)(iD).intJnum(1), 3, lNO, InLesson2020(lNO).DDHH(I)(iD).intKnum(1), iC, iR, GRAPHICS_1)

                    Else
                        CN = InLesson2020(lNO).DDHH(I)(iD).intNum(1)
                        iC = (pXX * (I - 1)) + (pXX * 0.05)
                        iR = (pYY * (iD - 1)) + (pYY * 0.05)

                        CH = Trim(Class_Renamed(JUGYO(CN).CRLT(0).intC).strName)
                        If gintCColorFlg = 0 Then
                            Picture1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Picture1.ForeColor = ColorTranslator.FromOle(Class_Renamed(JUGYO(CN).CRLT(0).intC).lngColor)
                        End If
                        Call PSTRMaker(iC, iR, Picture1.Font, Picture1.ForeColor, GRAPHICS_1, CH)

                        iC = (pXX * (I - 1)) + (pXX * 0.05)
                        iR = pYY * (iD - 1) + 0 + fonSZW
                        CH = Trim(Teach(JUGYO(CN).CRLT(0).intT).strName)
                        If gintTColorFlg = 0 Then
                            Picture1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Picture1.ForeColor = ColorTranslator.FromOle(Teach(JUGYO(CN).CRLT(0).intT).lngColor)
                        End If
                        Call PSTRMaker(iC, iR, Picture1.Font, Picture1.ForeColor, GRAPHICS_1, CH)
                    End If

                    ' Set back to black so the count marks never take the last name's colour.
                    Picture1.ForeColor = ColorTranslator.FromOle(0)
                    ' gintOPTDBLV picks how a slot with more than one entry is shown. When it is
                    ' 0, a number at 0.6 of the font size is padded to two characters, so 3
                    ' becomes " 3" and 12 stays "12".
                    If (CNT > 1) And (gintOPTDBLV = 0) Then
                        Dim fonSZ3
                        fonSZ3 = fonSZ
                        ' The count sits fonSZW left of the column's right edge and half a row
                        ' down. With pXX = 98, I = 2 and fonSZW = 23, iC = 173.
                        iC = (pXX * I) - fonSZW
                        iR = (pYY * (iD - 1)) + fonSZW
                        Picture1.Font = CFontSize(Picture1.Font, fonSZ3 * 0.6)
                        Call PSTRMaker(iC, iR, Picture1.Font, Picture1.ForeColor, GRAPHICS_1, Strings.Right("  " & CStr(CNT), 2))
                        Picture1.Font = CFontSize(Picture1.Font, fonSZ3)
                    End If

                    ' When it is 1, black lines are drawn along the cell's right and bottom edges,
                    ' and the count is drawn at full size. Any count above 9 shows as "*", so it
                    ' stays one character wide.
                    If (CNT > 1) And (gintOPTDBLV = 1) Then
                        Call PRFLMaker(GRAPHICS_1, x + pX, y, x + pX, y + pY, RGB(0, 0, 0))
                        Call PRFLMaker(GRAPHICS_1, x, y + pY, x + pX, y + pY, RGB(0, 0, 0))
                        CH = CStr(CNT)
                        If CNT > 9 Then
                            CH = "*"
                        End If
                        iC = (pXX * I) - fonSZW
                        iR = (pYY * (iD - 1)) + fonSZW
                        Picture1.ForeColor = ColorTranslator.FromOle(0)
                        Call PSTRMaker(iC, iR, Picture1.Font, Picture1.ForeColor, GRAPHICS_1, CH)

                    End If
                End If

            Next
        Next
        GRAPHICS_1.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the whole swatch with the colour for the number in its Tag. Option Strict Off lets
    ''' Tag, Image and ClientRectangle be read late-bound from the Object. ClsP is called first and
    ''' its result is not checked.
    ''' </summary>
    Private Sub Picture2_Paint(ByVal eventSender As Object)
        Dim IINDX As Integer

        IINDX = eventSender.Tag
        Call ClsP(eventSender)
        Dim GRAPHICS_1 As System.Drawing.Graphics
        GRAPHICS_1 = Drawing.Graphics.FromImage(eventSender.Image)
        Call PRcaMaker(ClsO(IINDX), GRAPHICS_1, 0, 0, eventSender.ClientRectangle.Width, eventSender.ClientRectangle.Height)
        GRAPHICS_1.Dispose()

    End Sub

    Private Sub PicY_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseDown
        ' MouseButtons.Left is &H100000 and Right is &H200000, so this division gives 1 and 2, the
        ' values the MouseUp handlers test.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' Arms the MouseUp handlers. A press outside PicY's width leaves iMBDown as it was.
        If (X >= 0) And (X <= PicY.ClientRectangle.Width) Then
            iMBDown = 1
        End If

    End Sub

    ''' <summary>
    ''' Handles only the box _Text1_2. NextCntl is fixed at 2, so Enter always stores the text and
    ''' then moves focus to Command4. Setting KeyAscii to 0 turns the key into Chr(0) and marks it
    ''' handled, so nothing is typed.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text1_2.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim NextCntl As Integer = 2
        If KeyAscii = 13 Then
            ' Stores the value before focus moves. Text1_Leave records only when the text differs
            ' from strZoku2, so a second Leave raised by the focus change records nothing.
            Call Text1_Leave(_Text1_2, New System.EventArgs())
            KeyAscii = 0

            Select Case NextCntl
                Case 0 : Combo2.Focus()
                Case 1 : _Text1_2.Focus()
                Case 2 : Command4.Focus()
            End Select

        ElseIf KeyAscii = 34 Then : KeyAscii = 39 ' " -> '
        ElseIf KeyAscii = &H8168S Then : KeyAscii = &H8166S ' ” -> ’
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The undo step is recorded through sItteL before strZoku2 is overwritten. The row for lNO in
    ''' frmLessonA is repainted only when both MojFLGL and gLessonAFLG are 1.
    ''' </summary>
    Private Sub Text1_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles _Text1_2.Leave
        Dim Index As Integer = 2
        Select Case Index
            Case 2
                If Lesson(lNO).strZoku2 <> _Text1_2.Text Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteL(lNO)
                    Lesson(lNO).strZoku2 = _Text1_2.Text
                End If
            Case Else
        End Select

        If MojFLGL = 1 Then
            Dim iDAT As Integer
            iDAT = lNO

            If gLessonAFLG = 1 Then   'Text1_LostFocus   'MOD 2004/09/01
                frmLessonA.Instance.Picture1_Paint(frmLessonA.Instance.Picture1(lNO))    'add 2004/09/01
            End If
        End If
    End Sub

    ''' <summary>
    ''' The box index comes from Tag. Enter stores the box's value and moves 0 → 1 → 2 → Combo1; the
    ''' Combo KeyPress handlers continue the chain to Combo2, then _Text1_2, then Command4.
    ''' </summary>
    Private Sub txtName_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim IndexXX As Integer
        IndexXX = eventSender.Tag
        If KeyAscii = 13 Then
            Call txtName_Leave(eventSender, New System.EventArgs())
            KeyAscii = 0
            Select Case IndexXX
                Case 0 : _txtName_1.Focus()
                Case 1 : _txtName_2.Focus()
                Case 2 : Combo1.Focus()
            End Select

        ElseIf KeyAscii = 34 Then : KeyAscii = 39 ' " -> '
        ElseIf KeyAscii = &H8168S Then : KeyAscii = &H8166S ' ” -> ’
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Box 0 holds the full name, box 1 the short name and box 2 the narrow short name. Values are
    ''' compared and stored trimmed, so an edit that only adds spaces records nothing.
    ''' </summary>
    Private Sub txtName_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer
        Dim iDAT As String
        Dim IndexXX As Integer
        IndexXX = eventSender.Tag

        Select Case IndexXX
            Case 0

                If Trim(_txtName_0.Text) <> Trim(Lesson(lNO).strName) Then

                    ' Keeps the old name before it is overwritten, so the tests below can tell
                    ' whether the short names still hold their old defaults.
                    iDAT = Trim(Lesson(lNO).strName)

                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteL(lNO)
                    _txtName_0.Text = Trim(_txtName_0.Text)
                    Lesson(lNO).strName = Trim(_txtName_0.Text)

                    ' The short name follows the new full name only when it is empty, "新規", the
                    ' old full name, or the old default. The default pads to 4 characters, cuts
                    ' there and trims, so a 2-character name stays 2 long and a 6-character name
                    ' becomes 4.
                    If _txtName_1.Text = "" Or _txtName_1.Text = "新規" Or _txtName_1.Text = iDAT OrElse _txtName_1.Text = Trim(Strings.Left(fsMTrim(iDAT) & "    ", 4)) Then
                        _txtName_1.Text = Trim(Strings.Left(fsMTrim(_txtName_0.Text) & "    ", 4))

                        Lesson(lNO).strName1 = Trim(_txtName_1.Text)

                        ' Box 2 follows under the same test, compared against the narrow forms of
                        ' the old values. It is checked only when box 1 was just replaced.
                        If _txtName_2.Text = "" Or _txtName_2.Text = "新規" Or (_txtName_2.Text = StrConv(iDAT, VbStrConv.Narrow)) OrElse ((_txtName_2.Text = StrConv(Trim(Strings.Left(fsMTrim(iDAT) & "    ", 4)), VbStrConv.Narrow))) Then
                            ' VbStrConv.Narrow turns full-width characters into half-width ones.
                            _txtName_2.Text = StrConv(_txtName_1.Text, VbStrConv.Narrow)
                            Lesson(lNO).strName2 = Trim(_txtName_2.Text)
                        End If
                    End If
                End If

            Case 1
                If Trim(_txtName_1.Text) <> Trim(Lesson(lNO).strName1) Then

                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteL(lNO)
                    _txtName_1.Text = Trim(_txtName_1.Text)
                    Lesson(lNO).strName1 = Trim(_txtName_1.Text)
                End If

            Case 2
                If Trim(_txtName_2.Text) <> Trim(Lesson(lNO).strName2) Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteL(lNO)
                    _txtName_2.Text = Trim(_txtName_2.Text)
                    Lesson(lNO).strName2 = Trim(_txtName_2.Text)
                End If
        End Select


        Index = lNO

        ' The row for this lesson in frmLessonA is repainted whichever box changed, and even when
        ' none did.
        If gLessonAFLG = 1 Then  'COMMENT 2018/11/12
            frmLessonA.Instance.Picture1_Paint(frmLessonA.Instance.Picture1(lNO))   'add 2004/09/01 
        End If
    End Sub

    Private Sub PicJ_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim H As Integer
        Dim TEMP As Integer
        ' A right-button release returns before iMBDown is cleared and before any repaint.
        If Button = 2 Then
            Exit Sub
        End If
        If Button = 1 Then
            TEMP = 0
            ' Uses PicJ.Height, while PicY_MouseUp tests against the client width.
            If (Y >= 0) And (Y <= PicJ.Height) Then
                If iMBDown = 1 Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteL(lNO)
                    ' This maps a pixel row to a 1-based hour. With PicJ 300 high and 6 hours,
                    ' each band is 50. Y = 0 to 49 gives 1 and Y = 50 gives 2, and a release on
                    ' the bottom edge stays in the last hour.
                    H = Int(Y / (PicJ.Height / gintHour)) + 1
                    ' Y equal to the full height would give gintHour + 1, so the result is held at
                    ' the last hour.
                    If H > gintHour Then H = gintHour
                    Call sKinseiCHGH(lNO, H)
                End If
            End If
        End If
        ' Cleared after any release that was not a right release. sfrmPaintALL repaints every
        ' window even when nothing was toggled.
        iMBDown = 0


        sfrmPaintALL()

    End Sub
    Private Sub PicY_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim F As Integer
        Dim TEMP As Integer
        If Button = 2 Then
            Exit Sub
        End If
        If Button = 1 Then
            TEMP = 0
            ' Only a release inside PicY's width counts, and only after a press on PicY armed
            ' iMBDown.
            If (X >= 0) And (X <= PicY.ClientRectangle.Width) Then
                If iMBDown = 1 Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteL(lNO)
                    ' This uses the same mapping across days. Width 600 over 6 days gives 100 per
                    ' day, so X = 99 is day 1 and X = 100 is day 2.
                    F = Int(X / (PicY.ClientRectangle.Width / gintDay)) + 1
                    ' X equal to the full width would give gintDay + 1, so the result is held at
                    ' the last day.
                    If F > gintDay Then F = gintDay
                    Call sKinseiCHGY(lNO, F)
                End If
            End If
        End If
        iMBDown = 0


        sfrmPaintALL()

    End Sub

    ''' <summary>
    ''' Toggles one day. If any hour of day iD already holds 90, every hour is reset from gintKihon.
    ''' Otherwise each empty slot becomes 90, and an occupied slot only when its intHOPT(1) is 10 to
    ''' 13 or 30 to 33. With 6 hours and hour 3 holding an entry of code 20, hours 1, 2, 4, 5 and 6
    ''' become 90 and hour 3 keeps its code; the next click finds a 90 and restores all six.
    ''' </summary>
    Private Sub sKinseiCHGY(ByRef LL As Integer, ByRef iD As Integer)
        Dim FLG90 As Integer
        Dim I As Integer
        FLG90 = 0
        For I = 1 To gintHour
            If (Lesson(LL).iOPT.iNM(iD, I) = 90) Then
                FLG90 = 1
                Exit For
            End If
        Next
        If FLG90 = 0 Then
            For I = 1 To gintHour
                If InLesson2020(LL).DDHH(iD)(I).intNum(0) > 0 Then

                    Select Case InLesson2020(LL).DDHH(iD)(I).intHOPT(1)
                        Case 10, 11, 12, 13, 30, 31, 32, 33
                            '"L"
                            Lesson(LL).iOPT.iNM(iD, I) = 90
                    End Select
                Else
                    Lesson(LL).iOPT.iNM(iD, I) = 90
                End If
            Next
        Else
            For I = 1 To gintHour
                Lesson(LL).iOPT.iNM(iD, I) = gintKihon.iNM(iD, I)
            Next

        End If
    End Sub
    ''' <summary>
    ''' Works like sKinseiCHGY across the days of hour iH. The parameters are ByRef but are not
    ''' changed.
    ''' </summary>
    Private Sub sKinseiCHGH(ByRef LL As Integer, ByRef iH As Integer)
        Dim FLG90 As Integer
        Dim I As Integer
        FLG90 = 0
        For I = 1 To gintDay
            If (Lesson(LL).iOPT.iNM(I, iH) = 90) Then
                FLG90 = 1
                Exit For
            End If
        Next
        If FLG90 = 0 Then
            For I = 1 To gintDay
                If InLesson2020(LL).DDHH(I)(iH).intNum(0) > 0 Then
                    Select Case InLesson2020(LL).DDHH(I)(iH).intHOPT(1)
                        Case 10, 11, 12, 13, 30, 31, 32, 33
                            '"L"
                            Lesson(LL).iOPT.iNM(I, iH) = 90

                    End Select
                Else
                    Lesson(LL).iOPT.iNM(I, iH) = 90
                End If
            Next
        Else
            For I = 1 To gintDay
                Lesson(LL).iOPT.iNM(I, iH) = gintKihon.iNM(I, iH)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Callers set gintLNO just before Show, as for frmTeachS and gintTNO. The number goes into
    ''' lblLesson, which frmLessonS_Paint reads (a 0 there closes the window) and other windows use
    ''' to find this one. Shown then paints.
    ''' </summary>
    Private Sub frmLessonS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lNO = gintLNO
        lblLesson.Text = CStr(lNO)

        ' The array handlers take their index from the control's Tag.
        AddHandler _OptGaku_0.CheckedChanged, AddressOf OptGaku_CheckedChanged
        AddHandler _OptGaku_1.CheckedChanged, AddressOf OptGaku_CheckedChanged
        AddHandler _OptGaku_2.CheckedChanged, AddressOf OptGaku_CheckedChanged
        AddHandler _OptGaku_3.CheckedChanged, AddressOf OptGaku_CheckedChanged
        AddHandler _OptGaku_4.CheckedChanged, AddressOf OptGaku_CheckedChanged
        AddHandler _OptGaku_5.CheckedChanged, AddressOf OptGaku_CheckedChanged
        AddHandler _txtName_0.KeyPress, AddressOf txtName_KeyPress
        AddHandler _txtName_1.KeyPress, AddressOf txtName_KeyPress
        AddHandler _txtName_2.KeyPress, AddressOf txtName_KeyPress
        AddHandler _txtName_0.Leave, AddressOf txtName_Leave
        AddHandler _txtName_1.Leave, AddressOf txtName_Leave
        AddHandler _txtName_2.Leave, AddressOf txtName_Leave
        AddHandler CheckCareAFTN.CheckStateChanged, AddressOf CheckCareAFTN_CheckStateChanged
        AddHandler Check2PDEach.CheckStateChanged, AddressOf Check2PDEach_CheckStateChanged
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click

        ' Item i is room i, and item 0 is no room, so frmLessonS_Paint selects Lesson().intRoom
        ' directly.
        Combo1.Items.Clear()
        Combo1.Items.Insert(0, "未設定")
        Dim i As Integer
        For i = 1 To gintRoom
            Combo1.Items.Insert(i, Trim(Room(i).strName))
        Next i

        ' Sizes are stored at 15 units per pixel (frmLessonS_Resize saves them); 0.0666… is 1/15.
        If ViewSYPic < 2720 Then ViewSYPic = 2720
        Me.Height = 0.06666666666666667 * ViewSYPic
        If ViewSXPic < 3980 Then ViewSXPic = 3980
        Me.Width = 0.06666666666666667 * ViewSXPic

        ' The swatches take their colour from their Tag: 1 means a lesson may be placed, 33 blocked.
        Call Picture2_Paint(_Picture2_1)
        Call Picture2_Paint(_Picture2_41)

        ' The guide text is shown once. MESfrmLessonS is set to 1 afterwards.
        If MESfrmLessonS = 0 Then
            gstrGuideMES(1) = "科目の名称や略称、使用特別教室、禁制時間と科目個別のオプションを設定します。" & vbCr & vbCr & "時間割の升目をクリックすると禁制時間を設定したり解除したりできます。" & vbCr & vbCr & "「手直しへ」で手直しモードにすると、配置された授業をクリックしてその先生のウインドウを開けます"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmLessonS = 1
        End If
    End Sub

    ''' <summary>
    ''' Public because other code calls it by name through Object after changing lblLesson
    ''' (MainAndSub.RenumberLessonsAndColors.vb). frmLessonS_Paint re-reads the number and closes the window when it is out
    ''' of range.
    ''' </summary>
    Public Sub frmLessonS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        frmLessonS_Paint(Me)
    End Sub

    ' The list window's cut refreshes the open detail windows by this name (late-bound).
    Public Sub Form_DblClick()
        frmLessonS_Paint(Me)
    End Sub

    Private Sub frmLessonS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        frmLessonS_Paint(Me)
    End Sub
    Private Sub CheckCareAFTN_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Check4 is usable only while CheckCareAFTN is checked.
        If Me.CheckCareAFTN.CheckState = CheckState.Checked Then
            Me.Check4.Enabled = True
        Else
            Me.Check4.Enabled = False
        End If
        If Me.CheckCareAFTN.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            ' CheckState is stored as its integer value: 0 unchecked, 1 checked, 2 indeterminate.
            Lesson(lNO).intCareAFTN = CheckCareAFTN.CheckState
            sfrmPaintALL()
        End If
    End Sub
    Private Sub Check2PDEach_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.Check2PDEach.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).int2PDEach = Check2PDEach.CheckState
            sfrmPaintALL()
        End If

    End Sub

    ' The four option boxes below follow CheckCareAFTN_CheckStateChanged: frmLessonS_Paint disables
    ' each box while it loads it, so only a change by the user is recorded.
    Private Sub Check1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1.CheckStateChanged
        If Me.Check1.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).intNOCount = Check1.CheckState
            sfrmPaintALL()
        End If
    End Sub
    Private Sub Check2PerDay_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check2PerDay.CheckStateChanged
        ' Check2PDEach is usable only while Check2PerDay is checked.
        If Me.Check2PerDay.CheckState = CheckState.Checked Then
            Me.Check2PDEach.Enabled = True
        Else
            Me.Check2PDEach.Enabled = False
        End If
        If Me.Check2PerDay.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).int2PerDay = Check2PerDay.CheckState
            sfrmPaintALL()
        End If
    End Sub
    Private Sub Check3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check3.CheckStateChanged
        ' Check2DayWKEND is usable only while Check3 is checked.
        If Me.Check3.CheckState = CheckState.Checked Then
            Me.Check2DayWKEND.Enabled = True
        Else
            Me.Check2DayWKEND.Enabled = False
        End If
        If Me.Check3.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).int2DayRun = Check3.CheckState
            sfrmPaintALL()
        End If
    End Sub
    Private Sub Check2DayWKEND_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check2DayWKEND.CheckStateChanged
        If Me.Check2DayWKEND.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).int2DayWKEND = Check2DayWKEND.CheckState
            sfrmPaintALL()
        End If
    End Sub
    Private Sub Check4_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check4.CheckStateChanged
        If Me.Check4.Enabled Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).int2NoAFTN = Check4.CheckState
            sfrmPaintALL()
        End If
    End Sub

    ' 複写/貼付/全禁制/全解除 of the period grid, as frmTeachS.Command3_Click does for a teacher.
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim KK As Integer = eventSender.Tag
        Dim i As Integer
        Dim o As Integer
        Select Case KK
            Case 0
                ' Clone gives the copy its own array, so later edits to this lesson do not change
                ' it. pL1416FLG records that a copy exists.
                popupDEF1.pL1416FLG = 1
                popupDEF1.pL1416.iNM = CType(Lesson(lNO).iOPT.iNM.Clone(), Integer(,))
            Case 1
                If popupDEF1.pL1416FLG <> 1 Then
                    MsgBox("複写元の科目で［複写］ボタンをクリックしてから貼付を行ってください", MsgBoxStyle.Information, "複写が行われていません")
                    ' Exit Select skips the paste but still reaches BringToFront.
                    Exit Select
                End If
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteL(lNO)
                ' Cloning again lets the same copy be pasted into several lessons without them
                ' sharing one array. Only Picture1 and frmLessonA are repainted, not every window.
                Lesson(lNO).iOPT.iNM = CType(popupDEF1.pL1416.iNM.Clone(), Integer(,))
                Picture1_Paint(Picture1)
                If gLessonAFLG = 1 Then frmLessonA.Instance.frmLessonA_Paint(frmLessonA.Instance)
            Case 2
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteL(lNO)
                ' Every period becomes 90, except a placed fixed lesson, as sKinseiCHGY blocks a day.
                For i = 1 To gintDay
                    For o = 1 To gintHour
                        If InLesson2020(lNO).DDHH(i)(o).intNum(0) > 0 Then
                            Select Case InLesson2020(lNO).DDHH(i)(o).intHOPT(1)
                                Case 10, 11, 12, 13, 30, 31, 32, 33
                                    Lesson(lNO).iOPT.iNM(i, o) = 90
                            End Select
                        Else
                            Lesson(lNO).iOPT.iNM(i, o) = 90
                        End If
                    Next
                Next
                Picture1_Paint(Picture1)
                If gLessonAFLG = 1 Then frmLessonA.Instance.frmLessonA_Paint(frmLessonA.Instance)
            Case 3
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteL(lNO)
                For i = 1 To gintDay
                    For o = 1 To gintHour
                        ' 全解除 puts back the base pattern from gintKihon, not 0, as the toggles do.
                        Lesson(lNO).iOPT.iNM(i, o) = gintKihon.iNM(i, o)
                    Next
                Next
                Picture1_Paint(Picture1)
                If gLessonAFLG = 1 Then frmLessonA.Instance.frmLessonA_Paint(frmLessonA.Instance)
        End Select
        Me.BringToFront()
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo1.SelectedIndexChanged
        ' frmLessonS_Paint disables Combo1 while it selects the stored room.
        If sFin = False Or Combo1.Enabled = False Then Exit Sub
        If Lesson(lNO).intRoom <> Combo1.SelectedIndex Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).intRoom = Combo1.SelectedIndex
        End If
    End Sub
    Private Sub Combo1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        ' Enter moves on to the next box, in the order txtName_KeyPress starts.
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            Combo2.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Combo2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo2.SelectedIndexChanged
        ' Unlike Combo1, only sFin is checked here; strZoku1 takes the box's text.
        If sFin = False Then Exit Sub
        If Lesson(lNO).strZoku1 <> Combo2.Text Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            sItteL(lNO)
            Lesson(lNO).strZoku1 = Combo2.Text
        End If
    End Sub
    Private Sub Combo2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo2.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            _Text1_2.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
    Private Sub Command2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command2.Click
        ' JyuFLG is the units digit of iLock: 1 is the 手直し mode, 0 the 設定 mode.
        If JyuFLG = 0 Then
            Command2.Text = "設定へ"
            JyuFLG = 1
            ' The tens digit is kept. With Lockflg 1, entering 手直し mode changes iLock from 10 to
            ' 11.
            Lesson(lNO).iLock = Lockflg * 10 + JyuFLG
            ' Frame2 is shown in 設定 mode and Frame3 in 手直し mode.
            Frame2.Visible = False
            Frame3.Visible = True
        Else
            Command2.Text = "手直しへ"
            JyuFLG = 0
            Lesson(lNO).iLock = Lockflg * 10 + JyuFLG
            Frame2.Visible = True
            Frame3.Visible = False
        End If
        Picture1_Paint(Picture1)
    End Sub
    Private Sub Command4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command4.Click
        lNO = lNO + 1
        Me.WindowState = FormWindowState.Normal
        ' Moving forward wraps around: with gintLesson 5, lesson 5 goes to 1.
        If lNO > gintLesson Then lNO = 1
        Dim w As Object
        ' Only one window per subject is kept. If another window already shows the target subject,
        ' it is brought forward and this window closes.
        For Each w In mdi2020.Instance.MdiChildren
            ' Other windows for this form are matched by the number in their lblLesson, read
            ' late-bound.
            If "frmLessonS" = w.Name AndAlso w IsNot Me Then
                If Val(w.lblLesson.Text) = lNO Then
                    w.Show()
                    w.WindowState = FormWindowState.Normal
                    w.BringToFront()
                    Me.Close()
                    Exit Sub
                End If
            End If
        Next
        lblLesson.Text = CStr(lNO)
        frmLessonS_Paint(Me)
    End Sub
    Private Sub Command5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command5.Click
        lNO = lNO - 1
        Me.WindowState = FormWindowState.Normal
        ' Moving back wraps around: lesson 1 goes to gintLesson.
        If lNO <= 0 Then lNO = gintLesson
        Dim w As Object
        For Each w In mdi2020.Instance.MdiChildren
            If "frmLessonS" = w.Name AndAlso w IsNot Me Then
                If Val(w.lblLesson.Text) = lNO Then
                    w.Show()
                    w.WindowState = FormWindowState.Normal
                    w.BringToFront()
                    Me.Close()
                    Exit Sub
                End If
            End If
        Next
        lblLesson.Text = CStr(lNO)
        frmLessonS_Paint(Me)
    End Sub
    Private Sub Command6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command6.Click
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        ' The undo step is recorded before the colour dialog opens, whatever its outcome.
        sItteL(lNO)
        ' A cancelled dialog leaves lngColor as it was.
        comColorSetl(Lesson(lNO).lngColor)
        sfrmPaintALL()
    End Sub
    Private Sub Command9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command9.Click
        ' The static flag blocks a second click while one undo step runs. Nothing runs while
        ' gintDAME > 0. sItteModosi repaints every window itself.
        Static cmb As Boolean
        If cmb = True Then Exit Sub
        If gintDAME > 0 Then Exit Sub
        cmb = True
        Call sItteModosi()
        cmb = False
    End Sub
    Private Sub Command10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command10.Click
        ' The same guard as Command9, here around sItteModosiUndo.
        Static cmb As Boolean
        If cmb = True Then Exit Sub
        If gintDAME > 0 Then Exit Sub
        cmb = True
        Call sItteModosiUndo()
        cmb = False
    End Sub
    Private Sub comMODE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles comMODE.Click
        ' Lockflg is the tens digit of iLock, so JyuFLG is kept. frmLessonS_Paint sets the button
        ' text and shows or hides TabControl1 from it.
        If Lockflg = 0 Then
            Lockflg = 1
        Else
            Lockflg = 0
        End If
        ' With JyuFLG 1, iLock toggles between 1 and 11.
        Lesson(lNO).iLock = Lockflg * 10 + JyuFLG
        frmLessonS_Paint(Me)
    End Sub

End Class

' Draws one timetable per selected teacher onto the print page: a header, a day-by-hour grid whose
' cells stack up to four text rows (lesson, class, room, enrolled class), diagonal strokes over
' some slots, and a totals line. Layout and options come from module-level globals such as the
' gintzahyoX/Y cell units, the gintTPflg row assignments and the gintNNoPage visibility flags. The
' routine shares PFont, PBrush and PrintXY with the helpers it calls, so each helper uses the
' position, font and brush set just before the call. For each teacher, FprnDispPage is called
' first, and a zero result ends the loop; sEndDOC is called once after the loop. Any runtime error
' leads to a retry/cancel dialog.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Module prin

    Public Sub prnTeaKekaDisp(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim intTcnt As Integer
        Dim intPcnt As Integer
        Dim gh As Graphics = PPEV.Graphics
        ' From here on, any runtime error goes to L2, where the user can retry the failing
        ' statement or cancel.
        On Error GoTo L2

        Dim fstateT As Integer
        Dim j As Integer
        Dim singFontSize As Single = PFont.Size
        Dim MadeFont As Font = Nothing
        ' This is the number the header prints beside ページ.
        gintPrintPage = 1
        Dim x As Integer = 0

        ' x counts how many of the four gintTPflg entries are positive, which is the number of
        ' text rows each cell holds. A True comparison is -1 in VB, so subtracting it adds one.
        ' Example: flags (1,2,0,3) give x = 3. Each positive gintTPflg(k) is the row (1..x) that
        ' item k occupies inside a cell.
        For j = 1 To 4
            x = x - (gintTPflg(j) > 0)
        Next

        ' SPrnDispSize receives the row count x before any drawing starts.
        Call SPrnDispSize(PPEV, x, 2)

        Dim intViewPage As Integer = 0 '今何ページ目の処理をしているのか？
        ' SPPC starts at the top margin and is the running vertical origin of the grid; the header
        ' step below moves it down.
        Dim SPPC As Integer = PPEV.PageSettings.Margins.Top
        '***** CMT表示　初期化
        Dim cmtendy As Integer
        Dim WHDD As Integer = 0

        Dim YY As Integer
        Dim intKaji As Integer
        Dim H As Integer
        Dim D As Integer
        Dim strHIofstar As String
        Dim cnt As Integer
        Dim intJ As Integer
        Dim intK As Integer
        Dim intDH As Integer
        Dim Dotx As Integer
        Dim Doty As Integer
        Dim intX1, intY1, intX2, intY2 As Integer
        Dim i As Integer
        Dim cnt2 As Integer

        ' Entry 0 holds the number of teachers to print, and entries 1..n hold their indexes into
        ' Teach and InTeach2020. When the count is 0, only the comment and end-of-document steps
        ' run.
        If WKintPrnOptTeach(0).iNum > 0 Then
            For i = 1 To WKintPrnOptTeach(0).iNum
                cnt = WKintPrnOptTeach(i).iNum
                ' FprnDispPage receives the teacher position i together with intViewPage, SPPC, YY
                ' and the two counters. YY, the left edge of the grid, is not assigned anywhere
                ' else in this routine. A result of 0 stops the teacher loop, but the trailing
                ' comment and sEndDOC still run.
                If (FprnDispPage(PPEV, x, i, intViewPage, SPPC, YY, WHDD, intTcnt, intPcnt) = 0) Then Exit For
                gh = PPEV.Graphics
                PBrush = Brushes.Black
                ' The header (title and page number) is drawn only when intViewPage is 0.
                If intViewPage = 0 Then
                    ' Margins are in hundredths of an inch, so multiplying by 0.254 gives
                    ' millimetres. Example: width 827 and left margin 100 give (827 - 25.4) / 6 +
                    ' 25.4 ≈ 159.
                    PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 6 + PPEV.PageSettings.Margins.Left * 0.254
                    PrintXY.Y = SPPC

                    sPFontSet(New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style), MadeFont)
                    ' The title font is cut to 80% until size times character count fits in 80% of
                    ' the page width. Example: width 850 (limit 680), size 30 and 25 characters
                    ' give 750, so the size drops to 24 and 600 fits.
                    While PFont.Size * Len(gstrTitles) * 1 > PPEV.PageBounds.Width * 0.8
                        sPFontSet(New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style), MadeFont)
                    End While
                    ' The fitted title size is kept so that the totals line at the bottom of each
                    ' grid can reuse it.
                    gHEADFontSize = PFont.Size
                    ' With gintKobetu = 0 the title appears once in the page header; with
                    ' gintKobetu = 1 it is drawn per teacher just above the grid. The gintNNoPage
                    ' tests follow one rule throughout: 0 shows everything, otherwise the matching
                    ' gintNNoPageN, P or T flag must be nonzero.
                    If gintKobetu = 0 Then
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0) Then
                            gh.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If

                    ' The page number uses half the body font size and sits at 4/5 of the usable
                    ' width; with the numbers above that is about 0.8 × 801.6 + 25.4 ≈ 667.
                    sPFontSet(New Font(PFont.FontFamily, gintIFontSize * PMRacio * 0.5F, PFont.Style), MadeFont)
                    PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 5 * 4 + PPEV.PageSettings.Margins.Left * 0.254
                    PrintXY.Y = SPPC
                    If gintPrinter = True Then
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            gh.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            gh.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If

                    ' With more than one row per cell, the grid starts a full unit below the
                    ' header, otherwise half a unit. For example, gintzahyoY = 40 moves SPPC by 40
                    ' or by 20.
                    If x > 1 Then
                        SPPC = CInt(SPPC + gintzahyoY) 'マージン分
                    Else
                        SPPC = CInt(SPPC + gintzahyoY / 2) 'マージン分
                    End If

                    ' The body font goes back to full size before the grid labels are drawn.
                    sPFontSet(New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style), MadeFont)

                End If
                ' senDraw2 receives the grid origin (YY, SPPC + gintzahyoY), the day and hour
                ' counts, and the cell size: width gintzahyoX * gintLetters + 2 and height
                ' gintzahyoY * x + 2. The same call is repeated after the cells are filled, so
                ' whatever it draws lands on top of the cell text and diagonals.
                senDraw2(PPEV, YY, SPPC + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * x + 2)

                If gintKobetu = 1 And (gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0)) Then
                    PrintXY.X = YY + gintzahyoX
                    PrintXY.Y = SPPC - gintzahyoY
                    gh.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If


                PrintXY.X = YY + gintzahyoX
                PrintXY.Y = SPPC
                ' The extra offset is used only when a unit row is comfortably taller than the
                ' font. Example: gintzahyoY = 40 and font size 20 give 30 > 22, so cmtendy =
                ' CInt(13.2) = 13.
                If (gintzahyoY * 0.75) > (gintIFontSize * 1 + 2) Then cmtendy = CInt(gintzahyoY * 0.33) Else cmtendy = 0
                ' The long caption appears only when the grid is wider than 17 character units
                ' (letters per cell times days), and it moves the teacher label to YY + 9.5 units.
                ' A grid wider than 7 units still gets the 先生名 label at YY + gintzahyoX. Example:
                ' 3 letters × 6 days = 18 shows both.
                If (gintLetters * gintPrnDmax) > 17 And gintNNoPage = 0 Then
                    gh.DrawString("<先生の時間割>", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = YY + gintzahyoX * 0.5
                    PrintXY.Y = SPPC
                    PrintXY.X = PrintXY.X + gintzahyoX * 9
                End If

                If (gintLetters * gintPrnDmax) > 7 Then
                    If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                        gh.DrawString("先生名  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        ' When the teacher label is hidden, full-width spaces are drawn in its
                        ' place, so the name that follows keeps the same position.
                        gh.DrawString("　　　  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
                ' prnTColorSet sets this teacher's colour through shared state; PBrush is put back
                ' to black right after the name is drawn.
                prnTColorSet(gh, cnt)
                PrintXY.X = PrintXY.X + gintzahyoX * 4
                ' 0 selects the full name and 1 or 2 select the alternate names; any other value
                ' leaves the name out.
                Select Case gintprnRYAKUM
                    Case 0
                        gh.DrawString(Trim(Teach(cnt).strName),
                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        gh.DrawString(Trim(Teach(cnt).strName1),
                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        gh.DrawString(Trim(Teach(cnt).strName2),
                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                End Select
                ' Restore the default color for the font
                PBrush = Brushes.Black

                ' Day headers take one column each, starting one cell width to the right of YY,
                ' because column 0 holds the hour labels. sYoubiDate draws at the PrintXY set just
                ' before it.
                For D = 1 To gintPrnDmax

                    PrintXY.X = YY + D * (gintzahyoX * gintLetters + 2) + 1
                    If x > 1 Then
                        PrintXY.Y = gintzahyoY * 2 + 2 + SPPC
                    Else
                        PrintXY.Y = gintzahyoY + 2 + SPPC + cmtendy
                    End If
                    sYoubiDate(gh, D)
                Next

                ' Hour labels sit in column 0, 0.35 of a cell width in. Row H lies (gintzahyoY * x
                ' + 2) * H below the grid origin, with the same x > 1 / cmtendy split as the day
                ' headers.
                For H = 1 To gintPrnHmax
                    PrintXY.X = YY + gintzahyoX * 0.35 * gintLetters
                    If x > 1 Then
                        PrintXY.Y = (gintzahyoY * x + 2) * H + SPPC + gintzahyoY * 2 + 1
                    Else
                        PrintXY.Y = (gintzahyoY * x + 2) * H + SPPC + gintzahyoY + 1 + cmtendy
                    End If
                    gh.DrawString(Trim(gstrHour(H)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                Next

                For D = 1 To gintPrnDmax
                    For H = 1 To gintPrnHmax
                        intDH = (D - 1) * 8 + H
                        ' An intHOPT(1) value above 29 marks the slot as a selection slot. In that
                        ' case intNum(1) indexes Sentaku; otherwise it indexes JUGYO. intKnum(1)
                        ' is the character position checked in each CRLT jFlg string.
                        If InTeach2020(cnt).DDHH(D)(H).intHOPT(1) > 29 Then
                            intKaji = 1
                        Else
                            intKaji = 0
                        End If
                        intJ = InTeach2020(cnt).DDHH(D)(H).intNum(1)
                        intK = InTeach2020(cnt).DDHH(D)(H).intKnum(1)
                        strHIofstar = fstrKakuStar(InTeach2020(cnt).DDHH(D)(H).intHOPT(1))
                        ' sItteModosiTZN is called with kind intKaji + 1 for this day and hour.
                        ' FontBI turns its result into the font style used for every row of this
                        ' cell.
                        fstateT = sItteModosiTZN(intKaji + 1, intJ, 0, D, H, False, 0)

                        FontBI(CShort(fstateT))

                        ' Occupied slots are counted for the totals line according to fintLjikanT:
                        ' a result of 1 adds to intTcnt, 2 adds to intPcnt, and any other result
                        ' adds to neither.
                        If InTeach2020(cnt).DDHH(D)(H).intNum(0) >= 1 Then
                            Select Case fintLjikanT(InTeach2020(cnt).DDHH(D)(H), cnt)
                                Case 1 ' Ｔ
                                    intTcnt = intTcnt + 1
                                Case 2 ' Ｐ
                                    intPcnt = intPcnt + 1
                            End Select
                        End If

                        ' Rows are filled in order j = 1..x, and each gintTPflg entry equal to j
                        ' claims that row: entry 1 the lesson or selection name, 2 the class, 4
                        ' the room, 3 the enrolled-class name. Two entries with the same value
                        ' draw over each other.
                        For j = 1 To x

                            If gintTPflg(1) = j Then
                                PrintXY.X = D * (gintzahyoX * gintLetters + 2) + YY + 0.5
                                ' Row j of the cell for hour H sits gintzahyoY * j below the cell
                                ' top. Example: gintzahyoY = 20, x = 2, H = 1, j = 2, SPPC = 100,
                                ' cmtendy = 0 give 42 + 40 + 101 = 183.
                                PrintXY.Y = H * (gintzahyoY * x + 2) + gintzahyoY * j + SPPC + 1 + cmtendy
                                Call subPrnStar(gh, strHIofstar)
                                ' When gintSenflg = 1, a selection slot is handed entirely to
                                ' subSenPRN with mode 2 for this row. The class and room rows pass
                                ' modes 3 and 4 the same way; the enrolled-class row never takes
                                ' this path.
                                If intKaji = 1 And gintSenflg = 1 Then
                                    Call subSenPRN(PPEV, CInt(gintzahyoY + 2), intJ, 2, intK, 1, cnt)
                                Else
                                    If intKaji = 1 Then 'か時指定があるとき
                                        prnSColorSet(gh, intJ)
                                        ' gintprnRYAKU picks the name variant in the same way
                                        ' gintprnRYAKUM does for the teacher. Each cell string
                                        ' goes through fstrMoji with gintLetters as the width.
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Sentaku(intJ).strName, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Sentaku(intJ).strName1, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Sentaku(intJ).strName2, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    Else
                                        ' Ordinary slots take the lesson from CRLT entry 0 of the
                                        ' JUGYO record.
                                        prnLColorSet(gh, JUGYO(intJ).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Lesson(JUGYO(intJ).CRLT(0).intL).strName, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Lesson(JUGYO(intJ).CRLT(0).intL).strName1, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Lesson(JUGYO(intJ).CRLT(0).intL).strName2, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If

                            ' ***   知っている先生印刷
                            If gintTPflg(2) = j Then
                                PrintXY.X = D * (gintzahyoX * gintLetters + 2) + YY + 0.5
                                PrintXY.Y = H * (gintzahyoY * x + 2) + gintzahyoY * j + SPPC + 1 + cmtendy
                                Call subPrnStar(gh, strHIofstar)
                                If intKaji = 1 And gintSenflg = 1 Then
                                    Call subSenPRN(PPEV, CInt(gintzahyoY + 2), intJ, 3, intK, 1, cnt)
                                Else
                                    If intKaji = 1 Then 'か時指定があるとき
                                        ' For a selection slot, the class shown comes from the
                                        ' first CRLT entry whose teacher is this teacher and whose
                                        ' jFlg has ○ at position intK. If no entry matches, the
                                        ' row stays empty.
                                        For cnt2 = 1 To Sentaku(intJ).intCRLTMAX
                                            If Sentaku(intJ).CRLT(cnt2).intT = cnt And Mid(Sentaku(intJ).CRLT(cnt2).jFlg, intK, 1) = "○" Then
                                                prnCColorSet(gh, Sentaku(intJ).CRLT(cnt2).intC)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        gh.DrawString(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(cnt2).intC).strName, gintLetters, 1),
                                                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gh.DrawString(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(cnt2).intC).strName1, gintLetters, 1),
                                                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gh.DrawString(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(cnt2).intC).strName2, gintLetters, 1),
                                                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                ' Exit For keeps only the first match, even if this
                                                ' teacher appears in several entries.
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        prnCColorSet(gh, JUGYO(intJ).CRLT(0).intC)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Class_Renamed(JUGYO(intJ).CRLT(0).intC).strName, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Class_Renamed(JUGYO(intJ).CRLT(0).intC).strName1, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Class_Renamed(JUGYO(intJ).CRLT(0).intC).strName2, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If
                            ' ***   部屋印刷
                            If gintTPflg(4) = j Then
                                PrintXY.X = D * (gintzahyoX * gintLetters + 2) + YY + 0.5
                                PrintXY.Y = H * (gintzahyoY * x + 2) + gintzahyoY * j + SPPC + 1 + cmtendy
                                Call subPrnStar(gh, strHIofstar)
                                If intKaji = 1 And gintSenflg = 1 Then
                                    Call subSenPRN(PPEV, CInt(gintzahyoY + 2), intJ, 4, intK, 1, cnt)
                                Else
                                    If intKaji = 1 Then 'か時指定があるとき
                                        ' The room row uses the same first-match search as the
                                        ' class row, this time reading intR.
                                        For cnt2 = 1 To Sentaku(intJ).intCRLTMAX
                                            If Sentaku(intJ).CRLT(cnt2).intT = cnt And Mid(Sentaku(intJ).CRLT(cnt2).jFlg, intK, 1) = "○" Then
                                                prnRColorSet(gh, Sentaku(intJ).CRLT(cnt2).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        gh.DrawString(fstrMoji(Room(Sentaku(intJ).CRLT(cnt2).intR).strName, gintLetters, 1),
                                                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gh.DrawString(fstrMoji(Room(Sentaku(intJ).CRLT(cnt2).intR).strName1, gintLetters, 1),
                                                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gh.DrawString(fstrMoji(Room(Sentaku(intJ).CRLT(cnt2).intR).strName2, gintLetters, 1),
                                                            PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        prnRColorSet(gh, JUGYO(intJ).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Room(JUGYO(intJ).CRLT(0).intR).strName, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Room(JUGYO(intJ).CRLT(0).intR).strName1, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Room(JUGYO(intJ).CRLT(0).intR).strName2, gintLetters, 1),
                                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If

                            ' ***   受講クラス印刷
                            PBrush = Brushes.Black
                            ' PBrush was reset just above, so the colour set for the room row does
                            ' not carry over. prnJColorSet then receives the class, room, lesson
                            ' and teacher indexes together.
                            If gintTPflg(3) = j Then
                                PrintXY.X = D * (gintzahyoX * gintLetters + 2) + YY + 0.5
                                PrintXY.Y = H * (gintzahyoY * x + 2) + gintzahyoY * j + SPPC + 1 + cmtendy
                                Call subPrnStar(gh, strHIofstar)
                                If intKaji = 1 Then 'か時指定があるとき
                                    For cnt2 = 1 To Sentaku(intJ).intCRLTMAX
                                        If Sentaku(intJ).CRLT(cnt2).intT = cnt And Mid(Sentaku(intJ).CRLT(cnt2).jFlg, intK, 1) = "○" Then
                                            prnJColorSet(gh, Sentaku(intJ).CRLT(cnt2).intC, Sentaku(intJ).CRLT(cnt2).intR, Sentaku(intJ).CRLT(cnt2).intL, Sentaku(intJ).CRLT(cnt2).intT)
                                            ' Selection slots print the JName stored for the
                                            ' matching CRLT entry; ordinary slots print the JUGYO
                                            ' record's own name.
                                            gh.DrawString(fstrMoji(Sentaku(intJ).JName(cnt2), gintLetters, 1),
                                                PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        End If
                                    Next

                                Else
                                    prnJColorSet(gh, JUGYO(intJ).CRLT(0).intC, JUGYO(intJ).CRLT(0).intR, JUGYO(intJ).CRLT(0).intL, JUGYO(intJ).CRLT(0).intT)
                                    gh.DrawString(fstrMoji(JUGYO(intJ).strName, gintLetters, 1),
                                        PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If
                        Next
                        ' The style set by FontBI is replaced with a regular font of the same
                        ' family and size before the next cell, and the replaced Font object is
                        ' disposed.
                        Dim oldSlotFont As Font = PFont
                        PFont = New Font(oldSlotFont.FontFamily, oldSlotFont.Size, FontStyle.Regular)
                        oldSlotFont.Dispose()
                    Next
                Next

                ' When gintPrintNaname is 0, each slot whose iOPT.iNM value is 0 or above 89 is
                ' struck through with a line from the cell's top-left corner to its bottom-right
                ' corner. Example: cell width 32, row height 42, YY = 50, D = 1, H = 1, SPPC =
                ' 100, gintzahyoY = 20 give (82,162) to (114,204).
                If gintPrintNaname = 0 Then
                    For D = 1 To gintPrnDmax
                        For H = 1 To gintPrnHmax
                            intDH = (D - 1) * 8 + H

                            Dotx = D
                            Doty = H

                            If Teach(cnt).iOPT.iNM(Dotx, Doty) > 89 Or Teach(cnt).iOPT.iNM(Dotx, Doty) = 0 Or intDH = 0 Then
                                intX1 = CInt((gintzahyoX * gintLetters + 2) * D + YY)
                                intX2 = CInt((D + 1) * (gintzahyoX * gintLetters + 2) + YY)
                                intY1 = CInt(SPPC + gintzahyoY + H * (gintzahyoY * x + 2))
                                intY2 = CInt(SPPC + gintzahyoY + (H + 1) * (gintzahyoY * x + 2))
                                gh.DrawLine(PPen, intX1, intY1, intX2, intY2)
                            End If
                        Next
                    Next
                End If
                senDraw2(PPEV, YY, SPPC + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * x + 2)
                ' The body font size is saved in gBakFontSize, the totals line is drawn at the
                ' header size, and the body size is restored once this teacher is finished.
                gBakFontSize = PFont.Size
                sPFontSet(New Font(PFont.FontFamily, gHEADFontSize, PFont.Style), MadeFont)
                PrintXY.X = YY + gintzahyoX
                ' The totals line sits one full row below the last hour row.
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * x + 2) + gintzahyoY + SPPC + 1

                If gintNNoPage = 0 Then
                    gh.DrawString("合計",
                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

                PrintXY.X = YY + gintzahyoX * 4
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * x + 2) + gintzahyoY + SPPC + 1
                If intPcnt = 0 Then
                    If gintNNoPage = 0 Then
                        gh.DrawString(intTcnt & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        gh.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Else
                    If gintNNoPage = 0 Then
                        If gintLCNT = 1 Then
                            gh.DrawString(intTcnt & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        Else
                            gh.DrawString(intTcnt & " 時間　＋他　" & intPcnt & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        gh.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If

                ' Per-teacher layouts print gstrCMT right under the totals. Otherwise, the point
                ' below this teacher's grid is stored in PrEndXY, one row lower when gintPrintNPP
                ' > 1, and the comment is printed there once after the loop.
                If gintKobetu = 1 And gintCMTFlg = 1 Then
                    PrintXY.X = YY + gintzahyoX
                    PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * x + 2) + gintzahyoY * 2 + SPPC + 1
                    PBrush = Brushes.Black
                    gh.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
                Else
                    If gintPrintNPP > 1 Then
                        PrEndXY = New PointF(kaishiSNG.Width + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * x + 2) + gintzahyoY * 3 + SPPC + 1)
                    Else
                        PrEndXY = New PointF(kaishiSNG.Width + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * x + 2) + gintzahyoY * 2 + SPPC + 1)
                    End If


                End If
                If gintPageSizeFlg2 <= 0 Then
                    gh.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    gh.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                sPFontSet(New Font(PFont.FontFamily, gBakFontSize, PFont.Style), MadeFont)
                ' The counters are zeroed here so that each teacher's totals cover only that
                ' teacher's grid.
                intPcnt = 0
                intTcnt = 0

            Next '   i

        End If


        ' This runs once after the teacher loop, so it uses the PrEndXY stored for the last
        ' teacher drawn.
        If gintKobetu = 0 And gintCMTFlg = 1 Then
            PBrush = Brushes.Black
            gh.DrawString(gstrCMT, PFont, PBrush, PrEndXY.X, PrEndXY.Y)

        End If


        ' sEndDOC also runs when FprnDispPage ends the loop early. The completion message appears
        ' only when gintPrinter is True.
        Call sEndDOC(PPEV)
        PBrush = Brushes.Black
        If gintPrinter = True Then
            MsgBox("印刷が終了しました",, "印刷終了")
        End If

        Exit Sub

L2:
        ' Retry resumes at the statement that raised the error, so an error that persists brings
        ' the dialog back each time. Cancel jumps to L3.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")

            Case MsgBoxResult.Cancel
                GoTo L3

            Case MsgBoxResult.Retry
                Resume

        End Select
        Exit Sub

L3:
        ' Cancelling ends the routine without calling sEndDOC or showing the completion message.
        If gintPrinter = True Then

        End If

    End Sub

End Module

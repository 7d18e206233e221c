' Draws one or more rooms' weekly timetables onto a print page, one block per room number listed
' in WKintPrnOptRoom. For each room it draws a heading, a grid, the day and hour labels, each
' cell's lines, optional diagonal cell marks and a total, with FprnDispPage able to stop the loop
' early. Every drawing step reads and writes the shared PFont, PBrush and PrintXY, so each
' position and brush is set just before its DrawString. prnRomSetFont is the only place PFont is
' swapped here; it frees the fonts it creates itself. Errors go to a retry or cancel dialog that
' can stop the print job.
Partial Module prin
    ''' <summary>
    ''' 印刷定型教室別時間割
    ''' </summary>
    ''' <param name="PPEV">プリンター設定</param>
    ''' <param name="ViewPage">ダミー</param>
    Public Sub prnRomKekaDisp(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        Dim j As Integer
        Dim BKPgSize As Single
        Dim myFont As Font = Nothing
        ' Any runtime error below jumps to Err, where the user either cancels the job or retries
        ' the statement that failed.
        On Error GoTo Err
        BKPgSize = PFont.Size
        ' The page counter printed in the heading is reset to 1 on every call, before any room is
        ' drawn.
        gintPrintPage = 1
        Dim lineCnt As Integer
        lineCnt = 0
        ' CShort(True) is -1, so subtracting it adds one for each of the four item flags that is
        ' positive. With flags 1, 2, 0, 3, lineCnt becomes 3. lineCnt is the number of text lines
        ' per cell and scales every cell height below.
        For i = 1 To 4
            lineCnt -= CShort(gintRPflg(i) > 0)
        Next
        SPrnDispSize(PPEV, lineCnt, 2)
        Dim gSKasanari As Integer
        gSKasanari = 0
        Dim tofy As Integer
        Dim tofX As Integer
        ' The drawing origin starts at the page margins. tofy later moves down past the heading
        ' and then anchors the grid, the labels and the footer.
        tofy = PPEV.PageSettings.Margins.Top
        tofX = PPEV.PageSettings.Margins.Left

        Dim tAboveRoom As Integer
        Dim ii As Integer
        ii = 0
        Dim tt, hh, yy As Integer
        Dim mDT As Integer
        Dim g As Graphics
        ' Element 0 of WKintPrnOptRoom holds the room count and elements 1 onward hold room
        ' numbers, so pp walks the list in order and one timetable block is drawn per room.
        For pp = 1 To WKintPrnOptRoom(0).iNum  '送信開始教室ループ
            Dim mR As Integer  '現在の教室番号
            mR = WKintPrnOptRoom(pp).iNum
            g = PPEV.Graphics
            Dim sreturn As Integer
            sreturn = FprnDispPage(PPEV, lineCnt, pp, gSKasanari, tofy, tofX, ii, tt, hh)
            ' A return of 0 from FprnDispPage ends the room loop. The comment, sEndDOC and the
            ' finish message after the loop still run.
            If sreturn = 0 Then Exit For
            g = PPEV.Graphics
            PBrush = Brushes.Black
            ' The page heading (title and page number) is drawn only when gSKasanari is 0.
            If gSKasanari = 0 Then
                ' The title starts one sixth of the way across the width left of the margin,
                ' measured from the left margin.
                PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left) / 6 + PPEV.PageSettings.Margins.Left
                PrintXY.Y = tofy
TITLE1:         '先頭　題名１
                prnRomSetFont(myFont, gintIFontSize * PMRacio)
Titless1:
                ' The font shrinks by 20 percent per pass until size times character count fits in
                ' 80 percent of the page width. For example, size 20 with 40 characters gives 800;
                ' on a page 850 wide the limit is 680, so one pass to size 16 (640) stops the
                ' loop.
                If PFont.Size * Microsoft.VisualBasic.Len(gstrTitles) * 1 > PPEV.PageBounds.Width * 0.8 Then
                    prnRomSetFont(myFont, PFont.Size * 0.8F)
                    GoTo Titless1
                End If
                ' The fitted title size is kept and reused for the footer of each room.
                gHEADFontSize = PFont.Size
                ' With gintKobetu 0 the title is printed once in the heading; with gintKobetu 1 it
                ' is printed above each room block instead.
                If gintKobetu = 0 Then
                    If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0) Then
                        g.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
                ' The page number uses half the base font size and sits four fifths of the way
                ' across.
                prnRomSetFont(myFont, gintIFontSize * PMRacio * 0.5F)
                PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left) / 5 * 4 + tofX
                PrintXY.Y = tofy
PRINT_PAGE:
                If gintPrinter = True Then
                    ' The page number prints when gintNNoPage is 0, or when it is set and
                    ' gintNNoPageP is non-zero.
                    If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                        g.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Else
                    If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                        g.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
                ' This moves the origin below the heading: a full gintzahyoY when cells hold
                ' several lines, half of one when they hold one line.
                If lineCnt > 1 Then
                    tofy += gintzahyoY
                Else
                    tofy += gintzahyoY / 2
                End If
                ' The base size is restored for the room label and cell text.
                prnRomSetFont(myFont, gintIFontSize * PMRacio)
            End If

            ' The call gets the grid top one unit below tofy, the day and hour counts, the cell
            ' width (gintzahyoX times gintLetters plus 2) and the cell height (gintzahyoY times
            ' lineCnt plus 2). For example, 10 and 4 letters give width 42, and 40 with 2 lines
            ' gives height 82. The same call is repeated after the cells are filled.
            senDraw2(PPEV, tofX, tofy + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * lineCnt + 2)

            ' In per-room mode the title sits one unit above this room's origin.
            If gintKobetu = 1 And (gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0)) Then
                PrintXY.X = tofX + gintzahyoX
                PrintXY.Y = tofy - gintzahyoY
                g.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

            PrintXY.X = tofX + gintzahyoX
            PrintXY.Y = tofy
            ' Cell text drops by a third of a unit when 75 percent of the unit exceeds the font
            ' size plus 2. For example, a unit of 40 with font 20 gives 30 > 22, so tAboveRoom is
            ' 13.
            If gintzahyoY * 0.75 > gintIFontSize * 1 + 2 Then
                tAboveRoom = gintzahyoY * 0.33
            Else
                tAboveRoom = 0
            End If
            ' A caption is printed only on wide grids (letters times days above 17, e.g. 3 letters
            ' over 6 days gives 18), and the room label then moves 9.5 units right of tofX to
            ' clear it.
            If gintLetters * gintPrnDmax > 17 Then '横幅長めは教室の時間割を印刷
                If gintNNoPage = 0 Then
                    g.DrawString("<教室の時間割>", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = tofX + gintzahyoX * 0.5F
                    PrintXY.Y = tofy
                    PrintXY.X = PrintXY.X + gintzahyoX * 9
                End If
            End If
            ' The label prints when letters times days exceeds 7. If it is suppressed, blanks keep
            ' the room name in the same place.
            If gintLetters * gintPrnDmax > 7 Then
                If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                    g.DrawString("教室名  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else
                    g.DrawString("　　　  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                PrintXY.X = PrintXY.X + gintzahyoX * 4
            End If
            prnRColorSet(g, mR)  '科目のフォントカラーをセット
            ' gintprnRYAKUM picks the full name or one of two alternate names. Any other value
            ' prints no room name.
            Select Case gintprnRYAKUM
                Case 0
                    g.DrawString(Microsoft.VisualBasic.Trim(Room(mR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                Case 1
                    g.DrawString(Microsoft.VisualBasic.Trim(Room(mR).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                Case 2
                    g.DrawString(Microsoft.VisualBasic.Trim(Room(mR).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)
            End Select
            ' The brush is reset so a colour set for the room name does not carry into the day and
            ' hour labels.
            PBrush = Brushes.Black
            For xx = 1 To gintPrnDmax  '曜日の数
                ' Column 0 holds the hour labels, so day xx starts xx cell widths right of tofX.
                ' The label row is one unit lower when cells hold several lines.
                PrintXY.X = tofX + xx * (gintzahyoX * gintLetters + 2) + 1
                If lineCnt > 1 Then
                    PrintXY.Y = gintzahyoY * 2 + 2 + tofy
                Else
                    PrintXY.Y = gintzahyoY + 2 + tofy + tAboveRoom
                End If
                sYoubiDate(g, xx)
            Next
            For yyy = 1 To gintPrnHmax
                ' Hour labels are indented 0.35 of the letter width per letter, and row yyy starts
                ' yyy cell heights below the grid top.
                PrintXY.X = tofX + gintzahyoX * 0.35 * gintLetters
                If lineCnt > 1 Then
                    PrintXY.Y = (gintzahyoY * lineCnt + 2) * yyy + tofy + gintzahyoY * 2 + 1
                Else
                    PrintXY.Y = (gintzahyoY * lineCnt + 2) * yyy + tofy + gintzahyoY + 1 + tAboveRoom
                End If
                g.DrawString(Microsoft.VisualBasic.Trim(gstrHour(yyy)), PFont, PBrush, PrintXY.X, PrintXY.Y)
            Next
            For xx = 1 To gintPrnDmax
                For yyy = 1 To gintPrnHmax
                    mDT = (xx - 1) * 8 + yyy
                    ' tt counts cells whose first entry is 1 or more. It is printed as the total
                    ' hours in the footer and cleared after each room.
                    If Not InRoom2020(mR).DDHH(xx)(yyy).intNum(0) < 1 Then tt += 1
                    ' An option code above 29 marks a selection entry, so t indexes Sentaku;
                    ' otherwise t indexes JUGYO.
                    If InRoom2020(mR).DDHH(xx)(yyy).intHOPT(1) > 29 Then
                        yy = 1 ' 選択科目
                    Else
                        yy = 0
                    End If
                    Dim t As Integer
                    t = InRoom2020(mR).DDHH(xx)(yyy).intNum(1)
                    Dim tk As Integer
                    ' tk is the character position in each CRLT entry's jFlg that is tested for
                    ' "○" below.
                    tk = InRoom2020(mR).DDHH(xx)(yyy).intKnum(1)
                    Dim kv As String
                    kv = fstrKakuStar(InRoom2020(mR).DDHH(xx)(yyy).intHOPT(1))
                    Dim nDT As Integer
                    ' yy + 1 passes 1 for ordinary entries and 2 for selection entries. The result
                    ' goes to FontBI before any line of the cell is drawn.
                    nDT = sItteModosiTZN(yy + 1, t, 0, xx, yyy, False, 0) '一手戻し遡及
                    FontBI(nDT)
                    For j = 1 To lineCnt
                        If gintRPflg(1) = j Then  '第一科目
                            PrintXY.X = xx * (gintzahyoX * gintLetters + 2) + tofX + 0.5F
                            PrintXY.Y = yyy * (gintzahyoY * lineCnt + 2) + gintzahyoY * j + tofy + 1 + tAboveRoom
                            subPrnStar(g, kv)

                            ' With gintSenflg 1, selection entries go to subSenPRN with 2 for the
                            ' subject line, 1 for the teacher line and 3 for the class line,
                            ' instead of being drawn here.
                            If yy = 1 And gintSenflg = 1 Then
                                subSenPRN(PPEV, gintzahyoY + 2, t, 2, tk, 4, mR)
                            Else
                                If yy = 1 Then
                                    prnSColorSet(g, t)  '選択のフォントカラーをセット
                                    Select Case gintprnRYAKU
                                        Case 0
                                            g.DrawString(fstrMoji(Sentaku(t).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            g.DrawString(fstrMoji(Sentaku(t).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            g.DrawString(fstrMoji(Sentaku(t).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                Else
                                    ' Ordinary entries print the lesson of CRLT(0); selection
                                    ' entries above print their own name from Sentaku.
                                    prnLColorSet(g, JUGYO(t).CRLT(0).intL)  '科目のフォントカラーをセット
                                    Select Case gintprnRYAKU
                                        Case 0
                                            g.DrawString(fstrMoji(Lesson(JUGYO(t).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            g.DrawString(fstrMoji(Lesson(JUGYO(t).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            g.DrawString(fstrMoji(Lesson(JUGYO(t).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                            End If
                        End If
                        If gintRPflg(2) = j Then  '第二科目
                            PrintXY.X = xx * (gintzahyoX * gintLetters + 2) + tofX + 0.5F
                            PrintXY.Y = yyy * (gintzahyoY * lineCnt + 2) + gintzahyoY * j + tofy + 1 + tAboveRoom
                            subPrnStar(g, kv)

                            If yy = 1 And gintSenflg = 1 Then
                                subSenPRN(PPEV, gintzahyoY + 2, t, 1, tk, 4, mR)
                            Else
                                If yy = 1 Then
                                    ' Only the first CRLT entry that uses this room and has "○" at
                                    ' position tk is printed. If none matches, the line stays
                                    ' empty.
                                    For cc = 1 To Sentaku(t).intCRLTMAX
                                        If Sentaku(t).CRLT(cc).intR = mR And Microsoft.VisualBasic.Mid(Sentaku(t).CRLT(cc).jFlg, tk, 1) = "○" Then
                                            prnTColorSet(g, Sentaku(t).CRLT(cc).intT)  '科目のフォントカラーをセット
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    g.DrawString(fstrMoji(Teach(Sentaku(t).CRLT(cc).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    g.DrawString(fstrMoji(Teach(Sentaku(t).CRLT(cc).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    g.DrawString(fstrMoji(Teach(Sentaku(t).CRLT(cc).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Ordinary entries always use the teacher of CRLT(0).
                                    prnTColorSet(g, JUGYO(t).CRLT(0).intT)  '科目のフォントカラーをセット
                                    Select Case gintprnRYAKU
                                        Case 0
                                            g.DrawString(fstrMoji(Teach(JUGYO(t).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            g.DrawString(fstrMoji(Teach(JUGYO(t).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            g.DrawString(fstrMoji(Teach(JUGYO(t).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If
                        End If
                        If gintRPflg(4) = j Then  '第三科目
                            PrintXY.X = xx * (gintzahyoX * gintLetters + 2) + tofX + 0.5F
                            PrintXY.Y = yyy * (gintzahyoY * lineCnt + 2) + gintzahyoY * j + tofy + 1 + tAboveRoom
                            subPrnStar(g, kv)

                            If yy = 1 And gintSenflg = 1 Then
                                subSenPRN(PPEV, gintzahyoY + 2, t, 3, tk, 4, mR)
                            Else
                                If yy = 1 Then
                                    For cc = 1 To Sentaku(t).intCRLTMAX
                                        If Sentaku(t).CRLT(cc).intR = mR And Microsoft.VisualBasic.Mid(Sentaku(t).CRLT(cc).jFlg, tk, 1) = "○" Then
                                            prnCColorSet(g, Sentaku(t).CRLT(cc).intC)  '科目のフォントカラーをセット
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    g.DrawString(fstrMoji(Class_Renamed(Sentaku(t).CRLT(cc).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    g.DrawString(fstrMoji(Class_Renamed(Sentaku(t).CRLT(cc).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    g.DrawString(fstrMoji(Class_Renamed(Sentaku(t).CRLT(cc).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Ordinary entries use the class of CRLT(0); selection entries
                                    ' use the matched CRLT entry's class, as for teachers.
                                    prnCColorSet(g, JUGYO(t).CRLT(0).intC)  '科目のフォントカラーをセット
                                    Select Case gintprnRYAKU
                                        Case 0
                                            g.DrawString(fstrMoji(Class_Renamed(JUGYO(t).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            g.DrawString(fstrMoji(Class_Renamed(JUGYO(t).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            g.DrawString(fstrMoji(Class_Renamed(JUGYO(t).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                            End If
                        End If
                        ' The brush is reset before the common-name line so a colour from the
                        ' lines above does not carry into it.
                        PBrush = Brushes.Black
                        If gintRPflg(3) = j Then  '共通科目
                            PrintXY.X = xx * (gintzahyoX * gintLetters + 2) + tofX + 0.5F
                            PrintXY.Y = yyy * (gintzahyoY * lineCnt + 2) + gintzahyoY * j + tofy + 1 + tAboveRoom
                            subPrnStar(g, kv)

                            ' The common-name line ignores gintprnRYAKU and gintSenflg. Selection
                            ' entries print the matched entry's JName and ordinary entries print
                            ' the JUGYO name.
                            If yy = 1 Then
                                For cc = 1 To Sentaku(t).intCRLTMAX
                                    If Sentaku(t).CRLT(cc).intR = mR And Microsoft.VisualBasic.Mid(Sentaku(t).CRLT(cc).jFlg, tk, 1) = "○" Then
                                        prnJColorSet(g, Sentaku(t).CRLT(cc).intC, Sentaku(t).CRLT(cc).intR, Sentaku(t).CRLT(cc).intL, Sentaku(t).CRLT(cc).intT)  '科目のフォントカラーをセット
                                        g.DrawString(fstrMoji(Sentaku(t).JName(cc), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Exit For
                                    End If
                                Next
                            Else
                                prnJColorSet(g, JUGYO(t).CRLT(0).intC, JUGYO(t).CRLT(0).intR, JUGYO(t).CRLT(0).intL, JUGYO(t).CRLT(0).intT)  '科目のフォントカラーをセット
                                g.DrawString(fstrMoji(JUGYO(t).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            End If
                        End If
                    Next
                Next
            Next
            ' When gintPrintNaname is 0, each cell whose room setting iNM(day, hour) is above 89
            ' or equal to 0 gets a diagonal from its top-left to its bottom-right corner. For
            ' example, with tofX 50, width 42 and day 2, x runs from 134 to 176.
            If gintPrintNaname = 0 Then  '罫線を外す
                For xx = 1 To gintPrnDmax
                    For yyy = 1 To gintPrnHmax '各行の開始座標
                        Dim mrd, mc As Integer
                        Dim mst, msp, med, mep As Integer
                        mDT = (xx - 1) * 8 + yyy
                        mc = yyy : mrd = xx
                        If Room(mR).iOPT.iNM(mrd, mc) > 89 Or Room(mR).iOPT.iNM(mrd, mc) = 0 Or mDT = 0 Then
                            med = (gintzahyoX * gintLetters + 2) * xx + tofX
                            mep = (gintzahyoX * gintLetters + 2) * (xx + 1) + tofX
                            mst = tofy + gintzahyoY + yyy * (gintzahyoY * lineCnt + 2)
                            msp = tofy + gintzahyoY + (yyy + 1) * (gintzahyoY * lineCnt + 2)
                            g.DrawLine(PPen, med, mst, mep, msp)
                        End If
                    Next
                Next
            End If
            ' The grid call is repeated with the same arguments after the cell text and diagonals.
            senDraw2(PPEV, tofX, tofy + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * lineCnt + 2)

            ' The current size is saved so the footer can use the heading size and the base size
            ' can be restored afterwards.
            gBakFontSize = PFont.Size
            prnRomSetFont(myFont, gHEADFontSize)
            PrintXY.X = tofX + gintzahyoX
            ' The footer sits one cell height below the last hour row.
            PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * lineCnt + 2) + gintzahyoY + tofy + 1
            If gintNNoPage = 0 Then
                g.DrawString("合計", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

            PrintXY.X = tofX + gintzahyoX * 4
            PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * lineCnt + 2) + gintzahyoY + tofy + 1
            If gintNNoPage = 0 Then
                g.DrawString(tt & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                g.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            ' With gintKobetu 1 the comment is printed under each room. Otherwise only PrEndXY is
            ' recorded, two units below the footer or three when gintPrintNPP exceeds 1, and the
            ' comment is printed once after the loop at the last recorded point.
            If gintKobetu = 1 And gintCMTFlg = 1 Then
                PrintXY.X = tofX + gintzahyoX
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * lineCnt + 2) + gintzahyoY * 2 + tofy + 1
                PBrush = Brushes.Black
                g.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            ElseIf gintPrintNPP > 1 Then
                PrEndXY = New System.Drawing.PointF(kaishiSNG.Width + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * lineCnt + 2) + gintzahyoY * 3 + tofy + 1)
            Else
                PrEndXY = New System.Drawing.PointF(kaishiSNG.Width + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * lineCnt + 2) + gintzahyoY * 2 + tofy + 1)
            End If
            prnRomSetFont(myFont, gBakFontSize)
            ' The count is cleared so the next room's total starts from zero.
            tt = 0
        Next

        If gintKobetu = 0 And gintCMTFlg = 1 Then
            PBrush = Brushes.Black
            ' g is assigned at the top of each pass, so it stays Nothing only when the room list
            ' is empty, and then no comment is drawn.
            If g Is Nothing = False Then
                g.DrawString(gstrCMT, PFont, PBrush, PrEndXY.X, PrEndXY.Y)
            End If
        End If

        sEndDOC(PPEV)
        PBrush = Brushes.Black
        ' The finish message appears only for real printing, not for the screen path.
        If gintPrinter = True Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub
Err:
        ' Cancel sets PPEV.Cancel to stop the print job. Retry uses Resume to run the failing
        ' statement again, which shows this dialog again if that statement fails again.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel
                PPEV.Cancel = True
            Case MsgBoxResult.Retry
                Resume
        End Select
        Exit Sub
    End Sub

    ''' <summary>
    ''' This replaces the shared PFont with a font of the same family and style at the given size.
    ''' The old font is disposed only when it is the one this routine last stored in mine, so the
    ''' font PFont held before the first call (when mine is Nothing) is left alone. After the call,
    ''' mine and PFont refer to the same font.
    ''' </summary>
    Private Sub prnRomSetFont(ByRef mine As Font, ByVal size As Single)
        Dim old As Font = PFont
        PFont = New Font(old.FontFamily, size, old.Style)
        If old Is mine Then old.Dispose()
        mine = PFont
    End Sub
End Module

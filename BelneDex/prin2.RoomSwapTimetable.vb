' Prints a timetable grid for each selected room onto the print-page graphics, using drawing state
' shared across the module (PFont, PBrush, PPen, PrintXY, kaishiSNG and the gint layout values).
' The routine first works out how many text lines each cell holds and sizes the page. For every
' room listed in WKintPrnOptRoom, FprnDispPage then handles paging and the origin. After that the
' routine draws the header, frame, day and hour labels, cell contents, diagonals over flagged
' cells, and an hour total. sYoubiDate and subPrnStar receive no coordinates, so PrintXY is
' assigned just before each of them. A closing comment and sEndDOC finish the output, and a
' runtime error lets the user retry the failing statement.
Partial Module prin2

    ''' <summary>
    ''' Draws every selected room in one call. gintPrintPage is set to 1 at the start, and the page
    ''' number printed in the header is read from it.
    ''' </summary>
    Public Sub prnRomKekaDispC(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim ii As Integer, jj As Integer, iYobiBi As Integer, kk As Integer, cc2 As Integer
        Dim ctmp As String
        Dim i, j As Integer, k, ig As Integer
        Dim z, t As Integer
        Dim iii As Integer, iDD As Integer, iHH As Integer, iflg As Integer
        Dim jc As Integer, kc As Integer, lc As Integer
        Dim PSX1 As Integer, PSY1 As Integer, PSX2 As Integer, PSY2 As Integer
        Dim gCgrTmp As Graphics
        gCgrTmp = PPEV.Graphics

        ' Any runtime error below jumps to ENDLP2. There the user chooses Retry, which reruns the
        ' failing statement, or Cancel, which leaves through ENDLP12.
        On Error GoTo ENDLP2

        Dim i4 As Integer

        Dim sngO As Single

        sngO = PFont.Size

        ' The page counter restarts at 1 on every call, before any room is drawn.
        gintPrintPage = 1

        Dim PMAX As Integer
        PMAX = 0
        ' In VB a True comparison is -1, so subtracting it adds 1 for each positive gintRPflg
        ' slot. For example, flags 1, 2, 0, 3 give PMAX = 3 text lines per cell, and cell height
        ' becomes gintzahyoY * PMAX + 2.
        For i4 = 1 To 4
            PMAX = PMAX - (gintRPflg(i4) > 0)
        Next i4

        If gintPageSizeFlg = 1 Then
            'スクールのみの特殊印刷設定
            prnJIKANSize(PMAX, PPEV)
        Else
            ' Outside the special layout, the room report's own font size becomes the base size
            ' for titles and cell text.
            gintIFontSize = gintRFontSize
        End If
        '印刷サイズの取得

        Call SPrnDispSize(PPEV, PMAX, 2)

        Dim iTancou As Integer, totalHOUR As Integer

        ' iTancou is passed to FprnDispPage together with totalHOUR, cc2 and ii. When it is still
        ' 0 afterwards, the title and page-number header below is drawn.
        iTancou = 0
        totalHOUR = 0

        ' Element 0 holds the number of selected rooms, and elements 1 to that count hold room
        ' indices.
        If WKintPrnOptRoom(0).iNum > 0 Then
            For jj = 1 To WKintPrnOptRoom(0).iNum '最大面積分ループ

                ' i is the room index used for Room, InRoom2020 and HnRoom2020 below. A zero
                ' result from FprnDispPage ends the whole loop, so no later room is printed.
                i = WKintPrnOptRoom(jj).iNum
                '===================================================================1
                '印刷表を描く
                '===================================================================1

                If FprnDispPage(PPEV, PMAX, jj, iTancou, kaishiSNG.Height, kaishiSNG.Width, totalHOUR, cc2, ii) = 0 Then Exit For

                ' The graphics object is read again from PPEV after FprnDispPage has run, so
                ' drawing goes to whatever Graphics the event args hold at that point.
                gCgrTmp = PPEV.Graphics

                If iTancou = 0 Then

                    'タイトル名を表示するためにＸＹを指定
                    PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left) / 6 + PPEV.PageSettings.Margins.Left
                    ' The title sits one sixth of the printable width in from the left margin, on
                    ' the current top of the layout.
                    PrintXY.Y = kaishiSNG.Height

                    ' The title font starts at the base size scaled by PMRacio before being
                    ' fitted.
                    PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

                    ' Each character is counted as one em wide, and the font shrinks by 20% until
                    ' the title fits in 80% of the page width. For a width of 827 and a
                    ' 20-character title at 40 pt, 800 > 661.6, so the font drops to 32 pt (640),
                    ' which fits.
                    Do While PFont.Size * Len(gstrTitles) * 1 > PPEV.PageBounds.Width * 0.8

                        PFont = New System.Drawing.Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)

                    Loop

                    ' The fitted title size is kept so the total line later in the routine can
                    ' reuse it.
                    gHEADFontSize = PFont.Size

                    ' Here the title is drawn only when gintKobetu is 0 and gintNNoPage is 0 or
                    ' gintNNoPageN is set. With gintKobetu = 1 it is drawn per room above the
                    ' frame instead.
                    If gintKobetu = 0 Then '個別の印刷なら
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0) Then
                            gCgrTmp.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If

                    '日付を書くRECT
                    PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize * PMRacio * 0.5F, PFont.Style)
                    ' The page number goes four fifths of the way across, at half the title size,
                    ' offset by the kaishiSNG origin through the PointF + SizeF addition.
                    PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left) / 5 * 4 + PPEV.PageSettings.Margins.Left
                    PrintXY.Y = 0

                    PrintXY = PrintXY + kaishiSNG

                    If gintPrinter Then '印刷なら
                        ' The page text is suppressed only when gintNNoPage is set and
                        ' gintNNoPageP is 0.
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            gCgrTmp.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            gCgrTmp.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If

                    '青線の時はページ数分の高さ'2004.03.28

                    If PMAX > 1 Then
                        ' The header takes a full row when cells hold several lines and half a row
                        ' otherwise. All later Y positions are relative to kaishiSNG.Height, so
                        ' this pushes the whole grid down.
                        kaishiSNG.Height = kaishiSNG.Height + gintzahyoY
                    Else
                        kaishiSNG.Height = kaishiSNG.Height + gintzahyoY / 2
                    End If

                    ' The cell font is restored to the scaled base size after the smaller
                    ' page-number font.
                    PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

                End If

                'フレームの表示
                Call senDraw2(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * PMAX + 2)


                ' In individual mode the title is drawn one row above the grid origin for every
                ' room, not only on the first page.
                If gintKobetu = 1 And (gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0)) Then

                    PrintXY.X = gintzahyoX
                    PrintXY.Y = -gintzahyoY
                    PrintXY = PrintXY + kaishiSNG
                    gCgrTmp.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)

                End If

                'グラフ表示
                PrintXY.X = gintzahyoX
                ' The caption row starts one cell unit right of the origin, at the layout's
                ' current top.
                PrintXY.Y = 0
                PrintXY = PrintXY + kaishiSNG


                '教室名の文字
                If gintzahyoY * 0.75 > gintIFontSize * 1 + 2 Then
                    ' Rows tall enough for the text get an extra offset of a third of a row. With
                    ' gintzahyoY = 20 and a font size of 10, 15 > 12, and 6.6 converts to the
                    ' Integer 7. The offset is used only in the single-line header layout and in
                    ' the item lines.
                    iYobiBi = gintzahyoY * 0.33
                Else
                    iYobiBi = 0
                End If

                ' Grids wider than 17 character columns get a caption. The room label then moves
                ' to 9.5 cell units from the origin.
                If gintLetters * gintPrnDmax > 17 And gintNNoPage = 0 Then
                    gCgrTmp.DrawString("<教室の時間割>", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 0.5
                    PrintXY.Y = 0
                    PrintXY = PrintXY + kaishiSNG
                    PrintXY.X = PrintXY.X + gintzahyoX * 9
                End If

                ' The room label and name are drawn only when the grid is wider than 7 character
                ' columns. The name then starts 4 cell units further right.
                If gintLetters * gintPrnDmax > 7 Then
                    If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                        gCgrTmp.DrawString("教室名  ", PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
                    Else
                    End If

                    PrintXY.X = PrintXY.X + gintzahyoX * 4
                End If

                ' The colour is chosen from the room index before its name is drawn.
                prnRColorSet(gCgrTmp, i)

                ' gintprnRYAKUM selects the full name or one of two shorter forms. Any other value
                ' draws no room name.
                Select Case gintprnRYAKUM
                    Case 0
                        gCgrTmp.DrawString(Trim(Room(i).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        gCgrTmp.DrawString(Trim(Room(i).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        gCgrTmp.DrawString(Trim(Room(i).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End Select

                For k = 1 To gintPrnDmax
                    ' Column k starts k cell widths right of the origin, because column 0 is the
                    ' hour-label column.
                    PrintXY.X = kaishiSNG.Width + k * (gintzahyoX * gintLetters + 2) + 1

                    If PMAX > 1 Then
                        PrintXY.Y = gintzahyoY * 2 + 2 + kaishiSNG.Height
                    Else
                        PrintXY.Y = gintzahyoY + 2 + kaishiSNG.Height + iYobiBi
                    End If
                    ' sYoubiDate takes only the day index k, so the header position comes from the
                    ' PrintXY just set.
                    sYoubiDate(gCgrTmp, k)
                Next k

                For j = 1 To gintPrnHmax

                    ' Hour labels are placed 0.35 of a cell width in from the left edge.
                    PrintXY.X = kaishiSNG.Width + gintzahyoX * 0.35 * gintLetters
                    '時限目の設定

                    If PMAX > 1 Then
                        ' Row j starts j cell heights below the header. In the multi-line layout
                        ' the header is two unit rows tall and iYobiBi is ignored.
                        PrintXY.Y = (gintzahyoY * PMAX + 2) * j + kaishiSNG.Height + gintzahyoY * 2 + 1
                    Else
                        PrintXY.Y = (gintzahyoY * PMAX + 2) * j + kaishiSNG.Height + gintzahyoY + 1 + iYobiBi
                    End If
                    gCgrTmp.DrawString(Trim(gstrHour(j)), PFont, PBrush, PrintXY.X, PrintXY.Y)

                Next j

                For k = 1 To gintPrnDmax
                    For j = 1 To gintPrnHmax
                        kk = (k - 1) * 8 + j

                        ' cc2 counts the cells whose intNum(0) is positive. This count is the hour
                        ' total printed under the grid, and it is reset after each room.
                        If InRoom2020(i).DDHH(k)(j).intNum(0) > 0 Then cc2 = cc2 + 1

                        ' An intHOPT(1) value above 29 marks a selection lesson. iii then makes
                        ' names come from Sentaku instead of JUGYO, and it also picks the first
                        ' index passed to sItteModosiTZN.
                        If InRoom2020(i).DDHH(k)(j).intHOPT(1) > 29 Then
                            iii = 1 '注釈付加
                        Else
                            iii = 0
                        End If

                        ' iDD indexes Sentaku or JUGYO depending on iii. iHH is the character
                        ' position checked in each CRLT jFlg string.
                        iDD = InRoom2020(i).DDHH(k)(j).intNum(1)  'type1 sentaku
                        iHH = InRoom2020(i).DDHH(k)(j).intKnum(1)  'type1 kakuretu
                        ' A cell gets text only when fintCMPInHnDDHH returns nonzero for this
                        ' room, day k and hour j.
                        iflg = fintCMPInHnDDHH(InRoom2020(i), HnRoom2020(i), k, j)

                        If iflg Then
                            ctmp = fstrKakuStar(InRoom2020(i).DDHH(k)(j).intHOPT(1))
                            'チェックマークスター

                            'スター印計算
                            Call FontBI(sItteModosiTZN(iii + 1, iDD, 0, k, j))

                            ' When intNum(0) is not positive, "×" is drawn on the cell's first
                            ' line, and the name lines below are still drawn.
                            If InRoom2020(i).DDHH(k)(j).intNum(0) <= 0 Then 'スター印計算
                                PrintXY.X = k * (gintzahyoX * gintLetters + 2) + kaishiSNG.Width + 1
                                PrintXY.Y = j * (gintzahyoY * PMAX + 2) + gintzahyoY + kaishiSNG.Height + 1
                                gCgrTmp.DrawString("×", PFont, PBrush, PrintXY.X, PrintXY.Y)
                            End If

                            For z = 1 To PMAX

                                ' Slot 1 shows the subject, taken from the selection's name or
                                ' from the Lesson of JUGYO's CRLT(0) entry.
                                If gintRPflg(1) = z Then

                                    '学級名
                                    '対象印刷データスター入れ
                                    PrintXY.X = k * (gintzahyoX * gintLetters + 2) + kaishiSNG.Width + 0.5
                                    PrintXY.Y = j * (gintzahyoY * PMAX + 2) + gintzahyoY * z + kaishiSNG.Height + 1 + iYobiBi
                                    ' subPrnStar receives only the mark text and draws at the
                                    ' PrintXY set just above.
                                    Call subPrnStar(gCgrTmp, ctmp)

                                    'クラスに選択した時の印刷名
                                    If iii = 1 And gintSenflg = 1 Then
                                        '選択授業の印刷
                                        Call subSenPRN(PPEV, gintzahyoY + 2, iDD, 2, iHH, 4, i)
                                    ElseIf iii = 1 Then
                                        ' Outside the subSenPRN mode, a selection lesson shows its
                                        ' own name in the selection's colour.
                                        prnSColorSet(gCgrTmp, iDD)

                                        Select Case gintprnRYAKU

                                            Case 0
                                                gCgrTmp.DrawString(fstrMoji(Sentaku(iDD).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gCgrTmp.DrawString(fstrMoji(Sentaku(iDD).strName1, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gCgrTmp.DrawString(fstrMoji(Sentaku(iDD).strName2, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                        End Select
                                    Else
                                        ' A regular lesson is coloured and named through the
                                        ' lesson index stored in its CRLT(0) entry.
                                        prnLColorSet(gCgrTmp, JUGYO(iDD).CRLT(0).intL)
                                        Select Case gintprnRYAKU

                                            Case 0
                                                gCgrTmp.DrawString(fstrMoji(Lesson(JUGYO(iDD).CRLT(0).intL).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gCgrTmp.DrawString(fstrMoji(Lesson(JUGYO(iDD).CRLT(0).intL).strName1, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gCgrTmp.DrawString(fstrMoji(Lesson(JUGYO(iDD).CRLT(0).intL).strName2, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                        End Select
                                    End If
                                End If

                                ' Slot 2 shows teachers.
                                If gintRPflg(2) = z Then
                                    '先生名
                                    '対象印刷データスター入れ
                                    PrintXY.X = k * (gintzahyoX * gintLetters + 2) + kaishiSNG.Width + 0.5
                                    PrintXY.Y = j * (gintzahyoY * PMAX + 2) + gintzahyoY * z + kaishiSNG.Height + 1 + iYobiBi
                                    Call subPrnStar(gCgrTmp, ctmp)
                                    If iii = 1 And gintSenflg = 1 Then
                                        '先生名'2010.11.07
                                        Call subSenPRN(PPEV, gintzahyoY + 2, iDD, 1, iHH, 4, i)

                                    ElseIf iii = 1 Then
                                        ' Only the first CRLT entry that matches this room and has
                                        ' "○" at position iHH is drawn. If none matches, only the
                                        ' mark appears on this line.
                                        For i4 = 1 To Sentaku(iDD).intCRLTMAX
                                            '先生名
                                            '対象印刷データスター入れ
                                            If Sentaku(iDD).CRLT(i4).intR = i And Mid(Sentaku(iDD).CRLT(i4).jFlg, iHH, 1) = "○" Then

                                                prnTColorSet(gCgrTmp, Sentaku(iDD).CRLT(i4).intT)
                                                Select Case gintprnRYAKU

                                                    Case 0
                                                        gCgrTmp.DrawString(fstrMoji(Teach(Sentaku(iDD).CRLT(i4).intT).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gCgrTmp.DrawString(fstrMoji(Teach(Sentaku(iDD).CRLT(i4).intT).strName1, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gCgrTmp.DrawString(fstrMoji(Teach(Sentaku(iDD).CRLT(i4).intT).strName2, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                                End Select

                                                Exit For
                                            End If
                                        Next i4
                                    Else
                                        ' A regular lesson shows the single teacher held in
                                        ' CRLT(0).
                                        prnTColorSet(gCgrTmp, JUGYO(iDD).CRLT(0).intT)

                                        Select Case gintprnRYAKU

                                            Case 0
                                                gCgrTmp.DrawString(fstrMoji(Teach(JUGYO(iDD).CRLT(0).intT).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gCgrTmp.DrawString(fstrMoji(Teach(JUGYO(iDD).CRLT(0).intT).strName1, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gCgrTmp.DrawString(fstrMoji(Teach(JUGYO(iDD).CRLT(0).intT).strName2, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                        End Select
                                    End If
                                End If

                                ' Slot 4 shows the class. The choice between selection and regular
                                ' lesson follows the same rules as the teacher slot.
                                If gintRPflg(4) = z Then
                                    '授業名
                                    '対象印刷データスター入れ
                                    PrintXY.X = k * (gintzahyoX * gintLetters + 2) + kaishiSNG.Width + 0.5
                                    PrintXY.Y = j * (gintzahyoY * PMAX + 2) + gintzahyoY * z + kaishiSNG.Height + 1 + iYobiBi
                                    Call subPrnStar(gCgrTmp, ctmp)

                                    If iii = 1 And gintSenflg = 1 Then
                                        '選択授業の印刷
                                        Call subSenPRN(PPEV, gintzahyoY + 2, iDD, 3, iHH, 4, i)

                                    ElseIf iii = 1 Then
                                        For i4 = 1 To Sentaku(iDD).intCRLTMAX
                                            '対象印刷データスター入れ
                                            If Sentaku(iDD).CRLT(i4).intR = i And Mid(Sentaku(iDD).CRLT(i4).jFlg, iHH, 1) = "○" Then
                                                prnCColorSet(gCgrTmp, Sentaku(iDD).CRLT(i4).intC)
                                                Select Case gintprnRYAKU

                                                    Case 0
                                                        gCgrTmp.DrawString(fstrMoji(Class_Renamed(Sentaku(iDD).CRLT(i4).intC).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gCgrTmp.DrawString(fstrMoji(Class_Renamed(Sentaku(iDD).CRLT(i4).intC).strName1, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gCgrTmp.DrawString(fstrMoji(Class_Renamed(Sentaku(iDD).CRLT(i4).intC).strName2, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                                End Select

                                                Exit For
                                            End If
                                        Next i4
                                    Else
                                        ' A regular lesson shows the class held in CRLT(0).
                                        prnCColorSet(gCgrTmp, JUGYO(iDD).CRLT(0).intC)

                                        Select Case gintprnRYAKU

                                            Case 0
                                                gCgrTmp.DrawString(fstrMoji(Class_Renamed(JUGYO(iDD).CRLT(0).intC).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gCgrTmp.DrawString(fstrMoji(Class_Renamed(JUGYO(iDD).CRLT(0).intC).strName1, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gCgrTmp.DrawString(fstrMoji(Class_Renamed(JUGYO(iDD).CRLT(0).intC).strName2, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                        End Select
                                    End If

                                End If

                                ' Slot 3 shows the per-entry JName of a selection or the JUGYO
                                ' name. Unlike the other slots it has no subSenPRN path and sets
                                ' no colour.
                                If gintRPflg(3) = z Then
                                    '授業名B
                                    '対象印刷データスター入れ
                                    PrintXY.X = k * (gintzahyoX * gintLetters + 2) + kaishiSNG.Width + 0.5
                                    PrintXY.Y = j * (gintzahyoY * PMAX + 2) + gintzahyoY * z + kaishiSNG.Height + 1 + iYobiBi

                                    Call subPrnStar(gCgrTmp, ctmp)
                                    If iii = 1 Then
                                        ' As in the other slots, the first entry that matches the
                                        ' room and the "○" at iHH wins.
                                        For i4 = 1 To Sentaku(iDD).intCRLTMAX
                                            '授業名B
                                            '対象印刷データスター入れ
                                            If Sentaku(iDD).CRLT(i4).intR = i And Mid(Sentaku(iDD).CRLT(i4).jFlg, iHH, 1) = "○" Then
                                                gCgrTmp.DrawString(fstrMoji(Sentaku(iDD).JName(i4), gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next i4
                                    Else
                                        gCgrTmp.DrawString(fstrMoji(JUGYO(iDD).strName, gintLetters), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                    End If
                                End If
                            Next z 'PMAX

                        End If

                    Next j 'PrnS
                Next k 'PrnD
                '斜め線
                If gintPrintNaname = 0 Then
                    ' Diagonals are drawn only when gintPrintNaname is 0.
                    For k = 1 To gintPrnDmax
                        For j = 1 To gintPrnHmax
                            jc = (k - 1) * 8 + j
                            kc = k
                            lc = j

                            '斜め線

                            'gintPrintNaname
                            '1     < %の時は＞
                            If Room(i).iOPT.iNM(kc, lc) > 89 Or Room(i).iOPT.iNM(kc, lc) = 0 Or jc = 0 Then '閉鎖表示なら斜め線
                                ' A cell whose iNM value is above 89 or equal to 0 gets a line
                                ' from its top-left to its bottom-right corner. The corners use
                                ' the frame's cell size without iYobiBi.
                                PSX1 = (gintzahyoX * gintLetters + 2) * k + kaishiSNG.Width
                                PSX2 = (k + 1) * (gintzahyoX * gintLetters + 2) + kaishiSNG.Width
                                PSY1 = kaishiSNG.Height + gintzahyoY + j * (gintzahyoY * PMAX + 2)
                                PSY2 = kaishiSNG.Height + gintzahyoY + (j + 1) * (gintzahyoY * PMAX + 2)

                                gCgrTmp.DrawLine(PPen, PSX1, PSY1, PSX2, PSY2)
                            End If
                        Next j
                    Next k

                End If

                ' The frame is drawn again with the same arguments after the cell text and
                ' diagonals.
                senDraw2(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * PMAX + 2)

                '合計文字
                gBakFontSize = PFont.Size
                ' The total uses the fitted title size. The cell size is saved in gBakFontSize and
                ' restored after the total.
                PFont = New System.Drawing.Font(PFont.FontFamily, gHEADFontSize, PFont.Style)

                PrintXY.X = kaishiSNG.Width + gintzahyoX
                ' The total row sits one cell height below the last hour row.
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PMAX + 2) + gintzahyoY + kaishiSNG.Height + 1
                If gintNNoPage = 0 Then
                    gCgrTmp.DrawString("合計", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

                PrintXY.X = kaishiSNG.Width + gintzahyoX * 4
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PMAX + 2) + gintzahyoY + kaishiSNG.Height + 1
                If gintNNoPage = 0 Then
                    gCgrTmp.DrawString(cc2 & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else
                    ' When gintNNoPage is set, a blank string is drawn in place of the hour count.
                    gCgrTmp.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

                'コメントスター
                If (gintKobetu = 1 And gintCMTFlg = 1) Then

                    ' In individual mode the comment goes under each room's total.
                    PBrush = Brushes.Black
                    PrintXY.X = kaishiSNG.Width + gintzahyoX
                    PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PMAX + 2) + gintzahyoY * 2 + kaishiSNG.Height + 1
                    gCgrTmp.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
                ElseIf gintPrintNPP > 1 Then
                    ' PrEndXY marks where the final overall comment goes: three unit rows below
                    ' the total when gintPrintNPP is above 1, otherwise two. Each room overwrites
                    ' it, so the last room drawn decides the position.
                    PrEndXY = New PointF(PPEV.PageSettings.Margins.Left + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * PMAX + 2) + gintzahyoY * 3 + kaishiSNG.Height + 1)
                Else
                    PrEndXY = New PointF(PPEV.PageSettings.Margins.Left + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * PMAX + 2) + gintzahyoY * 2 + kaishiSNG.Height + 1)
                End If

                ' Two blank strings are drawn at the last text position when gintPageSizeFlg2 is
                ' not positive.
                If gintPageSizeFlg2 <= 0 Then
                    'プリンタ毎のフォーム改行'2003.10.10
                    gCgrTmp.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    gCgrTmp.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

                ' The cell font size is restored so the next room's contents keep it.
                PFont = New System.Drawing.Font(PFont.FontFamily, gBakFontSize, PFont.Style)

                ' The counter is reset here so each room's total counts only its own cells.
                cc2 = 0 'totalタイム印刷
            Next jj
        End If '有効時限数があるとき

        '最後に全体のコメント印刷
        If gintKobetu = 0 And gintCMTFlg = 1 Then
            ' The overall comment is drawn once, after all rooms, at the last recorded PrEndXY,
            ' and only when gintKobetu is 0.
            PBrush = Brushes.Black
            gCgrTmp.DrawString(gstrCMT, PFont, PBrush, PrEndXY.X, PrEndXY.Y)
        End If
        ' sEndDOC is called once, after every room and the comment have been drawn.
        sEndDOC(PPEV)

        ' The completion message is shown only when output goes to the printer.
        If gintPrinter = True Then MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")

        Exit Sub
ENDLP2:
        ' Retry resumes the statement that failed, so a lasting error asks again. Cancel jumps to
        ' ENDLP12.
        Select Case MsgBox(printErr, vbRetryCancel, "プリンタエラー")
            Case vbCancel
                GoTo ENDLP12
            Case vbRetry
                Resume
        End Select

        Exit Sub
ENDLP12:

        ' Cancelling ends the routine here, after the error, without drawing anything more.
        If gintPrinter = True Then

        End If

    End Sub


End Module

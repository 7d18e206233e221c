' Prints a class timetable grid for each class listed in WKintPrnOptClass, on the
' PrintPageEventArgs page. The grid has a header with the title and page number, the class name,
' day and hour labels, and one cell per day and hour holding up to four stacked items: lesson,
' teacher, room and period name. It also draws diagonal strokes across some cells, a total-hours
' footer and an optional comment. FprnDispPage is called once per class before anything is drawn,
' and a zero result stops the loop. All text goes through the shared PFont and PBrush; sPFontSet
' swaps PFont in place, so later font sizes are derived from whatever font the previous step left
' behind. Any runtime error offers the user a retry of the failing statement or a cancel.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Drawing

Partial Module prin
    'Printer 関連


    'クラス選択時のクラス別授業計画を出力 *****************
    Public Sub prnClsKekaDisp(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        ' Any runtime error in the routine jumps to Label_Err1, where Retry re-runs the failing
        ' statement.
        On Error GoTo Label_Err1
        '------------------------------------------------------------------------------------------
        'クラスを選択した場合のクラス別に計画を印刷する
        '------------------------------------------------------------------------------------------
        Dim RypF As Single
        Dim PowerX1 As Integer
        Dim PowerY1 As Integer
        Dim PowerX2 As Integer
        Dim PowerY2 As Integer
        Dim PowerGraphics As Graphics
        Dim i, ii, j As Integer
        Dim intZZ As Integer
        Dim TitleCS As Integer
        Dim TitleCE As Integer
        Dim PrintX As Integer
        Dim PTOP As Integer
        Dim PrintY As Integer
        Dim LINEcol As Integer
        Dim iShita As Integer
        Dim intPY As Integer
        Dim intDDHH As Integer
        Dim intHFLG As Integer
        Dim intSFLG As Integer
        Dim iCP As Integer
        Dim intBI As Integer
        Dim CRLT_D As Integer
        Dim strSTR As String
        Dim itot As Integer
        Dim bCMT As Boolean
        Dim MadeFont As Font = Nothing

        gintPrintPage = 1
        RypF = PFont.Size
        ' intZZ counts the enabled display items, which sets the number of text rows in each cell;
        ' each gintCPflg value is the row that item is drawn on. Example: flags 1,2,0,3 give intZZ
        ' = 3, with lesson on row 1, teacher on row 2, room on row 3 and period name not drawn.
        intZZ = 0
        For j = 1 To 4
            If gintCPflg(j) > 0 Then
                intZZ = intZZ + 1
            End If
        Next
        SPrnDispSize(PPEV, intZZ, 2)
        TitleCS = 0
        '各クラス計画を印刷（ヨコ）
        PTOP = PPEV.PageSettings.Margins.Top
        intPY = 0
        iShita = 0
        ' Entry 0 holds the number of selected classes, and entries 1 to that count hold class
        ' indices. With a count of zero no grid is drawn, but sEndDOC still runs.
        If (WKintPrnOptClass(0).iNum > 0) Then
            For j = 1 To WKintPrnOptClass(0).iNum
                ii = WKintPrnOptClass(j).iNum
                ' PrintX, the grid's left edge, is assigned nowhere else in this routine. A zero
                ' result ends the class loop early and falls through to sEndDOC.
                If FprnDispPage(PPEV, intZZ, j, TitleCS, PTOP, PrintX, intPY, itot, TitleCE) = 0 Then Exit For
                PowerGraphics = PPEV.Graphics
                PBrush = Brushes.Black
                If TitleCS = 0 Then
                    ' Margins are in hundredths of an inch, and 0.254 scales them to millimetres.
                    ' Example: page width 827 and left margin 100 give (827 - 25.4) / 6 + 25.4 =
                    ' 159, about one sixth of the way across.
                    PrintXY.X = ((PPEV.PageBounds.Width - (PPEV.PageSettings.Margins.Left * 0.254)) / 6) + (PPEV.PageSettings.Margins.Left * 0.254)
                    PrintXY.Y = PTOP
                    ' The font is built from PFont before sPFontSet replaces it, so the argument
                    ' is evaluated while the old font still exists.
                    sPFontSet(New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style), MadeFont)
                    ' Shrinks the title font by 20% until size times character count fits within
                    ' 80% of the page width. Example: size 20, 50 characters and width 827 go 1000
                    ' to 800 to 640, which stops at 12.8. An empty title skips the loop.
                    While PFont.Size * Len(gstrTitles) * 1 > PPEV.PageBounds.Width * 0.8
                        sPFontSet(New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style), MadeFont)
                    End While

                    ' Kept so the footer at the end of each class can switch back to the title
                    ' size.
                    gHEADFontSize = PFont.Size
                    ' In list mode (gintKobetu 0) the title goes once at the top of the page; with
                    ' gintKobetu 1 it is drawn above each grid further down instead.
                    If gintKobetu = 0 Then
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0) Then
                            PowerGraphics.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                        Else

                        End If
                    Else

                    End If
                    ' The page number uses half the body size and starts four fifths of the way
                    ' across. Example with the figures above: 801.6 / 5 * 4 + 25.4 = 666.68.
                    sPFontSet(New Font(PFont.FontFamily, gintIFontSize * PMRacio * 0.5F, PFont.Style), MadeFont)
                    PrintXY.X = ((PPEV.PageBounds.Width - (PPEV.PageSettings.Margins.Left * 0.254)) / 5 * 4) + (PPEV.PageSettings.Margins.Left * 0.254)
                    PrintXY.Y = PTOP
                    If gintPrinter = True Then
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            PowerGraphics.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        Else

                        End If
                    Else
                        If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            PowerGraphics.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        Else

                        End If
                    End If
                    ' The header takes one row height when cells stack several items, and half a
                    ' row for single-item cells.
                    If intZZ > 1 Then
                        PTOP = PTOP + (gintzahyoY)
                    Else
                        PTOP = PTOP + (gintzahyoY / 2)
                    End If
                    sPFontSet(New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style), MadeFont)
                End If
                ' The cell width (gintzahyoX * gintLetters + 2) and cell height (gintzahyoY *
                ' intZZ + 2) passed here are the same pitches used below to place text and
                ' diagonals.
                senDraw2(PPEV, PrintX + PPen.Width, PTOP + gintzahyoY, gintDay, gintHour, (gintzahyoX * gintLetters) + 2, (gintzahyoY * intZZ) + 2)
                If gintKobetu = 1 And (gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageN <> 0)) Then
                    PrintXY.X = PrintX + (gintzahyoX)
                    PrintXY.Y = PTOP - (gintzahyoY)
                    PowerGraphics.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else

                End If

                PrintXY.X = PrintX + (gintzahyoX)
                PrintXY.Y = PTOP
                ' Tall rows get a downward text offset of one third of the row height. Example:
                ' gintzahyoY 30 and gintIFontSize 10 give 22.5 > 12, so iShita = 10; otherwise the
                ' offset is 0.
                If gintzahyoY * 0.75 > (gintIFontSize * 1 + (2)) Then iShita = CInt(gintzahyoY * 0.33) Else iShita = 0
                ' Only grids wider than 17 character cells, with gintNNoPage 0, get the caption;
                ' the class label then starts 9.5 columns further right.
                If gintLetters * gintDay > 17 And gintNNoPage = 0 Then
                    PowerGraphics.DrawString("<クラスの時間割>", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = PrintX + (gintzahyoX * 0.5F)
                    PrintXY.X = PrintXY.X + (gintzahyoX * 9)
                Else

                End If
                ' The label is shown only when the grid is wider than 7 character cells. When it
                ' is hidden by gintNNoPageT, full-width spaces keep the same width, so the class
                ' name still moves 4 columns right.
                If gintLetters * gintDay > 7 Then
                    If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                        PowerGraphics.DrawString("クラス名  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        PowerGraphics.DrawString("　　　　" & "  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    PrintXY.X = PrintXY.X + (gintzahyoX * (4))
                Else

                End If
                prnCColorSet(PowerGraphics, ii)
                ' gintprnRYAKUM picks among the three stored names. Any other value draws no class
                ' name.
                Select Case gintprnRYAKUM
                    Case 0
                        PowerGraphics.DrawString(Trim(Define.Class_Renamed(ii).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        PowerGraphics.DrawString(Trim(Define.Class_Renamed(ii).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        PowerGraphics.DrawString(Trim(Define.Class_Renamed(ii).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End Select

                ' Resets the brush so the day and hour labels below are black whatever the class
                ' colour was.
                PBrush = Brushes.Black
                For intDDHH = 1 To gintDay
                    ' Column 0 is the hour-label column, so day d starts d cell widths to the
                    ' right. Example: gintzahyoX 10 and gintLetters 4 give a cell width of 42, so
                    ' day 2 starts at PrintX + 85.
                    PrintXY.X = PrintX + (intDDHH * ((gintzahyoX * gintLetters) + 2) + 1)
                    If intZZ > 1 Then
                        PrintXY.Y = ((gintzahyoY * 2) + 2) + PTOP
                    Else
                        PrintXY.Y = (gintzahyoY) + 2 + PTOP + iShita
                    End If

                    sYoubiDate(PowerGraphics, intDDHH)
                Next
                For intDDHH = 1 To gintHour
                    PrintXY.X = PrintX + ((gintzahyoX * 0.35) * gintLetters)
                    If intZZ > 1 Then
                        ' Hour h starts h cell heights below the header. Example: intZZ 3 and
                        ' gintzahyoY 30 give a cell height of 92, so hour 2 starts at PTOP + 184 +
                        ' 61.
                        PrintXY.Y = ((((gintzahyoY * intZZ) + 2) * intDDHH) + PTOP + (gintzahyoY * 2) + 1)
                    Else
                        PrintXY.Y = ((((gintzahyoY * intZZ) + 2) * intDDHH) + PTOP + (gintzahyoY) + 1) + iShita
                    End If

                    PowerGraphics.DrawString(Trim(Define.gstrHour(intDDHH)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                Next
                For intDDHH = 1 To gintDay
                    For intHFLG = 1 To gintHour
                        CRLT_D = ((intDDHH - 1) * 8) + intHFLG
                        ' intHOPT(1) values above 29 route this cell through the Sentaku tables
                        ' and the subSenPRN path; 29 or below uses the JUGYO entry.
                        If (InClass2020(ii).DDHH(intDDHH)(intHFLG).intHOPT(1) > 29) Then
                            intSFLG = 1
                        Else
                            intSFLG = 0
                        End If
                        ' itot counts the slots whose intNum(0) is at least 1. It feeds the footer
                        ' total and is cleared after each class.
                        If Not InClass2020(ii).DDHH(intDDHH)(intHFLG).intNum(0) < 1 Then itot = itot + 1

                        ' LINEcol indexes Sentaku or JUGYO depending on intSFLG. The value read
                        ' into PrintY is used only as the character position tested in the jFlg
                        ' strings.
                        LINEcol = InClass2020(ii).DDHH(intDDHH)(intHFLG).intNum(1)
                        PrintY = InClass2020(ii).DDHH(intDDHH)(intHFLG).intKnum(1)
                        strSTR = fstrKakuStar(InClass2020(ii).DDHH(intDDHH)(intHFLG).intHOPT(1))
                        ' The result goes to FontBI before any item in this cell is drawn, so
                        ' every row of the cell shares that font setting.
                        intBI = ItteModosi.sItteModosiTZN(intSFLG + 1, LINEcol, 0, intDDHH, intHFLG, False, 0)
                        FontBI(intBI)
                        ' Each item draws only on the row equal to its gintCPflg value. A value
                        ' above intZZ is never reached, so that item is skipped, and two items
                        ' with the same value overprint one row.
                        For iCP = 1 To intZZ
                            '授業内容の選択
                            If gintCPflg(1) = iCP Then
                                PrintXY.X = ((intDDHH * ((gintzahyoX * gintLetters) + 2)) + PrintX + 0.5F)
                                ' Row iCP sits iCP row heights below the cell's top. Example: hour
                                ' 2, intZZ 3, gintzahyoY 30 and iShita 0 put row 1 at 184 + 30 +
                                ' PTOP + 1.
                                PrintXY.Y = ((intHFLG * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * iCP) + PTOP + 1) + iShita
                                subPrnStar(PowerGraphics, strSTR)
                                ' With both flags set, drawing is handed to subSenPRN. The item
                                ' code passed is 2 here, 1 for teacher and 4 for room; period
                                ' names have no such hand-off.
                                If intSFLG = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, gintzahyoY + (2), LINEcol, 2, PrintY, 3, ii)
                                ElseIf intSFLG = 1 Then
                                    prnSColorSet(PowerGraphics, LINEcol)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            PowerGraphics.DrawString(fstrMoji(Sentaku(LINEcol).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            PowerGraphics.DrawString(fstrMoji(Sentaku(LINEcol).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            PowerGraphics.DrawString(fstrMoji(Sentaku(LINEcol).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                Else
                                    prnLColorSet(PowerGraphics, JUGYO(LINEcol).CRLT(0).intL)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            PowerGraphics.DrawString(fstrMoji(Lesson(JUGYO(LINEcol).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            PowerGraphics.DrawString(fstrMoji(Lesson(JUGYO(LINEcol).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            PowerGraphics.DrawString(fstrMoji(Lesson(JUGYO(LINEcol).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If
                            '教員名の選択
                            If gintCPflg(2) = iCP Then
                                PrintXY.X = ((intDDHH * ((gintzahyoX * gintLetters) + 2)) + PrintX + 0.5F)
                                PrintXY.Y = ((intHFLG * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * iCP) + PTOP + 1) + iShita
                                subPrnStar(PowerGraphics, strSTR)
                                If intSFLG = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, gintzahyoY + (2), LINEcol, 1, PrintY, 3, ii)
                                ElseIf intSFLG = 1 Then
                                    ' Takes the first Sentaku entry that belongs to this class and
                                    ' has "○" at position PrintY in jFlg. If no entry matches,
                                    ' only the star output is left in this row.
                                    For CRLT_D = 1 To Sentaku(LINEcol).intCRLTMAX
                                        If Sentaku(LINEcol).CRLT(CRLT_D).intC = ii And (Mid$(Sentaku(LINEcol).CRLT(CRLT_D).jFlg, PrintY, 1) = "○") Then
                                            prnTColorSet(PowerGraphics, Sentaku(LINEcol).CRLT(CRLT_D).intT)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    PowerGraphics.DrawString(fstrMoji(Teach(Sentaku(LINEcol).CRLT(CRLT_D).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    PowerGraphics.DrawString(fstrMoji(Teach(Sentaku(LINEcol).CRLT(CRLT_D).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    PowerGraphics.DrawString(fstrMoji(Teach(Sentaku(LINEcol).CRLT(CRLT_D).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        Else
                                        End If
                                    Next
                                Else
                                    ' Non-Sentaku cells always take the teacher from the JUGYO
                                    ' entry's CRLT(0).
                                    prnTColorSet(PowerGraphics, JUGYO(LINEcol).CRLT(0).intT)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            PowerGraphics.DrawString(fstrMoji(Teach(JUGYO(LINEcol).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            PowerGraphics.DrawString(fstrMoji(Teach(JUGYO(LINEcol).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            PowerGraphics.DrawString(fstrMoji(Teach(JUGYO(LINEcol).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If
                            '教室名の選択
                            If gintCPflg(4) = iCP Then
                                PrintXY.X = ((intDDHH * ((gintzahyoX * gintLetters) + 2)) + PrintX + 0.5F)
                                PrintXY.Y = ((intHFLG * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * iCP) + PTOP + 1) + iShita
                                subPrnStar(PowerGraphics, strSTR)
                                If intSFLG = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, gintzahyoY + (2), LINEcol, 4, PrintY, 3, ii)
                                ElseIf intSFLG = 1 Then
                                    For CRLT_D = 1 To Sentaku(LINEcol).intCRLTMAX
                                        If Sentaku(LINEcol).CRLT(CRLT_D).intC = ii And (Mid$(Sentaku(LINEcol).CRLT(CRLT_D).jFlg, PrintY, 1) = "○") Then
                                            prnRColorSet(PowerGraphics, Sentaku(LINEcol).CRLT(CRLT_D).intR)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    PowerGraphics.DrawString(fstrMoji(Room(Sentaku(LINEcol).CRLT(CRLT_D).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    PowerGraphics.DrawString(fstrMoji(Room(Sentaku(LINEcol).CRLT(CRLT_D).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    PowerGraphics.DrawString(fstrMoji(Room(Sentaku(LINEcol).CRLT(CRLT_D).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        Else
                                        End If
                                    Next
                                Else
                                    prnRColorSet(PowerGraphics, JUGYO(LINEcol).CRLT(0).intR)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            PowerGraphics.DrawString(fstrMoji(Room(JUGYO(LINEcol).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            PowerGraphics.DrawString(fstrMoji(Room(JUGYO(LINEcol).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            PowerGraphics.DrawString(fstrMoji(Room(JUGYO(LINEcol).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If
                            '時限名の選択
                            PBrush = Brushes.Black
                            ' Unlike the other items, the period name is searched in Sentaku even
                            ' when gintSenflg is 1.
                            If gintCPflg(3) = iCP Then
                                PrintXY.X = ((intDDHH * ((gintzahyoX * gintLetters) + 2)) + PrintX + 0.5F)
                                PrintXY.Y = ((intHFLG * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * iCP) + PTOP + 1) + iShita
                                subPrnStar(PowerGraphics, strSTR)
                                If intSFLG = 1 Then
                                    For CRLT_D = 1 To Sentaku(LINEcol).intCRLTMAX
                                        If Sentaku(LINEcol).CRLT(CRLT_D).intC = ii And (Mid$(Sentaku(LINEcol).CRLT(CRLT_D).jFlg, PrintY, 1) = "○") Then
                                            prnJColorSet(PowerGraphics, Sentaku(LINEcol).CRLT(CRLT_D).intC, Sentaku(LINEcol).CRLT(CRLT_D).intR, Sentaku(LINEcol).CRLT(CRLT_D).intL, Sentaku(LINEcol).CRLT(CRLT_D).intT)
                                            PowerGraphics.DrawString(fstrMoji(Sentaku(LINEcol).JName(CRLT_D), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        Else
                                        End If
                                    Next
                                Else
                                    ' For JUGYO cells the name comes from the JUGYO record itself,
                                    ' and gintprnRYAKU has no effect.
                                    prnJColorSet(PowerGraphics, JUGYO(LINEcol).CRLT(0).intC, JUGYO(LINEcol).CRLT(0).intR, JUGYO(LINEcol).CRLT(0).intL, JUGYO(LINEcol).CRLT(0).intT)
                                    PowerGraphics.DrawString(fstrMoji(JUGYO(LINEcol).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If
                        Next
                    Next
                Next
                ' Diagonals are drawn over gintPrnDmax days by gintPrnHmax hours rather than
                ' gintDay by gintHour. A cell is struck when the class's iNM value for that day
                ' and hour is 0 or above 89.
                If gintPrintNaname = 0 Then
                    For CRLT_D = 1 To gintPrnDmax
                        For intHFLG = 1 To gintPrnHmax
                            PowerY1 = ((CRLT_D - 1) * 8) + intHFLG
                            PowerX1 = CRLT_D
                            PowerY2 = intHFLG
                            If Define.Class_Renamed(ii).iOPT.iNM(PowerX1, PowerY2) > 89 Or (Define.Class_Renamed(ii).iOPT.iNM(PowerX1, PowerY2) = 0) Or PowerY1 = 0 Then
                                ' Each stroke runs from the cell's top-left corner to its
                                ' bottom-right corner. Example: a cell width of 42 and day 1 give
                                ' X from PrintX + 42 to PrintX + 84.
                                PowerX1 = CInt(((gintzahyoX * gintLetters) + 2) * CRLT_D + PrintX)
                                PowerX2 = CInt((((CRLT_D + 1) * ((gintzahyoX * gintLetters) + 2)) + PrintX))
                                PowerY1 = CInt(PTOP + gintzahyoY + (intHFLG * ((gintzahyoY * intZZ) + 2)))
                                PowerY2 = CInt(PTOP + gintzahyoY + (((intHFLG + 1) * ((gintzahyoY * intZZ) + 2))))
                                PowerGraphics.DrawLine(PPen, PowerX1, PowerY1, PowerX2, PowerY2)
                            Else

                            End If
                        Next
                    Next
                End If
                ' The body font size is saved so the footer can use the title size and the body
                ' size can be restored at the end of the class.
                gBakFontSize = PFont.Size
                sPFontSet(New Font(PFont.FontFamily, gHEADFontSize, PFont.Style), MadeFont)
                PrintXY.X = PrintX + (gintzahyoX)
                ' The footer sits one cell height below the last hour row, gintPrnHmax.
                PrintXY.Y = ((gintPrnHmax + 1) * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY) + PTOP + 1
                If gintNNoPage = 0 Then
                    PowerGraphics.DrawString("合計", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                PrintXY.X = PrintX + ((gintzahyoX * 4))
                PrintXY.Y = ((gintPrnHmax + 1) * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY) + PTOP + 1
                If gintNNoPage = 0 Then
                    PowerGraphics.DrawString(itot & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else
                    PowerGraphics.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)

                End If
                ' With gintKobetu 1, the comment follows every class. In list mode it follows the
                ' last class, or, when gintPageSizeFlg is 1, every class whose position is a
                ' multiple of gintPrintNPP. Example: 5 classes with gintPrintNPP 2 give comments
                ' after classes 2, 4 and 5.
                If gintKobetu = 1 And gintCMTFlg = 1 Then
                    bCMT = True
                ElseIf gintKobetu = 0 And gintCMTFlg = 1 Then
                    If j <> WKintPrnOptClass(0).iNum Then
                        If (gintPageSizeFlg = 1) Then
                            If (j Mod gintPrintNPP = 0) Then
                                bCMT = True
                            Else
                                bCMT = False
                            End If
                        Else
                            bCMT = False
                        End If
                    Else
                        bCMT = True
                    End If
                Else
                    bCMT = False
                End If
                If bCMT Then
                    PrintXY.X = PrintX + (gintzahyoX)
                    PrintXY.Y = ((gintPrnHmax + 1) * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * 2) + PTOP + 1
                    ' In list mode the comment is aligned from kaishiSNG.Width instead of the grid
                    ' edge, and is dropped one extra row when more than one class shares a page.
                    If gintKobetu = 0 And gintCMTFlg = 1 Then
                        PrintXY.X = kaishiSNG.Width + gintzahyoX
                        If gintPrintNPP > 1 Then
                            PrintXY.Y = ((gintPrnHmax + 1) * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * 3) + PTOP + 1
                        Else

                            PrintXY.Y = ((gintPrnHmax + 1) * ((gintzahyoY * intZZ) + 2)) + (gintzahyoY * 2) + PTOP + 1
                        End If
                    End If
                    PBrush = Brushes.Black
                    PowerGraphics.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
                End If
                If gintPageSizeFlg2 <= 0 Then
                    PowerGraphics.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PowerGraphics.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)

                End If
                ' Restores the body font size for the next class.
                sPFontSet(New Font(PFont.FontFamily, gBakFontSize, PFont.Style), MadeFont)
                ' Clears the count so the next class's total starts from zero.
                itot = 0   '1時間の合計を求めるに０セット
            Next
        Else
        End If
        ' Runs after the loop whether it finished, exited early on FprnDispPage or had no classes.
        sEndDOC(PPEV)
        PBrush = Brushes.Black
        ' The completion message appears only when output goes to the printer.
        If gintPrinter = True Then
            MsgBox("印刷が終了しました", , "印刷終了")
        Else
        End If
        Exit Sub
Label_Err1:
        ' Retry resumes at the failing statement. Cancel jumps to Label_End, which leaves without
        ' calling sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo Label_End
        End Select
        Exit Sub
Label_End:
        If gintPrinter = True Then
        Else
        End If

    End Sub

    'このプロシージャで作成したフォントのみ、置き換え時に破棄する
    Private Sub sPFontSet(ByVal NewFont As Font, ByRef MadeFont As Font)
        ' The old font is captured before PFont changes, so it can be compared with MadeFont once
        ' the swap is done.
        Dim OldFont As Font = PFont
        PFont = NewFont
        ' A font built by a caller and passed in is never disposed on its first swap, because
        ' MadeFont starts as Nothing. The last font made stays in PFont after the print routine
        ' returns and is not disposed here.
        If Not MadeFont Is Nothing AndAlso OldFont Is MadeFont Then OldFont.Dispose()
        ' Recording the new font lets the next call recognise it as one to dispose when it is
        ' replaced.
        MadeFont = NewFont
    End Sub

End Module

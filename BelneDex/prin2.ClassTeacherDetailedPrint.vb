' Draws a combined timetable grid for printing or preview, with class rows first and then teacher
' rows, where each row shows one person or class across a band of days and periods. Before
' drawing, it merges the teacher list into WKPrnTable, counts from the print flags how many text
' lines each cell needs, sizes the font, and works out how many days fit across a page and how
' many rows fit down it. A shared row counter drives paging: when the counter passes the page
' capacity, or a new day band begins, NewPage is called and prnCTKekaRanM redraws the header.
' PFont, PrintXY, gintPrintPage and the layout globals are module state that is rewritten as
' drawing proceeds, so the steps must keep their order. Runtime errors lead to a Retry/Cancel
' prompt.
Imports System.Drawing.Printing

Partial Module prin2
    ''' <summary>
    ''' Only the ExitSub path writes the footer comment and calls sEndDOC. The early Exit Sub
    ''' branches (a failed prnInit, or a preview page ending before the last page) leave without
    ''' doing either.
    ''' </summary>
    Public Sub prnCTKekaRanA(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim G As System.Drawing.Graphics = PPEV.Graphics
        Dim j As Single
        Dim Str_Renamed, StrC, StrT As String
        Dim yobi, jigen As Integer
        Dim tcr As tblCRLTStar
        Dim Kaisu, Koma, Cnt, sb, row As Integer
        Dim hcnt, itte As Integer
        Dim gintWKm, gintWKyy As Integer
        Dim Day As Integer
        ' Any runtime error from here on, including one raised inside a called routine that has no
        ' handler of its own, jumps to ErrHND.
        On Error GoTo ErrHND
        ' Saves the caller's font size so that it can be put back if prnInit reports a failure
        ' below.
        j = PFont.Size
        Call sPTEAJCount(WKintPrnOptTeach)
        Call sPCLSJCount(WKintPrnOptClass)
        ' Resize keeps the existing entries and makes room for both lists. The teacher list is
        ' then copied in starting two below the class list's length.
        Array.Resize(WKPrnTable, WKPrnTableC.Length + WKPrnTableT.Length)
        ' The entry at index WKPrnTableC.Length - 2 is cloned before the copy and written back
        ' after it, so teacher entry 0 does not survive there. Example: with a class length of 5,
        ' teacher entries land from index 3, but index 3 keeps its old value and teacher entry 1
        ' sits at index 4. A class length below 2 gives a negative index, which goes to ErrHND.
        Dim WKPrnTableTmp As tprnTBL = WKPrnTable(WKPrnTableC.Length - 1 - 1).Clones
        WKPrnTableT.CopyTo(WKPrnTable, WKPrnTableC.Length - 1 - 1)
        WKPrnTable(WKPrnTableC.Length - 1 - 1) = WKPrnTableTmp.Clones
        ' Page counter that the paging checks below compare with gintPrintToPage and gintMAXPage.
        gintPrintPage = 1
        Dim fg As Integer = 0
        Dim fh As Integer = 0
        For sb = 1 To 4
            ' CShort(True) is -1, so subtracting it adds one for each positive flag. Example:
            ' class flags 1, 0, 2, 0 give fg = 2, meaning each class cell has two text lines.
            fg = fg - CShort(gintCPflg(sb) > 0)
            fh = fh - CShort(gintTPflg(sb) > 0)
        Next
        ' ge is the larger of the class and teacher line counts. Both kinds of row then share one
        ' height, gintzahyoY * ge + 2.
        Dim ge As Integer = fg
        If fh > ge Then ge = fh
        Dim LCount As Integer = WKPrnTableC(0).iNum
        Dim TCount As Integer = WKPrnTableT(0).iNum
        ' Under the page-size or width-size option, prnITIRANSize2 is given the total row count
        ' and the lines per row. Otherwise the preset font size is used as it is.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            prnITIRANSize2(LCount + TCount, ge, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If
        ' A nonzero result from prnInit stops the routine before anything is drawn, with the saved
        ' font size restored.
        yobi = prnInit(PPEV)
        If yobi Then
            PFont = New Font(PFont.FontFamily, j, PFont.Style)
            Exit Sub
        End If
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        CountTjikan()

        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Days per page = (page width - both margins - name column) / cell width / periods per
            ' day. The margin in mm divided by 0.254 gives hundredths of an inch, the PageBounds
            ' unit. Int truncates to the whole days that fit. Example: 827 wide, 10 mm margins
            ' (78.74 total), cell 42, label 40, 6 periods gives 2.81, which becomes 2 here.
            gintPageYobiSu = Int(((PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.254 * 2) - (gintzahyoX * gintLetters)) / (gintzahyoX * gintLetters + 2) / gintHour) + 0.001)
        Else
            ' Gives the same value as the branch above; the two formulas differ only in where the
            ' parentheses fall.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.254 * 2) - (gintzahyoX * gintLetters)) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        End If
        ' Keeps at least one day per band, so the Step of the day loop below is never zero.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Rows per page = (page height - both margins - three header lines - 1) / row height,
            ' minus one. CInt here rounds while Int in the other branch truncates. Example: height
            ' 1169, 10 mm margins (78.74), gintzahyoY 15, ge 2 gives 1044.26 / 32 = 32.63, so this
            ' branch yields 32 rows and the other yields 31.
            gintPageClsSu = CInt((PPEV.PageBounds.Height - (gintRPriterTateyo / 0.254 * 2) - (gintzahyoY * 3) - 1) / (gintzahyoY * ge + 2)) - 1
        Else
            gintPageClsSu = Int((PPEV.PageBounds.Height - (gintRPriterTateyo / 0.254 * 2) - (gintzahyoY * 3) - 1) / (gintzahyoY * ge + 2)) - 1
        End If
        If gintPageClsSu = 0 Then gintPageClsSu = 1

        ' hcnt set to 1 forces a new page at the first row of the next day band. itte stays 0
        ' until the first row of the whole run has drawn its header.
        hcnt = 0
        itte = 0
        ' Each pass covers one band of gintPageYobiSu days. Example: 6 days with 4 per page gives
        ' passes at jigen 1 and 5, and the second pass stops after day 6 at the day check below.
        For jigen = 1 To gintDay Step gintPageYobiSu
            ' Cnt counts rows placed on the current page. The teacher section keeps counting from
            ' where the class section stopped, so teacher rows follow class rows on the same page.
            Cnt = 0
            If WKPrnTableC(0).iNum > 0 Then
                Dim CARRY As Integer = WKPrnTableC(0).iNum   '持ち数
                For Kaisu = 1 To CARRY
                    ' sb is the class index that the label, colour and iOPT lookups use.
                    sb = WKPrnTableC(Kaisu).iNum
                    Cnt += 1
                    If itte = 1 Then
                        ' A page break happens when this row would pass the page capacity, or when
                        ' a new day band has started.
                        If gintPageClsSu < Cnt Or hcnt = 1 Then
                            NewP = NewPage(PPEV, G)
                            ' When printing a page range, a False result from NewPage ends the run
                            ' once the page counter has passed the last requested page.
                            If NewP = False AndAlso gintPrinter = True AndAlso gintPrintRange = Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then GoTo ExitSub
                            ElseIf NewP = False AndAlso gintPrinter = False Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo ExitSub
                                Else
                                    Exit Sub
                                End If
                            End If
                            ' Each new page repeats prnInit and the font setup. A failure here
                            ' returns without the footer.
                            yobi = prnInit(PPEV)
                            If yobi Then Exit Sub
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            hcnt = 0
                            ' Cnt restarts at 1 so that the current entry becomes the first row of
                            ' the new page, which also forces its name label to be drawn.
                            Cnt = 1
                            SubHutoAll(Kaisu)
                            ' Redraws the header for the new page, starting from the current day
                            ' band.
                            prnCTKekaRanM(PPEV, jigen, WKPrnTableC(0).iNum, WKPrnTableT(0).iNum)
                        End If
                    Else
                        ' The first row of the run draws its header directly, without calling
                        ' NewPage.
                        itte = 1
                        SubHutoAll(Kaisu)
                        prnCTKekaRanM(PPEV, 1, WKPrnTableC(0).iNum, WKPrnTableT(0).iNum)
                    End If
                    ' The name label is drawn on the first row of a page, or when the entry's iCNT
                    ' in the merged WKPrnTable is 1.
                    If Cnt = 1 Or WKPrnTable(Kaisu).iCNT = 1 Then
                        PrintXY.X = 1
                        prnCColorSet(G, sb)
                        j = PFont.Size
                        ' gintprnRYAKUM picks the label form: 0 uses strName, 1 uses strName1 and
                        ' 2 uses strName2.
                        Select Case gintprnRYAKUM
                            Case 0
                                StrC = Trim(Class_Renamed(sb).strName)
                            Case 1
                                StrC = Trim(Class_Renamed(sb).strName1)
                            Case 2
                                StrC = Trim(Class_Renamed(sb).strName2)
                        End Select
                        ' A name longer than gintLetters characters gets a proportionally smaller
                        ' font. Example: 10 pt, 4 letters and a 5-character name give 8 pt.
                        If gintLetters < Len(StrC) Then
                            PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(StrC), PFont.Style)
                        End If
                        ' The term (PFont.Size - j) is negative after shrinking, so the smaller
                        ' text moves down by the amount of the shrink. Example: 10 pt down to 8 pt
                        ' moves the text 2 units lower.
                        PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 2 + 1 - (PFont.Size - j) * 1
                        PrintXY += kaishiSNG
                        G.DrawString(StrC, PFont, PBrush, PrintXY.X, PrintXY.Y)
                        ' Puts back the saved size before the second label line is measured.
                        PFont = New Font(PFont.FontFamily, j, PFont.Style)
                        If ge > 1 Then
                            PrintXY.X = 1
                            ' The second label line (strZoku3) sits one gintzahyoY lower. The font
                            ' has already been restored at this point, so the shrink offset is
                            ' zero.
                            PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 3 + 1 - (PFont.Size - j) * 1
                            PrintXY += kaishiSNG
                            If gintLetters < Len(Trim(Class_Renamed(sb).strZoku3)) Then
                                PFont = New Font(PFont.FontFamily, j * gintLetters / Len(Trim(Class_Renamed(sb).strZoku3)), PFont.Style)
                            End If
                            G.DrawString(Trim(Class_Renamed(sb).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                        PFont = New Font(PFont.FontFamily, j, PFont.Style)
                    End If
                    Dim pb As Integer = 0
                    ' pb is the 1-based position of the day within the band, and it sets that
                    ' day's horizontal block.
                    For a = jigen To jigen + gintPageYobiSu - 1
                        Day = a
                        ' The last band can be shorter than gintPageYobiSu days.
                        If Day > gintDay Then Exit For
                        pb += 1
                        For b = 1 To gintHour
                            Koma = (Day - 1) * 8 + b
                            ' Fills tcr with the class entry's data for this day and period.
                            ' KakuFLG is then handed to subPrnStar before each item is drawn.
                            Call sPCLSJCRLT(Day, b, WKPrnTableC(Kaisu), tcr)
                            Str_Renamed = tcr.KakuFLG
                            ' Sets bold or italic for this cell from the value returned by
                            ' sItteModosiTZN. The style is reset after the cell is drawn.
                            Call FontBI(sItteModosiTZN(gintWKm + 1, gintWKyy, 0, Day, b, False, 0))
                            For row = 1 To fg
                                If gintCPflg(1) = row Then
                                    ' X = day block offset + period column. The cell width is
                                    ' gintzahyoX * gintLetters + 2, and period 1 starts one cell
                                    ' in, past the name column. Example: cell 42, gintPrnHmax 6,
                                    ' pb 2, b 3 gives 252 + 126 = 378.
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnLColorSet(G, tcr.intL)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Lesson(tcr.intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Lesson(tcr.intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Lesson(tcr.intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                                If gintCPflg(2) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnTColorSet(G, tcr.intT)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Teach(tcr.intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Teach(tcr.intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Teach(tcr.intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                                ' Item 4 (the room) is tested before item 3. Each item lands on
                                ' its own line, so the test order does not change the output.
                                If gintCPflg(4) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnRColorSet(G, tcr.intR)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Room(tcr.intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Room(tcr.intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Room(tcr.intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                                ' Item 3 prints tcr.sName, coloured by prnJColorSet from all four
                                ' of the entry's indexes.
                                If gintCPflg(3) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnJColorSet(G, tcr.intC, tcr.intR, tcr.intL, tcr.intT)
                                    G.DrawString(fstrMoji(tcr.sName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            Next
                            ' Drops any style FontBI set for this cell and goes back to the bold
                            ' and italic settings from gstrRFontBold and gstrRFontItalic.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(IIf(gstrRFontBold, FontStyle.Bold, 0) Or IIf(gstrRFontItalic, FontStyle.Italic, 0), FontStyle))
                            ' A diagonal is drawn from the cell's top-left corner to the corner at
                            ' the next period column and the next row, but only where iNM for this
                            ' day and period is 0 or above 89.
                            If gintPrintNaname = 0 Then
                                'itteの場合は、行を表示する
                                If Class_Renamed(sb).iOPT.iNM(Day, b) = 0 Or Class_Renamed(sb).iOPT.iNM(Day, b) > 89 Then
                                    G.DrawLine(PPen, (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b + kaishiSNG.Width, Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 2 + kaishiSNG.Height, (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (b + 1) + kaishiSNG.Width, (Cnt + 1) * (gintzahyoY * ge + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next
                    Next
                Next
            End If

            ' The teacher section repeats the class logic using WKPrnTableT, Teach and gintTPflg.
            If WKPrnTableT(0).iNum > 0 Then
                Dim CARRY As Integer = WKPrnTableT(0).iNum   '持ち数
                For Kaisu = 1 To CARRY

                    sb = WKPrnTableT(Kaisu).iNum

                    Cnt += 1
                    If itte = 1 Then
                        If gintPageClsSu < Cnt Or hcnt = 1 Then
                            NewP = NewPage(PPEV, G)
                            If NewP = False AndAlso gintPrinter = True AndAlso gintPrintRange = Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then GoTo ExitSub
                            ElseIf NewP = False AndAlso gintPrinter = False Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo ExitSub
                                Else
                                    Exit Sub
                                End If
                            End If
                            yobi = prnInit(PPEV)
                            If yobi Then Exit Sub
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            hcnt = 0
                            Cnt = 1
                            SubHutoAll(Kaisu)
                            prnCTKekaRanM(PPEV, jigen, WKPrnTableC(0).iNum, WKPrnTableT(0).iNum)
                        End If
                    Else
                        itte = 1
                        SubHutoAll(Kaisu)
                        ' Unlike the class section, which passes 1, the first header here uses
                        ' jigen. The two are equal whenever the class list is empty.
                        prnCTKekaRanM(PPEV, jigen, WKPrnTableC(0).iNum, WKPrnTableT(0).iNum)
                    End If
                    ' The label test here reads iCNT from WKPrnTableT itself.
                    If Cnt = 1 Or WKPrnTableT(Kaisu).iCNT = 1 Then
                        PrintXY.X = 1
                        prnTColorSet(G, sb)
                        j = PFont.Size
                        Select Case gintprnRYAKUM
                            Case 0
                                StrT = Trim(Teach(sb).strName)
                            Case 1
                                StrT = Trim(Teach(sb).strName1)
                            Case 2
                                StrT = Trim(Teach(sb).strName2)
                        End Select
                        If gintLetters < Len(StrT) Then
                            PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(StrT), PFont.Style)
                        End If
                        PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 2 + 1 - (PFont.Size - j) * 1
                        PrintXY += kaishiSNG
                        G.DrawString(StrT, PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PFont = New Font(PFont.FontFamily, j, PFont.Style)
                        If ge > 1 Then
                            PrintXY.X = 1
                            PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 3 + 1 - (PFont.Size - j) * 1
                            If gintLetters < Len(Trim(Teach(sb).strZoku3)) Then
                                PFont = New Font(PFont.FontFamily, j * gintLetters / Len(Trim(Teach(sb).strZoku3)), PFont.Style)
                            End If
                            PrintXY += kaishiSNG
                            G.DrawString(Trim(Teach(sb).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                        PFont = New Font(PFont.FontFamily, j, PFont.Style)
                        ' With two-line cells, the totals from Tjikan (CountTjikan is run before
                        ' the loop) go in a column after the last period of the band. Column 1
                        ' goes on the first line, and column 2 goes on the second line with a plus
                        ' sign when it is positive.
                        If ge > 1 Then
                            ' X = past gintPageYobiSu * gintHour cells, plus the name column, plus
                            ' half a name width. Example: cell 42, 2 days, 6 periods, gintzahyoX
                            ' 10, 4 letters gives 1 + 504 + 42 + 15 = 562.
                            PrintXY.X = (1 + (gintPageYobiSu * (gintzahyoX * gintLetters + 2) * gintHour)) + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                            PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 2 + 1
                            PrintXY += kaishiSNG

                            G.DrawString(fstrMoji(CStr(Tjikan(sb, 1)), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            If Tjikan(sb, 2) > 0 Then
                                PrintXY.X = 1 + (gintPageYobiSu * (gintzahyoX * gintLetters + 2) * gintHour) + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                                PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 3 + 1
                                PrintXY += kaishiSNG
                                G.DrawString("+" & fstrMoji(CStr(Tjikan(sb, 2)), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            End If
                        Else
                            ' With one-line cells, only Tjikan column 0 is printed.
                            PrintXY.X = (1 + (gintPageYobiSu * (gintzahyoX * gintLetters + 2) * gintHour)) + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                            PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 2 + 1
                            PrintXY += kaishiSNG
                            G.DrawString(fstrMoji(CStr(Tjikan(sb, 0)), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If
                    Dim pb As Integer = 0
                    For a = jigen To jigen + gintPageYobiSu - 1
                        Day = a
                        If Day > gintDay Then Exit For
                        pb += 1
                        For b = 1 To gintHour
                            Koma = (Day - 1) * 8 + b
                            Call sPTEAJCRLT(Day, b, WKPrnTableT(Kaisu), tcr)
                            Str_Renamed = tcr.KakuFLG
                            Call FontBI(sItteModosiTZN(gintWKm + 1, gintWKyy, 0, Day, b, False, 0))
                            For row = 1 To fh
                                ' For teachers, item 2 is the class rather than the teacher. The
                                ' other items keep the same meanings as in the class cells.
                                If gintTPflg(1) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnLColorSet(G, tcr.intL)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Lesson(tcr.intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Lesson(tcr.intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Lesson(tcr.intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                                If gintTPflg(2) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnCColorSet(G, tcr.intC)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Class_Renamed(tcr.intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Class_Renamed(tcr.intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Class_Renamed(tcr.intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                                If gintTPflg(4) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnRColorSet(G, tcr.intR)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Room(tcr.intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Room(tcr.intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Room(tcr.intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                                If gintTPflg(3) = row Then
                                    PrintXY.X = (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b
                                    PrintXY.Y = Cnt * (gintzahyoY * ge + 2) + gintzahyoY + gintzahyoY * row + 1
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(G, Str_Renamed)
                                    prnJColorSet(G, tcr.intC, tcr.intR, tcr.intL, tcr.intT)
                                    G.DrawString(fstrMoji(tcr.sName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            Next
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(IIf(gstrRFontBold, FontStyle.Bold, 0) Or IIf(gstrRFontItalic, FontStyle.Italic, 0), FontStyle))
                            If gintPrintNaname = 0 Then
                                'itteの場合は、行を表示する
                                If Teach(sb).iOPT.iNM(Day, b) = 0 Or Teach(sb).iOPT.iNM(Day, b) > 89 Then
                                    G.DrawLine(PPen, (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * b + kaishiSNG.Width, Cnt * (gintzahyoY * ge + 2) + gintzahyoY * 2 + kaishiSNG.Height, (pb - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (b + 1) + kaishiSNG.Width, (Cnt + 1) * (gintzahyoY * ge + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next
                    Next
                Next
            End If
            ' Marks that a band has ended, so the first row of the next band opens a new page.
            hcnt = 1
        Next
' Reached after the last band, or early when the requested page range or the preview's last page
' runs out.
ExitSub:
        ' The comment text is placed one line below the last drawn position, at the left margin.
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            PrintXY.Y += gintzahyoY + 1
            PrintXY.X = kaishiSNG.Width
            G.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        Call sEndDOC(PPEV)
        ' The completion message appears only when printing to a printer, not in preview.
        If gintPrinter = True Then MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        Exit Sub
ErrHND:
        ' Retry runs the failing statement again. Cancel leaves without the footer and without
        ' calling sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo ExitSub2
        End Select
        Exit Sub
ExitSub2:
        If gintPrinter = True Then
        End If
        Exit Sub

    End Sub

End Module

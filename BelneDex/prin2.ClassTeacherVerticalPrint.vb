' Renders a timetable onto PrintPageEventArgs pages: each selected class, then each selected
' teacher, gets one column, and each day-and-period slot gets one row. prnCTKekaRanT first sizes
' the layout from the page bounds: days per page, columns per page and item lines per cell. It
' then walks the days in blocks of gintPageYobiSu, drawing a header through prnCTKekaRanTM, a name
' heading and up to four item lines per slot for every column. Columns and day blocks that do not
' fit trigger NewPage, and the page counter together with the print range decides whether to stop
' early. All layout state lives in module-level globals such as PFont, PrintXY and kaishiSNG,
' which every drawing step both reads and overwrites.
Imports System.Drawing.Printing

Partial Module prin2

    ''' <summary>
    ''' Module-level, so its value outlives a single call of prnCTKekaRanT; once it is 1, later
    ''' calls skip the fit warning even on a new print run.
    ''' </summary>
    Dim CTKekaRanTWarned As Integer

    ''' <summary>
    ''' 印刷処理。
    ''' </summary>
    Public Sub prnCTKekaRanT(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)
        ' Any runtime error below, printer errors included, jumps to ErrHand, where the user can
        ' retry the failing statement or cancel.
        On Error GoTo ErrHand
        Dim g As Graphics
        Dim fonts As Single
        Dim i As Integer, nextpage As Integer
        Dim j As Integer
        Dim x As Integer, st As String, st1 As String, st2 As String
        Dim k As Integer, NxClass As Integer
        Dim y As Integer, z As Integer, BKDDHH As Integer, BKKnum As Integer
        Dim w As Integer, NewF As Boolean, ii As Integer, ZCNT As Integer, ClsEnd As Integer
        Dim intRet As Integer
        Dim MAXS As Integer
        ClsEnd = 0
        g = PPEV.Graphics
        ' fonts keeps the incoming size so the font can be restored if prnInit fails; later it is
        ' reused per column as the size to return to after a heading has been shrunk.
        fonts = PFont.Size
        ' Page counting restarts at 1 for each pass; the counter is compared against
        ' gintPrintToPage and gintMAXPage after every NewPage call.
        gintPrintPage = 1
        Dim zzz As Integer
        Dim pas As Integer
        Dim px As Integer
        Dim py As Integer
        Dim cnt As Integer
        Dim wbcnt As Integer, wbjcnt As Integer
        wbcnt = 0
        For cnt = 1 To 4
            ' In VB a True comparison is -1, so subtracting it adds one. wbcnt and wbjcnt end up
            ' as the number of the four class-view and teacher-view items whose line position is
            ' above zero. Example: gintCPflg values 1, 2, 0, 3 give wbcnt 3.
            wbcnt = wbcnt - (gintCPflg(cnt) > 0)
            wbjcnt = wbjcnt - (gintTPflg(cnt) > 0)
        Next
        ' pas, the number of text lines per slot, is the larger of the two counts, so class and
        ' teacher columns share one row height of gintzahyoY * pas + 2.
        pas = wbcnt
        If wbjcnt > pas Then pas = wbjcnt
        ' Entry 0 of each selection list holds the count, and entries 1 up to that count hold
        ' Class_Renamed and Teach indices.
        px = WKintPrnOptClass(0).iNum
        py = WKintPrnOptTeach(0).iNum

        ' In fit-to-page or fit-to-width mode, prnTITIRANSizeT is given the total column count px
        ' + py and the line count pas. Otherwise the item font size is simply the stored print
        ' font size.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            prnTITIRANSizeT(px + py, pas, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If
        ' A non-zero prnInit result aborts the page before anything is drawn, restoring PFont to
        ' the size it had on entry.
        If prnInit(PPEV) <> 0 Then
            PFont = New Font(PFont.FontFamily, fonts, PFont.Style)
            Exit Sub
        End If
        ' From here on the font is the item size scaled by PMRacio; later restores go back to this
        ' scaled size or to whatever fonts holds at that point.
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        ' CountTjikan fills Tjikan, whose entries are printed as per-teacher totals under each
        ' teacher column.
        CountTjikan()
        ' Days per page: take the page height, minus both margins (the margin value scaled by
        ' 1/0.254), minus three header rows of pas lines and two more lines. Divide by the slot
        ' row height, then by periods per day, and floor. Example: height 1100, margin 2.54 (20
        ' after scaling and doubling), gintzahyoY 12, pas 2 and gintHour 6 give (1100 - 20 - 72 -
        ' 24) / 26 / 6 ≈ 6.3, so 6 days.
        gintPageYobiSu = Int((PPEV.PageBounds.Height - gintRPriterYokoyo / 0.254 * 2 - gintzahyoY * pas * 3 - gintzahyoY * 2) / (gintzahyoY * pas + 2) / gintHour)
        ' A result of 0 is raised to 1, so a page holds at least one day and the day loop below
        ' does not step by 0.
        If gintPageYobiSu = 0 Then
            gintPageYobiSu = 1
        End If
        ' The value is also capped at the number of days, so a short week prints in one block.
        If gintPageYobiSu > gintDay Then
            gintPageYobiSu = gintDay
        End If

        ' Columns per page: usable width divided by the column width gintzahyoX * gintLetters + 2,
        ' less one for the column at position 0, which slot columns never occupy because px and py
        ' start at 1. Fit mode rounds with CInt and normal mode floors with Int. Width 827, margin
        ' term 20, gintzahyoX 10 and gintLetters 4 give 776 / 42 ≈ 18.48, so 17 either way; a
        ' quotient of 18.8 would give 18 with CInt and 17 with Int.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            gintPageTeaSu = CInt((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * 3 - 1) / (gintzahyoX * gintLetters + 2)) - 1
        Else
            gintPageTeaSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * 3 - 1) / (gintzahyoX * gintLetters + 2)) - 1
        End If
        ' Likewise at least one column per page.
        If gintPageTeaSu = 0 Then
            gintPageTeaSu = 1
        End If
        ' Classes and teachers share one column budget per page, because py continues counting
        ' from px below.
        gintPageClsSu = gintPageTeaSu
        ' CTKekaRanTWarned is only set here and never reset in this sub, so the warning appears at most once
        ' while CTKekaRanTWarned stays 1. It only shows in fit-to-page mode without the width flag, when the
        ' teachers alone need more columns than fit. The message says the characters would become
        ' too small to fit on one page.
        If CTKekaRanTWarned = 0 And py > gintPageTeaSu And (gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1) Then
            CTKekaRanTWarned = 1
            If gintWidthSizeFlg = 0 Then
                MsgBox("文字サイズが小さくなりすぎるために、１ページに収めることができません。", MsgBoxStyle.Exclamation)
            End If
        End If

        ' NewF forces a page break at the first column of every day block after the first. ClsEnd
        ' marks that the first column of the whole run has been placed on the page the print event
        ' already supplied.
        NewF = False
        ClsEnd = 0
        ' nextpage is the first day of the current block; each block repeats every selected class
        ' and teacher column for its days.
        For nextpage = 1 To gintDay Step gintPageYobiSu
            ' px restarts per block, but because NewF is True from the second block on, the
            ' block's first column breaks the page and sets px to 1.
            px = 0
            If WKintPrnOptClass(0).iNum > 0 Then
                For i = 1 To WKintPrnOptClass(0).iNum
                    j = WKintPrnOptClass(i).iNum
                    px = px + 1
                    ' Only the very first column skips NewPage; it draws the header directly on
                    ' the current page.
                    If ClsEnd = 1 Then
                        ' A break happens when the column number passes the per-page limit or a
                        ' new day block begins. Example: with gintPageClsSu 17, the 18th class
                        ' column triggers NewPage and becomes column 1 of the next page.
                        If gintPageClsSu < px Or NewF = True Then
                            NewP = NewPage(PPEV, g)
                            ' When printing a page range, a False from NewPage past
                            ' gintPrintToPage ends the job through hehe, so the comment and
                            ' sEndDOC still run.
                            If NewP = False And gintPrinter = True AndAlso
                                gintPrintRange = PrintRange.SomePages AndAlso gintPrintPage > gintPrintToPage Then

                                GoTo hehe
                            End If
                            ' In preview, reaching gintMAXPage also finishes through hehe. Any
                            ' other False leaves the sub at once without sEndDOC.
                            If NewP = False And gintPrinter = False And gintPrintPage = gintMAXPage Then
                                GoTo hehe
                            ElseIf NewP = False And gintPrinter = False Then
                                Exit Sub

                            End If
                            ' Each new page is reinitialised by prnInit and gets a freshly scaled
                            ' font before its header is drawn.
                            intRet = prnInit(PPEV)
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            NewF = False
                            px = 1
                            ' subHutoCT receives the selection-list index i, not the class index
                            ' j.
                            Call subHutoCT(i)
                            Call prnCTKekaRanTM(PPEV, nextpage, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)
                        End If
                    Else
                        ClsEnd = 1
                        Call subHutoCT(i)
                        Call prnCTKekaRanTM(PPEV, nextpage, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)
                    End If
                    ' The column's x position is the column width times the column number, plus 1
                    ' for the heading text.
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * px + 1
                    ' The heading colour is chosen from the class index j before the name is
                    ' drawn.
                    Call prnCColorSet(g, j)
                    fonts = PFont.Size
                    ' gintprnRYAKUM picks which of the three stored names heads the column; any
                    ' other value leaves st1 as it was for the previous column.
                    Select Case gintprnRYAKUM
                        Case 0
                            st1 = Trim(Class_Renamed(j).strName)
                        Case 1
                            st1 = Trim(Class_Renamed(j).strName1)
                        Case 2
                            st1 = Trim(Class_Renamed(j).strName2)
                    End Select
                    ' A name longer than gintLetters characters shrinks the font in proportion so
                    ' it fits the column. Example: gintLetters 4, a 6-character name and size 9
                    ' give 6. The size is restored right after drawing.
                    If gintLetters < Len(st1) Then
                        PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(st1), PFont.Style)
                    End If
                    ' The heading starts one line lower when cells have more than two lines,
                    ' matching the taller header.
                    If pas > 2 Then
                        PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                    Else
                        PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                    End If
                    PrintXY += kaishiSNG
                    ' Like every position on the page, the heading is offset by kaishiSNG before
                    ' drawing.
                    g.DrawString(st1, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PFont = New Font(PFont.FontFamily, fonts, PFont.Style)
                    If pas > 1 Then
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * px + 1
                        ' (pas > 2) is -1 when True, so the multiplier is 4 for cells of three or
                        ' four lines and 3 otherwise. Example: gintzahyoY 12 and pas 3 put the
                        ' second heading line at 48 + 2 before the kaishiSNG offset.
                        PrintXY.Y = gintzahyoY * (3 - (pas > 2)) + 2 - (PFont.Size - fonts) * 1
                        PrintXY += kaishiSNG
                        ' The second heading line, strZoku3, is printed only when cells have at
                        ' least two lines, and it shrinks by the same rule, scaled from fonts.
                        If gintLetters < Len(Trim(Class_Renamed(j).strZoku3)) Then
                            PFont = New Font(PFont.FontFamily, fonts * gintLetters / Len(Trim(Class_Renamed(j).strZoku3)), PFont.Style)
                        End If
                        g.DrawString(Trim(Class_Renamed(j).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    PFont = New Font(PFont.FontFamily, fonts, PFont.Style)

                    ' zzz is the 1-based position of the current day within this page and drives
                    ' the vertical position of every slot.
                    zzz = 0

                    For y = nextpage To nextpage + gintPageYobiSu - 1
                        z = y
                        ' The last block may hold fewer days than gintPageYobiSu.
                        If z > gintDay Then Exit For
                        zzz = zzz + 1
                        For w = 1 To gintHour
                            BKDDHH = (z - 1) * 8 + w
                            ' An intHOPT(1) above 29 marks the slot as a Sentaku entry (ZCNT 1);
                            ' otherwise intNum(1) indexes JUGYO. Every item below branches on
                            ' this.
                            If InClass2020(j).DDHH(z)(w).intHOPT(1) > 29 Then
                                ZCNT = 1
                            Else
                                ZCNT = 0
                            End If
                            ' intNum(1) is the JUGYO or Sentaku index, and intKnum(1) is the
                            ' character position checked in each Sentaku member's jFlg.
                            NxClass = InClass2020(j).DDHH(z)(w).intNum(1)
                            BKKnum = InClass2020(j).DDHH(z)(w).intKnum(1)
                            ' st is the marker printed by subPrnStar at the start of every item
                            ' line of this slot.
                            st = fstrKakuStar(InClass2020(j).DDHH(z)(w).intHOPT(1))
                            ' sItteModosiTZN gets 1 for JUGYO or 2 for Sentaku, plus the day and
                            ' period. Its result goes to FontBI, and the font style is reset after
                            ' the item lines.
                            MAXS = sItteModosiTZN(ZCNT + 1, NxClass, 0, z, w, False, 0)
                            FontBI(MAXS)
                            ' ii is the line within the slot, and gintCPflg(n) holds the line for
                            ' item n: 1 lesson or Sentaku name, 2 teacher, 3 JUGYO name or JName,
                            ' 4 room. An item whose flag is 0 or above 4 is never printed, and two
                            ' items with the same flag print on top of each other.
                            For ii = 1 To 4
                                If gintCPflg(1) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * px
                                    ' Slot y position: the earlier days' blocks, plus w row
                                    ' heights, plus ii lines, plus one more line and 1. Example:
                                    ' gintzahyoY 12, pas 2 (row 26), gintHour 6, zzz 2, w 3 and ii
                                    ' 2 give 156 + 78 + 24 + 1 + 12 = 271.
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    ' With gintSenflg 1, Sentaku slots are handed to subSenPRN.
                                    ' The class view passes item codes 2, 1 and 4 for the lesson,
                                    ' teacher and room lines, with 3 and the class index j as the
                                    ' last arguments.
                                    If ZCNT = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, NxClass, 2, BKKnum, 3, j)
                                    ElseIf ZCNT = 1 Then
                                        Call prnSColorSet(g, NxClass)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Sentaku(NxClass).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Sentaku(NxClass).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Sentaku(NxClass).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    Else
                                        ' A JUGYO slot prints from its first entry, CRLT(0),
                                        ' setting that item's colour before drawing.
                                        Call prnLColorSet(g, JUGYO(NxClass).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Lesson(JUGYO(NxClass).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Lesson(JUGYO(NxClass).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Lesson(JUGYO(NxClass).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                If gintCPflg(2) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * px
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    If ZCNT = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, NxClass, 1, BKKnum, 3, j)
                                    ElseIf ZCNT = 1 Then
                                        ' For a Sentaku slot, only the first member whose class is
                                        ' j and whose jFlg has "○" at position BKKnum is printed.
                                        ' If none matches, the line shows only the marker.
                                        For k = 1 To Sentaku(NxClass).intCRLTMAX
                                            If Sentaku(NxClass).CRLT(k).intC = j And Mid(Sentaku(NxClass).CRLT(k).jFlg, BKKnum, 1) = "○" Then
                                                Call prnTColorSet(g, Sentaku(NxClass).CRLT(k).intT)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        g.DrawString(fstrMoji(Teach(Sentaku(NxClass).CRLT(k).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        g.DrawString(fstrMoji(Teach(Sentaku(NxClass).CRLT(k).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        g.DrawString(fstrMoji(Teach(Sentaku(NxClass).CRLT(k).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnTColorSet(g, JUGYO(NxClass).CRLT(0).intT)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Teach(JUGYO(NxClass).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Teach(JUGYO(NxClass).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Teach(JUGYO(NxClass).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                If gintCPflg(4) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * px
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    If ZCNT = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, NxClass, 4, BKKnum, 3, j)
                                    ElseIf ZCNT = 1 Then
                                        For k = 1 To Sentaku(NxClass).intCRLTMAX
                                            If Sentaku(NxClass).CRLT(k).intC = j And Mid(Sentaku(NxClass).CRLT(k).jFlg, BKKnum, 1) = "○" Then
                                                Call prnRColorSet(g, Sentaku(NxClass).CRLT(k).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        g.DrawString(fstrMoji(Room(Sentaku(NxClass).CRLT(k).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        g.DrawString(fstrMoji(Room(Sentaku(NxClass).CRLT(k).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        g.DrawString(fstrMoji(Room(Sentaku(NxClass).CRLT(k).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnRColorSet(g, JUGYO(NxClass).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Room(JUGYO(NxClass).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Room(JUGYO(NxClass).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Room(JUGYO(NxClass).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                ' Item 3 never goes through subSenPRN; even with gintSenflg 1 it
                                ' prints the matching member's JName.
                                If gintCPflg(3) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * px
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    If ZCNT = 1 Then
                                        For k = 1 To Sentaku(NxClass).intCRLTMAX
                                            If Sentaku(NxClass).CRLT(k).intC = j And Mid(Sentaku(NxClass).CRLT(k).jFlg, BKKnum, 1) = "○" Then
                                                Call prnJColorSet(g, Sentaku(NxClass).CRLT(k).intC, Sentaku(NxClass).CRLT(k).intR, Sentaku(NxClass).CRLT(k).intL, Sentaku(NxClass).CRLT(k).intT)
                                                g.DrawString(fstrMoji(Sentaku(NxClass).JName(k), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnJColorSet(g, JUGYO(NxClass).CRLT(0).intC, JUGYO(NxClass).CRLT(0).intR, JUGYO(NxClass).CRLT(0).intL, JUGYO(NxClass).CRLT(0).intT)
                                        g.DrawString(fstrMoji(JUGYO(NxClass).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                            Next
                            ' Rebuilds the font at its current size with only the stored bold and
                            ' italic settings, undoing whatever FontBI applied. Bold is bit 1 and
                            ' Italic bit 2, so stored values -1 and 0 give bold only, and -1 and
                            ' -1 give both.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(FontStyle.Bold And CInt(gstrRFontBold)) Or Math.Abs(FontStyle.Italic And CInt(gstrRFontItalic)), FontStyle))
                            ' When gintPrintNaname is 0 and iNM for that day and period is 0 or at
                            ' least 90, the slot gets a diagonal. It runs from the column's left
                            ' edge on this row to its right edge one row lower, both offset by
                            ' kaishiSNG.
                            If gintPrintNaname = 0 Then
                                If Class_Renamed(j).iOPT.iNM(z, w) = 0 Or Class_Renamed(j).iOPT.iNM(z, w) >= 90 Then
                                    g.DrawLine(PPen, (gintzahyoX * gintLetters + 2) * px + kaishiSNG.Width, (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * 2 + kaishiSNG.Height, (gintzahyoX * gintLetters + 2) * (px + 1) + kaishiSNG.Width, (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * (w + 1) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next
                    Next
                Next
            End If
            ' Teacher columns continue numbering after the class columns of the same block and
            ' share the same page.
            py = px '教師前処理
            If WKintPrnOptTeach(0).iNum > 0 Then
                For i = 1 To WKintPrnOptTeach(0).iNum
                    x = WKintPrnOptTeach(i).iNum


                    py = py + 1
                    If ClsEnd = 1 Then
                        ' The teacher side uses the same break rule and the same column limit.
                        If gintPageTeaSu < py Or NewF = True Then
                            NewP = NewPage(PPEV, g)
                            If NewP = False And gintPrinter = True AndAlso
                                gintPrintRange = PrintRange.SomePages AndAlso gintPrintPage > gintPrintToPage Then
                                GoTo hehe
                            End If
                            If NewP = False And gintPrinter = False And gintPrintPage = gintMAXPage Then
                                GoTo hehe
                            ElseIf NewP = False And gintPrinter = False Then
                                Exit Sub

                            End If
                            intRet = prnInit(PPEV)
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            NewF = False
                            ' After a break, the teacher column becomes column 1 of the new page.
                            py = 1
                            Call subHutoCT(i)
                            Call prnCTKekaRanTM(PPEV, nextpage, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)
                        End If
                    Else
                        ClsEnd = 1
                        Call subHutoCT(i)
                        Call prnCTKekaRanTM(PPEV, nextpage, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)
                    End If


                    ' Teacher headings follow the same layout and shrink rules as class headings.
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * py + 1
                    Call prnTColorSet(g, x)
                    fonts = PFont.Size
                    Select Case gintprnRYAKUM
                        Case 0
                            st2 = Trim(Teach(x).strName)
                        Case 1
                            st2 = Trim(Teach(x).strName1)
                        Case 2
                            st2 = Trim(Teach(x).strName2)
                    End Select
                    If gintLetters < Len(st2) Then
                        PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(st2), PFont.Style)
                    End If
                    If pas > 2 Then
                        PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                    Else
                        PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                    End If
                    PrintXY += kaishiSNG
                    g.DrawString(st2, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PFont = New Font(PFont.FontFamily, fonts, PFont.Style)
                    If pas > 1 Then
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * py + 1
                        PrintXY.Y = gintzahyoY * (3 - (pas > 2)) + 2 - (PFont.Size - fonts) * 1
                        PrintXY += kaishiSNG
                        If gintLetters < Len(Trim(Teach(x).strZoku3)) Then
                            PFont = New Font(PFont.FontFamily, fonts * gintLetters / Len(Trim(Teach(x).strZoku3)), PFont.Style)
                        End If
                        g.DrawString(Trim(Teach(x).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    PFont = New Font(PFont.FontFamily, fonts, PFont.Style)
                    ' Each teacher's totals from CountTjikan print below the last row a full block
                    ' would have, whether or not this block is full. With two or more lines per
                    ' cell, Tjikan(x,1) is printed and, when Tjikan(x,2) is positive, "+" and that
                    ' value one line below. With one line, Tjikan(x,0) is printed instead.
                    If pas > 1 Then
                        ' x is shifted right by half of gintLetters - 1 character widths, plus 2.
                        ' Example: gintzahyoX 10 and gintLetters 4 add 17 to the column start.
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * py + gintzahyoX * (gintLetters - 1) / 2 + 2
                        ' (pas > 2) is -1 when True, lifting the total by one line for tall cells.
                        ' Example: gintPageYobiSu 6, gintHour 6, gintzahyoY 12 and pas 3 (row 38)
                        ' give 38 * 38 - 12 + 2 = 1434.
                        PrintXY.Y = (gintPageYobiSu * gintHour + 2) * (gintzahyoY * pas + 2) + gintzahyoY * (pas > 2) + 2
                        PrintXY += kaishiSNG
                        g.DrawString(fstrMoji(Tjikan(x, 1), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        If Tjikan(x, 2) > 0 Then
                            PrintXY.X = (gintzahyoX * gintLetters + 2) * py + gintzahyoX * (gintLetters - 1) / 2 + 2
                            PrintXY.Y = (gintPageYobiSu * gintHour + 2) * (gintzahyoY * pas + 2) + gintzahyoY * (pas > 2) + gintzahyoY + 2
                            PrintXY += kaishiSNG
                            g.DrawString("+" & fstrMoji(Tjikan(x, 2), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * py + gintzahyoX * (gintLetters - 1) / 2 + 2
                        ' With single-line cells, the total sits one line under the row area, with
                        ' no pas adjustment.
                        PrintXY.Y = (gintPageYobiSu * gintHour + 2) * (gintzahyoY * pas + 2) + gintzahyoY + 2
                        PrintXY += kaishiSNG
                        g.DrawString(fstrMoji(Tjikan(x, 0), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If

                    zzz = 0

                    For y = nextpage To nextpage + gintPageYobiSu - 1
                        z = y
                        If z > gintDay Then Exit For
                        zzz = zzz + 1
                        For w = 1 To gintHour
                            BKDDHH = (z - 1) * 8 + w
                            ' Teacher slots read InTeach2020 with the same Sentaku threshold as
                            ' classes.
                            If InTeach2020(x).DDHH(z)(w).intHOPT(1) > 29 Then
                                ZCNT = 1
                            Else
                                ZCNT = 0
                            End If
                            NxClass = InTeach2020(x).DDHH(z)(w).intNum(1)
                            BKKnum = InTeach2020(x).DDHH(z)(w).intKnum(1)
                            st = fstrKakuStar(InTeach2020(x).DDHH(z)(w).intHOPT(1))
                            MAXS = sItteModosiTZN(ZCNT + 1, NxClass, 0, z, w, False, 0)
                            FontBI(MAXS)
                            ' gintTPflg maps teacher-view items to lines: 1 lesson or Sentaku
                            ' name, 2 class, 3 JUGYO name or JName, 4 room.
                            For ii = 1 To 4
                                If gintTPflg(1) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * py
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)

                                    If ZCNT = 1 And gintSenflg = 1 Then
                                        ' The teacher view passes item codes 2, 3 and 4 to
                                        ' subSenPRN, with 1 and the teacher index x as the last
                                        ' arguments.
                                        Call subSenPRN(PPEV, gintzahyoY + 2, NxClass, 2, BKKnum, 1, x)
                                    ElseIf ZCNT = 1 Then
                                        Call prnSColorSet(g, NxClass)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Sentaku(NxClass).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Sentaku(NxClass).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Sentaku(NxClass).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    Else
                                        Call prnLColorSet(g, JUGYO(NxClass).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Lesson(JUGYO(NxClass).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Lesson(JUGYO(NxClass).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Lesson(JUGYO(NxClass).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                If gintTPflg(2) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * py
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    If ZCNT = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, NxClass, 3, BKKnum, 1, x)
                                    ElseIf ZCNT = 1 Then
                                        ' Here the matching member is the one whose teacher is x,
                                        ' again taking only the first with "○" at BKKnum.
                                        For k = 1 To Sentaku(NxClass).intCRLTMAX
                                            If Sentaku(NxClass).CRLT(k).intT = x And Mid(Sentaku(NxClass).CRLT(k).jFlg, BKKnum, 1) = "○" Then
                                                Call prnCColorSet(g, Sentaku(NxClass).CRLT(k).intC)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        g.DrawString(fstrMoji(Class_Renamed(Sentaku(NxClass).CRLT(k).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        g.DrawString(fstrMoji(Class_Renamed(Sentaku(NxClass).CRLT(k).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        g.DrawString(fstrMoji(Class_Renamed(Sentaku(NxClass).CRLT(k).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnCColorSet(g, JUGYO(NxClass).CRLT(0).intC)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Class_Renamed(JUGYO(NxClass).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Class_Renamed(JUGYO(NxClass).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Class_Renamed(JUGYO(NxClass).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                If gintTPflg(4) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * py
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    If ZCNT = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, NxClass, 4, BKKnum, 1, x)
                                    ElseIf ZCNT = 1 Then
                                        For k = 1 To Sentaku(NxClass).intCRLTMAX
                                            If Sentaku(NxClass).CRLT(k).intT = x And Mid(Sentaku(NxClass).CRLT(k).jFlg, BKKnum, 1) = "○" Then
                                                Call prnRColorSet(g, Sentaku(NxClass).CRLT(k).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        g.DrawString(fstrMoji(Room(Sentaku(NxClass).CRLT(k).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        g.DrawString(fstrMoji(Room(Sentaku(NxClass).CRLT(k).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        g.DrawString(fstrMoji(Room(Sentaku(NxClass).CRLT(k).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnRColorSet(g, JUGYO(NxClass).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Room(JUGYO(NxClass).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Room(JUGYO(NxClass).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Room(JUGYO(NxClass).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                If gintTPflg(3) = ii Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * py
                                    PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * ii + 1 + gintzahyoY
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(g, st)
                                    If ZCNT = 1 Then
                                        For k = 1 To Sentaku(NxClass).intCRLTMAX
                                            If Sentaku(NxClass).CRLT(k).intT = x And Mid(Sentaku(NxClass).CRLT(k).jFlg, BKKnum, 1) = "○" Then
                                                Call prnJColorSet(g, Sentaku(NxClass).CRLT(k).intC, Sentaku(NxClass).CRLT(k).intR, Sentaku(NxClass).CRLT(k).intL, Sentaku(NxClass).CRLT(k).intT)
                                                g.DrawString(fstrMoji(Sentaku(NxClass).JName(k), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnJColorSet(g, JUGYO(NxClass).CRLT(0).intC, JUGYO(NxClass).CRLT(0).intR, JUGYO(NxClass).CRLT(0).intL, JUGYO(NxClass).CRLT(0).intT)
                                        g.DrawString(fstrMoji(JUGYO(NxClass).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                            Next
                            ' Same style reset as in the class loop.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(FontStyle.Bold And CInt(gstrRFontBold)) Or Math.Abs(FontStyle.Italic And CInt(gstrRFontItalic)), FontStyle))
                            If gintPrintNaname = 0 Then
                                If Teach(x).iOPT.iNM(z, w) = 0 Or Teach(x).iOPT.iNM(z, w) >= 90 Then
                                    g.DrawLine(PPen, (gintzahyoX * gintLetters + 2) * py + kaishiSNG.Width, (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * w + gintzahyoY * 2 + kaishiSNG.Height, (gintzahyoX * gintLetters + 2) * (py + 1) + kaishiSNG.Width, (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * (w + 1) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next
                    Next
                Next
            End If
            ' Marks the end of a day block, so the next block's first column starts a new page.
            NewF = True
        Next
' Reached after all blocks, or on an early stop from the page-range checks.
hehe:
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            ' The comment's y uses zzz and w as the loops last left them. After a completed period
            ' loop w is gintHour + 1, so the comment lands two rows below the last period of the
            ' last day drawn. After an early stop, the values come from the last column drawn.
            PrintXY.Y = (zzz - 1) * (gintzahyoY * pas + 2) * gintHour + (gintzahyoY * pas + 2) * (w + 1) + gintzahyoY + gintzahyoY + 1
            PrintXY.X = kaishiSNG.Width
            g.DrawString(gstrCMT, PFont, System.Drawing.Brushes.Black, PrintXY.X, PrintXY.Y)
        End If

        ' sEndDOC is skipped on every path that leaves through Exit Sub before this point.
        Call sEndDOC(PPEV)
        ' Only real printing shows the completion message; previews end silently.
        If gintPrinter = True Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub
ErrHand:
        ' Retry resumes at the statement that raised the error; Cancel exits without calling
        ' sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo ErrEnd

        End Select
        Exit Sub
ErrEnd:
    End Sub
End Module

' Prints a timetable overview for the selected classes, with classes as columns and each day's
' periods as stacked row blocks. It first works out how many item lines each period cell needs,
' which sets how many days and class columns fit on a page. It then loops over blocks of days and
' over the selected classes, starting a new page when the columns run out or a new day block
' begins. Cell content comes from either the Sentaku or the JUGYO table. Print-range checks and
' preview limits can jump straight to the closing comment and end-of-document step.
Imports BelneDex.Define
Partial Module prin
    '

#Region " 変数定義 "
#End Region

    ''' <summary>
    ''' Uses shared module state throughout: PFont, PBrush, PPen, PrintXY, kaishiSNG and the gint*
    ''' settings. Page progress lives in gintPrintPage, which is reset here, so each call restarts
    ''' page counting at 1.
    ''' </summary>
    Public Sub prnClsKekaRanT(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        ' Index 0 of WKintPrnOptClass holds the count of selected classes, and entries 1..count
        ' hold their class indexes. cnsLNO and cnsNNO index gintCPflg.
        Const cnsTNO As Integer = 0
        Const cnsLNO As Integer = 1
        Const cnsNNO As Integer = 3
        Dim i, j, k, l, m, n As Integer, icol As Integer, iup As Integer, strWK As String
        Dim jw As Integer, kw As Integer
        Dim CDOWA As Integer, DDOWA As Integer, EDOWA As Integer, JDOWA As Integer, RDOWA As Integer
        Dim ECS As Integer, EDS As Integer, OCS As Integer, ODS As Integer, yCS As Integer, yDS As Integer
        Dim ICP As Integer, JCP As Integer, JSMCP As Integer, JEMCP As Integer, KSMCP As Integer
        Dim EDM As Integer, EDH As Integer, strKyuka As String, strCName As String
        Dim iKyuka As Integer, intDay As Integer, tPage As Integer, tNum As Integer
        Dim g As System.Drawing.Graphics
        g = PPEV.Graphics
        On Error GoTo ErrorHandling
        Dim ifSIZ As Single
        ' The starting font size is saved so PFont can be put back if prnInit fails.
        ifSIZ = PFont.Size
        gintPrintPage = 1
        JCP = 0
        For OCS = 1 To 4
            ' A VB comparison gives True = -1, so subtracting it adds 1 for each set flag. With
            ' flags (2,0,1,3), JCP becomes 3. JCP is the number of item lines in every period
            ' cell.
            JCP = JCP - (gintCPflg(OCS) > 0)
        Next OCS
        tNum = WKintPrnOptClass(cnsTNO).iNum
        ' In fit-to-page or fit-to-width mode, prnITIRANSizeT receives the class count and the
        ' line count. Otherwise the fixed font size gintRFontSize is used.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            Call prnITIRANSizeT(tNum, JCP, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If
        icol = prnInit(PPEV)
        ' A nonzero return from prnInit ends the job before anything is drawn, with the font
        ' restored to its saved size.
        If icol <> 0 Then
            PFont = New System.Drawing.Font(PFont.FontFamily, ifSIZ, PFont.Style)
            Exit Sub
        End If
        PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        ' Days per page is the printable height divided by one day block. The printable height is
        ' the page height minus the margin scaled by 0.127, the header lines and two more lines. A
        ' day block is gintHour slots of (gintzahyoY*JCP + 2) each. Int truncates the result, and
        ' the next two lines clamp it to 1..gintDay.
        gintPageYobiSu = Int((PPEV.PageBounds.Height - gintRPriterTateyo / 0.127F - gintzahyoY * JCP - gintzahyoY * 2) / (gintzahyoY * JCP + 2) / gintHour)
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageYobiSu > gintDay Then gintPageYobiSu = gintDay
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Each class column is gintzahyoX*gintLetters + 2 wide, and one column is subtracted
            ' for the left label column. In fit mode CInt rounds to nearest instead of truncating.
            ' A quotient of 5.6 gives 5 classes here but only 4 in the Int branch below.
            gintPageClsSu = CInt((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - gintzahyoX * 3 - 1) / (gintzahyoX * gintLetters + 2)) - 1
        Else
            gintPageClsSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - gintzahyoX * 3 - 1) / (gintzahyoX * gintLetters + 2)) - 1
        End If
        If gintPageClsSu = 0 Then gintPageClsSu = 1
        ' iup = 1 marks that a new day block has started and must open a new page. jw = 0 marks
        ' that no page has been started yet.
        iup = 0
        jw = 0
        ' Each pass covers gintPageYobiSu consecutive days, starting at day l.
        For l = 1 To gintDay Step gintPageYobiSu
            kw = 0
            If WKintPrnOptClass(cnsTNO).iNum > 0 Then
                For j = 1 To WKintPrnOptClass(cnsTNO).iNum
                    PBrush = Brushes.Black
                    icol = WKintPrnOptClass(j).iNum
                    PBrush = Brushes.Black
                    ' kw is the column slot on the current page. Slot 0 is left for labels, so
                    ' classes start at 1.
                    kw = kw + 1
                    ' The first class on the first page only draws the header for day 1. Every
                    ' later class breaks the page when its slot exceeds gintPageClsSu or a new day
                    ' block has begun.
                    If jw = 1 Then
                        If gintPageClsSu < kw Or iup = 1 Then

                            '
                            ' ヘッダ部出力。改ページ。
                            '================================================================================
                            NewP = NewPage(PPEV, g)
                            ' If NewPage reports no further page while printing a page range,
                            ' printing past gintPrintToPage finishes via MultiWaku. In preview,
                            ' the job finishes only on the last page (gintMAXPage); otherwise the
                            ' sub returns so the caller can request the next page.
                            If NewP = False And gintPrinter = True And gintPrintRange = System.Drawing.Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then GoTo MultiWaku
                            ElseIf NewP = False And gintPrinter = False Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo MultiWaku
                                Else
                                    Exit Sub
                                End If
                            End If

                            ECS = prnInit(PPEV)
                            PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            iup = 0
                            ' The class that triggered the break becomes column 1 of the new page,
                            ' and the header is redrawn starting from day l.
                            kw = 1
                            Call subHutoCls(j)
                            Call prnClsKekaRanTM(PPEV, l)
                            '================================================================================
                        End If
                    Else
                        jw = 1
                        Call subHutoCls(j)
                        Call prnClsKekaRanTM(PPEV, 1)
                    End If

                    PrintXY.X = (gintzahyoX * gintLetters + 2) * kw + 1
                    Call prnCColorSet(g, icol)
                    ifSIZ = PFont.Size
                    ' gintprnRYAKUM picks one of three stored name forms (0, 1 or 2). Any other
                    ' value leaves strCName as it was.
                    Select Case gintprnRYAKUM
                        Case 0
                            strCName = Trim$(Class_Renamed(icol).strName)
                        Case 1
                            strCName = Trim$(Class_Renamed(icol).strName1)
                        Case 2
                            strCName = Trim$(Class_Renamed(icol).strName2)
                    End Select
                    If gintLetters < Len(strCName) Then PFont = New System.Drawing.Font(PFont.FontFamily, ifSIZ * gintLetters / Len(strCName), PFont.Style)
                    ' With three or more item lines the class name drops one line, leaving room
                    ' above it. The strZoku3 line below follows the same rule through 3 - (JCP >
                    ' 2).
                    If JCP > 2 Then
                        PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                    Else
                        PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                    End If
                    PrintXY = PrintXY + kaishiSNG
                    g.DrawString(strCName, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PFont = New System.Drawing.Font(PFont.FontFamily, ifSIZ, PFont.Style)
                    ' The second header line (strZoku3) is printed only when cells have at least
                    ' two item lines.
                    If JCP > 1 Then

                        PrintXY.X = (gintzahyoX * gintLetters + 2) * kw + 1
                        PrintXY.Y = gintzahyoY * (3 - (JCP > 2)) + 2 - (PFont.Size - ifSIZ) * 1
                        PrintXY = PrintXY + kaishiSNG
                        If gintLetters < Len(Trim$(Class_Renamed(icol).strZoku3)) Then PFont = New System.Drawing.Font(PFont.FontFamily, ifSIZ * gintLetters / Len(Trim$(Class_Renamed(icol).strZoku3)), PFont.Style)
                        g.DrawString(Trim$(Class_Renamed(icol).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)

                    End If
                    PFont = New System.Drawing.Font(PFont.FontFamily, ifSIZ, PFont.Style)
                    PBrush = Brushes.Black
                    k = 0

                    ' k counts day rows within the block. The block may run past gintDay in the
                    ' last pass, and those extra days are skipped.
                    For m = l To l + gintPageYobiSu - 1
                        n = m
                        If n > gintDay Then
                            Exit For
                        End If
                        k = k + 1
                        For i = 1 To gintHour
                            tPage = (n - 1) * 8 + i
                            ' An intHOPT(1) value above 29 means EDM indexes the Sentaku table;
                            ' otherwise EDM indexes JUGYO. EDH + 1 passes this choice to
                            ' sItteModosiTZN.
                            If Define2.InClass2020(icol).DDHH(n)(i).intHOPT(1) > 29 Then
                                EDH = 1
                            Else
                                EDH = 0
                            End If
                            EDM = Define2.InClass2020(icol).DDHH(n)(i).intNum(1)
                            ' iKyuka is used as a character position into each Sentaku entry's
                            ' jFlg string. A "○" at that position marks the entry as active for
                            ' this cell.
                            iKyuka = Define2.InClass2020(icol).DDHH(n)(i).intKnum(1)
                            strKyuka = fstrKakuStar(Define2.InClass2020(icol).DDHH(n)(i).intHOPT(1))
                            CDOWA = ItteModosi.sItteModosiTZN(EDH + 1, EDM, 0, n, i, False, 0)
                            ' The value from sItteModosiTZN goes to FontBI before any item of this
                            ' cell is drawn.
                            Call FontBI(CDOWA)
                            ' ECS walks the four item lines of a cell. An item is drawn on line
                            ' ECS only when its gintCPflg value equals ECS, so a flag of 0 is
                            ' never drawn. Flag 1 is the lesson, 2 the teacher, 4 the room and 3
                            ' the class-lesson name.
                            For ECS = 1 To 4
                                If gintCPflg(cnsLNO) = ECS Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * kw + 1
                                    ' Y offset is day row + period slot + header + line. Example:
                                    ' gintzahyoY 10, JCP 2, gintHour 6, k 2, i 3, ECS 1 gives
                                    ' 1*22*6 + 22*3 + 10 + 10 + 1 = 219, before adding kaishiSNG.
                                    PrintXY.Y = (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i) + gintzahyoY + gintzahyoY * ECS + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(g, strKyuka)
                                    ' When gintSenflg is 1, Sentaku cells are handed to subSenPRN
                                    ' with an item code (2 here, 1 for teacher, 4 for room). These
                                    ' codes do not follow the gintCPflg indexes.
                                    If EDH = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, EDM, 2, iKyuka, 3, icol)
                                    Else
                                        If EDH = 1 Then
                                            Call prnSColorSet(g, EDM)
                                            ' gintprnRYAKU chooses the name form for cell items
                                            ' just as gintprnRYAKUM does for class headers, and
                                            ' fstrMoji fits each name to gintLetters.
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    g.DrawString(fstrMoji(Sentaku(EDM).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    g.DrawString(fstrMoji(Sentaku(EDM).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    g.DrawString(fstrMoji(Sentaku(EDM).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        Else
                                            Call prnLColorSet(g, JUGYO(EDM).CRLT(0).intL)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    g.DrawString(fstrMoji(Lesson(JUGYO(EDM).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    g.DrawString(fstrMoji(Lesson(JUGYO(EDM).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    g.DrawString(fstrMoji(Lesson(JUGYO(EDM).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                If gintCPflg(2) = ECS Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * kw + 1
                                    PrintXY.Y = (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i) + gintzahyoY + gintzahyoY * ECS + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(g, strKyuka)
                                    'gintSenflg:1=1段印字
                                    If EDH = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, EDM, 1, iKyuka, 3, icol)
                                    Else
                                        If EDH = 1 Then
                                            ' Only the first Sentaku entry for this class that is
                                            ' active at iKyuka is printed. If none matches, the
                                            ' line stays blank apart from the star mark.
                                            For OCS = 1 To Sentaku(EDM).intCRLTMAX
                                                If Sentaku(EDM).CRLT(OCS).intC = icol And Mid$(Sentaku(EDM).CRLT(OCS).jFlg, iKyuka, 1) = "○" Then
                                                    Call prnTColorSet(g, Sentaku(EDM).CRLT(OCS).intT)
                                                    Select Case gintprnRYAKU
                                                        Case 0
                                                            g.DrawString(fstrMoji(Teach(Sentaku(EDM).CRLT(OCS).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 1
                                                            g.DrawString(fstrMoji(Teach(Sentaku(EDM).CRLT(OCS).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 2
                                                            g.DrawString(fstrMoji(Teach(Sentaku(EDM).CRLT(OCS).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    End Select
                                                    Exit For
                                                End If
                                            Next OCS
                                        Else
                                            Call prnTColorSet(g, JUGYO(EDM).CRLT(0).intT)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    g.DrawString(fstrMoji(Teach(JUGYO(EDM).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    g.DrawString(fstrMoji(Teach(JUGYO(EDM).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    g.DrawString(fstrMoji(Teach(JUGYO(EDM).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                If gintCPflg(4) = ECS Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * kw + 1
                                    PrintXY.Y = (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i) + gintzahyoY + gintzahyoY * ECS + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(g, strKyuka)
                                    If EDH = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, EDM, 4, iKyuka, 3, icol)
                                    Else
                                        If EDH = 1 Then
                                            For OCS = 1 To Sentaku(EDM).intCRLTMAX
                                                If Sentaku(EDM).CRLT(OCS).intC = icol And Mid$(Sentaku(EDM).CRLT(OCS).jFlg, iKyuka, 1) = "○" Then
                                                    Call prnRColorSet(g, Sentaku(EDM).CRLT(OCS).intR)
                                                    Select Case gintprnRYAKU
                                                        Case 0
                                                            g.DrawString(fstrMoji(Room(Sentaku(EDM).CRLT(OCS).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 1
                                                            g.DrawString(fstrMoji(Room(Sentaku(EDM).CRLT(OCS).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 2
                                                            g.DrawString(fstrMoji(Room(Sentaku(EDM).CRLT(OCS).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    End Select
                                                    Exit For
                                                End If
                                            Next OCS
                                        Else
                                            Call prnRColorSet(g, JUGYO(EDM).CRLT(0).intR)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    g.DrawString(fstrMoji(Room(JUGYO(EDM).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    g.DrawString(fstrMoji(Room(JUGYO(EDM).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    g.DrawString(fstrMoji(Room(JUGYO(EDM).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                PBrush = Brushes.Black
                                ' The class-lesson name line has no gintSenflg branch. Sentaku
                                ' cells always print the matching entry's JName directly.
                                If gintCPflg(cnsNNO) = ECS Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * kw + 1
                                    PrintXY.Y = (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i) + gintzahyoY + gintzahyoY * ECS + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(g, strKyuka)
                                    If EDH = 1 Then
                                        For OCS = 1 To Sentaku(EDM).intCRLTMAX
                                            If Sentaku(EDM).CRLT(OCS).intC = icol And Mid$(Sentaku(EDM).CRLT(OCS).jFlg, iKyuka, 1) = "○" Then
                                                Call prnJColorSet(g, Sentaku(EDM).CRLT(OCS).intC, Sentaku(EDM).CRLT(OCS).intR, Sentaku(EDM).CRLT(OCS).intL, Sentaku(EDM).CRLT(OCS).intT)
                                                g.DrawString(fstrMoji(Sentaku(EDM).JName(OCS), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next OCS
                                    Else
                                        Call prnJColorSet(g, JUGYO(EDM).CRLT(0).intC, JUGYO(EDM).CRLT(0).intR, JUGYO(EDM).CRLT(0).intL, JUGYO(EDM).CRLT(0).intT)
                                        g.DrawString(fstrMoji(JUGYO(EDM).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                            Next ECS
                            Dim oldCellFont As System.Drawing.Font = PFont
                            ' The cell font is rebuilt from the configured bold and italic
                            ' settings. Masking with 1 and 2 maps them onto FontStyle.Bold and
                            ' FontStyle.Italic, and Math.Abs keeps a -1 (True) flag from turning
                            ' into a negative mask. The replaced font is disposed.
                            PFont = New System.Drawing.Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(1 And gstrRFontBold) Or Math.Abs(2 And gstrRFontItalic), System.Drawing.FontStyle))
                            oldCellFont.Dispose()
                            If gintPrintNaname = 0 Then
                                ' When diagonals are enabled (gintPrintNaname 0), a slot whose iNM
                                ' value is 0 or at least 90 is crossed from its top-left corner to
                                ' the top of the next slot one column to the right.
                                If Class_Renamed(icol).iOPT.iNM(n, i) = 0 Or Class_Renamed(icol).iOPT.iNM(n, i) >= 90 Then
                                    g.DrawLine(PPen, (gintzahyoX * gintLetters + 2) * kw + kaishiSNG.Width, (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i) + gintzahyoY * 2 + kaishiSNG.Height, (gintzahyoX * gintLetters + 2) * (kw + 1) + kaishiSNG.Width, (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i + 1) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next i
                    Next m
                Next j
            End If
            ' Set after every day block, so the first class of the next block forces a new page.
            iup = 1
        Next l
' A normally finished loop leaves i at gintHour + 1. The comment therefore lands one slot below
' the last period of the last day row drawn.
MultiWaku:
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            PrintXY.Y = (k - 1) * (gintzahyoY * JCP + 2) * gintHour + (gintzahyoY * JCP + 2) * (i) + gintzahyoY + gintzahyoY + 1
            PrintXY.X = kaishiSNG.Width
            g.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        ' sEndDOC runs on every completed path, including early jumps out of the page loop.
        Call sEndDOC(PPEV)
        PBrush = Brushes.Black
        If gintPrinter = True Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub

ErrorHandling:
        ' Retry re-executes the statement that failed. Cancel leads to PrinternoButton, which
        ' returns in both of its branches.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel
                GoTo PrinternoButton
            Case MsgBoxResult.Retry
                Resume
        End Select

        Exit Sub
PrinternoButton:
        If gintPrinter = True Then
        Else
            Exit Sub
        End If

    End Sub
End Module

' Draws a class timetable overview onto print pages. Each selected class gets a block of rows
' showing, for every day and period, the lesson, teacher, room and class-lesson names it has in
' those slots, with days running across the page. prnClsKekaRan first settles the font, then works
' out how many days fit across a page and how many class blocks fit down it. It then walks day
' blocks and classes, calling NewPage, prnInit and prnClsKekaRanM whenever a new page and its
' header are needed. State moves through module-level fields such as PFont, PBrush, PrintXY,
' gintPrintPage and the page-capacity counts, which this routine recomputes before drawing. It
' finishes with the optional comment text and sEndDOC, and a printer-error handler lets the user
' retry the failed statement or cancel.
Partial Module prin

    Public Sub prnClsKekaRan(ByRef PPEV As Printing.PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim myFor As Integer
        Dim myForC As Integer
        Dim iNUM As Integer

        Dim gPrint As Graphics

        gPrint = PPEV.Graphics

        ' Clears any error handler that was active on entry, then installs this routine's own
        ' retry/cancel handler.
        On Error GoTo 0
        On Error GoTo ErrHandler

        Dim myFontSize1 As Single
        ' Keeps the entry font size so it can be restored when prnInit fails, and later serves as
        ' the base size when a long name shrinks the font.
        myFontSize1 = PFont.Size

        ' Page counting restarts at 1 on every call, and NewPage compares it against
        ' gintPrintToPage and gintMAXPage.
        gintPrintPage = 1
        Dim byori As String
        Dim myForQ As Integer
        Dim gintCMTCN As Integer
        gintCMTCN = 0
        ' Counts how many of the four content flags are positive: CShort(True) is -1, so
        ' subtracting it adds one. With flags (1,2,0,3) the result is 3, and each class block is
        ' then 3 text rows tall.
        For myFor = 1 To 4
            gintCMTCN = gintCMTCN - CShort(gintCPflg(myFor) > 0)
        Next
        myForQ = WKintPrnOptClass(0).iNum
        ' With page or width fitting switched on, PrnItiranSize chooses gintIFontSize from the
        ' class count and the row count. Otherwise the user's fixed font size gintRFontSize is
        ' used.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            PrnItiranSize(myForQ, gintCMTCN, PPEV)

        Else
            gintIFontSize = gintRFontSize
        End If

        Dim ierr As Integer
        ierr = prnInit(PPEV)
        ' On a non-zero result from prnInit, PFont is reset to the entry size and nothing is
        ' drawn.
        If ierr <> 0 Then
            PFont = New Font(PFont.FontFamily, myFontSize1, PFont.Style)
            Exit Sub
        End If

        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Days per page: the printable width (page width minus the margin divided by 0.127,
            ' minus the class-name column of gintzahyoX*gintLetters) is divided by the cell width
            ' plus 2, then by the periods per day. For example, width 827, margin 0, gintzahyoX
            ' 10, gintLetters 4 and gintHour 6 gives (827-40)/42/6 = 3.12, so 3 days.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - gintzahyoX * gintLetters) / (gintzahyoX * gintLetters + 2) / Define.gintHour)
        Else
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - gintzahyoX * gintLetters) / (gintzahyoX * gintLetters + 2) / Define.gintHour)''\\\ColB
        End If
        ' A page narrower than one day's cells still gets one day, so the Step in the day loop
        ' below is never 0.
        If gintPageYobiSu = 0 Then
            gintPageYobiSu = 1
        End If

        ' Class blocks per page: the height left after the margin and four header rows is divided
        ' by the block height (gintzahyoY*gintCMTCN+2), and one block is held back. The result has
        ' a floor of 1.
        gintPageClsSu = CInt(Int((PPEV.PageBounds.Height - gintRPriterTateyo / 0.127F - gintzahyoY * 4 - 1) / (gintzahyoY * gintCMTCN + 2)) - 1)
        If gintPageClsSu = 0 Then
            gintPageClsSu = 1
        End If


        ' Page1 becomes 1 after each day block, forcing the next block onto a new page. NewPage1
        ' stays 0 only until the first class, which skips NewPage because the first page is
        ' already open.
        Dim Page1 As Integer
        Dim myFor3 As Integer

        Page1 = 0
        Dim NewPage1 As Integer
        NewPage1 = 0
        ' Outer loop over day blocks of gintPageYobiSu days. Inside it every selected class is
        ' printed for those days before the next block begins.
        For ClsDay = 1 To Define.gintDay Step gintPageYobiSu


            PBrush = Brushes.Black

            Dim myForZ As Integer
            myFor3 = 0
            myForZ = WKintPrnOptClass(0).iNum
            For myForC = 1 To myForZ
                iNUM = WKintPrnOptClass(myForC).iNum

                ' myFor3 is the class block's row on the current page. It is reset to 1 when a new
                ' page starts.
                myFor3 = myFor3 + 1
                If NewPage1 = 1 Then
                    ' A new page is started when the rows are full or when a new day block begins.
                    If gintPageClsSu < myFor3 Or Page1 = 1 Then
                        NewP = NewPage(PPEV, gPrint)
                        ' When NewPage returns False while printing, a page range stops the job
                        ' once the page number passes the last requested page. In preview, the job
                        ' finishes only at the last page, and otherwise the routine returns
                        ' without the end-of-document step.
                        If Not NewP And gintPrinter = True Then '++++++++++ADD ON 20081202
                            If gintPrintRange = Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then
                                    GoTo FinPrint
                                End If
                            End If
                        ElseIf Not NewP And gintPrinter = False Then
                            If gintPrintPage = gintMAXPage Then
                                GoTo FinPrint
                            Else
                                Exit Sub
                            End If
                        End If
                        Dim wid As Integer
                        wid = prnInit(PPEV)
                        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                        PrintXY.X = 0
                        PrintXY.Y = 0
                        Page1 = 0
                        myFor3 = 1
                        Call subHutoCls(myForC)
                        Call prnClsKekaRanM(PPEV, ClsDay, WKintPrnOptClass(0).iNum)
                    End If
                Else
                    NewPage1 = 1
                    Call subHutoCls(myForC)
                    Call prnClsKekaRanM(PPEV, 1, WKintPrnOptClass(0).iNum)
                End If
                PrintXY.X = 1

                Call prnCColorSet(gPrint, iNUM)
                myFontSize1 = PFont.Size
                Dim ciRYAKU As String
                Select Case gintprnRYAKUM
                    Case 0 : ciRYAKU = Trim(Define.Class_Renamed(iNUM).strName)
                    Case 1 : ciRYAKU = Trim(Define.Class_Renamed(iNUM).strName1)
                    Case 2 : ciRYAKU = Trim(Define.Class_Renamed(iNUM).strName2)
                End Select
                ' A name longer than gintLetters is drawn in a smaller font in proportion. For
                ' example, size 9 with 4 letters and a 6-character name gives size 6.
                If gintLetters < Len(Trim(ciRYAKU)) Then
                    PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(ciRYAKU), PFont.Style)
                End If
                ' Subtracting the size change lowers a shrunk name: going from 9 to 6 adds 3 to Y,
                ' which keeps it near the baseline of normal-size text.
                PrintXY.Y = myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY * 2 + 1 - (PFont.Size - myFontSize1) * 1
                PrintXY = PrintXY + kaishiSNG  '\\\ColB
                gPrint.DrawString(ciRYAKU, PFont, PBrush, PrintXY.X, PrintXY.Y)
                PFont = New Font(PFont.FontFamily, myFontSize1, PFont.Style)

                ' With more than one content row, the class's strZoku3 text goes on the second
                ' line of the name column. PFont was reset just before this, so the
                ' size-correction term here is zero.
                If gintCMTCN > 1 Then
                    PrintXY.X = 1
                    PrintXY.Y = myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY * 3 + 1 - (PFont.Size - myFontSize1) * 1
                    PrintXY = PrintXY + kaishiSNG  '\\\ColB
                    If gintLetters < Len(Trim(Define.Class_Renamed(iNUM).strZoku3)) Then
                        PFont = New Font(PFont.FontFamily, myFontSize1 * gintLetters / Len(Trim(Define.Class_Renamed(iNUM).strZoku3)), PFont.Style)
                    End If
                    gPrint.DrawString(Trim(Define.Class_Renamed(iNUM).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                PFont = New Font(PFont.FontFamily, myFontSize1, PFont.Style)

                PBrush = Brushes.Black


                Dim myFor1 As Integer
                Dim myFor2 As Integer
                Dim myFor2Z As Integer
                Dim myForD As Integer
                Dim k As Integer

                Dim myFor1z As Integer
                myFor1 = 0
                ' myFor1 counts the day's column within the page, and days past gintDay in the
                ' last block are skipped.
                myFor1z = ClsDay + gintPageYobiSu - 1
                For myForD = ClsDay To myFor1z
                    k = myForD
                    If k > Define.gintDay Then
                        Exit For
                    End If
                    myFor1 = myFor1 + 1
                    myFor2Z = Define.gintHour
                    For myFor2 = 1 To myFor2Z
                        Dim jj As Integer
                        jj = (k - 1) * 8 + myFor2

                        Dim ItteFlg As Integer
                        ' An intHOPT(1) above 29 marks the slot as holding a Sentaku entry. In
                        ' that case K2 indexes Define.Sentaku instead of Define.JUGYO in every
                        ' branch below.
                        If InClass2020(iNUM).DDHH(k)(myFor2).intHOPT(1) > 29 Then
                            ItteFlg = 1
                        Else
                            ItteFlg = 0
                        End If

                        Dim K2 As Integer
                        K2 = InClass2020(iNUM).DDHH(k)(myFor2).intNum(1)
                        Dim KS As Integer
                        KS = InClass2020(iNUM).DDHH(k)(myFor2).intKnum(1)
                        byori = fstrKakuStar(InClass2020(iNUM).DDHH(k)(myFor2).intHOPT(1))
                        Dim A4 As Integer
                        A4 = sItteModosiTZN(ItteFlg + 1, K2, 0, k, myFor2, False, 0)

                        Call FontBI(CShort(A4))
                        Dim myFor9 As Integer
                        myFor9 = gintCMTCN
                        ' Each of the four content kinds is drawn on the row whose position equals
                        ' its gintCPflg value. A flag of 0 never matches because myFor7 starts at
                        ' 1, so that kind is left out.
                        For myFor7 = 1 To myFor9
                            If gintCPflg(1) = myFor7 Then
                                ' Cell X is the day offset plus the period offset. For example, a
                                ' cell width of 42, gintPrnHmax 6, the second day and period 3
                                ' give 1*42*6 + 42*3 = 378, before kaishiSNG is added.
                                PrintXY.X = (myFor1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * myFor2
                                PrintXY.Y = myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY + gintzahyoY * myFor7 + 1
                                PrintXY = PrintXY + kaishiSNG  '\\\ColB
                                subPrnStar(gPrint, byori)
                                ' For a Sentaku slot with gintSenflg 1, subSenPRN draws the
                                ' content with kind code 2 here. Teacher and room use codes 1 and
                                ' 4 below.
                                If ItteFlg = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, gintzahyoY + 2, K2, 2, KS, 3, iNUM)
                                ElseIf ItteFlg = 1 Then
                                    prnSColorSet(gPrint, K2)
                                    Select Case gintprnRYAKU
                                        Case 0 : gPrint.DrawString(fstrMoji(Define.Sentaku(K2).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1 : gPrint.DrawString(fstrMoji(Define.Sentaku(K2).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2 : gPrint.DrawString(fstrMoji(Define.Sentaku(K2).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                Else
                                    prnLColorSet(gPrint, Define.JUGYO(K2).CRLT(0).intL)
                                    Select Case gintprnRYAKU
                                        Case 0 : gPrint.DrawString(fstrMoji(Define.Lesson(Define.JUGYO(K2).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1 : gPrint.DrawString(fstrMoji(Define.Lesson(Define.JUGYO(K2).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2 : gPrint.DrawString(fstrMoji(Define.Lesson(Define.JUGYO(K2).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If

                            If gintCPflg(2) = myFor7 Then
                                PrintXY.X = (myFor1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * myFor2
                                PrintXY.Y = myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY + gintzahyoY * myFor7 + 1
                                PrintXY = PrintXY + kaishiSNG  '\\\ColB
                                subPrnStar(gPrint, byori)
                                If ItteFlg = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, gintzahyoY + 2, K2, 1, KS, 3, iNUM)
                                ElseIf ItteFlg = 1 Then
                                    Dim myFor4 As Integer
                                    myFor4 = Define.Sentaku(K2).intCRLTMAX
                                    ' Only the first CRLT entry of this class whose jFlg character
                                    ' at position KS is "○" is printed. If no entry matches, the
                                    ' cell stays empty on this row.
                                    For myFor = 1 To myFor4
                                        If Define.Sentaku(K2).CRLT(myFor).intC = iNUM And Mid(Define.Sentaku(K2).CRLT(myFor).jFlg, KS, 1) = "○" Then
                                            prnTColorSet(gPrint, Define.Sentaku(K2).CRLT(myFor).intT)
                                            Select Case gintprnRYAKU
                                                Case 0 : gPrint.DrawString(fstrMoji(Define.Teach(Define.Sentaku(K2).CRLT(myFor).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1 : gPrint.DrawString(fstrMoji(Define.Teach(Define.Sentaku(K2).CRLT(myFor).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2 : gPrint.DrawString(fstrMoji(Define.Teach(Define.Sentaku(K2).CRLT(myFor).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnTColorSet(gPrint, Define.JUGYO(K2).CRLT(0).intT)
                                    Select Case gintprnRYAKU
                                        Case 0 : gPrint.DrawString(fstrMoji(Define.Teach(Define.JUGYO(K2).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1 : gPrint.DrawString(fstrMoji(Define.Teach(Define.JUGYO(K2).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2 : gPrint.DrawString(fstrMoji(Define.Teach(Define.JUGYO(K2).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If


                            If gintCPflg(4) = myFor7 Then
                                PrintXY.X = (myFor1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * myFor2
                                PrintXY.Y = myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY + gintzahyoY * myFor7 + 1
                                PrintXY = PrintXY + kaishiSNG  '\\\ColB
                                subPrnStar(gPrint, byori)
                                If ItteFlg = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, gintzahyoY + 2, K2, 4, KS, 3, iNUM)
                                ElseIf ItteFlg = 1 Then
                                    Dim myFor4 As Integer
                                    myFor4 = Define.Sentaku(K2).intCRLTMAX
                                    For myFor = 1 To myFor4
                                        If Define.Sentaku(K2).CRLT(myFor).intC = iNUM And Mid(Define.Sentaku(K2).CRLT(myFor).jFlg, KS, 1) = "○" Then
                                            prnRColorSet(gPrint, Define.Sentaku(K2).CRLT(myFor).intR)
                                            Select Case gintprnRYAKU
                                                Case 0 : gPrint.DrawString(fstrMoji(Define.Room(Define.Sentaku(K2).CRLT(myFor).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1 : gPrint.DrawString(fstrMoji(Define.Room(Define.Sentaku(K2).CRLT(myFor).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2 : gPrint.DrawString(fstrMoji(Define.Room(Define.Sentaku(K2).CRLT(myFor).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnRColorSet(gPrint, Define.JUGYO(K2).CRLT(0).intR)
                                    Select Case gintprnRYAKU
                                        Case 0 : gPrint.DrawString(fstrMoji(Define.Room(Define.JUGYO(K2).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1 : gPrint.DrawString(fstrMoji(Define.Room(Define.JUGYO(K2).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2 : gPrint.DrawString(fstrMoji(Define.Room(Define.JUGYO(K2).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If
                            ' The brush is reset to black after teacher and room colouring, before
                            ' the class-lesson row sets its own colour.
                            PBrush = Brushes.Black
                            If gintCPflg(3) = myFor7 Then
                                PrintXY.X = (myFor1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * myFor2
                                PrintXY.Y = myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY + gintzahyoY * myFor7 + 1
                                PrintXY = PrintXY + kaishiSNG  '\\\ColB
                                subPrnStar(gPrint, byori)
                                ' A Sentaku slot prints the JName of the matching CRLT entry, with
                                ' no subSenPRN branch for this kind. A regular slot prints the
                                ' JUGYO name coloured by its first CRLT entry.
                                If ItteFlg = 1 Then
                                    Dim myFor4 As Integer
                                    myFor4 = Define.Sentaku(K2).intCRLTMAX
                                    For myFor = 1 To myFor4
                                        If Define.Sentaku(K2).CRLT(myFor).intC = iNUM And Mid(Define.Sentaku(K2).CRLT(myFor).jFlg, KS, 1) = "○" Then
                                            prnJColorSet(gPrint, Define.Sentaku(K2).CRLT(myFor).intC, Define.Sentaku(K2).CRLT(myFor).intR, Define.Sentaku(K2).CRLT(myFor).intL, Define.Sentaku(K2).CRLT(myFor).intT)
                                            gPrint.DrawString(fstrMoji(Define.Sentaku(K2).JName(myFor), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnJColorSet(gPrint, Define.JUGYO(K2).CRLT(0).intC, Define.JUGYO(K2).CRLT(0).intR, Define.JUGYO(K2).CRLT(0).intL, Define.JUGYO(K2).CRLT(0).intT)
                                    gPrint.DrawString(fstrMoji(Define.JUGYO(K2).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If

                        Next
                        PFont = New Font(PFont.FontFamily, PFont.Size, FontStyle.Regular)
                        ' With gintPrintNaname 0, a diagonal stroke is drawn from the cell's
                        ' top-left to its bottom-right when the class's iNM value for that day and
                        ' period is 0 or above 89.
                        If gintPrintNaname = 0 Then
                            If Define.Class_Renamed(iNUM).iOPT.iNM(k, myFor2) = 0 Or Define.Class_Renamed(iNUM).iOPT.iNM(k, myFor2) > 89 Then

                                Call gPrint.DrawLine(PPen, (myFor1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * myFor2 + kaishiSNG.Width, myFor3 * (gintzahyoY * gintCMTCN + 2) + gintzahyoY * 2 + kaishiSNG.Height, (myFor1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (myFor2 + 1) + kaishiSNG.Width, (myFor3 + 1) * (gintzahyoY * gintCMTCN + 2) + gintzahyoY * 2 + kaishiSNG.Height)

                            End If
                        End If
                    Next
                Next

            Next
            ' Marks the day block as finished so the next block's first class triggers NewPage.
            Page1 = 1

        Next
FinPrint:

        ' The free comment gstrCMT is printed one row below the last drawn position, at the left
        ' offset, only when comments are on and gintKobetu is 0.
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            gPrint.DrawString("", PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            PrintXY.Y = PrintXY.Y + gintzahyoY + 1  '\\\ColB
            PrintXY.X = kaishiSNG.Width
            gPrint.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If

        Call sEndDOC(PPEV)

        PBrush = Brushes.Black

        If gintPrinter = True Then
            ' The "printing finished" message box appears only for real printing, not for preview.
            MsgBox("印刷が終了しました", , "印刷終了")
        End If
        Exit Sub

ErrHandler:
        Select Case (MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー"))
            Case MsgBoxResult.Retry
                ' Resume re-runs the statement that raised the error, so Retry repeats the failed
                ' drawing or printer call.
                Resume
            Case MsgBoxResult.Cancel
                ' Cancel leaves without calling sEndDOC or showing the finished message.
                GoTo ProcDone
        End Select
        Exit Sub
ProcDone:
        If gintPrinter = True Then
        End If

    End Sub

End Module

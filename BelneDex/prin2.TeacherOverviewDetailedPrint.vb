' Draws a detailed teacher timetable onto print pages. Each entry of WKPrnTable gets a block of
' rows, one row per enabled field, with one cell per day and hour and a closing column of hour
' totals. prnTeaKekaRanA first counts the enabled fields and sizes the font, then works out how
' many days fit across a page and how many teachers fit down it. It loops over day groups and,
' inside each, over teachers, calling prin.NewPage, prnInit and prnTeaKekaRanM for a fresh page
' when rows overflow or a new day group starts. The shared prin state (PFont, PrintXY, kaishiSNG)
' carries font and position between calls, so every draw step sets PrintXY first.
Option Explicit On

Imports System.Drawing.Printing


Partial Module prin2
    ''' <summary>
    ''' Set to 1 the first time the fit-to-page warning is considered; nothing in this routine
    ''' clears it, so the message box appears at most once while it stays set.
    ''' </summary>
    Dim TeaKekaRanAWarned As Integer
    Sub prnTeaKekaRanA(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim IdouBi As Integer
        Dim IdouJi As Integer
        Dim i As System.Drawing.Graphics
        i = PPEV.Graphics
        Dim fMovePage As Single
        Dim LessonL As Integer
        Dim LessonA As Integer
        Dim LessonOR As Integer
        Dim k As Integer
        Dim mm As Integer
        Dim iFlg As Integer
        Dim PageDay As Integer
        Dim x As Integer
        Dim y As Integer
        Dim cc As tblCRLTStar
        Dim StrPST As String
        ' Keeps the incoming font size so it can be restored if page setup fails; the same
        ' variable is later reused as the base size for shrinking long names.
        fMovePage = prin.PFont.Size
        sPTEAJCount(prin.WKintPrnOptTeach)
        ' The page counter starts at 1 here and is compared with gintPrintToPage and gintMAXPage
        ' after each prin.NewPage call.
        prin.gintPrintPage = 1

        LessonL = 0
        ' Counts how many of the four fields have a line position. Subtracting a True comparison
        ' adds 1, because True converts to -1. For example, flags 1, 2, 0, 3 give LessonL = 3.
        For iFlg = 1 To 4
            LessonL = LessonL - (prin.gintTPflg(iFlg) > 0)
        Next iFlg

        ' Element 0 holds the entry count. At this point LessonA is the total entry count, used
        ' for fit sizing and for the overflow warning; inside the loop it becomes the row slot on
        ' the current page.
        LessonA = WKPrnTable(0).iNum

        If prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1 Then
            prin.prnTITIRANSize(LessonA, LessonL, PPEV)
        Else
            prin.gintIFontSize = prin.gintRFontSize
        End If
        ' A nonzero return from prnInit abandons the print and puts the font back to the saved
        ' size.
        If prin.prnInit(PPEV) <> 0 Then
            prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, fMovePage, prin.PFont.Style)
            Exit Sub
        End If
        ' The font is rebuilt at the chosen size multiplied by PMRacio, and every later reset on a
        ' new page repeats this formula.
        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, (prin.gintIFontSize * prin.PMRacio), prin.PFont.Style)
        CountTjikan()

        If prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1 Then
            ' Days per page: the page width, less both scaled margins and two columns of cell
            ' width (gintzahyoX * gintLetters each), divided by one cell width plus 2 and by
            ' gintPrnHmax, truncated by Int.
            prin.gintPageYobiSu = Int((PPEV.PageBounds.Width - prin.gintRPriterYokoyo * 2 / 0.254 - prin.gintzahyoX * prin.gintLetters * 2) / (prin.gintzahyoX * prin.gintLetters + 2) / prin.gintPrnHmax)
        Else
            prin.gintPageYobiSu = Int((PPEV.PageBounds.Width - prin.gintRPriterYokoyo * 2 / 0.254 - prin.gintzahyoX * prin.gintLetters * 2) / (prin.gintzahyoX * prin.gintLetters + 2) / prin.gintPrnHmax)
        End If
        ' A zero result would make the day loop's Step zero, so at least one day per page is kept.
        If prin.gintPageYobiSu = 0 Then prin.gintPageYobiSu = 1
        If prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1 Then
            ' Teachers per page: the height, less both scaled margins, three header rows and 1,
            ' divided by one teacher block (gintzahyoY * LessonL + 2), minus 1. The fit branch
            ' rounds with CInt, while the other branch truncates with Int.
            prin.gintPageTeaSu = CInt((PPEV.PageBounds.Height - prin.gintRPriterTateyo * 2 / 0.254 - prin.gintzahyoY * 3 - 1) / (prin.gintzahyoY * LessonL + 2)) - 1
        Else
            prin.gintPageTeaSu = Int((PPEV.PageBounds.Height - prin.gintRPriterTateyo * 2 / 0.254 - prin.gintzahyoY * 3 - 1) / (prin.gintzahyoY * LessonL + 2)) - 1
        End If
        '
        If prin.gintPageTeaSu = 0 Then prin.gintPageTeaSu = 1
        ' The warning is raised only in fit mode and only when the entries exceed one page. The
        ' message box itself is skipped when width fitting is on.
        If TeaKekaRanAWarned = 0 And LessonA > prin.gintPageTeaSu And (prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1) Then
            TeaKekaRanAWarned = 1
            If prin.gintWidthSizeFlg = 0 Then
                MsgBox("文字サイズが小さくなりすぎるために、１ページに収めることができません。", MsgBoxStyle.Exclamation)
            End If
        End If

        Dim j As Integer
        Dim i1 As Integer
        Dim t As Integer
        Dim m As Integer

        ' t marks that the first page header has been drawn. j forces a page break when a new day
        ' group begins.
        t = 0
        j = 0
        ' Caps days per page at the total number of days, so a single group covers every day when
        ' they all fit.
        If prin.gintPageYobiSu > gintDay Then prin.gintPageYobiSu = gintDay


        Dim AAA As String = ""
        ' Each pass prints one group of days for all teachers. For example, gintDay = 6 with 3
        ' days per page gives passes at PageDay 1 and 4.
        For PageDay = 1 To gintDay Step prin.gintPageYobiSu
            LessonA = 0
            If WKPrnTable(0).iNum > 0 Then
                ''=================================================================
                For k = 1 To WKPrnTable(0).iNum
                    LessonOR = WKPrnTable(k).iNum
                    LessonA = LessonA + 1
                    ' After the first header, a new page starts when the next row would exceed
                    ' gintPageTeaSu or when j marks a new day group. For the very first entry,
                    ' only the header for day 1 is drawn.
                    If t = 1 Then
                        If prin.gintPageTeaSu < LessonA Or j = 1 Then
                            NewP = prin.NewPage(PPEV, i)
                            ' When NewPage returns False, printer output stops past the requested
                            ' last page. Preview output ends at the PrintEnd footer on the last
                            ' page, and otherwise leaves the routine.
                            If Not NewP Then
                                If prin.gintPrinter Then
                                    If prin.gintPrintRange = PrintRange.SomePages Then
                                        If prin.gintPrintPage > prin.gintPrintToPage Then GoTo PrintEnd
                                    End If
                                Else
                                    If prin.gintPrintPage = prin.gintMAXPage Then GoTo PrintEnd
                                    Exit Sub
                                End If
                            End If
                            If prin.prnInit(PPEV) <> 0 Then
                                Exit Sub
                            End If
                            prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, (prin.gintIFontSize * prin.PMRacio), prin.PFont.Style)
                            prin.PrintXY.X = 0            ' ＸとＹを0にする
                            prin.PrintXY.Y = 0
                            j = 0
                            ' The entry that triggered the break becomes row 1 on the new page,
                            ' and its header uses the current PageDay.
                            LessonA = 1
                            prin.SubHutoAll(k)
                            prin.prnTeaKekaRanM(PPEV, PageDay, WKPrnTable(0).iNum)
                        End If
                    Else
                        t = 1
                        prin.SubHutoAll(k)
                        prin.prnTeaKekaRanM(PPEV, 1, WKPrnTable(0).iNum)
                    End If
                    '-----------授業時間---------
                    If LessonA = 1 Or WKPrnTable(k).iCNT = 1 Then
                        prin.PrintXY.X = 1
                        prin.prnTColorSet(i, LessonOR)
                        fMovePage = prin.PFont.Size
                        Select Case prin.gintprnRYAKUM
                            Case 0
                                AAA = Trim(Teach(LessonOR).strName)
                            Case 1
                                AAA = Trim(Teach(LessonOR).strName1)
                            Case 2
                                AAA = Trim(Teach(LessonOR).strName2)
                        End Select

                        ' Names longer than gintLetters shrink the font in proportion. For
                        ' example, size 10, 4 letters and a 5-character name give size 8.
                        If prin.gintLetters < Len(AAA) Then prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, (fMovePage * prin.gintLetters / Len(AAA)), prin.PFont.Style)
                        ' Subtracting the size change moves smaller text down. In the example
                        ' above, shrinking from 10 to 8 adds 2 to Y.
                        prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 2 + 1 - (prin.PFont.Size - fMovePage) * 1
                        prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                        i.DrawString(AAA, prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, fMovePage, prin.PFont.Style)

                        If LessonL > 1 Then
                            prin.PrintXY.X = 1
                            ' The second line holds strZoku3. The font was restored just before
                            ' this step, so the size correction here is zero.
                            prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 3 + 1 - (prin.PFont.Size - fMovePage) * 1
                            prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                            If prin.gintLetters < Len(Trim(Teach(LessonOR).strZoku3)) Then prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, (fMovePage * prin.gintLetters / Len(Trim(Teach(LessonOR).strZoku3))), prin.PFont.Style)
                            i.DrawString(Trim(Teach(LessonOR).strZoku3), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                        End If
                        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, fMovePage, prin.PFont.Style)
                        If LessonL > 1 Then
                            ' The totals column sits after all day columns of the page: 1 + days *
                            ' cell width * gintHour, plus one cell width, plus half of
                            ' (gintLetters - 1) character widths.
                            prin.PrintXY.X = 1 + prin.gintPageYobiSu * (prin.gintzahyoX * prin.gintLetters + 2) * gintHour + (prin.gintzahyoX * prin.gintLetters + 2) + prin.gintzahyoX * (prin.gintLetters - 1) / 2
                            prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 2 + 1
                            prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                            i.DrawString(prin.fstrMoji(Tjikan(LessonOR, 1), prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y) '時間の表示
                            ' The second total is printed with a leading "+" and only when it is
                            ' positive.
                            If Tjikan(LessonOR, 2) > 0 Then
                                prin.PrintXY.X = 1 + prin.gintPageYobiSu * (prin.gintzahyoX * prin.gintLetters + 2) * gintHour + (prin.gintzahyoX * prin.gintLetters + 2) + prin.gintzahyoX * (prin.gintLetters - 1) / 2
                                prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 3 + 1
                                prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                                i.DrawString("+" & prin.fstrMoji(Tjikan(LessonOR, 2), prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y) '時間の表示
                            End If
                        Else
                            ' With a single line per teacher, the Tjikan index 0 value is shown
                            ' instead of the index 1 and 2 pair.
                            prin.PrintXY.X = 1 + prin.gintPageYobiSu * (prin.gintzahyoX * prin.gintLetters + 2) * gintHour + (prin.gintzahyoX * prin.gintLetters + 2) + prin.gintzahyoX * (prin.gintLetters - 1) / 2
                            prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 2 + 1
                            prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                            i.DrawString(prin.fstrMoji(Tjikan(LessonOR, 0), prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y) '時間の表示
                        End If

                    End If
                    '--------
                    i1 = 0
                    ' i1 is the day's column position within the page, and the loop stops early on
                    ' the last, shorter group.
                    For m = PageDay To PageDay + prin.gintPageYobiSu - 1
                        Dim yi As Integer
                        yi = m
                        If yi > gintDay Then Exit For
                        i1 = i1 + 1 ' １行１時間目から始まるとは限らない。範囲指定をする事があるから
                        For y = 1 To gintHour
                            Dim xi As Integer
                            xi = (yi - 1) * 8 + y
                            ' cc receives the lesson, class, room, teacher and star flag for this
                            ' day, hour and entry; it drives every field drawn below.
                            sPTEAJCRLT(yi, y, WKPrnTable(k), cc)
                            StrPST = cc.KakuFLG
                            mm = sItteModosiTZN(IdouBi + 1, IdouJi, 0, yi, y, False, 0)
                            FontBI(mm)
                            ' Each of the four fields is drawn on the line whose number matches
                            ' its gintTPflg value. Fields whose flag is 0 never match and so are
                            ' not drawn.
                            For x = 1 To LessonL
                                If prin.gintTPflg(1) = x Then
                                    prin.PrintXY.X = (i1 - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax + (prin.gintzahyoX * prin.gintLetters + 2) * y + 1
                                    ' The row Y is LessonA * block height + gintzahyoY * (x + 1) +
                                    ' 1. For example, gintzahyoY 10, LessonL 3, LessonA 2 and x 1
                                    ' give 64 + 20 + 1 = 85.
                                    prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY + prin.gintzahyoY * x + 1
                                    prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                                    prin.subPrnStar(i, StrPST)
                                    prin.prnLColorSet(i, cc.intL)
                                    Select Case prin.gintprnRYAKU
                                        '科目
                                        Case 0
                                            i.DrawString(prin.fstrMoji(Lesson(cc.intL).strName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                        Case 1
                                            i.DrawString(prin.fstrMoji(Lesson(cc.intL).strName1, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                        Case 2
                                            i.DrawString(prin.fstrMoji(Lesson(cc.intL).strName2, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    End Select
                                End If
                                '学年
                                If prin.gintTPflg(2) = x Then
                                    prin.PrintXY.X = (i1 - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax + (prin.gintzahyoX * prin.gintLetters + 2) * y + 1
                                    prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY + prin.gintzahyoY * x + 1
                                    prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                                    prin.subPrnStar(i, StrPST)
                                    prin.prnCColorSet(i, cc.intC)
                                    Select Case prin.gintprnRYAKU
                                        '学年
                                        Case 0
                                            i.DrawString(prin.fstrMoji(Class_Renamed(cc.intC).strName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                        Case 1
                                            i.DrawString(prin.fstrMoji(Class_Renamed(cc.intC).strName1, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                        Case 2
                                            i.DrawString(prin.fstrMoji(Class_Renamed(cc.intC).strName2, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    End Select
                                End If
                                If prin.gintTPflg(4) = x Then
                                    prin.PrintXY.X = (i1 - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax + (prin.gintzahyoX * prin.gintLetters + 2) * y + 1
                                    prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY + prin.gintzahyoY * x + 1
                                    prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                                    prin.subPrnStar(i, StrPST)
                                    prin.prnRColorSet(i, cc.intR)
                                    Select Case prin.gintprnRYAKU
                                        '教室
                                        Case 0
                                            i.DrawString(prin.fstrMoji(Room(cc.intR).strName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                        Case 1
                                            i.DrawString(prin.fstrMoji(Room(cc.intR).strName1, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                        Case 2
                                            i.DrawString(prin.fstrMoji(Room(cc.intR).strName2, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    End Select
                                End If
                                If prin.gintTPflg(3) = x Then
                                    prin.PrintXY.X = (i1 - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax + (prin.gintzahyoX * prin.gintLetters + 2) * y + 1
                                    prin.PrintXY.Y = LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY + prin.gintzahyoY * x + 1
                                    prin.PrintXY = prin.PrintXY + prin.kaishiSNG
                                    prin.subPrnStar(i, StrPST)
                                    ' This field's colour depends on class, room, lesson and
                                    ' teacher together, and its text is cc.sName rather than a
                                    ' name table lookup.
                                    prin.prnJColorSet(i, cc.intC, cc.intR, cc.intL, cc.intT)
                                    i.DrawString(prin.fstrMoji(cc.sName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                End If

                            Next x

                            ' Rebuilds the font at its current point size with only the configured
                            ' bold and italic bits; FontStyle uses Bold = 1 and Italic = 2.
                            prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, prin.PFont.SizeInPoints, CType(Math.Abs(1 And prin.gstrRFontBold) Or Math.Abs(2 And prin.gstrRFontItalic), System.Drawing.FontStyle))
                            '斜線
                            If prin.gintPrintNaname = 0 Then
                                ' The diagonal runs from the cell's top-left corner to the
                                ' top-left corner of the next cell and row. It is drawn only when
                                ' diagonals are enabled and the teacher's iNM value for this day
                                ' and hour is 0 or above 89.
                                If Teach(LessonOR).iOPT.iNM(yi, y) = 0 Or Teach(LessonOR).iOPT.iNM(yi, y) > 89 Then
                                    i.DrawLine(prin.PPen, (i1 - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax + (prin.gintzahyoX * prin.gintLetters + 2) * y + prin.kaishiSNG.Width, LessonA * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 2 + prin.kaishiSNG.Height, (i1 - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax + (prin.gintzahyoX * prin.gintLetters + 2) * (y + 1) + prin.kaishiSNG.Width, (LessonA + 1) * (prin.gintzahyoY * LessonL + 2) + prin.gintzahyoY * 2 + prin.kaishiSNG.Height)
                                End If
                            End If
                        Next y
                    Next m
                Next k
                '=================================================================
            End If
            ' Set after each day group, so the first teacher of the next group opens a new page.
            j = 1 '改ページ
        Next PageDay
PrintEnd:
        ' The comment line goes one text row below the last drawn position, at the left margin,
        ' and is skipped when gintKobetu is nonzero.
        If prin.gintCMTFlg = 1 AndAlso prin.gintKobetu = 0 Then
            i.DrawString("", prin.PFont, System.Drawing.Brushes.Black, prin.PrintXY.X, prin.PrintXY.Y)
            prin.PrintXY.Y = prin.PrintXY.Y + prin.gintzahyoY + 1         ' Ｙ座標に文字の高さ＋１足す
            prin.PrintXY.X = prin.kaishiSNG.Width
            i.DrawString(prin.gstrCMT, prin.PFont, System.Drawing.Brushes.Black, prin.PrintXY.X, prin.PrintXY.Y)
        End If

        ' sEndDOC runs on both normal completion and the PrintEnd jump; the completion message
        ' appears only for printer output.
        prin.sEndDOC(PPEV)
        If prin.gintPrinter Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub
PrintErr:
        ' Retry resumes at the statement that raised the error; Cancel leaves the routine when
        ' printing to the printer.
        Select Case MsgBox(prin.printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")

            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                If prin.gintPrinter Then Exit Sub
        End Select

    End Sub

End Module

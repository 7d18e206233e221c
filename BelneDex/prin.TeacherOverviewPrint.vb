' Prints the teacher timetable overview. Each selected teacher gets one block of rows, and the
' week is split into groups of days, each group starting on a new page. Each cell shows the
' subject, class, room or lesson name in the rows chosen by gintTPflg. prnTeaKekaRan sizes the
' font and works out how many days and teachers fit on a page. It then walks day groups, teachers,
' days and periods, calling subHutoTea and prnTeaKekaRanM for each page header, and NewPage and
' prnInit when a page fills. Layout lives in shared module state (PFont, PBrush, PrintXY,
' kaishiSNG, the gint page counters), so each DrawString depends on the font and brush left by the
' calls before it.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports BelneDex.Define
Imports BelneDex.Define2
Imports BelneDex.ItteModosi

Partial Module prin
    ''' <summary>
    ''' Set to 1 the first time the too-many-teachers check fires and never reset in this code, so
    ''' the warning appears at most once while the module lives.
    ''' </summary>
    Dim TeaKekaRanWarned As Integer
    ''' <summary>
    ''' Draws the whole teacher overview through the Graphics of PPEV; ViewPage is not read here.
    ''' Returns early when prnInit fails, or in preview when NewPage yields False before the last
    ''' page.
    ''' </summary>
    Public Sub prnTeaKekaRan(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)
        Dim Draw As System.Drawing.Graphics
        Draw = PPEV.Graphics
        Dim NO, X As Integer
        Dim WFontS As Single
        Dim strWork As String
        Dim ii, nn, kk, iik, jjk As Integer
        Dim ss As Integer
        Dim strHOPT As String

        On Error GoTo 0

        ' Keeps the incoming font size, so the early exit below can restore it and shrunk names
        ' can be reset to it later.
        WFontS = PFont.Size
        gintPrintPage = 1  'ﾍﾟｰｼﾞ数
        Dim P1, maxi As Integer

        ' P1 counts how many of the four row fields are on, which is the number of rows per
        ' teacher. A True comparison is -1 in VB, so subtracting it adds one: flags 1, 2, 0, 3
        ' give P1 = 3.
        P1 = 0  '同時授業数
        For ss = 1 To 4
            P1 = P1 - (gintTPflg(ss) > 0)
        Next ss
        ' maxi is the number of selected teachers; entries 1 to iNum of WKintPrnOptTeach hold
        ' their Teach indexes.
        maxi = WKintPrnOptTeach(0).iNum
        ' With page or width fitting on, prnTITIRANSize picks the font size for maxi teachers of
        ' P1 rows each; otherwise the user's print font size is used unchanged.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then prnTITIRANSize(maxi, P1, PPEV) Else gintIFontSize = gintRFontSize

        '初期設定関数
        If prnInit(PPEV) <> 0 Then
            ' On a failed start, the font is put back to its incoming size before leaving.
            PFont = New Font(PFont.FontFamily, WFontS, PFont.Style)
            Exit Sub
        End If

        ' All layout below uses this font, with gintIFontSize scaled by PMRacio.
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

        ' Runs before the teacher loop that reads Tjikan for the hours totals.
        CountTjikan()

        Dim tb, tbb, CRLT As Integer
        Dim intHOPT As Integer
        Dim Hpoint, intActN As Integer
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Days per page are the page width, minus both margins (mm divided by 0.254 gives
            ' hundredths of an inch), minus the two-cell name column, divided by one cell plus its
            ' 2-unit gap, divided by periods per day. For example 827 - 78.7 - 60 = 688.3, then
            ' /32 = 21.5, then /7 = 3.07, which Int truncates to 3 days.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo * 2 / 0.254 - gintzahyoX * gintLetters * 2) / (gintzahyoX * gintLetters + 2) / gintPrnHmax)
        Else
            ' Same formula as the fitting branch, so days per page do not depend on the fitting
            ' flags.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo * 2 / 0.254 - gintzahyoX * gintLetters * 2) / (gintzahyoX * gintLetters + 2) / gintPrnHmax)
        End If
        ' A page narrower than one day still gets one day, which keeps the Step of the day-group
        ' loop above 0.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Teachers per page is the usable height, less three header rows and 1 unit, divided
            ' by one teacher block (P1 rows plus a 2-unit gap), minus one. With 1169 - 78.7 - 48 -
            ' 1 = 1041.3 and blocks of 34 this is 30.6. CInt here rounds it to 31, giving 30,
            ' while Int in the other branch truncates to 30, giving 29.
            gintPageTeaSu = CInt((PPEV.PageBounds.Height - gintRPriterTateyo * 2 / 0.254 - gintzahyoY * 3 - 1) / (gintzahyoY * P1 + 2)) - 1
        Else
            gintPageTeaSu = Int((PPEV.PageBounds.Height - gintRPriterTateyo * 2 / 0.254 - gintzahyoY * 3 - 1) / (gintzahyoY * P1 + 2)) - 1
        End If
        ' At least one teacher per page, so the page-break test below can be met.
        If gintPageTeaSu = 0 Then gintPageTeaSu = 1

        ' TeaKekaRanWarned is module level, so this warning shows at most once while TeaKekaRanWarned stays 1. It is skipped
        ' when width fitting is on.
        If TeaKekaRanWarned = 0 And maxi > gintPageTeaSu And (gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1) Then
            TeaKekaRanWarned = 1
            If gintWidthSizeFlg = 0 Then
                MsgBox("文字サイズが小さくなりすぎるために、１ページに収めることができません。", MsgBoxStyle.Exclamation)
            End If
        End If

        ' RFDsw is set to 1 at the end of each day group, which forces the first teacher of the
        ' next group onto a new page.
        Dim RFDsw As Integer
        RFDsw = 0
        ' PrintHukuSen stays 0 only until the first teacher. That teacher uses the page prnInit
        ' already began instead of calling NewPage.
        Dim PrintHukuSen As Integer: PrintHukuSen = 0

        Dim Hukuswork As Integer
        ' Day groups: with gintDay 5 and 3 days a page, Hukuswork takes 1 and 4, and the inner day
        ' loop stops after day 5.
        If gintPageYobiSu > gintDay Then gintPageYobiSu = gintDay
        For Hukuswork = 1 To gintDay Step gintPageYobiSu
            PBrush = Brushes.Black   '黒塗り
            ' CRLT is the teacher's slot on the current page, counted from 1. The block's top edge
            ' is CRLT * (gintzahyoY * P1 + 2), so slot 0 is left for the header rows.
            CRLT = 0
            If WKintPrnOptTeach(0).iNum > 0 Then
                For X = 1 To WKintPrnOptTeach(0).iNum
                    NO = WKintPrnOptTeach(X).iNum
                    CRLT = CRLT + 1

                    If PrintHukuSen = 1 Then
                        ' A new page starts when this teacher would fall past the last slot, or
                        ' when a new day group begins.
                        If gintPageTeaSu < CRLT Or RFDsw = 1 Then
                            NewP = NewPage(PPEV, Draw)
                            ' When printing a page range, pages after gintPrintToPage are not
                            ' produced; control jumps straight to the comment and end-of-document
                            ' step.
                            If NewP = False AndAlso gintPrinter = True AndAlso gintPrintRange = System.Drawing.Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then
                                    GoTo prnTeaKekaRan_Cmt
                                End If
                            ElseIf NewP = False AndAlso gintPrinter = False Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo prnTeaKekaRan_Cmt
                                End If
                                Exit Sub
                            End If
                            If prnInit(PPEV) <> 0 Then Exit Sub
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            RFDsw = 0
                            ' The teacher takes slot 1 of the fresh page, and the header is drawn
                            ' for the current day group.
                            CRLT = 1
                            subHutoTea(X)
                            prnTeaKekaRanM(PPEV, Hukuswork, WKintPrnOptTeach(0).iNum)
                        End If
                    Else
                        PrintHukuSen = 1
                        subHutoTea(X)
                        ' The first page begins at day 1, which is also Hukuswork on the first
                        ' pass.
                        prnTeaKekaRanM(PPEV, 1, WKintPrnOptTeach(0).iNum)
                    End If

                    PrintXY.X = 1   '最初の行
                    prnTColorSet(Draw, NO)
                    WFontS = PFont.Size

                    Select Case gintprnRYAKUM
                        Case 0 : strWork = Trim(Teach(NO).strName)
                        Case 1 : strWork = Trim(Teach(NO).strName1)
                        Case 2 : strWork = Trim(Teach(NO).strName2)
                    End Select

                    ' A name longer than gintLetters characters gets a proportionally smaller
                    ' font: 6 characters in a 4-letter cell at 12 points gives 8 points.
                    If gintLetters < Len(strWork) Then PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(strWork), PFont.Style)
                    ' Subtracting (PFont.Size - WFontS) moves a shrunk name down by the size it
                    ' lost, 4 in the example above.
                    PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY * 2 + 1 - (PFont.Size - WFontS) * 1
                    PrintXY = PrintXY + kaishiSNG
                    Draw.DrawString(strWork, PFont, PBrush, PrintXY.X, PrintXY.Y)

                    If P1 > 1 Then
                        ' The font is reset first, so the name's shrinking does not carry into
                        ' strZoku3, which follows the same fitting rule on the second row.
                        PFont = New Font(PFont.FontFamily, WFontS, PFont.Style)
                        PrintXY.X = 1   '2行目
                        PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY * 3 + 1 - (PFont.Size - WFontS) * 1
                        PrintXY = PrintXY + kaishiSNG
                        If gintLetters < Len(Trim(Teach(NO).strZoku3)) Then PFont = New Font(PFont.FontFamily, WFontS * gintLetters / Len(Trim(Teach(NO).strZoku3)), PFont.Style)
                        Draw.DrawString(Trim(Teach(NO).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    ' Every later cell of this teacher is drawn at the base size.
                    PFont = New Font(PFont.FontFamily, WFontS, PFont.Style)
                    PBrush = Brushes.Black   '黒塗り

                    '時間
                    If P1 > 1 Then
                        ' The hours total sits right of the last day column. Its X is days per
                        ' page times cells per day, plus one cell, plus half of (gintLetters - 1)
                        ' character widths.
                        PrintXY.X = 1 + gintPageYobiSu * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                        PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY * 2 + 1
                        PrintXY = PrintXY + kaishiSNG
                        ' With two or more rows, Tjikan column 1 goes on the first row and column
                        ' 2, when positive, on the second row with a '+'. With a single row,
                        ' column 0 is printed.
                        Draw.DrawString(fstrMoji(Tjikan(NO, 1), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        If Tjikan(NO, 2) > 0 Then
                            PrintXY.X = 1 + gintPageYobiSu * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                            PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY * 3 + 1
                            PrintXY = PrintXY + kaishiSNG
                            Draw.DrawString("+" & fstrMoji(Tjikan(NO, 2), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        PrintXY.X = 1 + gintPageYobiSu * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                        PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY * 2 + 1
                        PrintXY = PrintXY + kaishiSNG
                        Draw.DrawString(fstrMoji(Tjikan(NO, 0), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    ' ii is the 1-based column of the day within this page and sets X; kk is the
                    ' real day index used to read timetable data.
                    ii = 0

                    For iik = Hukuswork To Hukuswork + gintPageYobiSu - 1
                        kk = iik
                        ' The last day group may hold fewer days than gintPageYobiSu.
                        If kk > gintDay Then Exit For
                        ii = ii + 1
                        For jjk = 1 To gintHour
                            nn = (kk - 1) * 8 + jjk

                            '1行目に書きます
                            If InTeach2020(NO).DDHH(kk)(jjk).intHOPT(1) > 29 Then intHOPT = 1 Else intHOPT = 0
                            Hpoint = InTeach2020(NO).DDHH(kk)(jjk).intNum(1)

                            intActN = InTeach2020(NO).DDHH(kk)(jjk).intKnum(1)  '行事のための活動番号

                            strHOPT = fstrKakuStar(InTeach2020(NO).DDHH(kk)(jjk).intHOPT(1))

                            tb = sItteModosiTZN(intHOPT + 1, Hpoint, 0, kk, jjk, False, 0)

                            ' The value from sItteModosiTZN goes to FontBI before any row of this
                            ' cell is drawn. The font it leaves is replaced after the row loop.
                            Call FontBI(tb)
                            ' Row tbb draws the field whose gintTPflg value equals tbb: index 1 is
                            ' subject, 2 class, 4 room and 3 lesson name. A field set to 0 matches
                            ' no row and is skipped.
                            For tbb = 1 To P1
                                If gintTPflg(1) = tbb Then
                                    '選択科目カ
                                    PrintXY.X = (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * jjk
                                    PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY + gintzahyoY * tbb + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(Draw, strHOPT)

                                    ' With gintSenflg 1, subSenPRN draws the selection cell
                                    ' itself. Its fourth argument is 2 here, 3 in the class row
                                    ' and 4 in the room row.
                                    If intHOPT = 1 And gintSenflg = 1 Then
                                        prnSColorSet(Draw, Hpoint)
                                        subSenPRN(PPEV, gintzahyoY + 2, Hpoint, 2, intActN, 1, NO)
                                    Else
                                        If intHOPT = 1 Then
                                            prnSColorSet(Draw, Hpoint)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    Draw.DrawString(fstrMoji(Sentaku(Hpoint).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    Draw.DrawString(fstrMoji(Sentaku(Hpoint).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    Draw.DrawString(fstrMoji(Sentaku(Hpoint).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        Else
                                            '科目
                                            prnLColorSet(Draw, JUGYO(Hpoint).CRLT(0).intL)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    Draw.DrawString(fstrMoji(Lesson(JUGYO(Hpoint).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    Draw.DrawString(fstrMoji(Lesson(JUGYO(Hpoint).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    Draw.DrawString(fstrMoji(Lesson(JUGYO(Hpoint).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                If gintTPflg(2) = tbb Then
                                    '組カ
                                    PrintXY.X = (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * jjk
                                    PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY + gintzahyoY * tbb + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(Draw, strHOPT)
                                    If intHOPT = 1 And gintSenflg = 1 Then
                                        subSenPRN(PPEV, gintzahyoY + 2, Hpoint, 3, intActN, 1, NO)
                                    Else
                                        If intHOPT = 1 Then
                                            ' Only the first CRLT entry that belongs to this
                                            ' teacher and has '○' at position intActN of jFlg is
                                            ' printed. If no entry matches, the cell stays empty.
                                            For ss = 1 To Sentaku(Hpoint).intCRLTMAX
                                                If Sentaku(Hpoint).CRLT(ss).intT = NO And Mid(Sentaku(Hpoint).CRLT(ss).jFlg, intActN, 1) = "○" Then
                                                    prnCColorSet(Draw, Sentaku(Hpoint).CRLT(ss).intC)
                                                    Select Case gintprnRYAKU
                                                        Case 0
                                                            Draw.DrawString(fstrMoji(Class_Renamed(Sentaku(Hpoint).CRLT(ss).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 1
                                                            Draw.DrawString(fstrMoji(Class_Renamed(Sentaku(Hpoint).CRLT(ss).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 2
                                                            Draw.DrawString(fstrMoji(Class_Renamed(Sentaku(Hpoint).CRLT(ss).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    End Select
                                                    Exit For
                                                End If
                                            Next ss
                                        Else
                                            ' A regular lesson takes its class from entry 0 of
                                            ' JUGYO's CRLT list; the room row below does the same.
                                            prnCColorSet(Draw, JUGYO(Hpoint).CRLT(0).intC)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    Draw.DrawString(fstrMoji(Class_Renamed(JUGYO(Hpoint).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    Draw.DrawString(fstrMoji(Class_Renamed(JUGYO(Hpoint).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    Draw.DrawString(fstrMoji(Class_Renamed(JUGYO(Hpoint).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If

                                If gintTPflg(4) = tbb Then
                                    '教室
                                    PrintXY.X = (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * jjk
                                    PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY + gintzahyoY * tbb + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    subPrnStar(Draw, strHOPT)
                                    If intHOPT = 1 And gintSenflg = 1 Then
                                        subSenPRN(PPEV, gintzahyoY + 2, Hpoint, 4, intActN, 1, NO)
                                    Else
                                        If intHOPT = 1 Then
                                            For ss = 1 To Sentaku(Hpoint).intCRLTMAX
                                                If Sentaku(Hpoint).CRLT(ss).intT = NO And Mid(Sentaku(Hpoint).CRLT(ss).jFlg, intActN, 1) = "○" Then
                                                    prnRColorSet(Draw, Sentaku(Hpoint).CRLT(ss).intR)
                                                    Select Case gintprnRYAKU
                                                        Case 0
                                                            Draw.DrawString(fstrMoji(Room(Sentaku(Hpoint).CRLT(ss).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 1
                                                            Draw.DrawString(fstrMoji(Room(Sentaku(Hpoint).CRLT(ss).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 2
                                                            Draw.DrawString(fstrMoji(Room(Sentaku(Hpoint).CRLT(ss).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    End Select
                                                    Exit For
                                                End If
                                            Next ss
                                        Else
                                            prnRColorSet(Draw, JUGYO(Hpoint).CRLT(0).intR)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    Draw.DrawString(fstrMoji(Room(JUGYO(Hpoint).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    Draw.DrawString(fstrMoji(Room(JUGYO(Hpoint).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    Draw.DrawString(fstrMoji(Room(JUGYO(Hpoint).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If

                                ' The brush goes back to black before the lesson-name row, whose
                                ' colour is then set by prnJColorSet.
                                PBrush = Brushes.Black
                                If gintTPflg(3) = tbb Then
                                    '基本
                                    PrintXY.X = (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * jjk
                                    PrintXY.Y = CRLT * (gintzahyoY * P1 + 2) + gintzahyoY + gintzahyoY * tbb + 1
                                    PrintXY = PrintXY + kaishiSNG
                                    subPrnStar(Draw, strHOPT)
                                    ' The lesson-name row has no gintSenflg branch. A selection
                                    ' slot prints JName of the first entry that matches this
                                    ' teacher and activity.
                                    If intHOPT = 1 Then
                                        For ss = 1 To Sentaku(Hpoint).intCRLTMAX
                                            If Sentaku(Hpoint).CRLT(ss).intT = NO And Mid(Sentaku(Hpoint).CRLT(ss).jFlg, intActN, 1) = "○" Then
                                                prnJColorSet(Draw, Sentaku(Hpoint).CRLT(ss).intC, Sentaku(Hpoint).CRLT(ss).intR, Sentaku(Hpoint).CRLT(ss).intL, Sentaku(Hpoint).CRLT(ss).intT)
                                                Draw.DrawString(fstrMoji(Sentaku(Hpoint).JName(ss), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next ss
                                    Else
                                        prnJColorSet(Draw, JUGYO(Hpoint).CRLT(0).intC, JUGYO(Hpoint).CRLT(0).intR, JUGYO(Hpoint).CRLT(0).intL, JUGYO(Hpoint).CRLT(0).intT)
                                        Draw.DrawString(fstrMoji(JUGYO(Hpoint).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                            Next tbb

                            ' Rebuilds the font from the global bold and italic settings, undoing
                            ' any style set for this cell.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, (If(gstrRFontBold, FontStyle.Bold, FontStyle.Regular) Or (If(gstrRFontItalic, FontStyle.Italic, FontStyle.Regular))))
                            If gintPrintNaname = 0 Then
                                ' When gintPrintNaname is 0 and iNM for this day and period is 0
                                ' or above 89, a diagonal runs from the cell's top-left corner to
                                ' the same height in the next teacher's block, one cell to the
                                ' right.
                                If Teach(NO).iOPT.iNM(kk, jjk) = 0 Or Teach(NO).iOPT.iNM(kk, jjk) > 89 Then
                                    Draw.DrawLine(PPen, (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * jjk + kaishiSNG.Width, CRLT * (gintzahyoY * P1 + 2) + gintzahyoY * 2 + kaishiSNG.Height, (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (jjk + 1) + kaishiSNG.Width, (CRLT + 1) * (gintzahyoY * P1 + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next jjk
                    Next iik
                Next X
            End If
            RFDsw = 1
        Next Hukuswork
prnTeaKekaRan_Cmt:
        ' Reached after the last day group or from the page-limit jumps. The comment line goes one
        ' row below the last text drawn, at the left margin, and only when gintKobetu is 0.
        If (gintCMTFlg = 1 And gintKobetu = 0) Then
            'コメント
            PrintXY.Y = PrintXY.Y + gintzahyoY + 1
            PrintXY.X = kaishiSNG.Width
            Draw.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        ' Each path that reaches this point ends the document here, before the completion message.
        Call sEndDOC(PPEV)
        PBrush = Brushes.Black   '黒塗り
        If gintPrinter = True Then
            ' The completion message appears only for real printing, not for preview.
            MsgBox("印刷が終了しました", , "印刷終了")
        End If
        Exit Sub
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel : GoTo prnTeaKekaRan_Exit
            Case MsgBoxResult.Retry : Resume
        End Select
        Exit Sub
prnTeaKekaRan_Exit:
        If gintPrinter = True Then
            Exit Sub
        End If
    End Sub

End Module

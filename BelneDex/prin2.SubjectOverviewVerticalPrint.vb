' Prints a timetable for each selected lesson, one lesson per column and each day as a block of
' hour rows, onto the page given by the print event. prnLsnKekaRanT works out how many day blocks
' and lesson columns fit on a page. It then walks day blocks, lessons, days, hours and sub-rows,
' drawing the teacher, class, room or subject name in each hour cell. It starts a new page through
' prin.NewPage when the columns run out or a new day block begins. Layout state is shared with the
' prin module through module-level globals such as PFont, PrintXY, kaishiSNG and the gint*
' settings.
Imports System.Drawing.Printing

Partial Module prin2

    ''' <summary>
    ''' Draws the whole report from one PrintPageEventArgs; ViewPage is not read here. Sub-rows
    ''' follow gintLPflg: entry 1 is teacher, 2 class, 3 subject and 4 room, and its value is the
    ''' sub-row (1 to 4) where that item goes, with 0 leaving it out.
    ''' </summary>
    Public Sub prnLsnKekaRanT(ByRef PPEV As Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        Dim gh As Graphics = PPEV.Graphics
        Dim i, k, n, intLFlg As Integer
        'エラー処理
        On Error GoTo prnErrHandler
        ' Starts the page counter at 1; the page-break checks below compare it with
        ' gintPrintToPage and gintMAXPage.
        gintPrintPage = 1
        Dim HutoSu As Integer
        Dim sOnT, cClsCnt As Integer
        Dim DAY As Integer

        Dim strLsnName As String
        Dim wkJName As Integer
        Dim T As Integer
        Dim dblFS As Single
        Dim L As Integer
        Dim LssNum, intPrintX As Integer
        Dim LineCount, lc As Integer
        dblFS = PFont.Size
        ' HutoSu ends as the number of gintLPflg entries above zero, because a VB True is -1. For
        ' example, flags 1, 2, 0, 3 give HutoSu = 3 sub-rows per hour cell.
        HutoSu = 0
        For k = 1 To 4
            HutoSu = HutoSu - (gintLPflg(k) > 0)
        Next
        ' LssNum is the count of selected lessons, kept in slot 0; their lesson indexes sit in
        ' slots 1 to LssNum.
        LssNum = WKintPrnOptLesson(0).iNum
        ' In fit-to-page or fit-to-width mode, prin.prnITIRANSizeT sizes the layout from the
        ' lesson count and sub-row count. Otherwise the report font size is used unchanged.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            prin.prnITIRANSizeT(LssNum, HutoSu, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If
        ' prnInit returns nonzero on failure. In that case PFont is rebuilt at the size captured
        ' on entry and the routine leaves without drawing.
        i = prnInit(PPEV)        'Graphics作成プロシージャで発生したエラー
        If i Then
            PFont = New Font(PFont.FontFamily, dblFS, PFont.Style)
            Exit Sub
        End If

        dblFS = PFont.Size
        ' Works out the days per page. It takes the page height, less both margins (the margin
        ' divided by 0.254 turns millimetres into the hundredths of an inch used by PageBounds)
        ' and the header rows, and divides by one day's height, (gintzahyoY*HutoSu+2)*gintHour.
        ' Example: height 1169, margin 10, gintzahyoY 20, HutoSu 3, gintHour 6 gives
        ' (1169-78.7-60-40)/372 = 2.66, so 2 days.
        gintPageYobiSu = Int((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - gintzahyoY * HutoSu - gintzahyoY * 2) / (gintzahyoY * HutoSu + 2) / gintHour)
        ' The result is clamped to at least one day and at most gintDay, so the day-block loop
        ' always advances.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageYobiSu > gintDay Then gintPageYobiSu = gintDay

        ' Works out the lesson columns per page: the usable width, less three cells, divided by
        ' one column width (gintzahyoX*gintLetters+2), minus one. The sizing mode rounds with
        ' CInt, while the normal mode truncates with Int.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            gintPageClsSu = CInt(((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * 3 - 1) / (gintzahyoX * (gintLetters) + 2))) - 1
        Else
            gintPageClsSu = Int(((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * 3 - 1) / (gintzahyoX * (gintLetters) + 2))) - 1
        End If

        If gintPageClsSu = 0 Then gintPageClsSu = 1

        Dim intAddFlg, intPageCls As Integer

        ' intAddFlg becomes 1 after a full pass over the lessons. The first lesson of the next day
        ' block then forces a new page.
        intAddFlg = 0     '追加授業があるかどうかのフラグ：0なし
        ' intPageCls stays 0 until the first lesson is printed. That lets the first header go on
        ' the current page without a page break.
        intPageCls = 0    '次のページの有無で改ページ
        ' Each pass covers gintPageYobiSu days. With 5 days and 2 per page, sOnT takes the values
        ' 1, 3 and 5.
        For sOnT = 1 To gintDay Step gintPageYobiSu
            cClsCnt = 0          '追加授業のカウンター
            If WKintPrnOptLesson(0).iNum > 0 Then
                For L = 1 To WKintPrnOptLesson(0).iNum
                    ' wkJName is the lesson index used for Lesson, InLesson2020 and colour
                    ' lookups.
                    wkJName = WKintPrnOptLesson(L).iNum

                    cClsCnt = cClsCnt + 1        '追加授業のカウンターをインクリメント
                    If intPageCls = 1 Then        '追加授業の中で改ページ
                        ' A break happens when this lesson would be past the last column, or when
                        ' a new day block has started.
                        If gintPageClsSu < cClsCnt Or intAddFlg = 1 Then
                            NewP = prin.NewPage(PPEV, gh)
                            ' If NewP is False while printing, a page-range job stops at prnLabel
                            ' once the counter is past gintPrintToPage.
                            If NewP = False And gintPrinter = True Then
                                If gintPrintRange = PrintRange.SomePages Then
                                    '指定ページ数印刷の場合、今回がページ最大数以上なら処理を抜ける
                                    If gintPrintPage > gintPrintToPage Then
                                        GoTo prnLabel
                                    End If
                                End If
                            ElseIf NewP = False And gintPrinter = False Then        'プレビュー画面で改ページを作成しようとしている
                                ' In preview, reaching gintMAXPage jumps to the closing steps. Any
                                ' other page returns at once without calling sEndDOC.
                                If gintPrintPage = gintMAXPage Then        'ページ最大数以上なら処理を抜ける
                                    GoTo prnLabel
                                End If
                                Exit Sub
                            End If

                            i = prnInit(PPEV)        'Graphics作成プロシージャで発生したエラー
                            ' After the break, the font is reset to the working size times
                            ' PMRacio, and the cursor goes back to the origin.
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0
                            intAddFlg = 0
                            ' The current lesson becomes column 1 of the new page. Its header is
                            ' drawn with the current day block's starting day.
                            cClsCnt = 1
                            '改ページで授業名の表示するために追加
                            Call subHutoLsn(L)
                            Call prnLsnKekaRanTM(PPEV, sOnT)
                        End If

                    Else
                        ' The first lesson draws the header on the current page, starting from day
                        ' 1.
                        intPageCls = 1
                        '追加授業を印刷したらtrue
                        Call subHutoLsn(L)
                        Call prnLsnKekaRanTM(PPEV, 1)
                    End If

                    ' Column X is the column width times the column number. Column numbers start
                    ' at 1, so one column width at the left stays clear of lesson text.
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cClsCnt + PPen.Width        'cClsCnt：何番目の追加授業かの変数
                    prin.prnLColorSet(gh, wkJName)        'Lessonの色
                    dblFS = PFont.Size

                    ' gintprnRYAKUM chooses which name variant is printed: 0 is strName, 1 is
                    ' strName1, and any other value is strName2.
                    Select Case gintprnRYAKUM        '内容を教師/学年組,ルーム　選択
                        Case 0
                            strLsnName = Trim(Lesson(wkJName).strName)
                        Case 1
                            strLsnName = Trim(Lesson(wkJName).strName1)
                        Case Else
                            strLsnName = Trim(Lesson(wkJName).strName2)
                    End Select
                    Dim intLLng As Integer
                    intLLng = Len(strLsnName)
                    ' A name longer than gintLetters shrinks the font by gintLetters/length. For
                    ' example, a 10.5-point font with 4 letters and a 6-character name gives 7
                    ' points. The font is restored right after drawing.
                    If gintLetters < intLLng Then
                        PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / intLLng, PFont.Style)
                    End If

                    ' The lesson name goes on header row 3 when there are more than two sub-rows,
                    ' and on row 2 otherwise. kaishiSNG then shifts it to the page's start point.
                    If HutoSu > 2 Then
                        PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                    Else
                        PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                    End If
                    PrintXY += kaishiSNG

                    gh.DrawString(strLsnName, PFont, PBrush, _
                    PrintXY.X, PrintXY.Y)
                    PFont = New Font(PFont.FontFamily, dblFS, PFont.Style)
                    ' With more than one sub-row, the room of the lesson is drawn one header row
                    ' below the name. It is shrunk the same way when it is too long.
                    If HutoSu > 1 Then
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * cClsCnt + PPen.Width
                        If HutoSu > 2 Then
                            PrintXY.Y = gintzahyoY * 4 + PPen.Width * 2
                        Else
                            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                        End If
                        If gintLetters < Len(Trim(Room(Lesson(wkJName).intRoom).strName)) Then
                            PFont = New Font(PFont.FontFamily, dblFS * gintLetters / Len(Trim(Room(Lesson(wkJName).intRoom).strName)), PFont.Style)
                        End If
                        PrintXY += kaishiSNG
                        gh.DrawString(Trim(Room(Lesson(wkJName).intRoom).strName), PFont, PBrush, _
                        PrintXY.X, PrintXY.Y)
                    End If
                    PFont = New Font(PFont.FontFamily, dblFS, PFont.Style)

                    intLFlg = 0
                    ' Loops over the days of this block. It stops early on the last page when sOnT
                    ' plus the block size runs past gintDay.
                    For DAY = sOnT To sOnT + gintPageYobiSu - 1
                        LineCount = DAY
                        If LineCount > gintDay Then Exit For
                        ' intLFlg is the 1-based position of the day within this page. It picks
                        ' which vertical day block the cells are drawn in.
                        intLFlg = intLFlg + 1
                        For T = 1 To gintHour   '3　＊時数
                            lc = (DAY - 1) * 8 + T        'lcの追加
                            Dim C, KLsn As Integer

                            ' A tens digit above 2 in intHOPT(1) marks a selection slot that is
                            ' read from Sentaku rather than JUGYO. For example, 35 gives 3, so
                            ' intPrintX = 1, while 25 gives 0.
                            If InLesson2020(wkJName).DDHH(DAY)(T).intHOPT(1) \ 10 > 2 Then
                                intPrintX = 1
                            Else
                                intPrintX = 0
                            End If

                            ' C indexes JUGYO or Sentaku for this day and hour. KLsn is the
                            ' character position in each Sentaku entry's jFlg string that marks
                            ' the entry as active.
                            C = InLesson2020(wkJName).DDHH(DAY)(T).intNum(1)
                            KLsn = InLesson2020(wkJName).DDHH(DAY)(T).intKnum(1)
                            Dim strStar As String = fstrKakuStar(InLesson2020(wkJName).DDHH(DAY)(T).intHOPT(1))

                            ' The row returned for this slot goes to FontBI before any text is
                            ' drawn.
                            Dim iRow = ItteModosi.sItteModosiTZN(intPrintX + 1, C, 0, DAY, T, False, 0)
                            FontBI(iRow)

                            ' k is the sub-row being filled. Each of the four blocks below draws
                            ' its item only when its gintLPflg entry equals k, so the items land
                            ' in the configured order.
                            For k = 1 To 4
                                If gintLPflg(1) = k Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cClsCnt + PPen.Width
                                    ' Cell Y is the day block offset, plus T hour rows, plus k+1
                                    ' sub-rows. For example, intLFlg 2, gintzahyoY 20, HutoSu 3,
                                    ' gintHour 6, T 1 and k 2 gives 372 + 62 + 60, plus the pen
                                    ' width.
                                    PrintXY.Y = ((intLFlg - 1) * (gintzahyoY * HutoSu + 2) * gintHour) + (gintzahyoY * HutoSu + 2) * T + gintzahyoY * (k + 1) + PPen.Width
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(gh, strStar)  ' 個別選択科目の特記記号の印刷
                                    ' When gintSenflg is 1, a selection slot is drawn by
                                    ' subSenPRN, with item code 1 for teacher. Codes 3 and 4 are
                                    ' used below for class and room.
                                    If intPrintX = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, C, 1, KLsn, 2, wkJName)
                                    ElseIf intPrintX = 1 Then        'Ｓ選択
                                        For n = 1 To Sentaku(C).intCRLTMAX
                                            ' Uses only the first Sentaku entry that belongs to
                                            ' this lesson and has "○" at position KLsn. If none
                                            ' matches, only the star mark is drawn in the cell.
                                            If Sentaku(C).CRLT(n).intL = wkJName And Mid(Sentaku(C).CRLT(n).jFlg, KLsn, 1) = "○" Then
                                                prin.prnTColorSet(gh, Sentaku(C).CRLT(n).intT)
                                                ' gintprnRYAKU chooses strName, strName1 or strName2
                                                ' for the values 0, 1 and 2. Any other value draws
                                                ' no name.
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        gh.DrawString(fstrMoji(Teach(Sentaku(C).CRLT(n).intT).strName, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gh.DrawString(fstrMoji(Teach(Sentaku(C).CRLT(n).intT).strName1, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gh.DrawString(fstrMoji(Teach(Sentaku(C).CRLT(n).intT).strName2, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                End Select

                                                Exit For
                                            End If
                                        Next n
                                    Else        '通常の処理
                                        ' In normal slots the printed teacher comes from entry 0
                                        ' of JUGYO(C).CRLT.
                                        prin.prnTColorSet(gh, JUGYO(C).CRLT(0).intT)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Teach(JUGYO(C).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Teach(JUGYO(C).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Teach(JUGYO(C).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                ' Class sub-row. It follows the same steps as the teacher block,
                                ' using the class colour and Class_Renamed names.
                                If gintLPflg(2) = k Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cClsCnt + PPen.Width
                                    PrintXY.Y = ((intLFlg - 1) * (gintzahyoY * HutoSu + 2) * gintHour) + (gintzahyoY * HutoSu + 2) * T + gintzahyoY * (k + 1) + PPen.Width
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(gh, strStar)  ' 個別選択科目の特記記号の印刷
                                    If intPrintX = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, C, 3, KLsn, 2, wkJName)
                                    ElseIf intPrintX = 1 Then        'Ｓ選択
                                        For n = 1 To Sentaku(C).intCRLTMAX
                                            If Sentaku(C).CRLT(n).intL = wkJName And Mid(Sentaku(C).CRLT(n).jFlg, KLsn, 1) = "○" Then
                                                prin.prnCColorSet(gh, Sentaku(C).CRLT(n).intC)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        gh.DrawString(fstrMoji(Class_Renamed(Sentaku(C).CRLT(n).intC).strName, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gh.DrawString(fstrMoji(Class_Renamed(Sentaku(C).CRLT(n).intC).strName1, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gh.DrawString(fstrMoji(Class_Renamed(Sentaku(C).CRLT(n).intC).strName2, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next n
                                    Else        '通常の処理
                                        prin.prnCColorSet(gh, JUGYO(C).CRLT(0).intC)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Class_Renamed(JUGYO(C).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Class_Renamed(JUGYO(C).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Class_Renamed(JUGYO(C).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                ' Room sub-row. It follows the same steps with the room colour and
                                ' Room names.
                                If gintLPflg(4) = k Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cClsCnt + PPen.Width
                                    PrintXY.Y = ((intLFlg - 1) * (gintzahyoY * HutoSu + 2) * gintHour) + (gintzahyoY * HutoSu + 2) * T + gintzahyoY * (k + 1) + PPen.Width
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(gh, strStar)  ' 個別選択科目の特記記号の印刷
                                    If intPrintX = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, C, 4, KLsn, 2, wkJName)
                                    ElseIf intPrintX = 1 Then        'Ｓ選択
                                        For n = 1 To Sentaku(C).intCRLTMAX
                                            If Sentaku(C).CRLT(n).intL = wkJName And Mid(Sentaku(C).CRLT(n).jFlg, KLsn, 1) = "○" Then
                                                prin.prnRColorSet(gh, Sentaku(C).CRLT(n).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        gh.DrawString(fstrMoji(Room(Sentaku(C).CRLT(n).intR).strName, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        gh.DrawString(fstrMoji(Room(Sentaku(C).CRLT(n).intR).strName1, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        gh.DrawString(fstrMoji(Room(Sentaku(C).CRLT(n).intR).strName2, gintLetters, 1), PFont, PBrush, _
                                                        PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next n
                                    Else        '通常の処理
                                        prin.prnRColorSet(gh, JUGYO(C).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                gh.DrawString(fstrMoji(Room(JUGYO(C).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                            Case 1
                                                gh.DrawString(fstrMoji(Room(JUGYO(C).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                            Case 2
                                                gh.DrawString(fstrMoji(Room(JUGYO(C).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                                ' Subject sub-row. It has no subSenPRN path, so a selection slot
                                ' always searches Sentaku and prints its JName for the matching
                                ' entry.
                                If gintLPflg(3) = k Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cClsCnt + PPen.Width
                                    PrintXY.Y = ((intLFlg - 1) * (gintzahyoY * HutoSu + 2) * gintHour) + (gintzahyoY * HutoSu + 2) * T + gintzahyoY * (k + 1) + PPen.Width
                                    PrintXY += kaishiSNG
                                    Call subPrnStar(gh, strStar)  ' 個別選択科目の特記記号の印刷
                                    If intPrintX = 1 Then        'Ｓ選択
                                        For n = 1 To Sentaku(C).intCRLTMAX
                                            If Sentaku(C).CRLT(n).intL = wkJName And Mid(Sentaku(C).CRLT(n).jFlg, KLsn, 1) = "○" Then
                                                ' The subject colour is chosen from the class, room,
                                                ' lesson and teacher of the matching entry together.
                                                prin.prnJColorSet(gh, Sentaku(C).CRLT(n).intC, Sentaku(C).CRLT(n).intR, Sentaku(C).CRLT(n).intL, Sentaku(C).CRLT(n).intT)
                                                gh.DrawString(fstrMoji(Sentaku(C).JName(n), gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)

                                                Exit For
                                            End If
                                        Next n
                                    Else        '通常の処理
                                        prin.prnJColorSet(gh, JUGYO(C).CRLT(0).intC, JUGYO(C).CRLT(0).intR, JUGYO(C).CRLT(0).intL, JUGYO(C).CRLT(0).intT)
                                        gh.DrawString(fstrMoji(JUGYO(C).strName, gintLetters, 1), PFont, PBrush, _
                                        PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                            Next k
                            ' The font is rebuilt from the global bold and italic settings after
                            ' each hour cell. Any style applied for one slot therefore does not
                            ' carry into the next.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, _
                            CType(IIf(gstrRFontBold = True, FontStyle.Bold, 0) Or _
                            IIf(gstrRFontItalic = True, FontStyle.Italic, 0), FontStyle))
                        Next ' T時間の印刷　3時間分*5列、または2列分
                    Next  'DAY 曜日　登校パターンは、５＊3曜日分
                Next L        '関連会合科目数分
            End If        '関連会合科目数分のCount
            ' Marks that every lesson of this day block is done, so the next block opens a new
            ' page.
            intAddFlg = 1        '追加会合科目が終了したことのフラグ
        Next

prnLabel:

        If gintCMTFlg = 1 And gintKobetu = 0 Then
            ' After the hour loop finishes, T holds gintHour + 1. The comment text therefore lands
            ' one hour row below the last printed row of the last day block on the page.
            PrintXY.Y = ((intLFlg - 1) * (gintzahyoY * HutoSu + 2) * gintHour) + (gintzahyoY * HutoSu + 2) * T + gintzahyoY + gintzahyoY + kaishiSNG.Height + PPen.Width
            PrintXY.X = kaishiSNG.Width
            gh.DrawString(gstrCMT, PFont, Brushes.Black, _
            PrintXY.X, PrintXY.Y)
        End If

        ' Closes the print job through prin.sEndDOC. Both normal completion and the page-limit
        ' jumps reach this point.
        prin.sEndDOC(PPEV)

        If gintPrinter Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        '   ↑印刷パターン　一日5科目縦に印刷　曜日ごと。
        Exit Sub   'エラー発生時の処理。
prnErrHandler:
        ' Retry repeats the statement that raised the error, and Cancel leaves the routine without
        ' ending the document.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo prnEnd
        End Select
        Exit Sub
prnEnd:
        Exit Sub
    End Sub

End Module

' Draws a room timetable grid onto a print page. Each room listed in WKintPrnOptRoom becomes a
' column, and each day-and-hour slot becomes a band of up to four text lines. prnRomKekaRanT first
' sizes the layout from shared globals: how many days fit down a page and how many rooms fit
' across it. It then walks blocks of days and, within each block, the rooms. When a column or day
' block no longer fits, it calls NewPage, subHutoRom and prnRomKekaRanTM to start a fresh sheet.
' Cells are filled from Define2.InRoom2020, taking text from either Sentaku or JUGYO records, and
' every normal path ends in the PrnEnd block. Position, font and brush live in the module-wide
' PrintXY, PFont and PBrush.
Option Strict Off
Option Explicit On
Partial Module prin
    '授業単位用


    '                ''講座記号略称表示（TRUE=略称）
    '                ''講座名　何文字まで印刷するか

    ''横型で印刷する場合
    ''講座の予約一覧（２授業時間単位）の印刷
    Sub prnRomKekaRanT( _
                       ByRef PPEV As Drawing.Printing.PrintPageEventArgs, _
                       ByRef ViewPage As Integer)
        Dim i As Graphics
        Dim intKNum, intTNum, intCNum, intRNum, intLNum, cntPlusD, cntD As Integer
        Dim cntKURImax, WWPage, cntPage5 As Integer
        Dim c, cUnit, cUnitM, cSA, cSAM As Integer
        Dim rowNo, rowS As Integer
        Dim strKeX, strKeY As String
        Dim strMainText As String
        Dim sintPageFlg As Integer
        Dim strRYAKU As String
        Dim intFONTBASE As Single
        Dim intTatenen As Integer ' 時限欄のBLANK分（行数）見出し欄０－３行
        Dim intOrig_W As Single ' 用紙横座標　初期値
        Dim rowcnt, rowC, rowM As Integer
        Dim intSANum, intFontBI, sFor As Integer

        i = PPEV.Graphics
        On Error GoTo Err_Renamed ''エラー対応フラグ
        ' The starting font size is kept so it can be restored if printer setup aborts the page
        ' below.
        intFONTBASE = PFont.Size
        gintPrintPage = 1
        intTatenen = 0
        ' intTatenen counts how many of the four cell items (slots 1 to 4 of gintRPflg) are
        ' switched on, that is, how many text lines each hour cell needs; e.g. flags 1,2,0,0 give
        ' 2.
        For cUnit = 1 To 4
            ''各授業単位の行数を計算する
            If gintRPflg(cUnit) > 0 Then intTatenen = intTatenen + 1
        Next cUnit
        ' intLNum is the number of rooms selected for printing, stored in entry zero of
        ' WKintPrnOptRoom.
        intLNum = WKintPrnOptRoom(0).iNum
        ' With either size flag set, prnITIRANSizeT derives the font size from the room count and
        ' line count; otherwise the configured room font size is used unchanged.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            Call prnITIRANSizeT(intLNum, intTatenen, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If

        ' A True result from prnInit ends this page early, after putting PFont back to the size
        ' saved at entry.
        If prnInit(PPEV) Then
            ''プリンタ初期設定がエラーの場合
            ''ユーザ設定新規入力の場合
            PFont = New Font(PFont.FontFamily, intFONTBASE, PFont.Style)
            Exit Sub
        End If

        ''印刷するにあたって文字サイズ設定されてある
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

        ''一枚に印刷するデータ数
        ''一枚のページの中の縦の行数を求める

        Dim i_intPageYobiSu As Integer ''縦の1日何スロット印刷するか
        ' Days per page come from the usable height divided by one day's height, which is gintHour
        ' hour bands of zY*T+2 each. E.g. height 1169, top 100, zY 20, T 2, 6 hours:
        ' (1169-200-40-40)/42/6 = 3.53, so 3 days.
        i_intPageYobiSu = Int((PPEV.PageBounds.Height - PPEV.PageSettings.Margins.Top * 2 _
         - gintzahyoY * intTatenen - gintzahyoY * 2) / (gintzahyoY * intTatenen + 2) / gintHour)

        gintPageYobiSu = i_intPageYobiSu ''1頁にいくつの日にち
        ' The day count is clamped to at least 1 and at most gintDay, so the outer step is never
        ' zero.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageYobiSu > gintDay Then gintPageYobiSu = gintDay ''１枚に印刷する曜日の数が日数をこえた場合
        ''縦のデータ印刷数を設定する
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            '' ここも長さをｃｍで入れてもらう
            gintPageClsSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127 - gintzahyoX * 3 - 1) / _
            (gintzahyoX * gintLetters + 2)) - 1
        Else
            gintPageClsSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127 - gintzahyoX * 3 - 1) / _
            (gintzahyoX * gintLetters + 2)) - 1
        End If

        ' At least one column per page keeps the page-break test below meaningful.
        If gintPageClsSu = 0 Then gintPageClsSu = 1
        ' WWPage is raised after each day block so the next block's first room forces a new sheet;
        ' sintPageFlg marks whether any sheet has been started yet.
        WWPage = 0
        sintPageFlg = 0

        ''印刷エリアのサイズを超えたときの改行

        For cntD = 1 To gintDay Step gintPageYobiSu
            ''横の改行をまず判定する
            cntKURImax = 0
            ' With no rooms selected, the day blocks run without drawing anything and control
            ' reaches PrnEnd.
            If WKintPrnOptRoom(0).iNum > 0 Then
                For cUnit = 1 To WKintPrnOptRoom(0).iNum
                    PBrush = Brushes.Black
                    ' rowNo is the index into Room and Define2.InRoom2020 for this column, while
                    ' cUnit is only the position in the selection list.
                    rowNo = WKintPrnOptRoom(cUnit).iNum
                    cntKURImax = cntKURImax + 1
                    If sintPageFlg = 1 Then
                        ' A new sheet is needed when this room exceeds the columns per page or
                        ' when a new day block has begun.
                        If gintPageClsSu < cntKURImax Or WWPage = 1 Then
                            NewP = NewPage(PPEV, i)
                            ' When printing a chosen page range, a False result from NewPage past
                            ' gintPrintToPage jumps to the closing block. In preview mode, a False
                            ' result returns immediately unless the current page equals
                            ' gintMAXPage.
                            If (Not (NewP)) And gintPrinter AndAlso gintPrintRange = Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then
                                    GoTo PrnEnd
                                End If
                            ElseIf Not (NewP) AndAlso Not (gintPrinter) Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo PrnEnd
                                End If
                                Exit Sub
                            End If
                            c = prnInit(PPEV)
                            ''   小さい方に印刷を合わせるためにフォントサイズをセット
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            ' The drawing position is reset so the room chosen for the new sheet
                            ' starts at the first column.
                            PrintXY.X = 0 ''用紙の横座標（何列目）
                            PrintXY.Y = 0 ''用紙の縦座標（何行目）Y方向に開始する縦座標を設定する
                            '' 縦の改行の次の横行には新しくセットする場合（その時点での新しい講座を行頭にセットする
                            WWPage = 0
                            ' Resetting the column counter to 1 makes this room the first column
                            ' of the new sheet; prnRomKekaRanTM gets the current block's first
                            ' day.
                            cntKURImax = 1
                            Call subHutoRom(cUnit) '' 縦には繰り返して印刷する場合
                            Call prnRomKekaRanTM(PPEV, cntD) ''日付入れ
                        End If
                    Else
                        ''縦にたいしてはじめて
                        sintPageFlg = 1
                        Call subHutoRom(cUnit)
                        Call prnRomKekaRanTM(PPEV, 1) ''日付入れ
                    End If
                    ''改行後最初の印刷の場合の横ブロック遷移
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cntKURImax + 1
                    '' 印刷属性を変更する

                    Call prnRColorSet(i, rowNo)

                    ''印刷する内容を設定
                    intOrig_W = PFont.Size

                    ' The header name variant follows gintprnRYAKUM: 0 uses strName, 1 uses
                    ' strName1, 2 uses strName2.
                    Select Case gintprnRYAKUM
                        Case 0
                            '' 他のため
                            strMainText = Trim(Room(rowNo).strName)
                        Case 1
                            strMainText = Trim(Room(rowNo).strName1) '' 他のため
                        Case 2
                            strMainText = Trim(Room(rowNo).strName2)
                    End Select
                    ' Names longer than gintLetters are shrunk proportionally rather than clipped;
                    ' e.g. size 10, 6 letters, 8 characters gives 7.5.
                    If gintLetters < Len(strMainText) Then
                        '' 見出し文字が多い場合小さく印刷する
                        PFont = New Font(PFont.FontFamily, (intOrig_W * gintLetters) / Len(strMainText), PFont.Style)
                    End If
                    ' The header sits on the third label line when more than two items are shown,
                    ' otherwise on the second, pushed down by two pen widths.
                    If intTatenen > 2 Then
                        PrintXY.Y = (gintzahyoY * 3) + (PPen.Width * 2) '' （改行＋3行目からの印刷）
                    Else
                        PrintXY.Y = (gintzahyoY * 2) + (PPen.Width * 2)
                    End If
                    PrintXY = PrintXY + kaishiSNG
                    i.DrawString(strMainText, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    ' The font is restored after each header so shrinking never carries over to
                    ' the next line.
                    PFont = New Font(PFont.FontFamily, intOrig_W, PFont.Style)

                    If intTatenen > 1 Then
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * cntKURImax + 1
                        ' A True comparison is -1 in Visual Basic, so the factor is 4 when more
                        ' than two items are shown and 3 otherwise. The size difference term is
                        ' zero, since the font was just restored.
                        PrintXY.Y = (gintzahyoY * (3 - (intTatenen > 2))) + 2 - (PFont.Size - intOrig_W) * 1
                        If gintLetters < Len(Trim(Room(rowNo).strZoku3)) Then
                            '' 見出し文字が多い場合小さく印刷する
                            PFont = New Font(PFont.FontFamily, (intOrig_W * gintLetters) / Len(Trim(Room(rowNo).strZoku3)), PFont.Style)
                        End If
                        PrintXY = PrintXY + kaishiSNG
                        ' The second header line shows the room's strZoku3 text, shrunk the same
                        ' way as the name when too long.
                        i.DrawString(Trim(Room(rowNo).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If

                    PFont = New Font(PFont.FontFamily, intOrig_W, PFont.Style)
                    PBrush = Brushes.Black
                    ''まず該当日と該当時間が一致するデータを探し印刷する
                    ''その際に印刷するのは、日にちの該当マスの時間にあるすべてのデータ

                    Dim sam, nDD As Integer
                    ''20120324 変更 一連番号のときの行グルーピング
                    ''   時限印刷エリアから該当する該当講座ID時限番号の存在確認
                    ''   講座ID時限表示とする
                    rowcnt = 0
                    ' rowcnt numbers the days drawn in this block and selects their vertical band;
                    ' nDD is the actual day number.
                    For rowC = 1 To gintPageYobiSu
                        nDD = cntD + rowC - 1
                        ' The last block can be short; e.g. with 5 days and 3 per page, the block
                        ' starting at day 4 stops after day 5.
                        If nDD > gintDay Then Exit For ''1日しかない場合

                        rowcnt = rowcnt + 1

                        For rowM = 1 To gintHour
                            cUnitM = (nDD - 1) * 8 + rowM

                            ' An intHOPT(1) value above 29 marks the slot as a Sentaku entry (cSA
                            ' = 1), read through Sentaku; otherwise intNum(1) is used as a JUGYO
                            ' index.
                            If Define2.InRoom2020(rowNo).DDHH(nDD)(rowM).intHOPT(1) > 29 Then
                                cSA = 1
                            Else
                                cSA = 0
                            End If
                            intSANum = Define2.InRoom2020(rowNo).DDHH(nDD)(rowM).intNum(1)
                            intKNum = Define2.InRoom2020(rowNo).DDHH(nDD)(rowM).intKnum(1)
                            strKeY = fstrKakuStar(Define2.InRoom2020(rowNo).DDHH(nDD)(rowM).intHOPT(1))

                            ' The value returned by sItteModosiTZN for this day and hour is passed
                            ' to prin2.FontBI before any of the slot's text is drawn.
                            intFontBI = ItteModosi.sItteModosiTZN(cSA + 1, intSANum, 0, nDD, rowM, False, 0)
                            Call prin2.FontBI(intFontBI)

                            sam = 1
                            ' sam walks the four line slots of the cell in order; each item is
                            ' drawn on the slot whose number equals its gintRPflg value, so items
                            ' set to 0 are never drawn.
                            Do While sam < 5
                                ''受講
                                ' 20130731 変更 出力行の行数設定追加
                                ''   開始行　日付の縦サイズ＝１行
                                ''   見出し欄数　講座名＋担当講師（０－３）
                                '' 1 講座名
                                If gintRPflg(1) = sam Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cntKURImax + 1
                                    ' Line Y adds the day band, the hour band and the slot offset.
                                    ' E.g. zY 20, T 2, 6 hours, rowcnt 2, rowM 3, sam 1:
                                    ' 252+126+20+20+1 = 419, before adding kaishiSNG.
                                    PrintXY.Y = (rowcnt - 1) * (gintzahyoY * intTatenen + 2) * gintHour + (gintzahyoY * intTatenen + 2) * rowM + gintzahyoY + gintzahyoY * sam + 1 ''日時印刷とのバランスをはかる

                                    PrintXY = PrintXY + kaishiSNG

                                    ' ""行頭のみ印刷（もしくは印刷しない）星印
                                    Call subPrnStar(i, strKeY)
                                    ' When gintSenflg is 1, Sentaku slots go through subSenPRN,
                                    ' passing 2 for the lesson line, 1 for the teacher line and 3
                                    ' for the class line.
                                    If cSA = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, intSANum, 2, intKNum, 4, rowNo)
                                    ElseIf cSA = 1 Then
                                        ''優先順位印刷で優先足を１つだけ

                                        Call prnSColorSet(i, intSANum)

                                        Select Case gintprnRYAKU
                                            Case 0
                                                i.DrawString(fstrMoji(Sentaku(intSANum).strName, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) ''受講生に一致
                                            Case 1
                                                i.DrawString(fstrMoji(Sentaku(intSANum).strName1, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) ''他のため
                                            Case 2
                                                i.DrawString(fstrMoji(Sentaku(intSANum).strName2, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) ''他のため
                                        End Select
                                    Else
                                        ' JUGYO slots always take lesson, teacher and class from
                                        ' their first CRLT entry (index 0).
                                        Call prnLColorSet(i, JUGYO(intSANum).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                i.DrawString(fstrMoji(Lesson(JUGYO(intSANum).CRLT(0).intL).strName, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) ''講座名
                                            Case 1
                                                i.DrawString(fstrMoji(Lesson(JUGYO(intSANum).CRLT(0).intL).strName1, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) ''講座名
                                            Case 2
                                                i.DrawString(fstrMoji(Lesson(JUGYO(intSANum).CRLT(0).intL).strName2, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) ''講座名
                                        End Select


                                    End If
                                End If
                                ' 20130731 変更 出力行の行数設定追加
                                ''２講師名
                                If gintRPflg(2) = sam Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cntKURImax + 1
                                    PrintXY.Y = (rowcnt - 1) * (gintzahyoY * intTatenen + 2) * gintHour + (gintzahyoY * intTatenen + 2) * rowM + gintzahyoY + gintzahyoY * sam + 1

                                    PrintXY = PrintXY + kaishiSNG
                                    ''行頭のみ印刷（もしくは印刷しない）星印
                                    Call subPrnStar(i, strKeY)
                                    If cSA = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, intSANum, 1, intKNum, 4, rowNo)
                                    ElseIf cSA = 1 Then
                                        ' Only the first CRLT entry whose room is this column and
                                        ' whose jFlg has "○" at position intKNum is drawn; if none
                                        ' matches, the line stays blank.
                                        For sFor = 1 To Sentaku(intSANum).intCRLTMAX
                                            If Sentaku(intSANum).CRLT(sFor).intR = rowNo And Mid(Sentaku(intSANum).CRLT(sFor).jFlg, intKNum, 1) = "○" Then

                                                Call prnTColorSet(i, Sentaku(intSANum).CRLT(sFor).intT)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        i.DrawString(fstrMoji(Teach(Sentaku(intSANum).CRLT(sFor).intT).strName, gintLetters, 1), _
                                                        PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        i.DrawString(fstrMoji(Teach(Sentaku(intSANum).CRLT(sFor).intT).strName1, gintLetters, 1), _
                                                        PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                                    Case 2
                                                        i.DrawString(fstrMoji(Teach(Sentaku(intSANum).CRLT(sFor).intT).strName2, gintLetters, 1), _
                                                        PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                                End Select
                                                Exit For
                                            End If
                                        Next sFor
                                    Else
                                        Call prnTColorSet(i, JUGYO(intSANum).CRLT(0).intT)

                                        Select Case gintprnRYAKU
                                            Case 0
                                                i.DrawString(fstrMoji(Teach(JUGYO(intSANum).CRLT(0).intT).strName, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                            Case 1
                                                i.DrawString(fstrMoji(Teach(JUGYO(intSANum).CRLT(0).intT).strName1, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                            Case 2
                                                i.DrawString(fstrMoji(Teach(JUGYO(intSANum).CRLT(0).intT).strName2, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                        End Select
                                    End If
                                End If
                                ' 20130731 変更 出力行の行数設定追加
                                ''クラス名
                                If gintRPflg(4) = sam Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cntKURImax + 1
                                    PrintXY.Y = (rowcnt - 1) * (gintzahyoY * intTatenen + 2) * gintHour + (gintzahyoY * intTatenen + 2) * rowM + gintzahyoY + gintzahyoY * sam + 1

                                    PrintXY = PrintXY + kaishiSNG
                                    ' ""行頭のみ印刷（もしくは印刷しない）星印
                                    Call subPrnStar(i, strKeY)
                                    If cSA = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, intSANum, 3, intKNum, 4, rowNo)
                                    ElseIf cSA = 1 Then
                                        For sFor = 1 To Sentaku(intSANum).intCRLTMAX
                                            If Sentaku(intSANum).CRLT(sFor).intR = rowNo And Mid(Sentaku(intSANum).CRLT(sFor).jFlg, intKNum, 1) = "○" Then
                                                Call prnCColorSet(i, Sentaku(intSANum).CRLT(sFor).intC)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        i.DrawString(fstrMoji(Class_Renamed(Sentaku(intSANum).CRLT(sFor).intC).strName, gintLetters, 1), _
                                                        PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                                    Case 1
                                                        i.DrawString(fstrMoji(Class_Renamed(Sentaku(intSANum).CRLT(sFor).intC).strName1, gintLetters, 1), _
                                                        PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                                    Case 2
                                                        i.DrawString(fstrMoji(Class_Renamed(Sentaku(intSANum).CRLT(sFor).intC).strName2, gintLetters, 1), _
                                                        PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                                End Select
                                                Exit For
                                            End If
                                        Next sFor
                                    Else
                                        Call prnCColorSet(i, JUGYO(intSANum).CRLT(0).intC)

                                        Select Case gintprnRYAKU
                                            Case 0
                                                i.DrawString(fstrMoji(Class_Renamed(JUGYO(intSANum).CRLT(0).intC).strName, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                            Case 1
                                                i.DrawString(fstrMoji(Class_Renamed(JUGYO(intSANum).CRLT(0).intC).strName1, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                            Case 2
                                                i.DrawString(fstrMoji(Class_Renamed(JUGYO(intSANum).CRLT(0).intC).strName2, gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y) '' 他のため
                                        End Select
                                    End If
                                End If
                                PBrush = Brushes.Black
                                ''受講生
                                ' 20130731 変更 出力行の行数設定追加
                                If gintRPflg(3) = sam Then
                                    PrintXY.X = (gintzahyoX * gintLetters + 2) * cntKURImax + 1
                                    PrintXY.Y = (rowcnt - 1) * (gintzahyoY * intTatenen + 2) * gintHour + (gintzahyoY * intTatenen + 2) * rowM + gintzahyoY + gintzahyoY * sam + 1

                                    PrintXY = PrintXY + kaishiSNG

                                    ' ""行頭のみ印刷（もしくは印刷しない）星印
                                    Call subPrnStar(i, strKeY)

                                    ' The student-name line has no subSenPRN branch, so Sentaku
                                    ' slots always use the first matching CRLT entry's JName.
                                    If cSA = 1 Then

                                        For sFor = 1 To Sentaku(intSANum).intCRLTMAX
                                            If Sentaku(intSANum).CRLT(sFor).intR = rowNo And Mid(Sentaku(intSANum).CRLT(sFor).jFlg, intKNum, 1) = "○" Then
                                                Call prnJColorSet(i, Sentaku(intSANum).CRLT(sFor).intC, Sentaku(intSANum).CRLT(sFor).intR, Sentaku(intSANum).CRLT(sFor).intL, Sentaku(intSANum).CRLT(sFor).intT)
                                                i.DrawString(fstrMoji(Sentaku(intSANum).JName(sFor), gintLetters, 1), _
                                                PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next sFor
                                    Else
                                        Call prnJColorSet(i, JUGYO(intSANum).CRLT(0).intC, JUGYO(intSANum).CRLT(0).intR, _
                                                         JUGYO(intSANum).CRLT(0).intL, JUGYO(intSANum).CRLT(0).intT)

                                        i.DrawString(fstrMoji(JUGYO(intSANum).strName, gintLetters, 1), _
                                        PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                                sam = sam + 1
                            Loop
                            '' ふみ込み印刷をもとにもどす
                            Dim prevFont As Font = PFont
                            ' Before the next slot, the font is rebuilt with bold and italic taken
                            ' from the configured strings; e.g. a value of -1 keeps both styles
                            ' and 0 clears them. The replaced font is then disposed.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, _
                            CType(Math.Abs(FontStyle.Bold And CInt(gstrRFontBold)) Or Math.Abs(FontStyle.Italic And CInt(gstrRFontItalic)), FontStyle))
                            prevFont.Dispose()

                            If gintPrintNaname = 0 Then

                                ' Unless gintPrintNaname is set, a slot whose iNM count is 0 or at
                                ' least 90 gets a diagonal line. It runs from the top-left to the
                                ' bottom-right of the cell, offset by two label lines and
                                ' kaishiSNG.
                                If Room(rowNo).iOPT.iNM(nDD, rowM) = 0 Or Room(rowNo).iOPT.iNM(nDD, rowM) >= 90 Then  ''回数が０のとき

                                    i.DrawLine(PPen, (gintzahyoX * gintLetters + 2) * cntKURImax + kaishiSNG.Width, (rowcnt - 1) * _
                                    (gintzahyoY * intTatenen + 2) * gintHour + (gintzahyoY * intTatenen + 2) * rowM + gintzahyoY * 2 + kaishiSNG.Height, _
                                    (gintzahyoX * gintLetters + 2) * (cntKURImax + 1) + kaishiSNG.Width, (rowcnt - 1) * (gintzahyoY * intTatenen + 2) _
                                    * gintHour + (gintzahyoY * intTatenen + 2) * (rowM + 1) + gintzahyoY * 2 + kaishiSNG.Height)

                                End If
                            End If
                        Next rowM
                    Next rowC
                Next cUnit
            End If

            ' Once every room of a day block has been drawn, the next block must begin on a fresh
            ' sheet.
            WWPage = 1
        Next cntD

PrnEnd:
        ' The optional comment goes one band below the last drawn hour, using the rowcnt and rowM
        ' values left over from the loops; after a normal finish rowM is gintHour+1.
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            i.DrawString("", PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            PrintXY.Y = (rowcnt - 1) * (gintzahyoY * intTatenen + 2) * gintHour + (gintzahyoY * intTatenen + 2) * rowM + gintzahyoY + gintzahyoY + 1
            PrintXY.X = kaishiSNG.Width
            i.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        ' sEndDOC runs on every path that reaches PrnEnd, whether it arrives from the loops' end
        ' or from a page-range jump.
        Call sEndDOC(PPEV) ''改行頁数をセットするかを判断する
        PBrush = Brushes.Black
        ' The completion message appears only when output goes to the printer, not in preview.
        If gintPrinter Then
            MsgBox("印刷が終了しました", , "印刷終了")
        End If
        Exit Sub
Err_Renamed:
        ' Retry runs the failing statement again via Resume; Cancel falls through and abandons the
        ' page without calling sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel
            Case MsgBoxResult.Retry
                Resume
        End Select
        If gintPrinter Then
        End If
        Exit Sub

    End Sub

End Module

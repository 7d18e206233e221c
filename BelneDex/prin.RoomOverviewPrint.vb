' Prints a room timetable grid onto the printer or preview page: one block of rows per selected
' room, with columns for days times hours. Days are split into bands sized to the page width, and
' rooms are split across pages by the number of rows that fit. For each band the rooms in
' WKintPrnOptRoom are drawn in order. Each room gets its name, an optional second label, and
' per-hour cells filled with lesson, teacher, class and class-lesson names from JUGYO or Sentaku.
' The module-wide PFont, PBrush and PrintXY are rebuilt at each step, and the routine relies on
' prnInit, NewPage and sEndDOC being called in that order.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Partial Module prin
    '**************************************
    '**	教室結果 のレイアウトプリント
    '**************************************
    Public Sub prnRomKekaRan(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)

        ' i is the page Graphics that every DrawString and DrawLine below writes to.
        Dim i As Graphics
        ' s is the Room/InRoom2020 index of the room currently being printed, taken from the work
        ' list, not the loop counter.
        Dim s As Integer
        Dim jj As Integer
        ' of1 is the first day of the current band and ln1 is the position in the work list.
        Dim of1 As Integer
        Dim ln1 As Integer
        ' Lcnt becomes 1 after each band finishes, so the first room of the next band starts on a
        ' fresh page.
        Dim Lcnt As Integer
        ' Brnk is 0 only before the first room is drawn, so the first page header is drawn without
        ' calling NewPage.
        Dim Brnk As Integer
        Dim Addstr As String
        Dim ChrSize As Single
        Dim rc As Integer
        ' r1 is the number of sub-rows per room, one for each enabled print item, and r2 walks
        ' those sub-rows inside a cell.
        Dim r1 As Integer
        Dim r2 As Integer
        ' jugyoF holds the number of rooms in the work list and is passed to the size routine.
        Dim jugyoF As Integer
        Dim on1 As Integer
        Dim k1 As Integer
        Dim zz As Integer
        Dim jx1 As Integer
        Dim tj As Integer
        Dim kj1 As Integer
        Dim j1 As Integer
        Dim pStar As String

        ' The routine stops at the first error and goes to the retry/cancel handler at the end.
        i = PPEV.Graphics
        On Error GoTo prnRomKekaRanET
        'サイズが統一の場合のサイズセット用
        '授業名の行数によって以降のサイズ（検出）
        ChrSize = PFont.Size
        ' Resets the page counter that the range checks after NewPage compare against.
        gintPrintPage = 1

        '指定期間の時間割データの取得処理1997.4.4

        'ワーク変数へ印刷対象の条件を取得.
        'ワークの条件に合わせて印刷データを再取得する
        'ワークの情報を参照.

        r1 = 0
        ' Counts how many of the four item flags are on; with two items enabled, each room row is
        ' two text lines high.
        For s = 1 To 4
            If gintRPflg(s) > 0 Then
                r1 = r1 + 1
            End If
        Next
        '行数検査

        jugyoF = WKintPrnOptRoom(0).iNum

        'サイズ制御の設定によって１行の大きさを決める処理
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then

            ' In size-control mode the font size is worked out from the room count and sub-row
            ' count instead of taken from gintRFontSize.
            PrnItiranSize(jugyoF, r1, PPEV)

        Else

            ' Without size control the configured room font size is used as is.
            gintIFontSize = gintRFontSize

        End If

        ' ChrSize still holds the size from before this call, so a failed prnInit puts the font
        ' back the way it was before leaving.
        rc = prnInit(PPEV)
        If rc Then
            ' The printer font can't take margin settings, so its size is scaled up by PMRacio.
            PFont = New Font(PFont.FontFamily, ChrSize, PFont.Style)
            Exit Sub
        End If
        'プリンタ用フォントは余白サイズ設定ができないため RacioでUpする
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

        '横にいくつ記入できるかを算出（段組数)
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Int rounds down, as below. For example, with width 850, left margin 50, gintzahyoX
            ' 10, gintLetters 4 and gintHour 6, the result is 710 / 42 / 6 = 2.82, so 2 days per
            ' band in either mode.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 2 - gintzahyoX * gintLetters) / (gintzahyoX * gintLetters + 2) / gintHour)
        Else
            ' Both branches use the same formula, so the mode only matters for the row count
            ' below.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 2 - gintzahyoX * gintLetters) / (gintzahyoX * gintLetters + 2) / gintHour)
        End If

        ' At least one day per band is kept so the Step in the day loop is never zero.
        If gintPageYobiSu = 0 Then
            gintPageYobiSu = 1
        End If

        ' 縦にいくつ記入できるかを算出
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' The size-control mode rounds with CInt and the other mode truncates with Int, so the
            ' results can differ by one row. With height 1120, top margin 50, gintzahyoY 20 and r1
            ' 2, the quotient is 959 / 42 = 22.83. That gives 22 rows here and 21 below. The final
            ' -1 keeps row slot 0 free, because rooms are placed from st = 1.
            gintPageClsSu = CInt((PPEV.PageBounds.Height - PPEV.PageSettings.Margins.Top * 2 - gintzahyoY * 3 - 1) / (gintzahyoY * r1 + 2)) - 1
        Else
            gintPageClsSu = Int((PPEV.PageBounds.Height - PPEV.PageSettings.Margins.Top * 2 - gintzahyoY * 3 - 1) / (gintzahyoY * r1 + 2)) - 1
        End If

        ' Only zero is bumped to one, so a page always takes at least one room row.
        If gintPageClsSu = 0 Then
            gintPageClsSu = 1
        End If

        ' Lcnt starts at 0 so the first band does not force a page break before anything is
        ' printed.
        Lcnt = 0

        Brnk = 0        'ページめくり改ページの合図

        'of = 日数用（１段に1日、2日、が入る）
        For of1 = 1 To gintDay Step gintPageYobiSu

            ' Starts every band with a black brush, because the colour-set calls below change
            ' PBrush.
            PBrush = Brushes.Black

            'st = 行数（枠）
            Dim st As Integer = 0

            '-------------------クラス行の数だけループ-----------------------
            For ln1 = 1 To WKintPrnOptRoom(0).iNum

                'ワーク データからクラス表示位置を特定
                'RoomSort時は Room（i）.intName も入っている.
                s = WKintPrnOptRoom(ln1).iNum
                'st = クラス数（配列不要）（１ページに書く行数のカウント）
                st = st + 1

                '-----------------------------------------------
                '--------------------   縦改ページ   ---------------------
                If Brnk = 1 Then
                    ' A break happens when this room would be row gintPageClsSu + 1, or when this
                    ' is the first room of a new band. With 21 rows per page, the 22nd room opens
                    ' a page and becomes row 1 there.
                    If gintPageClsSu < st Or Lcnt = 1 Then        'GGI 縦改ページのサイズ系
                        ' NewP tells whether another sheet is available, and the checks below
                        ' decide whether to stop.
                        NewP = NewPage(PPEV, i)
                        'NewP = False：次のページが無かった：True：次の用紙があった。

                        '※########################################################################
                        If NewP = False AndAlso gintPrinter = True AndAlso gintPrintRange = PrintRange.SomePages Then
                            ' When printing a page range, output stops once the page counter has
                            ' passed the last requested page.
                            If gintPrintPage > gintPrintToPage Then
                                GoTo prnRomKekaRanEnd
                            End If

                        ElseIf NewP = False AndAlso gintPrinter = False Then

                            ' In preview, reaching the last page ends the job normally with the
                            ' comment and sEndDOC. Otherwise the routine just returns and skips
                            ' those closing steps.
                            If gintPrintPage = gintMAXPage Then
                                GoTo prnRomKekaRanEnd
                            End If
                            Exit Sub

                        End If
                        '※########################################################################

                        'ＰＲＮ初期設定
                        rc = prnInit(PPEV)

                        'プリンタ用フォントは余白サイズ設定ができないため RacioでUpする
                        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

                        ' Clears the write position so the next header and rows are measured from
                        ' the new page's origin.
                        PrintXY.X = 0
                        PrintXY.Y = 0
                        ' Clears the band flag, so only the first room of a band forces a break.
                        Lcnt = 0
                        'クラス行カウント
                        st = 1

                        '罫線表の真上に、施設記号を表示する処理
                        'グラフの下部に出力する処理へ
                        subHutoRom(ln1)
                        '※印字するクラスの行数に応じて改ページを自動挿入
                        prnRomKekaRanM(PPEV, of1, WKintPrnOptRoom(0).iNum)

                    End If
                Else
                    ' The first room of the whole job draws the header directly, without a NewPage
                    ' call.
                    Brnk = 1
                    '罫線表の真上に、施設記号を表示する処理
                    'グラフの下部に出力する処理へ
                    subHutoRom(ln1)
                    ' The header for the first page is always drawn for day 1, since this branch
                    ' only runs in the first band.
                    prnRomKekaRanM(PPEV, 1, WKintPrnOptRoom(0).iNum)
                End If

                'クラス出力
                PrintXY.X = 1
                'プリンタ色設定 s = データの格納された場所.
                prnRColorSet(i, s)

                'ChrSize = 一行目のサイズ
                ChrSize = PFont.Size

                '個々のサイズを決める処理

                Select Case gintprnRYAKUM
                    ' The room name comes from the full name or one of the two short names. For
                    ' any other setting, Addstr keeps the previous room's text.
                    Case 0 '"正式"
                        Addstr = Trim(Room(s).strName)
                    Case 1 '"略称1"
                        Addstr = Trim(Room(s).strName1)
                    Case 2 '"略称2"
                        Addstr = Trim(Room(s).strName2)
                End Select
                ' A name longer than gintLetters gets a proportionally smaller font. With size 10,
                ' gintLetters 4 and a 5-character name, the size becomes 8.
                If gintLetters < Len(Addstr) Then
                    PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(Addstr), PFont.Style)
                End If
                ' The Y value puts the name on the room's first line. Subtracting the size
                ' difference moves a shrunk name down by the amount it shrank, so 10 to 8 adds 2.
                ' With gintzahyoY 20, r1 2 and st 1, the base is 42 + 40 + 1 = 83.
                PrintXY.Y = st * (gintzahyoY * r1 + 2) + gintzahyoY * 2 + 1 - (PFont.Size - ChrSize) * 1
                PrintXY = PrintXY + kaishiSNG
                ' kaishiSNG has already been added, so the name lands at the page origin offset.
                i.DrawString(Addstr, PFont, PBrush, PrintXY.X, PrintXY.Y)

                '追加、教師
                '追加、クラス用
                If r1 > 1 Then

                    ' The font goes back to the row size before the second label so its shrink
                    ' test starts from ChrSize. That also makes the size correction on the next
                    ' line zero.
                    PFont = New Font(PFont.FontFamily, ChrSize, PFont.Style)
                    PrintXY.X = 1
                    ' One gintzahyoY below the name line; in the example above that is 103.
                    PrintXY.Y = st * (gintzahyoY * r1 + 2) + gintzahyoY * 3 + 1 - (PFont.Size - ChrSize) * 1
                    PrintXY = PrintXY + kaishiSNG

                    If gintLetters < Len(Trim(Room(s).strZoku3)) Then
                        ' A long second label is shrunk the same way as the room name.
                        PFont = New Font(PFont.FontFamily, ChrSize * gintLetters / Len(Trim(Room(s).strZoku3)), PFont.Style)
                    End If
                    i.DrawString(Trim(Room(s).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    '教師属性名
                End If

                '1996.12.21

                'フォントを 戻す処理
                PFont = New Font(PFont.FontFamily, ChrSize, PFont.Style)
                '検出
                PBrush = Brushes.Black
                'jj = データ登録数（表の枠の幅）
                jj = 0

                '---------------------★データ出力　時間割★-------------------
                'GGI　時間割表		表が１段の時の出力について、プリンタでの出力スタイルを決める処理へ

                'of = 表の横（日数・曜日による縦位置。１段なら 1日、2日・・二段なら月、1日・・・1日、2日・・・・（gintPageYobiSu 分繰り返し）その後 (gintPageSu*gintPageYobiSu)後の数値）
                For kj As Integer = of1 To of1 + gintPageYobiSu - 1
                    '同、横幅の位置を特定
                    on1 = kj
                    '--対象時間が満杯に表示されたとき、繰り返しを止める処理
                    If on1 > (gintDay) Then '3
                        Exit For
                    End If

                    ' jj is the 1-based column of the day within the band, while on1 is the actual
                    ' day number used to look up data.
                    jj = jj + 1

                    ' Each day block holds gintHour cells, one per hour.
                    For k1 = 1 To gintHour

                        'DDHH のデータ位置を求める処理
                        zz = (on1 - 1) * 8 + k1
                        '選択科目か否かをチェックする処理（時間数による繰り返し）

                        If InRoom2020(s).DDHH(on1)(k1).intHOPT(1) > 29 Then
                            ' An option value above 29 marks the slot as selection data. Then tj
                            ' indexes Sentaku, and otherwise it indexes JUGYO.
                            jx1 = 1
                        Else
                            jx1 = 0
                        End If

                        '授業データか選択科目データかを返す処理のパラメータへ
                        tj = InRoom2020(s).DDHH(on1)(k1).intNum(1)
                        ' kj1 is the character position checked in each Sentaku entry's jFlg
                        ' string to see whether the entry applies to this slot.
                        kj1 = InRoom2020(s).DDHH(on1)(k1).intKnum(1)

                        'データが１個以上あるなら★ と▲をつける奴 配列の問題を解決する
                        Dim SSSx As Byte = InRoom2020(s).DDHH(on1)(k1).intHOPT(1)
                        ' Gets the mark string printed in front of every item in this cell and
                        ' stores the option byte back into the slot.
                        Dim BStr As String = fstrKakuStar(SSSx)
                        InRoom2020(s).DDHH(on1)(k1).intHOPT(1) = SSSx
                        pStar = BStr
                        Dim rc1 As Integer = 0
                        'pStarRan 選択科目時のチェック用

                        '休講等の表示を選択した場合 "休"の表示を優先表示へ
                        'gintKyuukouFlg = 0：休講等を表示する：1：表示しない
                        rc1 = sItteModosiTZN(jx1 + 1, tj, 0, on1, k1, False, 0)

                        ' The rc1 status from sItteModosiTZN picks the font style for this cell
                        ' before any text is drawn.
                        Call FontBI(rc1)

                        '１セル４行用ＰＲＩＮＴびっちり版
                        For r2 = 1 To r1

                            '授業データの時間割記入エリア単位ループ処理
                            '請求書方向、 on1=横の日数 (jj)　-1 * gintLetters
                            '縦方向 i（表の縦幅）*1行のサイズ + タイトル部分
                            'r2 = 一行の中の段（分割した時の繰り返し）
                            If gintRPflg(1) = r2 Then '授業名
                                ' Cell width is gintzahyoX * gintLetters + 2, and each day block
                                ' is gintPrnHmax cells wide. Hour 1 sits one cell right of the
                                ' block start, leaving column 0 for the room name. With width 42,
                                ' gintPrnHmax 6, jj 2 and k1 3, X is 252 + 126 = 378.
                                PrintXY.X = (jj - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * k1
                                '第１行目へ出力
                                PrintXY.Y = st * (gintzahyoY * r1 + 2) + gintzahyoY + gintzahyoY * r2 + 1

                                'RFontSize = 小さい方のフォントON時の表示文字数。 gintRFontSize = 大きい方のフォント
                                'RFontSize = フォントサイズ。記号とサイズ合わせ用
                                PrintXY = PrintXY + kaishiSNG
                                ' Each item prints only on the sub-row whose number equals its
                                ' flag, and it writes the mark string first.
                                subPrnStar(i, pStar)
                                '便キョウカイ youso選択行数カウント
                                If jx1 = 1 And gintSenflg = 1 Then
                                    ' With the selection flag on, selection slots are drawn by
                                    ' subSenPRN, with item code 2 for lesson names.
                                    subSenPRN(PPEV, gintzahyoY + 2, tj, 2, kj1, 4, s)
                                ElseIf jx1 = 1 Then
                                    'プリンタ色設定        c = gintprnRYAKU, tj = 授業番号
                                    prnSColorSet(i, tj)

                                    '未設定の場合は、予定一覧へ移動 c = 先生
                                    'gintprnRYAKU = 0：正式名称を表示：1：略称を表示
                                    Select Case gintprnRYAKU
                                        Case 0
                                            ' Selection lesson names use gintprnRYAKU, not the
                                            ' room-name setting gintprnRYAKUM, and are trimmed to
                                            ' gintLetters by fstrMoji.
                                            i.DrawString(fstrMoji(Sentaku(tj).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            i.DrawString(fstrMoji(Sentaku(tj).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            i.DrawString(fstrMoji(Sentaku(tj).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                Else
                                    'L = 科目。C情報からの略称印刷
                                    prnLColorSet(i, JUGYO(tj).CRLT(0).intL)

                                    '未設定の場合は、予定一覧へ移動 c = 先生
                                    'gintprnRYAKU = 0：正式名称を表示：1：略称を表示
                                    Select Case gintprnRYAKU
                                        Case 0
                                            ' Regular slots take the subject from entry 0 of the
                                            ' lesson's CRLT list.
                                            i.DrawString(fstrMoji(Lesson(JUGYO(tj).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            i.DrawString(fstrMoji(Lesson(JUGYO(tj).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            i.DrawString(fstrMoji(Lesson(JUGYO(tj).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                    '1997.5.4
                                End If
                            End If

                            ' Teacher line, placed by the same X and Y formulas as the lesson
                            ' name.
                            If gintRPflg(2) = r2 Then '先生
                                PrintXY.X = (jj - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * k1
                                PrintXY.Y = st * (gintzahyoY * r1 + 2) + gintzahyoY + gintzahyoY * r2 + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(i, pStar)
                                'プリンタ色設定 r = クラス　じゃなくて單元（2003.5.6)
                                If jx1 = 1 And gintSenflg = 1 Then
                                    ' Item code 1 tells subSenPRN to draw teachers.
                                    subSenPRN(PPEV, gintzahyoY + 2, tj, 1, kj1, 4, s)
                                Else
                                    If jx1 = 1 Then
                                        For j1 = 1 To Sentaku(tj).intCRLTMAX
                                            ' Only the first Sentaku entry for this room whose
                                            ' jFlg marks position kj1 with a circle is printed. If
                                            ' none match, the line stays blank.
                                            If Sentaku(tj).CRLT(j1).intR = s And Mid(New String(Sentaku(tj).CRLT(j1).jFlg), kj1, 1) = "○" Then
                                                prnTColorSet(i, Sentaku(tj).CRLT(j1).intT)
                                                '未設定の場合は、予定一覧へ移動 c = 先生
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        i.DrawString(fstrMoji(Teach(Sentaku(tj).CRLT(j1).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        i.DrawString(fstrMoji(Teach(Sentaku(tj).CRLT(j1).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        i.DrawString(fstrMoji(Teach(Sentaku(tj).CRLT(j1).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' Regular slots always take the teacher from CRLT entry 0.
                                        prnTColorSet(i, JUGYO(tj).CRLT(0).intT)
                                        '教師名正式表示
                                        Select Case gintprnRYAKU  '未設定の場合は、予定一覧へ移動 c = 先生
                                            Case 0
                                                i.DrawString(fstrMoji(Teach(JUGYO(tj).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                            Case 1
                                                i.DrawString(fstrMoji(Teach(JUGYO(tj).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                i.DrawString(fstrMoji(Teach(JUGYO(tj).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If
                            '                    -----次に場所設定-----

                            If gintRPflg(4) = r2 Then
                                ' Class line, drawn on the sub-row set by flag 4.
                                PrintXY.X = (jj - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * k1
                                PrintXY.Y = st * (gintzahyoY * r1 + 2) + gintzahyoY + gintzahyoY * r2 + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(i, pStar)
                                'プリンタ色設定 r = クラス　じゃなくて單元（2003.5.6)
                                If jx1 = 1 And gintSenflg = 1 Then
                                    ' Item code 3 tells subSenPRN to draw classes.
                                    subSenPRN(PPEV, gintzahyoY + 2, tj, 3, kj1, 4, s)
                                Else
                                    If jx1 = 1 Then
                                        For j1 = 1 To Sentaku(tj).intCRLTMAX
                                            ' Uses the same match rule as the teacher line: this
                                            ' room and a circle at kj1.
                                            If Sentaku(tj).CRLT(j1).intR = s And Mid(New String(Sentaku(tj).CRLT(j1).jFlg), kj1, 1) = "○" Then
                                                prnCColorSet(i, Sentaku(tj).CRLT(j1).intC)
                                                '未設定の場合は、予定一覧へ移動 c = 先生
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        i.DrawString(fstrMoji(Class_Renamed(Sentaku(tj).CRLT(j1).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        i.DrawString(fstrMoji(Class_Renamed(Sentaku(tj).CRLT(j1).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        i.DrawString(fstrMoji(Class_Renamed(Sentaku(tj).CRLT(j1).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next

                                    Else
                                        ' Regular slots take the class from CRLT entry 0.
                                        prnCColorSet(i, JUGYO(tj).CRLT(0).intC)
                                        '未設定の場合は、予定一覧へ移動 c = 先生
                                        Select Case gintprnRYAKU
                                            Case 0
                                                i.DrawString(fstrMoji(Class_Renamed(JUGYO(tj).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                            Case 1
                                                i.DrawString(fstrMoji(Class_Renamed(JUGYO(tj).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                            Case 2
                                                i.DrawString(fstrMoji(Class_Renamed(JUGYO(tj).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                        End Select
                                    End If

                                End If
                            End If

                            ' Resets the brush that the teacher and class colour calls may have
                            ' changed before the class-lesson line.
                            PBrush = Brushes.Black
                            ' The class-lesson name line, flag 3, has no subSenPRN branch, so it
                            ' prints in both selection modes.
                            If gintRPflg(3) = r2 Then
                                PrintXY.X = (jj - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * k1
                                PrintXY.Y = st * (gintzahyoY * r1 + 2) + gintzahyoY + gintzahyoY * r2 + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(i, pStar)
                                '固定若しくは、選択の場合（スタイル）を変更する処理
                                '授業名出力
                                If jx1 = 1 Then
                                    For j1 = 1 To Sentaku(tj).intCRLTMAX
                                        If Sentaku(tj).CRLT(j1).intR = s And Mid(New String(Sentaku(tj).CRLT(j1).jFlg), kj1, 1) = "○" Then
                                            prnJColorSet(i, Sentaku(tj).CRLT(j1).intC, Sentaku(tj).CRLT(j1).intR, Sentaku(tj).CRLT(j1).intL, Sentaku(tj).CRLT(j1).intT)
                                            ' For selection slots the name comes from JName at the
                                            ' matched entry's index.
                                            i.DrawString(fstrMoji(Sentaku(tj).JName(j1), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnJColorSet(i, JUGYO(tj).CRLT(0).intC, JUGYO(tj).CRLT(0).intR, JUGYO(tj).CRLT(0).intL, JUGYO(tj).CRLT(0).intT)
                                    '未設定の場合は、予定一覧へ移動 c = 先生
                                    i.DrawString(fstrMoji(JUGYO(tj).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If

                        Next '１行の中での単位出力

                        'フォントの種類を決める（小：固定、大：選択）

                        Dim OldFont As Font = PFont
                        ' Rebuilds PFont with the configured bold/italic flags (bold 1, italic 2,
                        ' both 3) so the next cell starts from the base style. The old font is
                        ' disposed once it is replaced.
                        PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(CInt(IIf(gstrRFontBold = False, 0, 1)) Or CInt(IIf(gstrRFontItalic = False, 0, 2)), FontStyle))
                        OldFont.Dispose()

                        ' A diagonal line is drawn only when diagonal marking is on (0) and the
                        ' room's option for that day and hour is 0 or above 89.
                        If gintPrintNaname = 0 Then
                            ' The line goes from the cell's top-left corner to the bottom-right
                            ' corner of the room block, which is one row height lower and one cell
                            ' width further right.
                            If Room(s).iOPT.iNM(on1, k1) = 0 Or Room(s).iOPT.iNM(on1, k1) > 89 Then
                                'ナナメ表示設定
                                i.DrawLine(PPen, (jj - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * k1 + kaishiSNG.Width, st * (gintzahyoY * r1 + 2) + gintzahyoY * 2 + kaishiSNG.Height, (jj - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (k1 + 1) + kaishiSNG.Width, (st + 1) * (gintzahyoY * r1 + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                            End If
                        End If
                    Next '1行内の時間単位での繰り返し

                Next '">1日" 以降のgintPageYobiSu 分（1段の場合、日付・・・日付+gintPageYobiSu まで）の繰り返し

            Next 'クラス行の数を１ページに捺すだけの繰り返し

            ' Flags the end of a band so the next band's first room triggers the page-break check.
            Lcnt = 1
        Next 'of 日数による印刷。1~（日数 Step gintPageYobiSu）まで行う。（１段なら1毎の分、二段だったら2毎の分だけ）

' Shared end point for a normal finish and for the page-range stops above.
prnRomKekaRanEnd:
        ' The comment line is printed only when comments are on and gintKobetu is 0. It goes one
        ' line below the last write position.
        If gintCMTFlg = 1 AndAlso gintKobetu = 0 Then
            ' Drawing an empty string shows nothing on the page.
            i.DrawString("", PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            PrintXY.X = 0
            PrintXY.Y = PrintXY.Y + gintzahyoY + 1
            PrintXY = PrintXY + kaishiSNG
            i.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        ' Finishes the document only on this path. The preview return and the cancel path never
        ' reach it.
        sEndDOC(PPEV)
        PBrush = Brushes.Black
        ' The completion message appears only for real printer output, not for preview.
        If gintPrinter Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If

        Exit Sub
prnRomKekaRanET:
        ' Retry runs the failing statement again through Resume, and Cancel leaves without
        ' finishing the document.
        Select Case MsgBox(printErr, vbRetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                ' Retry loops as long as the error keeps happening and the user keeps choosing
                ' Retry.
                Resume
            Case MsgBoxResult.Cancel
                GoTo prnRomKekaRanRideself
        End Select
        ' MsgBox with retry/cancel returns only those two results, so this line is reached only as
        ' a fallback.
        Exit Sub
' The cancel target does nothing more and leaves the routine.
prnRomKekaRanRideself:
        If gintPrinter = True Then
        End If
    End Sub

End Module

' Prints a combined timetable overview: one row for each class listed in WKintPrnOptClass,
' followed by one row for each teacher listed in WKintPrnOptTeach. Each row has a name column and
' then one block of period cells per day, with up to four stacked text lines per cell. The routine
' walks the days in groups that fit the page width. Within each group it prints all class rows and
' then all teacher rows, calling NewPage and prnInit whenever the row counter passes the page
' capacity or a new day group begins. Layout comes from shared module state: cell sizes from
' gintzahyoX, gintzahyoY and gintLetters, the offset kaishiSNG, the line-slot flags gintCPflg and
' gintTPflg, and PFont, which is rebuilt after every size or style change. A closing comment line,
' sEndDOC and an optional completion message end the run, and a retry/cancel dialog handles
' runtime errors.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Partial Module prin2
    '共通印刷処理 講座単位時間割＋教師単位の時間割
    Public Sub prnCTKekaRan(ByRef PPEV As Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        Dim G As Graphics
        Dim FontHeight As Single
        Dim frcnt As Integer 'Ｘカウンタ
        Dim XC As Integer 'クラスのＸポジションカウンタ
        Dim WXC As Integer 'クラスのワークＸポジッションカウンタ
        Dim intWork As Integer
        Dim CountClass As Integer
        Dim CountTeach As Integer
        Dim FR As Integer 'クラスの行位置フラグ
        Dim TR As Integer '時間数による行位置カウンタ
        Dim FirstHourPrn As Integer
        Dim DX As Integer 'データセットX座標カウンタ
        Dim C As Integer '時間タテカウンタ
        Dim TZN As Integer '印刷スタイル 1,2
        Dim TC As Integer
        Dim CC As Integer
        Dim TDD As Integer
        Dim TF As Integer
        Dim TGF As Integer 'ゴースット表示
        Dim C9 As Integer
        Dim XX9 As Integer
        Dim T9 As Integer
        Dim DC As Integer
        Dim Zoku As Integer
        Dim MAXZoku As Integer
        Dim PR As Integer
        Dim MYPos As Integer
        Dim NaikaTime As Integer
        Dim strSTAR As String
        Dim SetKamoku As String '表示用科目名
        Dim ZZZ As Integer
        Dim WCNT As Integer 'ワントリガー処理のためのカウンタ
        Dim SetPrnWidth As Single '１ページ当たりの印刷幅
        Dim SetPrnHigh As Single '１ページ当たりの印刷高さ
        Dim YobiP As Integer '頁方向ヨビグンタイ繰り返し回数
        Dim FZ As Integer
        Dim constString As String
        Dim TateCount As Integer 'タテ方向現在カウンタ
        Dim YokoCount As Integer 'ヨコ方向カウンタ
        Dim Kurikaeshi As Integer  '頁方向ヨビグンタイ繰り返し回数
        Dim OneTateP As Integer '印刷が１頁に収まる行数
        Dim MaxLetterCount As Integer
        ' Every draw in this routine goes through this Graphics. The handler is armed straight
        ' after, so a runtime error anywhere below, including one raised inside a called procedure
        ' without its own handler, ends up in PrintError.
        G = PPEV.Graphics
        On Error GoTo PrintError

        'ページカウンター初期化
        gintPrintPage = 1

        '========================================================
        '教室・教師の最大行数を求める
        Dim CMax As Integer
        Dim TMax As Integer
        CMax = 0
        TMax = 0
        ' Counts how many of the four line slots are switched on for class rows (CMax) and for
        ' teacher rows (TMax). Example: gintCPflg = 1,2,0,3 gives CMax 3, and gintTPflg = 1,0,0,2
        ' gives TMax 2. The flag values double as line positions, so a slot is printed only when
        ' its value lies between 1 and the count.
        For FZ = 1 To 4
            '教室行フラグからの行数計算
            If gintCPflg(FZ) > 0 Then
                CMax = CMax + 1
            End If
            '教師行フラグからの行数計算
            If gintTPflg(FZ) > 0 Then
                TMax = TMax + 1
            End If
        Next FZ
        ' Takes the larger count so that class rows and teacher rows share one row height,
        ' gintzahyoY * MaxLetterCount + 2. With the counts 3 and 2 above, every row is three lines
        ' tall even though teacher rows use only two.
        If TMax > CMax Then
            MaxLetterCount = TMax
        Else
            MaxLetterCount = CMax
        End If
        '========================================================
        CountClass = WKintPrnOptClass(0).iNum '計算値 $x 枠クラス数
        '================================================
        CountTeach = WKintPrnOptTeach(0).iNum
        ' In fit-to-page mode the font size is left to prnTITIRANSize, which receives the total
        ' number of rows across both lists and the lines per row. Otherwise the regular size
        ' gintRFontSize is copied into gintIFontSize unchanged.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            Call prnTITIRANSize(CountClass + CountTeach, MaxLetterCount, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If

        'プリンタの初期化
        If prnInit(PPEV) Then
            ' When prnInit reports True, PFont is rebuilt with its current family, size and style,
            ' and the routine leaves before anything is drawn.
            PFont = New Font(PFont.FontFamily, PFont.Size, PFont.Style)
            Exit Sub
        End If

        ' gintIFontSize scaled by PMRacio is the base size. Every later page start rebuilds PFont
        ' from this same product, so a shrink made for one long name never carries over to a new
        ' page.
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        'プリンタ用のフォントを設定

        Call CountTjikan()

        ''''''''''''''''''''''''''''''''''
        'ページ幅に対する曜日数計算
        '''''''''''''''''''''''''''''''''''
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Days per page: page width minus the margin taken twice (once per side, scaled by
            ' 0.254) minus the name column, divided by one cell width (gintzahyoX*gintLetters+2)
            ' and by the periods per day. With width 827, margin term 78.7, name column 40, cell
            ' 42 and 6 periods this is 708.3/42/6 = 2.81. Int truncates this to the 2 days that
            ' fit.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * gintLetters) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        Else
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * gintLetters) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        End If

        ' The day loop below uses this value as its Step, and a step of zero would never advance
        ' MyTD. Forcing 1 also prints at least one day per page when a single day is wider than
        ' the page.
        If gintPageYobiSu = 0 Then
            gintPageYobiSu = 1
        End If
        'ページ高さから改コマ数(行数)を計算
        Dim PageKoma As Integer
        ' Rows per page: page height minus the margin term (divided by 0.254 and doubled), minus
        ' three gintzahyoY for the header area, minus 1, divided by the row height, less one row.
        ' Example: height 1169, margin term 78.74, gintzahyoY 12 and a row height of 38 give
        ' 1053.26 / 38 = 27.7. CInt rounds this to 28 and Int truncates it to 27, so the
        ' fit-to-page branch allows 27 rows and the other branch allows 26.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            gintPageClsSu = CInt((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - (gintzahyoY * 3) - 1) / (gintzahyoY * MaxLetterCount + 2)) - 1
        Else
            gintPageClsSu = (Int((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - (gintzahyoY * 3) - 1) / (gintzahyoY * MaxLetterCount + 2))) - 1
        End If
        ' Keeps at least one data row per page, so the page-break test below cannot fire before
        ' every row.
        If gintPageClsSu = 0 Then
            gintPageClsSu = 1
        End If

        Dim LC As Integer '改コマの行数計算用

        '==============================================================================
        Dim DH As Integer
        Dim K As Integer
        Dim i As Integer
        Dim PCount As Integer
        Dim y As Integer
        Dim LastC As Integer
        Dim KC As Integer
        Dim T As Integer
        Dim TD As Integer
        Dim KL As Integer '講座内在位置
        Dim InFlg As Integer
        Dim NextP As Integer
        Dim MyTD As Integer
        Dim CX As Integer '講座カウンタ
        Dim Xx As Integer
        Dim D As Integer
        Dim TL As Integer
        ' LC = 1 means a new day group has started and its first row must open a new page. NextP =
        ' 0 means nothing has been printed yet, so the first row draws the page header without
        ' calling NewPage. LastC records whether the last printed row was a class (1) or a teacher
        ' (2).
        LC = 0
        NextP = 0
        LastC = 0
        DH = gintDay ' 日数
        K = gintPageYobiSu
        ' Each pass prints the days MyTD to MyTD + K - 1 for both lists. Example: gintDay 5 and K
        ' 2 give passes starting at days 1, 3 and 5, and the last pass holds only day 5 because
        ' the inner day loop stops past gintDay.
        For MyTD = 1 To DH Step K '-----ここから曜日頁処理 ＋ 計算式
            '-----------------------------------------
            ' 教室グループ 行
            KC = 0  '現在行数 初期化
            ' Class rows come first. KC counts rows on the current page, and row 0 is left for the
            ' header, so data rows start at KC 1.
            If WKintPrnOptClass(0).iNum > 0 Then  '処理対象講座が１以上
                PCount = WKintPrnOptClass(0).iNum '処理対象講座数
                For CX = 1 To PCount  'このページ内での対象講座数による繰り返し
                    ' FR is the index into Class_Renamed and InClass2020 for this row. CX is only
                    ' the position in the print list.
                    FR = WKintPrnOptClass(CX).iNum  '処理講座位置
                    KC = KC + 1 '現在行数
                    If NextP = 1 Then
                        ' A page break happens when this row would exceed the page capacity or
                        ' when a new day group begins (LC = 1). Example: with gintPageClsSu 26,
                        ' the 27th row triggers the break and is then redrawn as row 1 of the next
                        ' page.
                        If (gintPageClsSu < KC) Or (LC = 1) Then '新頁へ

                            ' When NewPage returns False: on the printer with a SomePages range,
                            ' passing gintPrintToPage jumps to the closing steps, and otherwise
                            ' printing continues. When output is not going to the printer,
                            ' reaching gintMAXPage jumps to the closing steps, and any other page
                            ' leaves the routine at once without sEndDOC.
                            NewP = NewPage(PPEV, G)

                            If (Not NewP) And gintPrinter Then
                                If gintPrintRange = System.Drawing.Printing.PrintRange.SomePages Then
                                    If gintPrintPage > gintPrintToPage Then
                                        GoTo XX9Over
                                    End If
                                End If
                            ElseIf (Not NewP) And (Not gintPrinter) Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo XX9Over
                                Else
                                    Exit Sub
                                End If
                            End If

                            ' Every page start repeats the same steps: prnInit, rebuilding PFont
                            ' at the base size, and clearing PrintXY. A page therefore begins from
                            ' the same font and position whatever the previous page did.
                            intWork = prnInit(PPEV)

                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0

                            ' Clearing LC means only the first row of a day group forces a break.
                            ' Setting KC to 1 puts the current row directly below the new page
                            ' header.
                            LC = 0
                            KC = 1
                            Call subHutoCT(CX)
                            ' The header for the new page receives the current day group and both
                            ' list lengths, so its day columns match the cells drawn below it.
                            Call prnCTKekaRanM(PPEV, MyTD, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)

                        End If
                    Else
                        ' First row of the whole run: NextP is set so that every later row goes
                        ' through the page-break test. MyTD is necessarily 1 here, which is why
                        ' the literal 1 is passed.
                        NextP = 1
                        Call subHutoCT(CX)
                        Call prnCTKekaRanM(PPEV, 1, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)
                    End If

                    ' The closing comment uses LastC to decide how far below the last row it goes.
                    LastC = 1
                    PrintXY.X = 1
                    '-------------------------------------------------------
                    '処理  教室
                    prnCColorSet(G, FR) ' 色設定
                    ' Saves the base size before any shrinking; every restore below rebuilds PFont
                    ' from FontHeight rather than from the shrunk size.
                    FontHeight = PFont.Size
                    ' gintprnRYAKUM picks the name variant for the row label (0 strName, 1
                    ' strName1, 2 strName2), while gintprnRYAKU picks the variant for cell
                    ' contents. Values outside 0 to 2 assign nothing.
                    Select Case gintprnRYAKUM
                        Case 0
                            SetKamoku = Trim(Class_Renamed(FR).strName)
                        Case 1
                            SetKamoku = Trim(Class_Renamed(FR).strName1)
                        Case 2
                            SetKamoku = Trim(Class_Renamed(FR).strName2)
                    End Select
                    '文字数による印字位置移動設定
                    If gintLetters < Len(SetKamoku) Then
                        ' Shrinks the font in proportion when the label has more characters than a
                        ' cell holds. Example: 10 pt, gintLetters 4 and a 5-character name give 10
                        ' * 4 / 5 = 8 pt.
                        PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(SetKamoku), PFont.Style)
                    End If
                    ' First label line sits at row top plus two gintzahyoY plus 1. The
                    ' size-difference term moves a shrunk label down. Example: KC 2, row height 38
                    ' and gintzahyoY 12 give 76 + 24 + 1 = 101, and shrinking from 10 to 8 pt adds
                    ' 2, giving 103. kaishiSNG is added last as the page offset.
                    PrintXY.Y = KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + 1 - (PFont.Size - FontHeight) * 1 'bbb 1999/11/25 補正
                    PrintXY = PrintXY + kaishiSNG
                    G.DrawString(SetKamoku, PFont, PBrush, PrintXY.X, PrintXY.Y) ' 講座名

                    PFont = New Font(PFont.FontFamily, FontHeight, PFont.Style) 'フォントを元に戻す
                    ' With more than one line per row, strZoku3 is printed as a second label line
                    ' exactly one gintzahyoY lower. Its shrink factor is computed from FontHeight,
                    ' so it does not compound with the shrink of the first line.
                    If MaxLetterCount > 1 Then '先生追加2008.12.10
                        PrintXY.X = 1
                        PrintXY.Y = KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 3 + 1 - (PFont.Size - FontHeight) * 1 'ccc 1999/11/25 補正
                        PrintXY = PrintXY + kaishiSNG
                        '2008.11.17追加内容解除0915 2015.07.30
                        '文字数による印字位置移動設定(科目2行目文字数))
                        If gintLetters < Len(Trim(Class_Renamed(FR).strZoku3)) Then
                            PFont = New Font(PFont.FontFamily, FontHeight * gintLetters / Len(Trim(Class_Renamed(FR).strZoku3)), PFont.Style)
                        End If
                        G.DrawString(Trim(Class_Renamed(FR).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If

                    PFont = New Font(PFont.FontFamily, FontHeight, PFont.Style) 'フォントを元に戻す

                    '----------------------------
                    ' ページ内指定ページ時間割表
                    ' X 方向
                    Xx = 0
                    ' Xx counts day blocks from 1 on this page, while D is the real day number
                    ' used to index the timetable data. The loop ends early on the last page when
                    ' fewer than gintPageYobiSu days remain.
                    For DX = MyTD To MyTD + gintPageYobiSu - 1
                        D = DX '今印刷対象日数
                        If D > gintDay Then '日数を越えたら
                            Exit For
                        End If
                        Xx = Xx + 1
                        For C = 1 To gintHour '期別時間数繰り返し
                            Zoku = (D - 1) * 8 + C ' 通算時間
                            ' An intHOPT(1) value above 29 marks the cell as one resolved through
                            ' Sentaku(TD). Values of 29 or less resolve through JUGYO(TD). InFlg
                            ' carries this choice into every slot below.
                            If InClass2020(FR).DDHH(D)(C).intHOPT(1) > 29 Then
                                InFlg = 1
                            Else
                                InFlg = 0 '代替時間割中 1成り
                            End If
                            ' TD indexes Sentaku or JUGYO depending on InFlg. TL is the character
                            ' position tested in each CRLT entry's jFlg string when a Sentaku cell
                            ' is matched to this row.
                            TD = InClass2020(FR).DDHH(D)(C).intNum(1) '格納位置 日
                            TL = InClass2020(FR).DDHH(D)(C).intKnum(1)   ' 格納位置 時
                            ' The marker string derived from intHOPT(1) is drawn by subPrnStar at
                            ' each active slot position before that slot's text.
                            strSTAR = fstrKakuStar(InClass2020(FR).DDHH(D)(C).intHOPT(1)) '文字列の補正

                            '======================================
                            'タテ方向時間割表
                            TZN = ItteModosi.sItteModosiTZN(InFlg + 1, TD, 0, D, C, False, 0)
                            ' The style chosen from TZN applies to every slot of this cell; PFont
                            ' is rebuilt once all slots are drawn.
                            FontBI(TZN)
                            '===================================================================================================================
                            '表示用の科目名を設定
                            '===================================================================================================================
                            '2008.11.17コマ追加に対応
                            '---------------------------------------------------
                            'タテ方向
                            '---------------------------------------------------
                            '1.教室選択
                            For TC = 1 To CMax
                                '2.選択教室の印字
                                If gintCPflg(1) = TC Then
                                    ' Cell X: day block offset (Xx - 1) * cell width *
                                    ' gintPrnHmax, plus cell width * C. Because C starts at 1, the
                                    ' first cell width is left for the name column. Example:
                                    ' gintzahyoX 10 and gintLetters 4 give a width of 42; Xx 2,
                                    ' gintPrnHmax 6 and C 3 give 252 + 126 = 378 before kaishiSNG.
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    ' Slot Y: row top plus gintzahyoY * (TC + 1) plus 1. TC 1
                                    ' lands on the same height as the first label line and TC 2 on
                                    ' the strZoku3 line, so each slot lines up with its label
                                    ' line.
                                    PrintXY.Y = KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1 ' 1999/11/25 補正　Page 1 OK
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    ' Three cases: a Sentaku cell with gintSenflg = 1 is handed
                                    ' whole to subSenPRN; another Sentaku cell prints the Sentaku
                                    ' name in its colour; a JUGYO cell prints the Lesson name of
                                    ' entry CRLT(0).
                                    If InFlg = 1 And gintSenflg = 1 Then
                                        Call subSenPRN(PPEV, gintzahyoY + 2, TD, 2, TL, 3, FR) 'intYoko 1999.07.26 追加
                                    ElseIf InFlg = 1 Then
                                        prnSColorSet(G, TD)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Sentaku(TD).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Sentaku(TD).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Sentaku(TD).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    Else
                                        ' JUGYO cells always read their class, room, lesson and
                                        ' teacher from entry 0 of CRLT, with no search.
                                        prnLColorSet(G, JUGYO(TD).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Lesson(JUGYO(TD).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Lesson(JUGYO(TD).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Lesson(JUGYO(TD).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                '２．選択教室印字終了
                                '-----------------------------------------------
                                '３．選択教師
                                '２．選択教師の有無を確認
                                '-----------------------------------------------
                                If gintCPflg(2) = TC Then
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1 ' 1999/11/25 補正 'gintPrnHmax,2008.12.09
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    If InFlg = 1 And gintSenflg = 1 Then 'Senflgで選択色、非表示
                                        Call subSenPRN(PPEV, gintzahyoY + 2, TD, 1, TL, 3, FR) 'intYoko 1999.07.26 追加
                                    ElseIf InFlg = 1 Then
                                        '2008.08.29 教室見つからない不具合
                                        For FZ = 1 To Sentaku(TD).intCRLTMAX
                                            ' A Sentaku cell can hold several CRLT entries. The
                                            ' search takes the first one that belongs to this
                                            ' class and whose jFlg character at position TL is
                                            ' "○". When none matches, the slot stays blank even
                                            ' though its marker was drawn.
                                            If Sentaku(TD).CRLT(FZ).intC = FR And Mid(Sentaku(TD).CRLT(FZ).jFlg, TL, 1) = "○" Then
                                                prnTColorSet(G, Sentaku(TD).CRLT(FZ).intT)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        G.DrawString(fstrMoji(Teach(Sentaku(TD).CRLT(FZ).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        G.DrawString(fstrMoji(Teach(Sentaku(TD).CRLT(FZ).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        G.DrawString(fstrMoji(Teach(Sentaku(TD).CRLT(FZ).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next FZ
                                    Else
                                        prnTColorSet(G, JUGYO(TD).CRLT(0).intT)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Teach(JUGYO(TD).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Teach(JUGYO(TD).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Teach(JUGYO(TD).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                '-----------------------------------------------
                                '４．選択部屋
                                '-----------------------------------------------
                                If gintCPflg(4) = TC Then
                                    ' Room slot: the same three-way choice as the teacher slot,
                                    ' but it prints the Room name and sets the room colour.
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1 ' 1999/11/25 補正 'gintPrnHmax,2008.12.09
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    If InFlg = 1 And gintSenflg = 1 Then 'Senflgで選択色、非表示
                                        Call subSenPRN(PPEV, gintzahyoY + 2, TD, 4, TL, 3, FR) 'intYoko 1999.07.26 追加
                                    ElseIf InFlg = 1 Then
                                        '2008.08.29 部屋見つからない不具合
                                        For FZ = 1 To Sentaku(TD).intCRLTMAX
                                            If Sentaku(TD).CRLT(FZ).intC = FR And Mid(Sentaku(TD).CRLT(FZ).jFlg, TL, 1) = "○" Then
                                                prnRColorSet(G, Sentaku(TD).CRLT(FZ).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        G.DrawString(fstrMoji(Room(Sentaku(TD).CRLT(FZ).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        G.DrawString(fstrMoji(Room(Sentaku(TD).CRLT(FZ).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        G.DrawString(fstrMoji(Room(Sentaku(TD).CRLT(FZ).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next FZ
                                    Else
                                        prnRColorSet(G, JUGYO(TD).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Room(JUGYO(TD).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Room(JUGYO(TD).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Room(JUGYO(TD).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                '-----------------------------------------------
                                '５．選択時限印字
                                '選択時間割の数に依らず
                                '-----------------------------------------------
                                If gintCPflg(3) = TC Then
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1 ' 1999/11/25 補正 'gintPrnHmax,2008.12.09
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)

                                    ' Unlike the other three slots, this one has no gintSenflg
                                    ' branch. A matching Sentaku entry prints JName at the same
                                    ' index FZ as the CRLT entry that matched.
                                    If InFlg = 1 Then
                                        '2008.08.29 教師見つからない不具合
                                        For FZ = 1 To Sentaku(TD).intCRLTMAX
                                            If Sentaku(TD).CRLT(FZ).intC = FR And Mid(Sentaku(TD).CRLT(FZ).jFlg, TL, 1) = "○" Then
                                                prnJColorSet(G, Sentaku(TD).CRLT(FZ).intC, Sentaku(TD).CRLT(FZ).intR, Sentaku(TD).CRLT(FZ).intL, Sentaku(TD).CRLT(FZ).intT)
                                                G.DrawString(fstrMoji(Sentaku(TD).JName(FZ), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next FZ
                                    Else
                                        prnJColorSet(G, JUGYO(TD).CRLT(0).intC, JUGYO(TD).CRLT(0).intR, JUGYO(TD).CRLT(0).intL, JUGYO(TD).CRLT(0).intT)
                                        G.DrawString(fstrMoji(JUGYO(TD).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If

                                End If  '時限プリント終わり

                            Next TC '選択教室数繰り返し
                            ' Rebuilds PFont at the current point size with a style taken from the
                            ' settings: bit 1 of gstrRFontBold maps to FontStyle.Bold (1) and bit
                            ' 2 of gstrRFontItalic to FontStyle.Italic (2). The next cell
                            ' therefore starts from the configured style, whatever FontBI set.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(1 And gstrRFontBold) Or Math.Abs(2 And gstrRFontItalic), FontStyle))
                            '----------------------------------
                            ' 区切り線印刷 枠
                            If gintPrintNaname = 0 Then
                                ' A diagonal is drawn only when diagonal printing is off globally
                                ' (gintPrintNaname = 0) and the cell's iNM value is 0 or above 89.
                                ' Values 1 to 89 leave the cell without it.
                                If (Class_Renamed(FR).iOPT.iNM(D, C) = 0) Or (Class_Renamed(FR).iOPT.iNM(D, C) > 89) Then

                                    ' Runs from the cell's top-left to its bottom-right, exactly
                                    ' one cell width across and one row height down. Example: KC
                                    ' 2, row height 38 and gintzahyoY 12 take Y from 100 to 138,
                                    ' each plus the kaishiSNG offset.
                                    G.DrawLine(PPen, (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C + kaishiSNG.Width, KC * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + kaishiSNG.Height, (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (C + 1) + kaishiSNG.Width, (KC + 1) * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next C 'データセット時限数テーブル作成終了

                    Next DX

                Next CX '講座数終了
                '教室　講座情報印字終了
                '-------------------------------------------------------
            End If

            '-------------------------------------------------------
            '２．教師　データ　テーブル
            '-------------------------------------------------------
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            '先生追加2008.12.10
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            T = KC
            ' Teacher rows continue the class row counter, so they follow the class rows on the
            ' same page. With no classes, T starts from 0 and the first teacher lands on row 1.
            If WKintPrnOptTeach(0).iNum > 0 Then  '処理対象講座が１以上
                PCount = WKintPrnOptTeach(0).iNum '処理対象教師数
                For i = 1 To PCount  'このページ内での対象講座数による繰り返し
                    TR = WKintPrnOptTeach(i).iNum '処理教師位置

                    T = T + 1
                    If NextP = 1 Then
                        ' The same break rule as for classes, tested against T, so a page can
                        ' change between the class list and the teacher list.
                        If (gintPageClsSu < T) Or (LC = 1) Then '新頁へ
                            NewP = NewPage(PPEV, G)

                            If (Not NewP) And gintPrinter Then
                                If gintPrintRange = System.Drawing.Printing.PrintRange.SomePages Then
                                    If gintPrintPage > gintPrintToPage Then
                                        GoTo XX9Over
                                    End If
                                End If
                            ElseIf (Not NewP) And (Not gintPrinter) Then
                                If gintPrintPage = gintMAXPage Then
                                    GoTo XX9Over
                                Else
                                    Exit Sub
                                End If
                            End If

                            ' Here a True result from prnInit ends the routine outright.
                            If prnInit(PPEV) Then
                                Exit Sub
                            End If
                            PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                            PrintXY.X = 0
                            PrintXY.Y = 0

                            LC = 0
                            T = 1
                            ' Header indices run on from the class list, so the i-th teacher uses
                            ' the class count plus i.
                            Call subHutoCT(WKintPrnOptClass(0).iNum + i)
                            Call prnCTKekaRanM(PPEV, MyTD, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)

                        End If
                    Else
                        NextP = 1
                        Call subHutoCT(WKintPrnOptClass(0).iNum + i)
                        ' For a first row that comes from the teacher list (no classes selected),
                        ' the current MyTD is passed, which is 1 on the first pass.
                        Call prnCTKekaRanM(PPEV, MyTD, WKintPrnOptClass(0).iNum, WKintPrnOptTeach(0).iNum)
                    End If

                    LastC = 2
                    PrintXY.X = 1
                    '-------------------------------------------------------
                    '処理  教師
                    prnTColorSet(G, TR)
                    ' Same save, shrink and restore pattern as the class label, using Teach names
                    ' and Teach strZoku3.
                    FontHeight = PFont.Size
                    Select Case gintprnRYAKUM
                        Case 0
                            constString = Trim(Teach(TR).strName)
                        Case 1
                            constString = Trim(Teach(TR).strName1)
                        Case 2
                            constString = Trim(Teach(TR).strName2)
                    End Select
                    '文字数による印字位置移動設定
                    If gintLetters < Len(constString) Then
                        PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(constString), PFont.Style)
                    End If
                    PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + 1 - (PFont.Size - FontHeight) * 1 '先生追加2008.12.10
                    PrintXY = PrintXY + kaishiSNG
                    G.DrawString(constString, PFont, PBrush, PrintXY.X, PrintXY.Y)

                    PFont = New Font(PFont.FontFamily, FontHeight, PFont.Style) 'フォントを元に戻す
                    If MaxLetterCount > 1 Then '先生追加2008.12.10
                        PrintXY.X = 1
                        PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 3 + 1 - (PFont.Size - FontHeight) * 1 '先生追加2008.12.10
                        PrintXY = PrintXY + kaishiSNG
                        '2008.11.17追加内容解除0915 2015.07.30
                        '文字数による印字位置移動設定(科目2行目文字数))
                        If gintLetters < Len(Trim(Teach(TR).strZoku3)) Then
                            ' The Else branch resets the font to FontHeight before the second
                            ' line, so a shrink applied to the first line does not carry over.
                            PFont = New Font(PFont.FontFamily, FontHeight * gintLetters / Len(Trim(Teach(TR).strZoku3)), PFont.Style)
                        Else
                            PFont = New Font(PFont.FontFamily, FontHeight, PFont.Style) 'フォントを元に戻す
                        End If
                        G.DrawString(Trim(Teach(TR).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If

                    PFont = New Font(PFont.FontFamily, FontHeight, PFont.Style) 'フォントを元に戻す
                    ' Number of day blocks actually on this page. Example: gintDay 5, K 2 and MyTD
                    ' 5 give Min(2, 1) = 1, so the totals column follows one day block.
                    Xx = Math.Min(K, DH - MyTD + 1)
                    If MaxLetterCount > 1 Then '先生追加2008.12.10
                        ' Totals column X: 1 + day blocks * cell width * gintHour + one cell width
                        ' for the name column + half of (gintLetters - 1) character widths.
                        ' Example: Xx 2, width 42, gintHour 6, gintzahyoX 10 and gintLetters 4
                        ' give 1 + 504 + 42 + 15 = 562.
                        PrintXY.X = 1 + Xx * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                        PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + 1 '先生追加2008.12.10
                        PrintXY = PrintXY + kaishiSNG
                        ' With multi-line rows, Tjikan(TR, 1) goes on the first line and, only
                        ' when Tjikan(TR, 2) is above zero, "+" and that value go on the second.
                        ' Single-line rows show Tjikan(TR, 0). CountTjikan was called before the
                        ' day loop, ahead of every read of Tjikan.
                        G.DrawString(fstrMoji(CStr(Tjikan(TR, 1)), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        If Tjikan(TR, 2) > 0 Then
                            PrintXY.X = 1 + Xx * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                            PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 3 + 1 ' 1999/11/09 補正 Page 2 OK '先生追加2008.12.10
                            PrintXY = PrintXY + kaishiSNG
                            G.DrawString("+" & fstrMoji(CStr(Tjikan(TR, 2)), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        PrintXY.X = 1 + Xx * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) + gintzahyoX * (gintLetters - 1) / 2
                        PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + 1 '先生追加2008.12.10
                        PrintXY = PrintXY + kaishiSNG
                        G.DrawString(fstrMoji(CStr(Tjikan(TR, 0)), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If

                    '----------------------------
                    ' ページ内指定ページ時間割表
                    ' X 方向
                    Xx = 0
                    For DX = MyTD To MyTD + gintPageYobiSu - 1
                        D = DX '今印刷対象日数
                        If D > gintDay Then '日数を越えたら
                            Exit For
                        End If
                        Xx = Xx + 1
                        For C = 1 To gintHour '期別時間数繰り返し
                            Zoku = (D - 1) * 8 + C ' 通算時間
                            ' The same cell resolution as for class rows, but read from
                            ' InTeach2020 for teacher TR.
                            If InTeach2020(TR).DDHH(D)(C).intHOPT(1) > 29 Then
                                InFlg = 1
                            Else
                                InFlg = 0 '代替時間割中 1成り
                            End If
                            TD = InTeach2020(TR).DDHH(D)(C).intNum(1) '格納位置 日
                            TL = InTeach2020(TR).DDHH(D)(C).intKnum(1)   ' 格納位置 時
                            strSTAR = fstrKakuStar(InTeach2020(TR).DDHH(D)(C).intHOPT(1)) '文字列の補正

                            '======================================
                            'タテ方向時間割表
                            '======================================
                            TZN = ItteModosi.sItteModosiTZN(InFlg + 1, TD, 0, D, C, False, 0)
                            FontBI(TZN)
                            For TC = 1 To TMax
                                If gintTPflg(1) = TC Then
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1 ' 1999/11/08 補正   Page 1 補正ｲｹﾅｲ？
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    If InFlg = 1 And gintSenflg = 1 Then 'Senflgで選択色、非表示
                                        prnSColorSet(G, TD)
                                        ' subSenPRN arguments follow a pattern: teacher rows pass
                                        ' 1 and TR, class rows pass 3 and FR, and the fourth
                                        ' argument depends on the slot (2, 3 or 4 here; 2, 1 or 4
                                        ' in class rows).
                                        Call subSenPRN(PPEV, gintzahyoY + 2, TD, 2, TL, 1, TR) 'intYoko 1999.07.26 追加
                                    ElseIf InFlg = 1 Then
                                        prnSColorSet(G, TD)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Sentaku(TD).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Sentaku(TD).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Sentaku(TD).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    Else
                                        prnLColorSet(G, JUGYO(TD).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Lesson(JUGYO(TD).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Lesson(JUGYO(TD).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Lesson(JUGYO(TD).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                If gintTPflg(2) = TC Then
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1  '1999/11/08 補正
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    If InFlg = 1 And gintSenflg = 1 Then 'Senflgで選択色、非表示
                                        Call subSenPRN(PPEV, gintzahyoY + 2, TD, 3, TL, 1, TR) 'intYoko 1999.07.26 追加
                                    ElseIf InFlg = 1 Then
                                        '2008.08.29 教室見つからない不具合
                                        For FZ = 1 To Sentaku(TD).intCRLTMAX
                                            ' Sentaku entries are matched on the teacher (intT =
                                            ' TR) instead of the class. The first entry whose jFlg
                                            ' character at TL is "○" supplies the Class_Renamed
                                            ' name.
                                            If Sentaku(TD).CRLT(FZ).intT = TR And Mid(Sentaku(TD).CRLT(FZ).jFlg, TL, 1) = "○" Then
                                                prnCColorSet(G, Sentaku(TD).CRLT(FZ).intC)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        G.DrawString(fstrMoji(Class_Renamed(Sentaku(TD).CRLT(FZ).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        G.DrawString(fstrMoji(Class_Renamed(Sentaku(TD).CRLT(FZ).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        G.DrawString(fstrMoji(Class_Renamed(Sentaku(TD).CRLT(FZ).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next FZ
                                    Else
                                        prnCColorSet(G, JUGYO(TD).CRLT(0).intC)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Class_Renamed(JUGYO(TD).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Class_Renamed(JUGYO(TD).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Class_Renamed(JUGYO(TD).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                If gintTPflg(4) = TC Then
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1  '1999/11/08 補正
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    If InFlg = 1 And gintSenflg = 1 Then 'Senflgで選択色、非表示
                                        Call subSenPRN(PPEV, gintzahyoY + 2, TD, 4, TL, 1, TR) 'intYoko 1999.07.26 追加
                                    ElseIf InFlg = 1 Then
                                        '2008.08.29 部屋見つからない不具合
                                        For FZ = 1 To Sentaku(TD).intCRLTMAX
                                            If Sentaku(TD).CRLT(FZ).intT = TR And Mid(Sentaku(TD).CRLT(FZ).jFlg, TL, 1) = "○" Then
                                                prnRColorSet(G, Sentaku(TD).CRLT(FZ).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        G.DrawString(fstrMoji(Room(Sentaku(TD).CRLT(FZ).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        G.DrawString(fstrMoji(Room(Sentaku(TD).CRLT(FZ).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        G.DrawString(fstrMoji(Room(Sentaku(TD).CRLT(FZ).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next FZ
                                    Else
                                        prnRColorSet(G, JUGYO(TD).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                G.DrawString(fstrMoji(Room(JUGYO(TD).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                G.DrawString(fstrMoji(Room(JUGYO(TD).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                G.DrawString(fstrMoji(Room(JUGYO(TD).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If

                                If gintTPflg(3) = TC Then
                                    PrintXY.X = (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C
                                    PrintXY.Y = T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY + gintzahyoY * TC + 1  ' 1999/11/08 補正　Page 1 補正いる
                                    PrintXY = PrintXY + kaishiSNG
                                    Call subPrnStar(G, strSTAR)
                                    ' The period slot for teachers makes no colour call of its own
                                    ' and, as in class rows, ignores gintSenflg.
                                    If InFlg = 1 Then
                                        '2008.08.29 教室見つからない不具合
                                        For FZ = 1 To Sentaku(TD).intCRLTMAX
                                            If Sentaku(TD).CRLT(FZ).intT = TR And Mid(Sentaku(TD).CRLT(FZ).jFlg, TL, 1) = "○" Then
                                                G.DrawString(fstrMoji(Sentaku(TD).JName(FZ), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next FZ
                                    Else
                                        G.DrawString(fstrMoji(JUGYO(TD).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End If
                                End If
                            Next TC '＊＊＊＊＊＊教師教室数繰り返し
                            ' Resets the style after each teacher cell, in the same way as for
                            ' class cells.
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(1 And gstrRFontBold) Or Math.Abs(2 And gstrRFontItalic), FontStyle))
                            '----------------------------------
                            ' 区切り線印刷 枠
                            If gintPrintNaname = 0 Then
                                ' The diagonal condition reads Teach(TR).iOPT, so class and
                                ' teacher rows are controlled separately.
                                If (Teach(TR).iOPT.iNM(D, C) = 0) Or (Teach(TR).iOPT.iNM(D, C) > 89) Then

                                    G.DrawLine(PPen, (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * C + kaishiSNG.Width, T * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + kaishiSNG.Height, (Xx - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (C + 1) + kaishiSNG.Width, (T + 1) * (gintzahyoY * MaxLetterCount + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                                End If
                            End If
                        Next C 'データセット時限数テーブル作成終了

                    Next DX
                Next i '講座数終了
                '教師講座情報印字終了
                '-------------------------------------------------------
            End If

            ' Marks the end of a day group, so the first row printed in the next group opens a new
            ' page.
            LC = 1 ' 改頁中でかどうかのフラグ
        Next
        ' 最終行表示　1997/7/26 ccc No.19
XX9Over:
        ' The comment gstrCMT is placed relative to PrintXY.Y, which still holds the position of
        ' the last drawn item. LastC and the gap between TMax and CMax adjust it so it clears the
        ' last row's lines.
        If (gintCMTFlg = 1) And (gintKobetu = 0) Then
            If TMax > CMax And LastC = 1 Then
                ' Example: TMax 3, CMax 2, LastC 1 and gintzahyoY 12 give +12 * 0.5 + 1 = +7, and
                ' the next step adds 24 more.
                PrintXY.Y = PrintXY.Y + gintzahyoY * (TMax - CMax - 0.5) + 1
            ElseIf TMax < CMax And LastC = 2 Then
                ' Example: TMax 2, CMax 3, LastC 2 and gintzahyoY 12 give -(12 * -0.5) + 1 = +7.
                ' In all other cases the fallback moves up 6 and then down 1.
                PrintXY.Y = PrintXY.Y - gintzahyoY * (TMax - CMax + 0.5) + 1
            Else
                PrintXY.Y = PrintXY.Y - gintzahyoY / 2 + 1
            End If
            PrintXY.Y = PrintXY.Y + gintzahyoY * 2  ' 1999/11/25 補正
            PrintXY.X = kaishiSNG.Width
            G.DrawString(gstrCMT, PFont, PBrush, kaishiSNG.Width, PrintXY.Y)
        End If
        ' Reached both at the natural end of the day loop and through the jumps to XX9Over, but
        ' not through the Exit Sub paths taken earlier.
        Call sEndDOC(PPEV)

        If gintPrinter Then
            ' The completion message appears only when output goes to the printer.
            Call MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub        'ccc 1999/11/13 追加
PrintError:
        ' Retry resumes at the statement that raised the error, so a failed draw or page call is
        ' attempted again. Cancel goes to xEND and leaves the routine without sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo xEND
        End Select
        Exit Sub        'ccc 1999/11/13 追加
xEND:
        If gintPrinter Then

        End If
        Exit Sub        'ccc 1999/11/13 追加

    End Sub

End Module

' Draws a room-by-hour timetable overview onto a print or preview page through the prin module's
' shared state: fonts, brushes, the print cursor PrintXY, page counters and row-kind flags.
' prnRomKekaRanA works out how many days fit across a page and how many rooms fit down it, then
' walks day groups and rooms, printing a room heading and up to four stacked rows per hour cell.
' Page breaks call NewPage, prnInit and the header routines subHutoRom and prnRomKekaRanM in that
' order, so page setup always comes before any cell is drawn. Errors offer a retry of the failing
' statement or end the routine.
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging.ImageFormat
Imports System.Drawing.Printing
Imports System.io
Imports System.Drawing.Drawing2D
Imports System.Math


Partial Module prin2

    '----------

    Public Sub prnRomKekaRanA(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim i As System.Drawing.Graphics
        Dim oSizeOld As Single
        Dim Wnin As Integer, Wno As Integer, KRNo As Integer
        Dim oStrs As String
        Dim WKyall As Integer
        Dim Wajust As Integer
        Dim iNum As Integer
        ' Receives the room, subject, teacher, class and flag data for one day/hour cell from
        ' sPROMJCRLT, and is reused for every cell.
        Dim TabA As prin2.tblCRLTStar

        ' Any runtime error in the drawing below jumps to the retry/cancel prompt at Err0.
        On Error GoTo Err0

        i = PPEV.Graphics

        TabA = New prin2.tblCRLTStar

        '印刷基本フォント
        oSizeOld = prin.PFont.Size

        '予備行参照
        sPROMJCount(prin.WKintPrnOptRoom)
        '初期印刷ページは1
        prin.gintPrintPage = 1

        ' WKyall is how many row kinds are switched on. Each gintRPflg entry from 1 to 4 holds the
        ' row slot for its kind, or 0 when that kind is off.
        WKyall = 0
        '予定＋反映＋振替
        For Wnin = 1 To 4
            If prin.gintRPflg(Wnin) > 0 Then
                WKyall = WKyall + 1
            End If
        Next Wnin
        ' Entry 0 of WKPrnTable holds the number of rooms to print; entries 1 onward hold the room
        ' numbers.
        iNum = WKPrnTable(0).iNum

        '印刷内容一覧詳細
        If prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1 Then
            ' When fit-to-page or fit-to-width is set, PrnItiranSize derives the font size from
            ' the room and row counts; otherwise the fixed report font size is used.
            Call prin.PrnItiranSize(iNum, WKyall, PPEV)
        Else
            prin.gintIFontSize = prin.gintRFontSize
        End If

        '印刷初期化
        If prin.prnInit(PPEV) Then
            '印刷初期化　キャンセル
            prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, oSizeOld, prin.PFont.Style)
            ' prnInit returning True means the job was cancelled, so the saved font size is
            ' restored before leaving.
            Exit Sub
        End If

        'フォントサイズ　小
        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, prin.gintIFontSize * prin.PMRacio, prin.PFont.Style)

        '一頁内の時間行数設定
        If prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1 Then
            ' Days per page: page width, less both side margins (millimetres / 0.254 gives
            ' hundredths of an inch) and one heading column, divided by the cell width and by
            ' hours per day. For example, width 827, margin 10, zahyoX 10, 4 letters and 6 hours
            ' give (827-78.7-40)/42/6 ≈ 2.8, so 2 days. The 0.001 keeps exact quotients from
            ' flooring one short.
            prin.gintPageYobiSu = Int((PPEV.PageBounds.Width - prin.gintRPriterYokoyo / 0.254 * 2 _
                                          - prin.gintzahyoX * prin.gintLetters) _
                                          / (prin.gintzahyoX * prin.gintLetters + 2) _
                                          / gintHour + 0.001)
        Else
            prin.gintPageYobiSu = Int((PPEV.PageBounds.Width - prin.gintRPriterYokoyo / 0.254 * 2 _
                                          - prin.gintzahyoX * prin.gintLetters) _
                                          / (prin.gintzahyoX * prin.gintLetters + 2) _
                                          / gintHour + 0.001)
        End If
        ' Only a zero result is replaced, so at least one day is printed per page.
        If prin.gintPageYobiSu = 0 Then prin.gintPageYobiSu = 1

        '一頁内の教室行数設定
        If prin.gintPageSizeFlg = 1 Or prin.gintWidthSizeFlg = 1 Then
            ' Rooms per page: usable height, less three heading lines, divided by one room block
            ' (WKyall rows plus 2), minus one. This branch rounds with CInt and the other floors
            ' with Int, so 1053.3/26 = 40.5 gives 40 here but 39 below.
            prin.gintPageClsSu = CInt((PPEV.PageBounds.Height - prin.gintRPriterTateyo / 0.254 * 2 _
                                          - prin.gintzahyoY * 3 - 1) _
                                          / (prin.gintzahyoY * WKyall + 2)) - 1
        Else
            prin.gintPageClsSu = Int((PPEV.PageBounds.Height - prin.gintRPriterTateyo / 0.254 * 2 _
                                          - prin.gintzahyoY * 3 - 1) _
                                          / (prin.gintzahyoY * WKyall + 2)) - 1
        End If
        If prin.gintPageClsSu = 0 Then prin.gintPageClsSu = 1

        ' CRcount becomes 1 after every room has been printed for a day group, forcing a new page
        ' at the next group; CRLframe is the room's row position on the current page.
        Dim CRcount As Integer
        Dim CRLframe As Integer
        CRcount = 0
        CRLframe = 0
        Dim Wjyc As Integer
        Dim kai As Integer, kaiw As Integer, koflg As Integer, kWee As Integer, kCount As Integer
        Dim kWeeksu As Integer
        Dim imn As Integer
        Dim Wno2 As Integer
        Dim prnRoomNo As Integer
        Dim prnRoomName As String
        prnRoomName = ""
        ' kaiw stays 0 only until the first room, so the first page's headers are drawn without
        ' calling NewPage.
        kai = 0
        kaiw = 0
        koflg = 0

        '印刷データ設定処理（始まり）

        '印刷行数
        kWeeksu = gintDay

        '印刷時間数
        kCount = prin.gintPageYobiSu
        ' Each pass prints one group of kCount days for all rooms, so the day groups run across
        ' successive pages.
        For kWee = 1 To kWeeksu Step kCount

            '行数カウンタ
            CRLframe = 0
            '各頁（始まり）
            For imn = 1 To WKPrnTable(0).iNum
                prnRoomNo = WKPrnTable(imn).iNum

                '行内容（始まり）
                CRLframe = CRLframe + 1

                ' A new page is started when the room rows overflow the page or a new day group
                ' begins.
                If kaiw = 1 Then     'Ｃピッチ内の繰り返し
                    If prin.gintPageClsSu < CRLframe _
                               Or CRcount = 1 Then

                        'Ｃピッチを超えたか／改ページか［次の印刷フレーム］か

                        NewP = NewPage(PPEV, i)
                        ' When printing a page range, pages past the last requested page skip the
                        ' remaining rooms and days of this group and go to the comment step.
                        If NewP = False AndAlso prin.gintPrinter = True _
                                  AndAlso prin.gintPrintRange = PrintRange.SomePages Then
                            If prin.gintPrintPage > prin.gintPrintToPage Then
                                GoTo Lb0
                            End If
                        ElseIf NewP = False AndAlso prin.gintPrinter = False Then
                            ' In preview, reaching the last page also goes to the comment step; on
                            ' any other page the sub returns so the preview can close the current
                            ' page.
                            If prin.gintPrintPage = prin.gintMAXPage Then
                                GoTo Lb0
                            Else
                                '印刷ビューの時は現在のページを閉じる
                                Exit Sub
                            End If
                        End If

                        'コマンド追加
                        Wjyc = prnInit(PPEV)
                        'フォントサイズ　小
                        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, prin.gintIFontSize * prin.PMRacio, prin.PFont.Style)
                        ' The cursor and counters are reset so the first room on the new page sits
                        ' at row 1 below the re-drawn headers.
                        prin.PrintXY.X = 0
                        prin.PrintXY.Y = 0
                        CRcount = 0
                        CRLframe = 1

                        Call subHutoRom(imn)
                        ' Headers on later pages carry the current day group's starting day; the
                        ' first page uses day 1.
                        Call prnRomKekaRanM(PPEV, kWee, WKPrnTable(0).iNum)

                    End If
                Else
                    kaiw = 1

                    Call subHutoRom(imn)
                    '科目編集（始まり）
                    Call prnRomKekaRanM(PPEV, 1, WKPrnTable(0).iNum)
                End If

                '行内容（終わり）
                If CRLframe = 1 Or WKPrnTable(imn).iCNT = 1 Then

                    prin.PrintXY.X = 1
                    'フォントカラー取得
                    Call prnRColorSet(i, prnRoomNo)

                    oSizeOld = prin.PFont.Size

                    ' gintprnRYAKUM chooses the full name or one of two short names; other values
                    ' leave the previous name in place.
                    Select Case prin.gintprnRYAKUM
                        Case 0
                            prnRoomName = Trim(Room(prnRoomNo).strName)
                        Case 1
                            prnRoomName = Trim(Room(prnRoomNo).strName1)
                        Case 2
                            prnRoomName = Trim(Room(prnRoomNo).strName2)
                    End Select

                    ' A name longer than the column is drawn in a proportionally smaller font,
                    ' e.g. size 9 with 4 letters and a 6-character name becomes size 6.
                    If prin.gintLetters < Len(prnRoomName) Then
                        '印刷文字数切捨
                        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, prin.PFont.Size * prin.gintLetters / Len(prnRoomName), prin.PFont.Style)
                    End If

                    ' Subtracting the size change moves a shrunken name down by the amount it
                    ' shrank, since the difference is negative.
                    prin.PrintXY.Y = CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY * 2 + 1 _
                                         - (prin.PFont.Size - oSizeOld) * 1

                    prin.PrintXY += prin.kaishiSNG

                    '教室見出し印刷
                    i.DrawString(prnRoomName, prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)

                    ' The font is restored after each heading so the shrink never carries into the
                    ' next drawing.
                    prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, oSizeOld, prin.PFont.Style)
                    ' The room's strZoku3 text is drawn on the line below the name only when more
                    ' than one row kind is printed.
                    If WKyall > 1 Then    '予定行時のみ

                        prin.PrintXY.X = 1
                        ' The font was just restored, so the size-change term here is zero.
                        prin.PrintXY.Y = CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY * 3 + 1 _
                                             - (prin.PFont.Size - oSizeOld) * 1

                        prin.PrintXY += prin.kaishiSNG

                        If prin.gintLetters < Len(Trim(Room(prnRoomNo).strZoku3)) Then
                            prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, oSizeOld * prin.gintLetters / Len(Trim(Room(prnRoomNo).strZoku3)), prin.PFont.Style)
                        End If

                        i.DrawString(Trim(Room(prnRoomNo).strZoku3), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)

                    End If
                    prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, oSizeOld, prin.PFont.Style)
                End If

                ' Wjyc counts the day columns already placed on this page and drives the
                ' horizontal offset of each day block.
                Wjyc = 0

                For Wnin = kWee To kWee + prin.gintPageYobiSu - 1
                    ' The last day group may hold fewer days than fit on a page.
                    If Wnin > gintDay Then Exit For
                    Wjyc = Wjyc + 1

                    For Wno = 1 To gintHour

                        KRNo = (Wnin - 1) * 8 + Wno
                        ' Fills TabA with the lesson, teacher, class and subject name for this
                        ' room, day and hour.
                        Call sPROMJCRLT(Wnin, Wno, WKPrnTable(imn), TabA)

                        oStrs = TabA.KakuFLG
                        'NODATAチェック
                        '科目間調整の変更で位置がかわる
                        Wajust = sItteModosiTZN(kai + 1, koflg, 0, Wnin, Wno, False, 0)

                        ' The value from sItteModosiTZN picks the font treatment through FontBI
                        ' before the cell's rows are drawn.
                        FontBI(Wajust)

                        '行数カウンタ
                        For Wno2 = 1 To WKyall
                            If prin.gintRPflg(1) = Wno2 Then
                                'フォントカラー取得

                                prin.PrintXY.X = (Wjyc - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax _
                                                     + (prin.gintzahyoX * prin.gintLetters + 2) * Wno

                                prin.PrintXY.Y = CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY + prin.gintzahyoY * Wno2 + 1

                                prin.PrintXY += prin.kaishiSNG

                                ' Each row first gets the cell's KakuFLG marker drawn by
                                ' subPrnStar, then the text coloured for its kind.
                                Call prin.subPrnStar(i, oStrs)

                                Call prnLColorSet(i, TabA.intL)

                                Select Case prin.gintprnRYAKU
                                    Case 0
                                        i.DrawString(fstrMoji(Lesson(TabA.intL).strName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    Case 1
                                        i.DrawString(fstrMoji(Lesson(TabA.intL).strName1, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    Case 2
                                        i.DrawString(fstrMoji(Lesson(TabA.intL).strName2, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                End Select
                            End If

                            ' Teacher row for the cell.
                            If prin.gintRPflg(2) = Wno2 Then

                                prin.PrintXY.X = (Wjyc - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax _
                                                     + (prin.gintzahyoX * prin.gintLetters + 2) * Wno

                                prin.PrintXY.Y = CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY + prin.gintzahyoY * Wno2 + 1

                                prin.PrintXY += prin.kaishiSNG

                                Call prin.subPrnStar(i, oStrs)

                                'フォントカラー取得
                                Call prnTColorSet(i, TabA.intT)

                                '  教師名印字
                                Select Case prin.gintprnRYAKU
                                    Case 0
                                        i.DrawString(fstrMoji(Teach(TabA.intT).strName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    Case 1
                                        i.DrawString(fstrMoji(Teach(TabA.intT).strName1, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    Case 2
                                        i.DrawString(fstrMoji(Teach(TabA.intT).strName2, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                End Select
                            End If

                            ' Class row for the cell.
                            If prin.gintRPflg(4) = Wno2 Then

                                prin.PrintXY.X = (Wjyc - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax _
                                                     + (prin.gintzahyoX * prin.gintLetters + 2) * Wno
                                prin.PrintXY.Y = CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY + prin.gintzahyoY * Wno2 + 1

                                prin.PrintXY += prin.kaishiSNG

                                Call prin.subPrnStar(i, oStrs)

                                'フォントカラー取得
                                'ミドルレベルシステム列順対応
                                Call prnCColorSet(i, JUGYO(koflg).CRLT(0).intC)

                                Select Case prin.gintprnRYAKU
                                    Case 0
                                        i.DrawString(fstrMoji(Class_Renamed(TabA.intC).strName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    Case 1
                                        i.DrawString(fstrMoji(Class_Renamed(TabA.intC).strName1, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                    Case 2
                                        i.DrawString(fstrMoji(Class_Renamed(TabA.intC).strName2, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)
                                End Select
                            End If

                            ' Subject-name row uses the name prepared in TabA rather than a lookup
                            ' table.
                            If prin.gintRPflg(3) = Wno2 Then

                                prin.PrintXY.X = (Wjyc - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax _
                                                     + (prin.gintzahyoX * prin.gintLetters + 2) * Wno

                                prin.PrintXY.Y = CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY + prin.gintzahyoY * Wno2 + 1

                                prin.PrintXY += prin.kaishiSNG

                                Call prin.subPrnStar(i, oStrs)

                                Call prnJColorSet(i, TabA.intC, TabA.intR, TabA.intL, TabA.intT)

                                '  科目名印字
                                i.DrawString(fstrMoji(TabA.sName, prin.gintLetters, 1), prin.PFont, prin.PBrush, prin.PrintXY.X, prin.PrintXY.Y)

                            End If
                        Next Wno2
                        ' Rebuilds the font in the report's bold/italic style, replacing whatever
                        ' FontBI set for this cell. A stored flag of -1 keeps the style bit after
                        ' And, and Abs turns it positive.
                        prin.PFont = New System.Drawing.Font(prin.PFont.FontFamily, prin.PFont.SizeInPoints, CType(Math.Abs(FontStyle.Bold And CInt(prin.gstrRFontBold)) Or Math.Abs(FontStyle.Italic And CInt(prin.gstrRFontItalic)), FontStyle))
                        ' With diagonal marking on, hours the room's INM setting gives as 0 or
                        ' above 89 get a line from the cell's top-left to its bottom-right corner,
                        ' spanning the room block.
                        If prin.gintPrintNaname = 0 Then
                            'スラッシュ
                            If Room(prnRoomNo).iOPT.INM(Wnin, Wno) = 0 Or Room(prnRoomNo).iOPT.INM(Wnin, Wno) > 89 Then
                                i.DrawLine(PPEN, (Wjyc - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax _
                                        + (prin.gintzahyoX * prin.gintLetters + 2) * Wno + prin.kaishiSNG.Width, CRLframe * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY * 2 + prin.kaishiSNG.Height, (Wjyc - 1) * (prin.gintzahyoX * prin.gintLetters + 2) * prin.gintPrnHmax _
                                        + (prin.gintzahyoX * prin.gintLetters + 2) * (Wno + 1) + prin.kaishiSNG.Width, (CRLframe + 1) * (prin.gintzahyoY * WKyall + 2) + prin.gintzahyoY * 2 + prin.kaishiSNG.Height)
                            End If

                        End If
                    Next Wno

                Next Wnin
            Next imn

            ' Marks the day group as finished so the first room of the next group starts a fresh
            ' page.
            CRcount = 1

' Reached at the end of each day group or by jumping out of its loops; the loop then continues
' with the next day group.
Lb0:
            ' The report comment is printed only when it is enabled and the print is not an
            ' individual one.
            If prin.gintCMTFlg = 1 AndAlso prin.gintKobetu = 0 Then
                oStrs = ""

                i.DrawString(oStrs, prin.PFont, System.Drawing.Brushes.Black, prin.PrintXY.X, prin.PrintXY.Y)

                ' The comment is placed half a line above the last drawn position, plus one unit.
                prin.PrintXY.Y = prin.PrintXY.Y - prin.gintzahyoY / 2 + 1

                i.DrawString(prin.gstrCMT, prin.PFont, System.Drawing.Brushes.Black, prin.PrintXY.X, prin.PrintXY.Y)
            End If

            '各頁の（終わり）
        Next kWee
        ' Closes the document after all day groups.
        sEndDOC(PPEV)

        If prin.gintPrinter = True Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If

        Exit Sub
' Retry re-runs the statement that failed; Cancel goes to Lb2, which ends the sub with nothing
' else done.
Err0:
        Select Case MsgBox(prin.printErr, MsgBoxStyle.RetryCancel,
                                    "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo Lb2
        End Select
        Exit Sub

Lb2:
        If prin.gintPrinter = True Then

        End If

    End Sub


End Module

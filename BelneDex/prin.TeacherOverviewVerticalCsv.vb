' Produces a teacher-by-period timetable overview in two forms: prnTeaKekaRanTF writes it as a
' comma-separated text file, and prnTeaKekaRanTM draws the fixed parts of one printed page (title,
' page number, column heading, total label, and the day and period labels down the left side).
' Both read shared module state. WKintPrnOptTeach holds the selected teacher count in element 0
' and teacher indices from element 1 on, gintDay and gintHour bound the day and period loops, and
' gintOBIFLG replaces period labels with order numbers from gintobiNum. SetPFontSize swaps the
' shared PFont so the page title can be shrunk and later restored.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing

Partial Module prin
    '1 = OBIFLG / 0
    '0 = なし
    '1 = csv 優先
    '0 = ページNo なし 以外"
    '0 = 名前 なし 
    '
    '0 = ﾍﾟｰｼﾞ なし 　　　　以外
    '0 = 先生名 なし　　　　以外
    '
    '　印字するページ

    '1 = 年間, 2 = 月間, 4 = 週間, 3 = 週間+日間
    '1 = 年間, 2 = 月間, 4 = 週間, 3 = 週間+日間

    Public Sub prnTeaKekaRanTF()
        Const strtemp As String = "先生一覧.txt"
        Const cint段階 As Integer = -8
        Const crintDotPerLine As Integer = 8

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim L As Integer
        Dim P As Integer
        Dim ii As Integer
        Dim jj As Integer
        Dim J3 As Integer
        Dim iNyuryokuHOPT As Integer

        Dim strPath As String
        Dim strTL As String
        Dim strTC As String
        Dim strTR As String
        Dim strTJ As String

        'ファイルのパス設定
        strPath = fstrGetPathName(cint段階, strtemp)
        ' An empty path from fstrGetPathName ends the export before any file is opened, so nothing
        ' needs closing.
        If strPath = "" Then Exit Sub
        intLetters = gintLetters
        ' A gintLetters value of 6 is stored in the module-level intLetters as 99; every other
        ' value is copied unchanged.
        If gintLetters = 6 Then intLetters = 99
        '【保存の作業】
        'ファイルがすでに開かれている場合はエラー

        Dim strFile As String

        strFile = strPath
        '開いていないファイル番号を取得
        Dim FNum As Integer
        FNum = FreeFile()

        ' This handler covers only the FileOpen call. A failure there goes to errHand, which shows
        ' a message instead of raising the error.
        On Error GoTo errHand

        '開く（無ければ新規作成、有れば上書き）
        FileOpen(FNum, strFile, OpenMode.Output)

        ' Once the file is open, any write failure goes to errWrite, which closes the file number
        ' before rethrowing, so the handle is not left open.
        On Error GoTo errWrite

        'CSV形式でファイルに書き込み
        WriteLine(FNum, "＜先生の授業時間割一覧＞")        'タイトル
        '
        'データ（配列）からCSV形式データ作成
        Write(FNum, "先生名 ")  '科目名称位置確保
        ' Header row: one column per selected teacher, in the order WKintPrnOptTeach lists them.
        ' The data rows below use the same order, so the columns line up.
        If WKintPrnOptTeach(0).iNum > 0 Then
            For j = 1 To WKintPrnOptTeach(0).iNum
                L = WKintPrnOptTeach(j).iNum
                Write(FNum, sPH + VB.Trim(Teach(L).strName))        '科目名称
            Next j
        End If
        WriteLine(FNum, "")

        ' For each day P and period k, up to four rows are written. Example: 5 days and 6 periods
        ' with all four flags set to distinct values 1 to 4 gives 120 data rows after the header.
        For P = 1 To gintDay
            For k = 1 To gintHour

                ii = P          '曜日
                jj = k      '時限

                J3 = (ii - 1) * crintDotPerLine + jj
                ' i is an output position from 1 to 4. Each of the four blocks below writes its
                ' kind of row when its gintTCflg entry equals i, so gintTCflg sets the row order.
                ' A flag outside 1 to 4 drops that row, and two flags with the same value give two
                ' rows at that position.
                For i = 1 To 4
                    If gintTCflg(1) = i Then
                        ' The first cell carries a label only on the row at position 1. In
                        ' order-number mode it holds gintobiNum when that is above 0; otherwise it
                        ' holds the day name (or gstrCSVDATE when gintCSVDATE is 1) joined to the
                        ' period name. Rows at other positions get a blank cell.
                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, jj) > 0 And i = 1 Then
                                Write(FNum, CStr(gintobiNum(ii, jj)))        '順番
                            Else
                                Write(FNum, " ")        '科目名称
                            End If
                        Else
                            If i = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNum, VB.Trim(gstrCSVDATE(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                Else
                                    Write(FNum, VB.Trim(gstrDay(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                End If
                            Else
                                Write(FNum, " ")        '科目名称
                            End If

                        End If

                        If WKintPrnOptTeach(0).iNum > 0 Then
                            For j = 1 To WKintPrnOptTeach(0).iNum
                                L = WKintPrnOptTeach(j).iNum
                                ' Cells whose intHOPT(1) is below 29 are formatted from the cell
                                ' alone. Cells at 29 or above use the variant that also takes the
                                ' teacher index and the fixed value 4.
                                If InTeach2020(L).DDHH(ii)(jj).intHOPT(1) < 29 Then
                                    strTL = fstrJL(InTeach2020(L).DDHH(ii)(jj))        '科目名称
                                Else
                                    iNyuryokuHOPT = 4   '先生一覧
                                    strTL = fstrSL(InTeach2020(L).DDHH(ii)(jj), L, iNyuryokuHOPT)        '科目名称
                                End If
                                ' When gintCSVKome is set, a teacher whose iNM for this day and
                                ' period exceeds 89 gets the ※ mark in place of the formatted
                                ' text.
                                If gintCSVKome > 0 Then
                                    If Teach(L).iOPT.iNM(ii, jj) > 89 Then
                                        strTL = sPH & "※"        '科目名称
                                    End If
                                End If
                                Write(FNum, strTL)        '科目名称
                            Next j
                        End If

                        WriteLine(FNum, "")
                    End If
                    ' Same layout as the block above, but filled by fstrJC or fstrSC.
                    If gintTCflg(2) = i Then
                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, jj) > 0 And i = 1 Then
                                Write(FNum, CStr(gintobiNum(ii, jj)))        '順番
                            Else
                                Write(FNum, " ")        '科目名称
                            End If
                        Else
                            If i = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNum, VB.Trim(gstrCSVDATE(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                Else
                                    Write(FNum, VB.Trim(gstrDay(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                End If
                            Else
                                Write(FNum, " ")        '科目名称
                            End If

                        End If
                        If WKintPrnOptTeach(0).iNum > 0 Then
                            For j = 1 To WKintPrnOptTeach(0).iNum
                                L = WKintPrnOptTeach(j).iNum
                                If InTeach2020(L).DDHH(ii)(jj).intHOPT(1) < 29 Then
                                    strTC = fstrJC(InTeach2020(L).DDHH(ii)(jj))        '科目名称
                                Else
                                    iNyuryokuHOPT = 4   '先生一覧
                                    strTC = fstrSC(InTeach2020(L).DDHH(ii)(jj), L, iNyuryokuHOPT)        '科目名称
                                End If
                                If gintCSVKome > 0 Then
                                    If Teach(L).iOPT.iNM(ii, jj) > 89 Then
                                        strTC = sPH & "※"        '科目名称
                                    End If
                                End If
                                Write(FNum, strTC)        '科目名称
                            Next j
                        End If
                        WriteLine(FNum, "")
                    End If
                    ' Flag 4 is checked before flag 3. This only matters when both hold the same
                    ' position, in which case the fstrJR/fstrSR row comes first.
                    If gintTCflg(4) = i Then
                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, jj) > 0 And i = 1 Then
                                Write(FNum, CStr(gintobiNum(ii, jj)))        '順番
                            Else
                                Write(FNum, " ")        '科目名称
                            End If
                        Else
                            If i = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNum, VB.Trim(gstrCSVDATE(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                Else
                                    Write(FNum, VB.Trim(gstrDay(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                End If
                            Else
                                Write(FNum, " ")        '科目名称
                            End If
                        End If

                        If WKintPrnOptTeach(0).iNum > 0 Then
                            For j = 1 To WKintPrnOptTeach(0).iNum
                                L = WKintPrnOptTeach(j).iNum
                                If InTeach2020(L).DDHH(ii)(jj).intHOPT(1) < 29 Then
                                    strTR = fstrJR(InTeach2020(L).DDHH(ii)(jj))        '科目名称
                                Else
                                    iNyuryokuHOPT = 4   '先生一覧
                                    strTR = fstrSR(InTeach2020(L).DDHH(ii)(jj), L, iNyuryokuHOPT)        '科目名称
                                End If
                                If gintCSVKome > 0 Then
                                    If Teach(L).iOPT.iNM(ii, jj) > 89 Then
                                        strTR = sPH & "※"        '科目名称
                                    End If
                                End If
                                Write(FNum, strTR)        '科目名称
                            Next j
                        End If
                        WriteLine(FNum, "")
                    End If
                    If gintTCflg(3) = i Then
                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, jj) > 0 And i = 1 Then
                                Write(FNum, CStr(gintobiNum(ii, jj)))        '順番
                            Else
                                Write(FNum, " ")        '科目名称
                            End If
                        Else
                            If i = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNum, VB.Trim(gstrCSVDATE(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                Else
                                    Write(FNum, VB.Trim(gstrDay(P)) + " " + VB.Trim(gstrHour(k)))     '年度＝0,1,...
                                End If
                            Else
                                Write(FNum, " ")        '科目名称
                            End If
                        End If

                        If WKintPrnOptTeach(0).iNum > 0 Then
                            For j = 1 To WKintPrnOptTeach(0).iNum
                                L = WKintPrnOptTeach(j).iNum
                                If InTeach2020(L).DDHH(ii)(jj).intHOPT(1) < 29 Then
                                    strTJ = fstrJJ(InTeach2020(L).DDHH(ii)(jj))        '科目名称
                                Else
                                    iNyuryokuHOPT = 4   '先生一覧
                                    strTJ = fstrSS(InTeach2020(L).DDHH(ii)(jj), L, iNyuryokuHOPT)        '科目名称
                                End If
                                If gintCSVKome > 0 Then
                                    If Teach(L).iOPT.iNM(ii, jj) > 89 Then
                                        strTJ = sPH & "※"        '科目名称
                                    End If
                                End If
                                Write(FNum, strTJ)        '科目名称
                            Next j
                        End If
                        WriteLine(FNum, "")
                    End If
                Next i

            Next k

        Next P
        'ファイルを閉じる
        FileClose(FNum)

        ' The completion message appears only when GBolTextFile is True; otherwise the export
        ' finishes silently.
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub
errWrite:
        Dim exWrite As Exception = Err.GetException()
        FileClose(FNum)
        Throw exWrite
' Reached only from a FileOpen failure. Codes 70, 71 and 68 offer Retry, which runs FileOpen again
' through Resume, or Cancel, which exits. Every other code shows one message and falls through to
' End Sub.
errHand:

        Select Case Err.Number
            Case 53
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 55
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 57
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation, "エラー")
            Case 61
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
            Case 70
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                Else
                    Exit Sub
                End If
            Case 71, 68
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                Else
                    Exit Sub
                End If
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select

    End Sub

    ''' <summary>
    ''' Draws the title, page number, teacher-name heading, total label and left-hand day and period
    ''' labels for the page that starts at day Youbi. The teacher count per page and the grid
    ''' geometry come from module state.
    ''' </summary>
    Private Sub prnTeaKekaRanTM(ByRef PPEV As PrintPageEventArgs, ByRef Youbi As Integer)
        Dim g As Graphics = PPEV.Graphics

        Dim jj As Integer
        Dim K2 As Integer
        Dim i As Integer
        Dim K1 As Integer
        Dim intBYOSU As Integer
        Dim i1 As Integer

        ' 行数計算
        i1 = 0
        ' CType(True, Short) is -1, so subtracting it adds one for each positive gintTPflg. i1 is
        ' the number of text lines per period. Example: flags 1,0,2,0 give i1 = 2.
        For K1 = 1 To 4
            i1 = i1 - CType(gintTPflg(K1) > 0, Short)
        Next K1

        ' Ceiling of teacher count divided by teachers per page, i.e. how many pages one set of
        ' days spans horizontally. Example: 25 teachers at 10 per page gives Int(2.5) = 2, plus 1
        ' for the remainder, so 3.
        intBYOSU = Int(WKintPrnOptTeach(0).iNum / gintPageTeaSu) - CType(WKintPrnOptTeach(0).iNum Mod gintPageTeaSu > 0, Short)
        If gintPageTeaSu <= WKintPrnOptTeach(0).iNum Then
            ' jj is the number of teacher columns on this page. Example, 25 teachers at 10 per
            ' page: pages 1 and 2 get 10 and page 3 gets 25 Mod 10 = 5. Page 4 starts the cycle
            ' again with 10. An exact multiple gives a full page instead of 0.
            If gintPrintPage Mod intBYOSU <> 0 Then
                jj = gintPageTeaSu
            Else
                jj = WKintPrnOptTeach(0).iNum Mod gintPageTeaSu
                If jj = 0 Then jj = gintPageTeaSu
            End If
        Else
            jj = WKintPrnOptTeach(0).iNum
        End If

        ' The row height gintzahyoY * i1 + 2 passed here is the same step used below to place each
        ' period label, so labels and grid rows share one spacing.
        Call SenDraw4T(PPEV, kaishiSNG.Width, gintzahyoY * 2 + kaishiSNG.Height, gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * i1 + 2, gintPageYobiSu, jj)      '科目名称

        'タイトル
        PrintXY.X = gintzahyoX * 2
        PrintXY.Y = 0
        PrintXY += kaishiSNG
        ' The loaded size is saved before the shrink loop so body text can go back to it after the
        ' title.
        gBakFontSize = PFont.Size       '読み込んだフォントサイズ(16)

        ' フォントサイズを自動調整する
        Do While (PFont.Size * ((Len(gstrTitles) + 12)) * 1) > (PPEV.PageBounds.Width * 0.8)
            SetPFontSize(PFont.Size * 0.8F)
        Loop
        gHEADFontSize = PFont.Size

        ' With gintNNoPage at 0 the fixed caption precedes the title. Otherwise the bare title is
        ' drawn only when gintNNoPageN is nonzero.
        If gintNNoPage = 0 Then
            g.DrawString("＜先生の授業一覧＞" & "    " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf (gintNNoPage <> 0) And (gintNNoPageN <> 0) Then
            g.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
        'ページ
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 5 * 4 + PPEV.PageSettings.Margins.Left * 0.254
        PrintXY.Y = 0
        PrintXY += kaishiSNG
        ' Whether printing or not, the page number is drawn when gintNNoPage is 0 or gintNNoPageP
        ' is nonzero.
        If gintPrinter Then
            If (gintNNoPage = 0) Or ((gintNNoPage <> 0) And gintNNoPageP <> 0) Then
                g.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)    'タイトル
            End If
        Else
            If (gintNNoPage = 0) Or ((gintNNoPage <> 0) And gintNNoPageP <> 0) Then    '「画面表示」・「１ページ目に印字」・「ページをクリックしたモニタ」
                g.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)    'タイトル
            End If
        End If
        SetPFontSize(gBakFontSize)
        '科目名称
        PrintXY.X = 1
        ' With more than one line per period, the heading drops one extra gintzahyoY.
        If i1 > 1 Then
            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
        Else
            PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
        End If
        PrintXY += kaishiSNG
        ' The heading is drawn only when the label column is wider than two letters.
        If gintLetters > 2 Then
            SetPFontSize(gBakFontSize)
            If (gintNNoPage = 0) Or ((gintNNoPage <> 0) And gintNNoPageT <> 0) Then    '「画面表示」・「１ページ目に印字」・「ページをクリックしたモニタ」
                g.DrawString("先生名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                g.DrawString("　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            SetPFontSize(gBakFontSize)
        End If
        ' Places the total label one row below the last period row. Example: i1 = 2, gintzahyoY =
        ' 10, one day of 6 periods gives 7 × 22 + 10 × 2 + 3 = 177. When i1 > 2, the Short cast
        ' subtracts 1, so the extra offset is (i1 - 1) lines.
        If i1 > 1 Then
            PrintXY.Y = (gintPageYobiSu * gintHour + 1) * (gintzahyoY * i1 + 2) + (gintzahyoY * CShort(i1 + CType(i1 > 2, Short))) + 2 + 1    '科目名称
        Else
            PrintXY.Y = ((gintPageYobiSu * gintHour + 1) * (gintzahyoY * i1 + 2)) + (gintzahyoY * CSng(i1)) + 2 + gintzahyoY + 1    '科目名称
        End If

        PrintXY.X = 2
        PrintXY += kaishiSNG
        g.DrawString(" 計", PFont, PBrush, PrintXY.X, PrintXY.Y)

        For K2 = 1 To gintPageYobiSu
            ' Youbi + K2 - 1 is the real day index. Once it passes gintDay the whole method
            ' returns, so a short final page draws fewer days.
            If (K2 + Youbi - 1) > gintDay Then Exit Sub
            For i = 1 To gintHour
                ' Row i of day K2 sits ((K2 - 1) × gintHour + i) row heights down, plus two header
                ' lines. Example: 6 periods, i1 = 2, gintzahyoY = 10, K2 = 2, i = 1 gives 7 × 22 +
                ' 21 = 175.
                PrintXY.Y = ((K2 - 1) * gintHour) * (gintzahyoY * i1 + 2) + i * (gintzahyoY * i1 + 2) + gintzahyoY * 2 + 1
                If gintOBIFLG > 0 Then     '1 = OBIFLG / 0
                    ' K1 is reused here for the order number. It is drawn just right of the label
                    ' column and only when above 0.
                    K1 = gintobiNum(Youbi + K2 - 1, i)

                    If K1 > 0 Then
                        PrintXY.X = 1 + PFont.Size * gintLetters
                        PrintXY += kaishiSNG
                        g.DrawString(K1 & "", PFont, PBrush, PrintXY.X, PrintXY.Y)        '科目名称
                    End If

                Else

                    ' Multi-line cells put the day label (via sYoubiDate) on the first line and
                    ' the period name one gintzahyoY lower. Single-line cells put the fstrMoji
                    ' result and the period name together on one line.
                    If i1 > 1 Then
                        PrintXY.X = 1
                        PrintXY += kaishiSNG
                        Call sYoubiDate(g, K2 + Youbi - 1)
                        PrintXY.X = 1 + PFont.Size * gintLetters
                        PrintXY.Y = ((K2 - 1) * gintHour) * (gintzahyoY * i1 + 2) + i * (gintzahyoY * i1 + 2) + gintzahyoY * 3 + 1
                        PrintXY += kaishiSNG
                        g.DrawString(VB.Trim(gstrHour(i)), PFont, PBrush, PrintXY.X, PrintXY.Y)        '科目名称
                    Else
                        PrintXY.X = 1
                        PrintXY += kaishiSNG
                        g.DrawString(fstrMoji(gstrDay(K2 + Youbi - 1), gintLetters - 1, 1) & VB.Trim(gstrHour(i)), PFont, PBrush, PrintXY.X, PrintXY.Y)        '科目名称
                    End If
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Replaces the shared PFont with one of the same family and style at the new size, then
    ''' disposes the old font. Any reference held to the old PFont object becomes unusable after
    ''' this call, so callers must read PFont again.
    ''' </summary>
    Private Sub SetPFontSize(ByVal sngSize As Single)
        Dim oldFont As System.Drawing.Font = PFont
        PFont = New System.Drawing.Font(oldFont.FontFamily, sngSize, oldFont.Style)
        oldFont.Dispose()
    End Sub
End Module

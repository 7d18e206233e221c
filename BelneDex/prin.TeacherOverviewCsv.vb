' Writes the teacher timetable overview in two forms: prnTeaKekaRanF exports it as a
' comma-separated text file through the VB file-number API, and prnTeaKekaRanM draws the header
' part of a printed page onto a PrintPageEventArgs graphics. Both read shared globals: the day and
' period counts gintDay and gintHour, the band switch gintOBIFLG with its numbers in gintobiNum,
' and the lane flags. The export writes a day row, a period or band row, then up to four lane rows
' per selected teacher. The print routine reassigns the shared PFont and PrintXY while it draws.
Option Explicit On

Imports System.Drawing.Printing

Partial Module prin


    ''' <summary>
    ''' FileSystem.Write puts commas between items and quotes strings, so each Write call below adds
    ''' one field and each WriteLine ends a CSV row.
    ''' </summary>
    Public Sub prnTeaKekaRanF()

        '＜定義宣言＞
        Dim FileName As String
        Dim ii As String
        Dim JJ As String
        Dim kk As Integer
        Dim gg As Integer
        Dim k As Integer   'フリー変数
        Dim l As Integer   'フリー変数
        Dim M As Integer   'フリー変数
        Dim iTeaNo As Integer   '先生No
        Dim kyou As String
        Dim moji As String
        Dim obi As Integer
        Dim sss() As String

        '＜ファイル名を得る＞
        FileName = MainAndSub.fstrGetPathName(-8, "先生一覧.txt")
        ' An empty path ends the sub before any file is created.
        If FileName = "" Then
            Exit Sub
        End If

        ' The shared intLetters takes gintLetters, except that 6 becomes 99.
        intLetters = gintLetters
        If gintLetters = 6 Then intLetters = 99

        Dim strLfile As String = FileName
        Dim FF As Integer
        FF = FreeFile()
        ' Only FileOpen is covered by this handler. Errors from the writes below do not reach
        ' FileErr; they close the file and are passed on.
        On Error GoTo FileErr
        FileOpen(FF, strLfile, OpenMode.Output)
        On Error GoTo FileWriteErr

        'ファイルが開かれた状態
        WriteLine(FF, "＜先生の授業時間割一覧＞")

        ReDim sss(255)
        ' The literal replaces the array, so every slot starts as an empty string; indices up to
        ' gintDay * gintHour are read below, so that product must stay within the literal's
        ' length.
        sss = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        For k = 1 To gintDay
            If gintCSVDATE = 1 Then
                ' The day label goes only into the first slot of each day's block of gintHour
                ' columns. For example, with gintHour = 6 and k = 2 it lands at index 7, and
                ' indices 8 to 12 stay empty.
                sss(1 + (k - 1) * gintHour) = gstrCSVDATE(k)
            Else
                sss(1 + (k - 1) * gintHour) = gstrDay(k)
            End If

        Next k

        Dim yz As Integer
        ' The day row is written only when bands are off; with bands on, the band-number row below
        ' is the only header row. The leading blank field lines up with the teacher-name column.
        If gintOBIFLG <= 0 Then
            Write(FF, " ")
            yz = gintDay * gintHour
            For M = 1 To yz
                Write(FF, sss(M))
            Next M
            WriteLine(FF, "")
        End If

        sss = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                       "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        Write(FF, " ")
        For k = 1 To gintDay
            For kk = 1 To gintHour
                ' Each column gets its band number, or a blank when the number is zero or less, or
                ' the period label when bands are off.
                If gintOBIFLG > 0 Then
                    obi = gintobiNum(k, kk)
                    If obi > 0 Then
                        Write(FF, CStr(obi))
                    Else
                        Write(FF, " ")
                    End If
                Else
                    Write(FF, gstrHour(kk))
                End If
            Next kk
        Next k
        WriteLine(FF, "")

        ' Entry 0's iNum holds the count of selected teachers, and entries 1 to that count hold
        ' teacher numbers; a count of zero leaves only the header rows.
        If WKintPrnOptTeach(0).iNum > 0 Then
            For l = 1 To WKintPrnOptTeach(0).iNum
                iTeaNo = WKintPrnOptTeach(l).iNum
                ' Positions gg 1 to 4 fix the row order. At each position, every lane whose
                ' gintTCflg value equals gg is written, so a lane flag outside 1..4 never produces
                ' a row. Only the row at position 1 starts with the teacher's name; the others
                ' start with sPH alone.
                For gg = 1 To 4
                    If gintTCflg(1) = gg Then   'レ－ン１
                        If gg = 1 Then
                            Write(FF, sPH & Trim(Teach(iTeaNo).strName))
                        Else
                            Write(FF, sPH)
                        End If
                        For kk = 1 To gintDay
                            For M = 1 To gintHour
                                If InTeach2020(iTeaNo).DDHH(kk)(M).intHOPT(1) < 29 Then
                                    ii = fstrJL(InTeach2020(iTeaNo).DDHH(kk)(M))
                                Else
                                    ii = fstrSL(InTeach2020(iTeaNo).DDHH(kk)(M), iTeaNo, 4)
                                End If
                                '2008.5.8同時ｸﾗｽ対象NoへのCSV連動拡張 追加 ※マーク付加
                                If gintCSVKome > 0 Then
                                    ' When gintCSVKome is on and iNM for this day and period is
                                    ' above 89, the formatted text is replaced by the ※ mark.
                                    If Teach(iTeaNo).iOPT.iNM(kk, M) > 89 Then
                                        ii = sPH & "※"
                                    End If
                                End If
                                ' Every cell field is sPH followed by the trimmed cell text, so
                                ' each teacher row has gintDay * gintHour fields after its first
                                ' field.
                                Write(FF, sPH & Trim(ii))
                            Next M
                        Next kk
                        WriteLine(FF, "")
                    End If
                    ' Same pattern as lane 1, using fstrJC and fstrSC.
                    If gintTCflg(2) = gg Then  'レ－ン２
                        If gg = 1 Then
                            Write(FF, sPH & Trim(Teach(iTeaNo).strName))
                        Else
                            Write(FF, sPH)
                        End If
                        For kk = 1 To gintDay
                            For M = 1 To gintHour
                                If InTeach2020(iTeaNo).DDHH(kk)(M).intHOPT(1) < 29 Then
                                    JJ = fstrJC(InTeach2020(iTeaNo).DDHH(kk)(M))
                                Else
                                    JJ = fstrSC(InTeach2020(iTeaNo).DDHH(kk)(M), iTeaNo, 4)
                                End If
                                '2008.5.8同時ｸﾗｽ対象NoへのCSV連動拡張 追加 ※マーク付加
                                If gintCSVKome > 0 Then
                                    If Teach(iTeaNo).iOPT.iNM(kk, M) > 89 Then
                                        JJ = sPH & "※"
                                    End If
                                End If
                                Write(FF, sPH & Trim(JJ))
                            Next M
                        Next kk
                        WriteLine(FF, "")
                    End If
                    ' Flag 4 is checked before flag 3, so if both equal gg the fstrJR/fstrSR row
                    ' is written before the fstrJJ/fstrSS row.
                    If gintTCflg(4) = gg Then  'レ－ン4
                        If gg = 1 Then
                            Write(FF, sPH & Trim(Teach(iTeaNo).strName))
                        Else
                            Write(FF, sPH)
                        End If
                        For kk = 1 To gintDay
                            For M = 1 To gintHour
                                If InTeach2020(iTeaNo).DDHH(kk)(M).intHOPT(1) < 29 Then
                                    kyou = fstrJR(InTeach2020(iTeaNo).DDHH(kk)(M))
                                Else
                                    kyou = fstrSR(InTeach2020(iTeaNo).DDHH(kk)(M), iTeaNo, 4)
                                End If
                                '2008.5.8同時ｸﾗｽ対象NoへのCSV連動拡張 追加 ※マーク付加
                                If gintCSVKome > 0 Then
                                    If Teach(iTeaNo).iOPT.iNM(kk, M) > 89 Then
                                        kyou = sPH & "※"
                                    End If
                                End If
                                Write(FF, sPH & Trim(kyou))
                            Next M
                        Next kk
                        WriteLine(FF, "")
                    End If
                    If gintTCflg(3) = gg Then  'レ－ン5
                        If gg = 1 Then
                            Write(FF, sPH & Trim(Teach(iTeaNo).strName))
                        Else
                            Write(FF, sPH)
                        End If
                        For kk = 1 To gintDay
                            For M = 1 To gintHour
                                If InTeach2020(iTeaNo).DDHH(kk)(M).intHOPT(1) < 29 Then
                                    moji = fstrJJ(InTeach2020(iTeaNo).DDHH(kk)(M))
                                Else
                                    moji = fstrSS(InTeach2020(iTeaNo).DDHH(kk)(M), iTeaNo, 4)
                                End If
                                '2008.5.8同時ｸﾗｽ対象NoへのCSV連動拡張 追加 ※マーク付加
                                If gintCSVKome > 0 Then
                                    If Teach(iTeaNo).iOPT.iNM(kk, M) > 89 Then
                                        moji = sPH & "※"
                                    End If
                                End If
                                Write(FF, sPH & Trim(moji))
                            Next M
                        Next kk
                        WriteLine(FF, "")
                    End If
                Next gg
            Next l
        End If
        'ファイルに書き込む

        '書き込み完了

        ' ファイルを閉じます.
        FileClose(FF)
        ' The completion message appears only when GBolTextFile is True.
        If GBolTextFile = True Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        ' Leaves before the handler labels so a successful run doesn't fall into them.
        Exit Sub

FileWriteErr:
        ' The exception is taken before FileClose so that the one rethrown is the write error and
        ' not anything raised while closing.
        Dim exWrite As Exception = Err.GetException()
        FileClose(FF)
        Throw exWrite

FileErr:

        ' Each error number gets its own message. When Retry is not chosen, control leaves the
        ' Select and reaches End Sub without the file having been opened.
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
                Select Case MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                    Case MsgBoxResult.Retry
                        ' Resume runs the failing statement again, which can only be FileOpen
                        ' because this handler covers only that call.
                        Resume
                    Case Else
                        'Cancel
                        Exit Select
                End Select

            Case 68, 71
                Select Case MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                    Case MsgBoxResult.Retry
                        Resume
                    Case Else
                        'Cancel
                        Exit Select
                End Select

            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Draws the frame and header of one printed overview page: the grid from SenDraw3T, then the
    ''' title, the page number, the day names, the name and total captions, and the period or band
    ''' numbers. Youbi is the first day shown on the page and iNum is the number of teachers being
    ''' printed.
    ''' </summary>
    Public Sub prnTeaKekaRanM(ByRef PPEV As PrintPageEventArgs, ByRef Youbi As Integer, ByRef iNum As Integer)

        Dim G As Graphics = PPEV.Graphics
        Dim iH As Integer   '最大時限
        Dim H As Integer   'フリー変数
        Dim i As Integer   'フリー変数
        Dim iMAXJ As Integer   'フリー変数
        Dim J As Integer   'フリー変数
        Dim M As Integer   'フリー変数
        Dim obi As Integer
        Dim iMaxTea As Integer '１ﾍﾟ－ｼﾞの最大人数
        Dim Nend As Integer   '全ﾍﾟ－ｼﾞ数
        Dim iLane As Integer = 0

        For J = 1 To 4
            ' A VB True comparison is -1, so subtracting it adds 1 for each positive flag; iLane
            ' ends as the count of enabled lanes, from 0 to 4.
            iLane -= (gintTPflg(J) > 0)
        Next J

        ' iH is the number of day blocks on the page: gintPageYobiSu, capped at gintDay.
        If gintPageYobiSu > gintDay Then
            iH = gintDay
        Else
            iH = gintPageYobiSu
        End If

        '全ﾍﾟ－ｼﾞ数をセット
        iMaxTea = iNum
        ' Nend is the ceiling of iMaxTea / gintPageTeaSu. With 23 teachers and 10 per page, Int
        ' gives 2 and the non-zero remainder adds 1, which makes 3 pages.
        Nend = CInt((Int(iMaxTea / gintPageTeaSu)) + (-(iMaxTea Mod gintPageTeaSu > 0)))

        '１ﾍﾟ－ｼﾞの最大人数をセット
        If gintPageTeaSu > iMaxTea Then
            iMAXJ = iMaxTea
        Else
            ' Only a page whose number is a multiple of Nend gets the remainder row count. With 23
            ' teachers and 10 per page, page 3 gets 3 rows; with 20 teachers the remainder is 0,
            ' so the page gets the full 10. With zero teachers the first branch runs, so Mod Nend
            ' is never reached with Nend = 0.
            If gintPrintPage Mod Nend <> 0 Then
                iMAXJ = gintPageTeaSu
            Else
                iMAXJ = (iMaxTea Mod gintPageTeaSu)
                If iMAXJ = 0 Then iMAXJ = gintPageTeaSu
            End If
        End If
        '３．Ｈ－（ｉ）のブロック一定サイズ幅：文字列を書く長さ／全体の長さ       ,2001.11.17

        SenDraw3T(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY * 2.0!,
                        gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * iLane + 2, iH, iMAXJ)
        '４．Ｈ－（ｉ）の開始点（kaishisNG）

        PrintXY.X = gintzahyoX * 2
        PrintXY.Y = 0
        ' Adding the Size kaishiSNG to the point moves the position onto the page origin.
        PrintXY = PrintXY + kaishiSNG
        ' The current size is saved so the font can be restored after the title has been shrunk.
        gBakFontSize = PFont.Size

        '3202010.5.22 タイトルの文字数がだんだん増EえてくるとフォントサイズがPPEV.PageBounds.Width * 0.8を超え
        'て戻ってしまうので、一定の値以下にならないとプリントしないように修正
        While (PFont.Size * (Len(gstrTitles) + 12)) * 1.0! > PPEV.PageBounds.Width * 0.8
            PFont = New Font(PFont.FontFamily, PFont.Size * 0.8!, PFont.Style)
        End While

        ' gHEADFontSize keeps the size the title was drawn at.
        gHEADFontSize = PFont.Size
        ' With gintNNoPage at 0, the caption and the title are drawn; when it is non-zero, only
        ' the title is drawn, and only if gintNNoPageN is non-zero.
        If gintNNoPage = 0 Then
            G.DrawString("＜先生の授業一覧＞" & "    " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then   'ヘッダー部－４：タイトル（１行目）
            G.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If

        '２．ページのワン印刷サイズ＝１０組みセットのセットのためにｘ方向は８０％に制限する。
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 5 * 4 + PPEV.PageSettings.Margins.Left * 0.254                 'KEISEN
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        ' Both branches draw the page number under the same condition, so gintPrinter doesn't
        ' change the output.
        If gintPrinter = True Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then   'ヘッダー部－３：ページ番号
                G.DrawString(CStr(gintPrintPage) & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        Else
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then   'ヘッダー部－３：ページ番号
                G.DrawString(CStr(gintPrintPage) & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

        End If


        ' The shrunk font is disposed of and replaced by one at the saved size, so the captions
        ' below use the normal size.
        If PFont.Size <> gBakFontSize Then
            Dim shrunkFont As Font = PFont
            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
            shrunkFont.Dispose()
        End If

        M = 0
        ' Day names are drawn only when bands are off, as in the CSV export.
        If gintOBIFLG <= 0 Then
            For i = Youbi To (Youbi + iH - 1)
                ' On the last group of days, a page can have fewer days than iH.
                If i > gintDay Then     '日付数
                    Exit For
                End If
                'Ｈ－（ｉ）の位置をセット
                PrintXY.X = (M * (gintzahyoX * gintLetters + 2) * gintHour) + ((gintzahyoX * gintLetters + 2) * (gintHour + 1) / 2)
                PrintXY.Y = gintzahyoY
                PrintXY = PrintXY + kaishiSNG
                M = M + 1
                '曜日の名称を書く
                sYoubiDateM(G, i)
            Next i
        End If

        '教員名
        PrintXY.X = 1
        ' When more than one lane is enabled, the caption row moves down one more row unit.
        If (iLane > 1) Then
            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
        Else
            PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
        End If
        PrintXY = PrintXY + kaishiSNG
        ' The name caption is drawn only when gintLetters is above 2; when the header switch hides
        ' it, blank full-width spaces are drawn in its place.
        If gintLetters > 2 Then
            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then   'ヘッダー部－６：先生名
                G.DrawString("先生名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                G.DrawString("　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
        End If
        '計
        PrintXY.X = (iH * gintHour + 1) * (gintzahyoX * gintLetters + 2) + (gintzahyoX * (gintLetters - 1) + 2) * 0.5! + 1
        PrintXY.X = PrintXY.X + kaishiSNG.Width
        G.DrawString("計", PFont, PBrush, PrintXY.X, PrintXY.Y)

        '９．Ｈ－（ｉ）の時限をかく

        For J = 1 To iH
            For H = 1 To gintHour
                ' Each period label is placed at its day block plus w * (H + 0.5), shifted back by
                ' half a letter width. With w = 42, gintzahyoX = 10, J = 1 and H = 1: 63 - 5 + 1 =
                ' 59.
                PrintXY.X = (J - 1) * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) * (H + 0.5) - gintzahyoX / 2 + 1
                If iLane > 1 Then
                    PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                Else
                    PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                End If
                PrintXY = PrintXY + kaishiSNG
                If gintOBIFLG > 0 Then
                    ' Band numbers are drawn only for days that exist and only when the number is
                    ' positive, so other cells stay blank.
                    If (Youbi + J - 1) <= gintDay Then
                        '2008.12.9懸案障害票No.35の修正
                        obi = gintobiNum(Youbi + J - 1, H)
                        If obi > 0 Then
                            G.DrawString(CStr(obi), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If

                Else
                    G.DrawString(Trim(gstrHour(H)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
            Next H
        Next J
    End Sub

End Module

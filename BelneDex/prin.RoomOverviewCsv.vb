' Writes a room timetable overview to a text file and draws the header area of a printed room
' timetable page. prnRomKekaRanF writes its rows in order: a day row, an hour or period row, then
' up to four content rows per selected room, with cells produced by fstrJSL, fstrJST, fstrJSC and
' fstrJJSS. prnRomKekaRanM draws one page's grid frame, title, page number, day labels and hour
' headers for the day range that begins at Youbi. Both routines read the same module-wide
' settings, such as gintDay, gintHour, gintOBIFLG, gstrHour and gintobiNum. Font size changes go
' through sReplacePFont, which swaps the shared PFont.
Option Strict Off
Option Explicit On

Partial Module prin


    '教室名ごとの教員番号と科目名
    Public Sub prnRomKekaRanF()

        ' An empty path ends the routine before any file is opened.
        Dim FileName As String = fstrGetPathName(-8, "教室一覧.txt")
        If FileName = "" Then
            Exit Sub
        Else

            ' intLetters is shared state, not a local. It takes gintLetters, except that 6 is
            ' widened to 99 before any cell text is built.
            intLetters = gintLetters
            '印刷は教員を全データ出力する
            If intLetters = 6 Then
                intLetters = 99
            End If

            Dim kFileName As String = FileName

            ' FreeFile is called before FileOpen so that the number is unused at open time.
            Dim FIN As Integer = FreeFile() '空いているファイル番号を取得します。
            Dim strPath As String = kFileName
            Dim oNum As Integer

            'ファイルを書き込み用のファイルとしてオープンします。
            On Error GoTo Err_Catch
            ' Err_Catch covers only this FileOpen. A Retry chosen there runs Resume, which
            ' re-executes this line.
            FileOpen(FIN, strPath, OpenMode.Output)
            ' From here on, any write failure jumps to Err_Write, which closes FIN before the
            ' error leaves the routine.
            On Error GoTo Err_Write

            'ファイルに文字列を書き込みます。
            WriteLine(FIN, "＜教室の授業時間割一覧＞")

            Dim kamoku As String
            Dim strData() As String
            Dim Data As String
            '曜日列データ
            ReDim strData(255)
            ' Replaces the ReDim array with 256 empty strings, so columns without a label write
            ' empty fields. Index 0 is unused, and gintDay*gintHour must stay at or below 255.
            strData = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
            For i As Integer = 1 To gintDay
                If gintCSVDATE = 1 Then
                    ' Each day label goes into the first column of that day's block. With
                    ' gintHour=6, day 2 lands at index 7, and indexes 8 to 12 stay empty.
                    strData(1 + (i - 1) * gintHour) = gstrCSVDATE(i)
                Else
                    strData(1 + (i - 1) * gintHour) = gstrDay(i)
                End If
            Next i
            '排他処理
            If gintOBIFLG <= 0 Then
                ' The day row is written only when gintOBIFLG is not positive. Its leading " "
                ' fills the room-name column.
                Write(FIN, " ")
                For i As Integer = 1 To gintDay * gintHour
                    Write(FIN, strData(i))
                Next
                WriteLine(FIN, "")
            End If
            '曜日列データ
            strData = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
            ' The second header row starts with a blank room-name cell, then has one cell per day
            ' and hour.
            Write(FIN, " ")
            '排他処理
            For w As Integer = 1 To gintDay
                For h As Integer = 1 To gintHour
                    If gintOBIFLG > 0 Then
                        ' A number that is not positive is written as " ", so periods without a
                        ' number stay blank.
                        oNum = gintobiNum(w, h)
                        If oNum > 0 Then
                            Write(FIN, CStr(oNum))
                        Else
                            Write(FIN, " ")
                        End If
                    Else
                        Write(FIN, gstrHour(h))
                    End If
                Next
            Next

            WriteLine(FIN, "")

            ' Element 0 holds the count of selected rooms, and elements 1 to count hold Room
            ' indexes. A count of zero leaves the file with only the two header rows.
            If WKintPrnOptRoom(0).iNum > 0 Then
                For i As Integer = 1 To WKintPrnOptRoom(0).iNum
                    Dim kk As Integer = WKintPrnOptRoom(i).iNum
                    ' roop is a row position from 1 to 4, and each gintRCflg entry names the
                    ' position of one content kind. Only position 1 carries the room name. A kind
                    ' whose flag is outside 1 to 4 is never written. Kinds sharing a position are
                    ' all written, in the order of flags 1, 2, 4, 3.
                    For roop As Integer = 1 To 4
                        If gintRCflg(1) = roop Then
                            If roop = 1 Then
                                Write(FIN, sPH & Trim(Room(kk).strName))
                            Else
                                Write(FIN, sPH)
                            End If
                            '教室
                            For w As Integer = 1 To gintDay
                                For H As Integer = 1 To gintHour
                                    ' Each cell comes from the room's DDHH slot for day w and hour
                                    ' H, with the room index and 2. Write separates fields with
                                    ' commas and quotes strings.
                                    Data = fstrJSL(InRoom2020(kk).DDHH(w)(H), kk, 2)
                                    Write(FIN, sPH & Trim(Data))
                                Next
                            Next
                            WriteLine(FIN, "")
                        End If

                        '教員科目授業数
                        If gintRCflg(2) = roop Then
                            '教室名
                            If roop = 1 Then
                                Write(FIN, sPH & Trim(Room(kk).strName))
                            Else
                                Write(FIN, sPH)
                            End If
                            '教室
                            For w As Integer = 1 To gintDay
                                For H As Integer = 1 To gintHour
                                    ' Same walk as the first kind, with fstrJST producing the cell
                                    ' text.
                                    Data = fstrJST(InRoom2020(kk).DDHH(w)(H), kk, 2)
                                    Write(FIN, sPH & Trim(Data)) '科目
                                Next
                            Next
                            WriteLine(FIN, "")
                        End If

                        '教員クラス名
                        If gintRCflg(4) = roop Then
                            '教室名
                            If roop = 1 Then
                                Write(FIN, sPH & Trim(Room(kk).strName))
                            Else
                                Write(FIN, sPH)
                            End If
                            '教室
                            For w As Integer = 1 To gintDay
                                For H As Integer = 1 To gintHour
                                    ' Same walk, with fstrJSC producing the cell text.
                                    Data = fstrJSC(InRoom2020(kk).DDHH(w)(H), kk, 2)
                                    Write(FIN, sPH & Trim(Data)) '科目名
                                Next
                            Next
                            WriteLine(FIN, "")
                        End If

                        '科目授業数（3:教員番号,科目名,クラス名,授業数
                        If gintRCflg(3) = roop Then
                            '教室名
                            If roop = 1 Then
                                Write(FIN, sPH & Trim(Room(kk).strName))
                            Else
                                Write(FIN, sPH)
                            End If
                            '教室
                            For w As Integer = 1 To gintDay
                                For H As Integer = 1 To gintHour
                                    ' The padding is added and then cut by Trim on the next line,
                                    ' so the written field is the fstrJJSS text without
                                    ' surrounding spaces.
                                    kamoku = fstrJJSS(InRoom2020(kk).DDHH(w)(H), kk, 2) & "            "
                                    Write(FIN, sPH & Trim(kamoku)) '--科目
                                Next
                            Next
                            WriteLine(FIN, "")
                        End If
                    Next roop
                Next i
            End If

            'ファイルを閉じます。
            FileClose(FIN)
            '終了通知
            If GBolTextFile = True Then
                ' The completion message appears only when GBolTextFile is True. Otherwise the
                ' routine ends silently.
                MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
            End If

            ' Exit Sub keeps the normal path from running into the handler labels below.
            Exit Sub
Err_Write:
            ' The pending exception is captured first so it can be rethrown to the caller after
            ' the file handle is released.
            Dim exWrite As Exception = Err.GetException()
            FileClose(FIN)
            Throw exWrite
Err_Catch:
            ' These numbers are VB runtime file errors. Codes 70, 68 and 71 offer Retry, which
            ' reopens via Resume. Every other case shows a message and ends the routine with no
            ' file written.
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
                    If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                        Resume
                    End If
                Case 68, 71
                    If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                        Resume
                    End If
                Case 75, 76 'Path/File access error or Path not found
                    MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
                Case Else
                    MsgBox("保存の作業中にエラーが起きました。" & "エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
            End Select
        End If

    End Sub


    '******************************************************************************
    '　機能：データをプリンタへ送る
    '　引数：PPEV      プリンターデータ
    '      ：Youbi     出力曜日
    '      ：iNum      出力行数
    '　備考：[戻り値]無し
    '******************************************************************************
    Public Sub prnRomKekaRanM(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, _
                              ByRef Youbi As Integer, _
                              ByRef iNum As Integer)


        Dim kgra As Graphics = PPEV.Graphics
        Dim intYouX As Integer          '曜日の数
        Dim intYouY As Integer = 0      '教室数
        Dim roop As Integer

        For roop = 1 To 4
            ' A True comparison is -1 in VB, so each positive gintRPflg adds 1. Flags (1,2,0,3)
            ' give 3 rows per room, which sets the cell height passed below.
            intYouY -= (gintRPflg(roop) > 0)
        Next roop

        ' The days per page are capped at gintDay.
        If gintPageYobiSu > gintDay Then
            intYouX = gintDay
        Else
            intYouX = gintPageYobiSu
        End If

        Dim intClm As Integer

        Dim s As Integer = iNum
        ' This is a ceiling division. With s=25 and gintPageClsSu=10, Int(2.5)=2 and the remainder
        ' 5 makes the comparison -1, giving 3 pages.
        Dim intPageCnt As Integer = CInt(Int(s / gintPageClsSu) - (s Mod gintPageClsSu > 0))
        ' intClm is the number of room rows on this page. With 25 rows per 10, pages 1 and 2 get
        ' 10, and page 3 (3 Mod 3 = 0) gets 25 Mod 10 = 5. An exact multiple falls back to a full
        ' page.
        If gintPageClsSu > s Then
            intClm = s
        ElseIf gintPrintPage Mod intPageCnt <> 0 Then
            intClm = gintPageClsSu
        Else
            intClm = s Mod gintPageClsSu
            If intClm = 0 Then
                intClm = gintPageClsSu
            End If
        End If

        '印刷始まり位置設定
        'ページ数を表示
        '項目１
        Call SenDraw3(PPEV, _
                     kaishiSNG.Width, _
                     kaishiSNG.Height + (gintzahyoX * 2), _
                    gintHour, _
                    (gintzahyoX * gintLetters) + 2, _
                    (gintzahyoY * intYouY) + 2, _
                     intYouX, _
                     intClm)


        ' SenDraw3 above receives the grid shape: cell width gintzahyoX*gintLetters+2, cell height
        ' gintzahyoY*intYouY+2, intYouX days of gintHour hours, and intClm rows. The title starts
        ' two gintzahyoX units right of kaishiSNG.
        PrintXY.X = gintzahyoX * 2

        PrintXY.Y = 0

        PrintXY += kaishiSNG


        ' The original size is saved so it can be restored after the title shrinks the shared
        ' font.
        gBakFontSize = PFont.Size
        ' The font shrinks by 0.8 until size times (title length + 12) fits in 80% of the page
        ' width. With a width of 800 and a 20-character title the limit is 20, so 30 becomes 24
        ' and then 19.2.
        While (PFont.Size * (Len(gstrTitles) + 12) * 1) > ((PPEV.PageBounds.Width) * 0.8)
            '2バイト文字の数で計算するので、冒頭「（「（」空白）」講師名」時限授業の文字分を足して
            'プリントエリアの８割に入るかどうかの計算式？
            sReplacePFont(CSng(PFont.Size * 0.8))
        End While
        ' gHEADFontSize keeps the shrunk title size for use elsewhere.
        gHEADFontSize = PFont.Size

        ' A zero gintNNoPage draws the prefixed title. With gintNNoPage and gintNNoPageN both
        ' nonzero, only gstrTitles is drawn. Otherwise no title appears.
        If gintNNoPage = 0 Then

            '学年組教室マスタにタイトルが入っていない
            kgra.DrawString("＜教室の授業一覧＞  " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)

        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
            '学年組教室マスタにタイトルが入っていて教室の授業一覧を選択
            '２バイト文字は倍にする
            kgra.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)

        End If

        ' The page number sits four-fifths across the width left after subtracting the left margin
        ' scaled by 0.254, then shifts right by that same amount.
        PrintXY.X = ((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 5) * 4 + PPEV.PageSettings.Margins.Left * 0.254

        PrintXY.Y = 0
        PrintXY += kaishiSNG


        ' Both branches test the same condition. The page number is drawn unless gintNNoPage is
        ' nonzero and gintNNoPageP is zero.
        If gintPrinter = True Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                kgra.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        Else
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                kgra.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        End If

        ' The size is restored through sReplacePFont, so the labels below use the unshrunk font.
        sReplacePFont(gBakFontSize)

        '曜日抽出開始
        Dim W As Integer = 0
        Dim H As Integer
        Dim i As Integer

        ' Day labels are drawn only outside gintobiNum mode. The loop stops past gintDay, so a
        ' last page covering fewer days draws fewer labels.
        If gintOBIFLG <= 0 Then
            For wi As Integer = Youbi To Youbi + intYouX - 1
                If wi > gintDay Then Exit For
                '開始位置
                PrintXY.X = (W * ((gintzahyoX * gintLetters) + 2) * gintHour) + ((gintzahyoX * gintLetters) + 2) * (gintHour + 1) / 2
                PrintXY.Y = gintzahyoY
                PrintXY += kaishiSNG
                W += 1
                ' sYoubiDateM gets the graphics object and the day index. The PrintXY just set is
                ' the shared position for that label.
                Call sYoubiDateM(kgra, wi)
            Next
        End If

        '曜日 時限
        PrintXY.X = PPen.Width
        ' The header row sits three gintzahyoY rows down when more than one content row is shown,
        ' otherwise two. Two pen widths are added to clear the border line.
        If intYouY > 1 Then
            PrintXY.Y = gintzahyoY * 3 + (PPen.Width * 2)
        Else
            PrintXY.Y = gintzahyoY * 2 + (PPen.Width * 2)
        End If
        PrintXY += kaishiSNG

        ' The room-name heading exists only when cells are wider than two letters. When the
        ' heading is suppressed, full-width blanks take its place.
        If gintLetters > 2 Then
            '次のフォントを保存
            sReplacePFont(gBakFontSize)

            '教室名見出し
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                kgra.DrawString("教室名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                kgra.DrawString("　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

            '次のフォントを保存
            sReplacePFont(gBakFontSize)
        End If


        For W = 1 To intYouX
            For H = 1 To gintPrnHmax
                ' Hours are centred in their cells. With a cell width of 32, gintPrnHmax=6 and
                ' gintzahyoX=10, W=1 and H=1 give 0 + 48 + 1 - 5 = 44.
                PrintXY.X = ((W - 1) * ((gintzahyoX * gintLetters) + 2) * gintPrnHmax) + ((gintzahyoX * gintLetters) + 2) * (H + 0.5) + 1 - (gintzahyoX / 2)
                If intYouY > 1 Then
                    PrintXY.Y = gintzahyoY * 3 + (PPen.Width * 2)
                Else
                    PrintXY.Y = gintzahyoY * 2 + (PPen.Width * 2)
                End If
                PrintXY += kaishiSNG
                If gintOBIFLG > 0 Then
                    ' In number mode, days past gintDay and non-positive numbers leave the header
                    ' cell empty.
                    If Youbi + W - 1 <= gintDay Then
                        i = gintobiNum(Youbi + W - 1, H)
                        If i > 0 Then
                            kgra.DrawString(CStr(i), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If
                Else
                    kgra.DrawString(Trim(gstrHour(H)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
            Next H
        Next W

    End Sub

    ''' <summary>
    ''' The new font is built from the old one's family and style before the old one is disposed.
    ''' Any other holder of the old PFont reference is left with a disposed font.
    ''' </summary>
    Private Sub sReplacePFont(ByVal size As Single)
        Dim oldFont As Font = PFont
        PFont = New Font(oldFont.FontFamily, size, oldFont.Style)
        oldFont.Dispose()
    End Sub

End Module

' Writes a room-by-room timetable as a set of linked HTML pages: a frameset page, a menu page and
' one page per selected room. The path from fstrGetPathName names the frameset page, and its first
' and last dot-separated parts are used to name the menu page (000) and the room pages (001
' upward). The menu and the room pages walk the same room list and count only rooms whose flag is
' 1, so the Nth menu link opens the Nth room page. Each room page is a table of days by hours
' whose cell text comes from four formatters, each shown or hidden by a print flag. Any file error
' jumps to one handler that reports it and closes the current file number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin

    Sub prnRomKekaDispHFr() '教室毎の時間割　HTMLフレーム表示用
        Dim strPATH As String
        Dim strPathName As String
        Dim FileNum As Integer
        Dim i, j, K, N, II, KS As Integer
        Dim strSP As Object
        Dim strJClass() As String
        Dim JuGyo(), StrKag(), Nokori(), Sou() As String
        Dim Sep As Integer
        Dim TF As String

        Dim lngend As Integer
        Dim sday, cday As String
        Dim LKV As Integer
        Dim strFILExxx As String
        Dim strFILH As String

        strPathName = fstrGetPathName(-16, "RoomJikan.html") '教室時間割

        ' When the returned path is empty, the Sub ends before any file is written.
        If strPathName = vbNullString Then Exit Sub

        Call SeparatePathAndFile(strPathName, strPATH, strFILExxx)


        ' sday is the text before the first dot and cday the text after the last one, so
        ' "RoomJikan.html" gives "RoomJikan" and "html", and the pages become "RoomJikan000.html",
        ' "RoomJikan001.html" and so on; for "a.b.html" the middle part "b" is dropped.
        strSP = VB.Split(strFILExxx, ".", 100, CompareMethod.Text)
        LKV = UBound(strSP)
        sday = strSP(0)
        cday = strSP(LKV)


        ' intLetters is used below only as the length argument to fstrMoji when the day headers
        ' are built.
        intLetters = gintLetters
        If (gintLetters = 6) Then intLetters = 99

        '   まず　FRAMEのファイルを作成　直書きする

        strFILH = strPathName
        ' Each file is opened, written and closed before the next FreeFile call, so only one file
        ' number is in use at a time.
        FileNum = FreeFile()

        ' The handler covers FileOpen and stays on while this file is written, so errors while
        ' writing are routed to ErrHandler.
        On Error GoTo ErrHandler
        FileOpen(FileNum, strFILH, OpenMode.Output)

        On Error GoTo ErrHandler
        PrintLine(FileNum, "<html>")
        PrintLine(FileNum, "<head>")
        PrintLine(FileNum, "<Title>＜教室の授業時間割＞</Title>")
        PrintLine(FileNum, "</head>")
        PrintLine(FileNum, "</head>")
        ' The left 15% column shows the menu page (000), and the rest shows page 001 in the frame
        ' named mainA, which the menu links target.
        PrintLine(FileNum, "<frameset cols=""15%,*"" framespacing=""1"" border=""1"" frameborder=""2"" > ")
        PrintLine(FileNum, "  <frame name=""menu"" target=""mainA"" src=""" & sday & "000." & cday & """scrolling=""auto"" > ")
        PrintLine(FileNum, "  <frame name=""mainA"" target=""_self"" src=""" & sday & "001." & cday & """scrolling=""auto"" > ")
        PrintLine(FileNum, "</frameset>")
        PrintLine(FileNum, "</html>")
        FileClose(FileNum)

        '   次　教室メニューの行　 000.html FRAMEのファイルを作成　直書きする
        strFILH = strPATH & "\" & sday & "000." & cday

        FileNum = FreeFile()

        On Error GoTo ErrHandler
        FileOpen(FileNum, strFILH, OpenMode.Output)

        On Error GoTo ErrHandler
        PrintLine(FileNum, "<html>")
        PrintLine(FileNum, "<head>")
        PrintLine(FileNum, "<Title>＜教室の授業時間割＞</Title>")
        PrintLine(FileNum, "</head>")
        PrintLine(FileNum, "<body>")
        PrintLine(FileNum, "<font size=""" & gstrHTMLSize & """>")
        PrintLine(FileNum, "<p>＜教室の授業時間割＞<br></p>")
        ' The link targets _top, so it replaces the whole frameset instead of one frame.
        Print(FileNum, "　<A href=""" & gstrHTMLHome & """" & "target=""_top"">戻る</A><br><p>")

        N = 0
        TF = ""
        ' Entry 0 of WKintPrnOptRoom holds the count, and entries 1 to that count give room
        ' indexes KS into gintPrnOptRoom, Room and InRoom2020, in menu order.
        For II = 1 To WKintPrnOptRoom(0).iNum

            KS = WKintPrnOptRoom(II).iNum
            ' A link's number counts only rooms with FLG = 1, the same way the page loop below
            ' numbers its pages.
            If gintPrnOptRoom(KS).FLG = 1 Then
                N = N + 1
                ' Right("000" & N, 3) pads the page number to three digits: N = 7 gives "007", and
                ' N = 12 gives "012".
                PrintLine(FileNum, "<A href=""" & sday & Microsoft.VisualBasic.Right("000" & Trim(N), 3) & "." & cday & """ target=""mainA"">" & Trim(Room(KS).strName) & "</A><br>")
            End If
        Next II

        PrintLine(FileNum, "<br>")
        Print(FileNum, "　<A href=""" & gstrHTMLHome & """" & "target=""_top"">戻る</A><br><p>")

        PrintLine(FileNum, "</font>")
        PrintLine(FileNum, "</body>")
        PrintLine(FileNum, "</html>")

        FileClose(FileNum)

        '  最後に　教室授業時間割の行　各教室毎　"xxx.html" FRAMEのファイル
        N = 0

        TF = ""

        '日付
        ReDim strJClass(14)
        ' strJClass has slots 1 to 14 for the day headers. These come from gstrPrintDATE when
        ' gintPrintDATE is 1, and otherwise from gstrDay cut by fstrMoji.
        For i = 1 To gintDay
            If gintPrintDATE = 1 Then
                strJClass(i) = gstrPrintDATE(i)
            Else
                strJClass(i) = fstrMoji(gstrDay(i), intLetters, 1)
            End If
        Next


        ' The day columns share 90% of the table width, and the hour column takes 5%. Int
        ' truncates, so 6 days give 15% each and 7 days give 12% each (90 / 7 = 12.86).
        Sep = Int(90 / gintDay)

        ReDim JuGyo(16), StrKag(16), Nokori(16), Sou(16)

        ' N was reset to 0 above, so this loop numbers pages in the same order and with the same
        ' FLG filter as the menu links.
        For II = 1 To WKintPrnOptRoom(0).iNum
            KS = WKintPrnOptRoom(II).iNum

            If gintPrnOptRoom(KS).FLG = 1 Then
                N = N + 1
                '教室毎
                strFILH = strPATH & "\" & sday & Microsoft.VisualBasic.Right("000" & Trim(N), 3) & "." & cday
                FileNum = FreeFile()

                On Error GoTo ErrHandler
                FileOpen(FileNum, strFILH, OpenMode.Output)

                On Error GoTo ErrHandler
                PrintLine(FileNum, "<html>")
                PrintLine(FileNum, "<head>")
                PrintLine(FileNum, "<Title>＜教室の授業時間割＞</Title>")
                PrintLine(FileNum, "</head>")
                PrintLine(FileNum, "<body>")
                PrintLine(FileNum, "<font size=""" & gstrHTMLSize & """>")
                lngend = 0
                ' When gintRColorFlg is 1, the room name is wrapped in a font color built by
                ' fstrRGBbColor from the room's lngColor.
                If (gintRColorFlg = 1) Then
                    PrintLine(FileNum, "<p>教室：　<font color=" & fstrRGBbColor(Room(KS).lngColor) & ">" & Trim(Room(KS).strName) & "</font><br>")
                Else
                    PrintLine(FileNum, "<p>教室：　" & Trim(Room(KS).strName) & "<br>")
                End If
                PrintLine(FileNum, " ")
                PrintLine(FileNum, "<table border width=""95%""; cellpadding = ""4"" > ")
                PrintLine(FileNum, "<tr>")
                PrintLine(FileNum, "<td width=""5%""> </td>")
                For i = 1 To gintDay
                    PrintLine(FileNum, "<td width=""" & Sep & "%""><font size=""" & gstrHTMLSize & """><center>" & Trim(strJClass(i)) & "</center></font></td>")
                Next

                PrintLine(FileNum, "</tr>")

                For j = 1 To gintHour
                    ' The four cell arrays are recreated for every hour row, so no text carries
                    ' over from the previous row. Slots 1 to 16 bound the number of days.
                    ReDim JuGyo(16), StrKag(16), Nokori(16), Sou(16)
                    For i = 1 To gintDay
                        K = (i - 1) * 8 + j

                        If (InRoom2020(KS).DDHH(i)(j).intNum(0) >= 1) Then
                            lngend = lngend + 1
                        End If

                        '時間割　部屋毎
                        JuGyo(i) = fstrJSLH(InRoom2020(KS).DDHH(i)(j), KS, 2)
                        StrKag(i) = fstrJSCH(InRoom2020(KS).DDHH(i)(j), KS, 2)
                        Nokori(i) = fstrJSTH(InRoom2020(KS).DDHH(i)(j), KS, 2)
                        Sou(i) = fstrJJSSH(InRoom2020(KS).DDHH(i)(j), KS, 2)
                    Next

                    PrintLine(FileNum, "<tr>")
                    PrintLine(FileNum, "<td><font size=""" & gstrHTMLSize & """><center>" & Trim(gstrHour(j)) & "</center></font></td>")
                    For i = 1 To gintDay
                        Print(FileNum, "<td><font size=""" & gstrHTMLSize & """>")
                        ' The parts appear in the order JuGyo, Nokori, StrKag, Sou, controlled by
                        ' flags 1, 2, 4 and 3. Every part except Sou is followed by a line break.
                        ' The cell's opening and closing tags are always written, so the table
                        ' stays aligned even when all flags are off.
                        If (gintRPflg(1) > 0) Then Print(FileNum, Trim(JuGyo(i)) & "<br>")
                        If (gintRPflg(2) > 0) Then Print(FileNum, Trim(Nokori(i)) & "<br>")
                        If (gintRPflg(4) > 0) Then Print(FileNum, Trim(StrKag(i)) & "<br>")
                        If (gintRPflg(3) > 0) Then Print(FileNum, Trim(Sou(i)))
                        PrintLine(FileNum, "</font></td>")
                    Next

                    PrintLine(FileNum, "</tr>")
                Next
                PrintLine(FileNum, "</table><p>")
                PrintLine(FileNum, "<br><p>")
                lngend = 0
                PrintLine(FileNum, "</font>")
                PrintLine(FileNum, "</body>")
                PrintLine(FileNum, "</html>")

                FileClose(FileNum)
            End If
        Next


        ' The completion message appears only when GBolTextFile is True.
        If (GBolTextFile = True) Then
            MsgBox(printEnd, , "終了")
        End If


        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
ErrHandler:
        ' Error numbers are mapped to messages. Only 70, 71 and 68 offer Retry, and the others end
        ' the Sub after their message.
        Select Case Err.Number
            Case 53   '存在しないファイルを開こうとした時に発生する
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 55   '開いているファイルを開こうとした時に発生する
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 57   'PCにLANのハードディスクを割り当て処理を実行していない場合に発生する
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 61   '指定されたドライブのディスク容量が足りない時に発生する。
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 70   '書き込み禁止ドライブ内のファイルを書き込もうとした時や、PC上のファイルが読み込み禁止の場合に発生する
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    ' Resume runs the failed statement again. Any other way out of the handler ends
                    ' the Sub, so files already written stay and later rooms get no page.
                    Resume
                End If

            Case 71, 68   '指定されたフロッピーディスクドライブにフロッピーディスクが装着されていない時に発生する。
                '指定されたドライブが割り当て状態(マウント状態)でない時に発生する。
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 75, 76  '存在しないパスを指定した場合や、存在するパスであるが、ネットワーク上、もしくはマシンに接続していない等で読み込みができない状態の時に発生する。
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")

        End Select
        ' FileNum still holds the number of the file being written when the error occurred, so
        ' that file is closed before the Sub returns.
        FileClose(FileNum)

    End Sub

End Module

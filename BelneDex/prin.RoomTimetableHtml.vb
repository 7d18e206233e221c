' Writes an HTML page of room timetables to a file whose path comes from fstrGetPathName. It first
' writes a list of links to every listed room whose FLG is 1. It then writes one table per such
' room, with days as columns and periods as rows. Each cell is filled from InRoom2020 through the
' fstrJS* helpers, and gintRPflg chooses which lines appear in it. The link list is written again
' at the bottom when more than ten rooms are listed. Only the FileOpen call is covered by the
' error handler.
Option Strict Off
Option Explicit On
Partial Module prin
    '01230 'HTML用
    '01235 'テキスト用
    '01045     '2016/02/10追加（ここから）

    '01260 'HTML様式
    Public Sub prnRomKekaDispH()
        Dim intRoomCnt As Integer
        '印刷先
        Dim strPrintFile As String  '2016/06/13 add
        Dim intFileNo, intWidth, intCount, intRoom, intDay As Integer
        Dim strZoku As String
        Dim intKomaCnt, intIdx As Integer
        Dim strFileName As String
        Dim intD As Integer
        Dim strDay() As String
        Dim intDD, intHH, intKoma As Integer
        Dim strCls(), strRoomName(), strTeacher(), strSubject() As String

        '印刷ファイル名
        strPrintFile = fstrGetPathName(-16, "RoomJikan.html")
        ' An empty path means nothing is opened or written.
        If strPrintFile = "" Then
            Exit Sub
        End If
        ' intLetters is not declared in this procedure. Its value is passed to fstrMoji to format
        ' the day headings.
        intLetters = gintLetters
        '2016/12/1 add
        If gintLetters = 6 Then intLetters = 99 ' Small Letters

        strFileName = strPrintFile
        intFileNo = FreeFile()
        ' The handler is armed only around FileOpen. On Error GoTo 0 then turns it off, so a
        ' failure while writing is not routed to ErrHandler. It also means a Resume from the
        ' handler reruns FileOpen.
        On Error GoTo ErrHandler
        FileOpen(intFileNo, strFileName, OpenMode.Output)
        On Error GoTo 0

        PrintLine(intFileNo, "<html>")
        PrintLine(intFileNo, "<head>")
        PrintLine(intFileNo, "<Title>＜教室の授業時間割＞</Title>")
        PrintLine(intFileNo, "</head>")
        PrintLine(intFileNo, "<body>")
        ' This font tag stays open until the closing font tag written just before the end of body.
        PrintLine(intFileNo, "<font size=""" & gstrHTMLSize & """>")
        PrintLine(intFileNo, "<A NAME=""TOP""></A>")
        Print(intFileNo, "<p>＜教室の授業時間割＞　<A href=""" & gstrHTMLHome & """>戻る</A><br>")

        intCount = 0
        strZoku = ""
        ' Entry 0 holds the count of listed rooms, and entries 1 to that count hold indexes into
        ' Room. This top list links only listed rooms with FLG 1, the same ones that get a table.
        For intIdx = 1 To WKintPrnOptRoom(0).iNum
            intRoom = WKintPrnOptRoom(intIdx).iNum
            intRoomCnt = intRoomCnt + 1
            If gintPrnOptRoom(intRoom).FLG = 1 Then
            ' A new paragraph starts after ten links, or whenever strZoku1 changes from the
            ' previous flagged room. For example, twelve rooms with one value followed by a room
            ' with another value gives paragraphs of 10, 2 and 1 links. Since strZoku starts
            ' empty, the first room opens a paragraph unless its own strZoku1 is empty.
            If intCount >= 10 Or strZoku <> Room(intRoom).strZoku1 Then
                PrintLine(intFileNo, "<p>")
                intCount = 0
            End If
            intCount = intCount + 1
            strZoku = Room(intRoom).strZoku1
            ' The href uses the same trimmed room name as the NAME anchor written before each
            ' table, so each link jumps to its table.
            Print(intFileNo, "<A href=""#" & Trim(Room(intRoom).strName) & """>" & Trim(Room(intRoom).strName) & "</A>　")
            End If
        Next intIdx
        PrintLine(intFileNo, "<br>")

        ' Entries 0 to 14 exist and entry 0 is unused, so gintDay must stay at 14 or below.
        strDay = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        For intD = 1 To gintDay
            If gintPrintDATE = 1 Then
                strDay(intD) = gstrPrintDATE(intD)
            Else
                strDay(intD) = fstrMoji(gstrDay(intD), intLetters, 1)
            End If
        Next intD

        ' Each day column gets the truncated share of 90 percent. Five days give 18 each, and
        ' seven days give 12. Together with the 5 percent period column, the total stays within
        ' the 95 percent table width.
        intWidth = CInt(Int(90 / gintDay))
        ReDim strCls(16)
        ReDim strRoomName(16)
        ReDim strTeacher(16)
        ReDim strSubject(16)

        For intIdx = 1 To WKintPrnOptRoom(0).iNum
            intRoom = WKintPrnOptRoom(intIdx).iNum
            If gintPrnOptRoom(intRoom).FLG = 1 Then
                intKomaCnt = 0
                If gintRColorFlg = 1 Then
                    ' When gintRColorFlg is 1, the room name is wrapped in a font colour taken
                    ' from the room's lngColor. Otherwise the heading is plain.
                    PrintLine(intFileNo, "<p><A NAME=""" & Trim(Room(intRoom).strName) & """>教室：　<font color=" & fstrRGBbColor(Room(intRoom).lngColor) & ">" & Trim(Room(intRoom).strName) & "</font></A> 　<A href=""#TOP"">TOPへ</A><br>")
                Else
                    PrintLine(intFileNo, "<p><A NAME=""" & Trim(Room(intRoom).strName) & """>教室：　" & Trim(Room(intRoom).strName) & "</A> 　<A href=""#TOP"">TOPへ</A><br>")
                End If
                PrintLine(intFileNo, " ")
                PrintLine(intFileNo, "<table border width=""95%""; cellpadding = ""4"" > ")
                PrintLine(intFileNo, "<tr>")
                PrintLine(intFileNo, "<td width=""5%""> </td>")
                For intDay = 1 To gintDay
                    PrintLine(intFileNo, "<td width=""" & intWidth & "%""><font size=""" & gstrHTMLSize & """><center>" & Trim(strDay(intDay)) & "</center></font></td>")
                Next intDay
                PrintLine(intFileNo, "</tr>")

                For intHH = 1 To gintHour
                    ' New 17-entry arrays (indexes 0 to 16) are created for every period, and the
                    ' loop below fills indexes 1 to gintDay.
                    strCls = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strRoomName = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strTeacher = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strSubject = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    For intDD = 1 To gintDay
                        intKoma = (intDD - 1) * 8 + intHH
                        ' A slot counts as occupied when the first entry of its intNum is 1 or
                        ' more.
                        If Not (InRoom2020(intRoom).DDHH(intDD)(intHH).intNum(0) < 1) Then
                            intKomaCnt = intKomaCnt + 1
                        End If
                        ' The class, subject, teacher and room helpers all receive the same day
                        ' and period slot, the room index and the value 2.
                        strCls(intDD) = fstrJSLH(InRoom2020(intRoom).DDHH(intDD)(intHH), intRoom, 2)
                        strSubject(intDD) = fstrJSCH(InRoom2020(intRoom).DDHH(intDD)(intHH), intRoom, 2)
                        strTeacher(intDD) = fstrJSTH(InRoom2020(intRoom).DDHH(intDD)(intHH), intRoom, 2)
                        strRoomName(intDD) = fstrJJSSH(InRoom2020(intRoom).DDHH(intDD)(intHH), intRoom, 2)
                    Next intDD
                    PrintLine(intFileNo, "<tr>")
                    PrintLine(intFileNo, "<td><font size=""" & gstrHTMLSize & """><center>" & Trim(gstrHour(intHH)) & "</center></font></td>")
                    For intDay = 1 To gintDay
                        Print(intFileNo, "<td><font size=""" & gstrHTMLSize & """>")
                        ' Lines in a cell are written in the order class, teacher, subject, room,
                        ' set by flags 1, 2, 4 and 3. Each line except the room line is followed
                        ' by a line break.
                        If gintRPflg(1) > 0 Then
                            Print(intFileNo, Trim(strCls(intDay)) & "<br>")
                        End If
                        If gintRPflg(2) > 0 Then
                            Print(intFileNo, Trim(strTeacher(intDay)) & "<br>")
                        End If
                        If gintRPflg(4) > 0 Then
                            Print(intFileNo, Trim(strSubject(intDay)) & "<br>")
                        End If
                        If gintRPflg(3) > 0 Then
                            Print(intFileNo, Trim(strRoomName(intDay)))
                        End If
                        PrintLine(intFileNo, "</font></td>")
                    Next intDay
                    PrintLine(intFileNo, "</tr>")
                Next intHH
                PrintLine(intFileNo, "</table><p>")
                PrintLine(intFileNo, "<br><p>")
                intKomaCnt = 0
            End If
        Next intIdx

        ' intRoomCnt is incremented for every listed room before the FLG test, so unflagged rooms
        ' also count toward this threshold. The bottom list itself uses the same grouping rules as
        ' the top one.
        If intRoomCnt > 10 Then
            intCount = 0
            strZoku = ""
            For intIdx = 1 To WKintPrnOptRoom(0).iNum
                intRoom = WKintPrnOptRoom(intIdx).iNum
                If gintPrnOptRoom(intRoom).FLG = 1 Then
                    If intCount >= 10 Or strZoku <> Room(intRoom).strZoku1 Then
                        PrintLine(intFileNo, "<p>")
                        intCount = 0
                    End If
                    intCount = intCount + 1
                    strZoku = Room(intRoom).strZoku1
                    Print(intFileNo, "<A href=""#" & Trim(Room(intRoom).strName) & """>" & Trim(Room(intRoom).strName) & "</A>　")
                End If
            Next intIdx
            PrintLine(intFileNo, "<br>")
        End If

        PrintLine(intFileNo, "</font>")
        PrintLine(intFileNo, "</body>")
        PrintLine(intFileNo, "</html>")
        FileClose(intFileNo)
        ' The completion message appears only when GBolTextFile is set.
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        ' Exit Sub keeps a normal run from falling into the error handler.
        Exit Sub

ErrHandler:
        ' A message is chosen by error number. Where no Resume follows, the procedure ends without
        ' the file having been opened.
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
                ' Choosing Retry resumes at FileOpen. Choosing Cancel leaves the Select and ends
                ' the procedure.
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
    End Sub
End Module

' Writes an HTML page with one timetable per teacher listed in WKintPrnOptTeach, with days as
' columns and periods as rows. The file opens with a list of jump links to each teacher's section.
' For each teacher, each period is built by asking fstrJSLH, fstrJSCH, fstrJSRH and fstrJJSSH for
' that day and period's text, and the cell shows only the parts switched on in gintTPflg. Only the
' FileOpen call is covered by the error handler, which shows a message and can retry the open.
Option Strict Off
Option Explicit On
Partial Module prin

	Public Sub prnTeaKekaDispH()
		Dim i As String
        Dim j, k, m, n, ik, by, ia, ii, cnt, LineCnt, dummy As Integer
        Dim strFile As String
		Dim strWork(), STRday(), strHSWork(), strJSRWork(), strJSSWork() As String

        ' Element 0 holds the number of selected teachers and elements 1 onward hold indexes into
        ' Teach, so a count of zero writes nothing.
        If WKintPrnOptTeach(0).iNum = 0 Then
            Exit Sub
        Else
            i = fstrGetPathName(-16, "TeachJikan.html")
        End If

        ' An empty path from fstrGetPathName stops the routine before any file is created.
        If i = "" Then Exit Sub
        intLetters = gintLetters
        ' A letters setting of 6 is passed to fstrMoji as 99, while other values pass through
        ' unchanged.
        If gintLetters = 6 Then
            intLetters = 99
        End If
        strFile = i
        j = FreeFile()
        ' The handler is active only for FileOpen, so a Retry that calls Resume tries the open
        ' again.
        On Error GoTo ErrorHandler
        FileOpen(j, strFile, OpenMode.Output)
        On Error GoTo 0
        PrintLine(j, "<html>")
        PrintLine(j, "<head>")
        PrintLine(j, "<Title>＜先生の授業時間割＞</Title>")
        PrintLine(j, "</head>")
        PrintLine(j, "<body>")
        PrintLine(j, "<font size=""" & Define.gstrHTMLSize & """>")
        PrintLine(j, "<A NAME=""TOP""></A>")
        Print(j, "<p>＜先生の授業時間割＞　<A href=""" & Define.gstrHTMLHome & """>戻る</A><br>")

        ' cnt starts a new paragraph after every ten links: the 11th name writes "<p>", resets cnt
        ' to 0 and then counts itself as 1.
        cnt = 0
        For ik = 1 To WKintPrnOptTeach(0).iNum
            k = WKintPrnOptTeach(ik).iNum
            ' LineCnt ends up equal to the number of teachers and decides later whether the link
            ' list is repeated at the bottom.
            LineCnt = LineCnt + 1

            If cnt < 10 Then
            Else
                PrintLine(j, "<p>")
                cnt = 0
            End If
            cnt = cnt + 1
            ' Anchors and links use the trimmed teacher name, so two teachers with the same name
            ' share one anchor name.
            Print(j, "<A href=""#" + Trim(Teach(k).strName) + """>" + Trim(Teach(k).strName) + "</A>　")
        Next
        PrintLine(j, "<br>")

        ReDim STRday(Define.gintDay)
        For k = 1 To Define.gintDay
            ' A gintPrintDATE of 1 uses the stored print dates as column headings, and any other
            ' value uses shortened day names.
            If gintPrintDATE = 1 Then
                STRday(k) = gstrPrintDATE(k)
            Else
                STRday(k) = fstrMoji(Define.gstrDay(k), intLetters, 1)
            End If
        Next

        ' Each day column gets an equal share of 90 percent, cut down to a whole number, for
        ' example 6 days give 15 and 7 days give 12; with the 5 percent period column this stays
        ' within the table width.
        dummy = Int(90 / Define.gintDay)

        ReDim strWork(16), strJSSWork(16), strJSRWork(16), strHSWork(16)

        For ik = 1 To WKintPrnOptTeach(0).iNum
            k = WKintPrnOptTeach(ik).iNum
            by = 0

            If Define.gintTColorFlg = 1 Then
                PrintLine(j, "<p><A NAME=""" + Trim(Teach(k).strName) + """>先生：　<font color=" + fstrRGBbColor(Teach(k).lngColor) + ">" + Trim(Teach(k).strName) + "</font></A> " + "　<A href=""#TOP"">TOPへ</A><br>")
            Else
                PrintLine(j, "<p><A NAME=""" + Trim(Teach(k).strName) + """>先生：　" + Trim(Teach(k).strName) + "</A> " + "　<A href=""#TOP"">TOPへ</A><br>")
            End If

            PrintLine(j, " ")

            PrintLine(j, "<table border width=""95%""; cellpadding = ""4"" > ")
            PrintLine(j, "<tr>")
            PrintLine(j, "<td width=""5%""> </td>")
            For m = 1 To Define.gintDay
                PrintLine(j, "<td width=""" & dummy & "%""><font size=""" & Define.gstrHTMLSize & """><center>" + Trim(STRday(m)) + "</center></font></td>")
            Next m
            PrintLine(j, "</tr>")

            For n = 1 To Define.gintHour
                ' The four work arrays are refilled with empty strings for every period and are
                ' indexed by day from 1, so gintDay must not exceed 16.
                strWork = New String(16) {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                strJSSWork = New String(16) {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                strJSRWork = New String(16) {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                strHSWork = New String(16) {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                For ii = 1 To Define.gintDay
                    ia = (ii - 1) * 8 + n
                    If Define2.InTeach2020(k).DDHH(ii)(n).intNum(0) < 1 Then
                    Else
                        by = by + 1 'その日その時限が空き時間以外の時、空き時間ではないのを項目数でカウントする
                    End If
                    strWork(ii) = fstrJSLH(Define2.InTeach2020(k).DDHH(ii)(n), k, 4)
                    strHSWork(ii) = fstrJSCH(Define2.InTeach2020(k).DDHH(ii)(n), k, 4)
                    strJSRWork(ii) = fstrJSRH(Define2.InTeach2020(k).DDHH(ii)(n), k, 4)

                    strJSSWork(ii) = fstrJJSSH(Define2.InTeach2020(k).DDHH(ii)(n), k, 4)
                Next
                PrintLine(j, "<tr>")
                PrintLine(j, "<td><font size=""" & Define.gstrHTMLSize & """><center>" + Trim(Define.gstrHour(n)) + "</center></font></td>")
                ' Each cell prints its parts in flag order 1, 2, 4, 3, and only the last part,
                ' flag 3, is written without a trailing "<br>".
                For m = 1 To Define.gintDay
                    Print(j, "<td><font size=""" & Define.gstrHTMLSize & """>")
                    If gintTPflg(1) > 0 Then
                        Print(j, Trim(strWork(m)) + "<br>")
                    End If

                    If gintTPflg(2) > 0 Then
                        Print(j, Trim(strHSWork(m)) + "<br>")
                    End If

                    If gintTPflg(4) > 0 Then
                        Print(j, Trim(strJSRWork(m)) + "<br>")
                    End If


                    If gintTPflg(3) > 0 Then
                        Print(j, Trim(strJSSWork(m)))
                    End If
                    PrintLine(j, "</font></td>")
                Next
                PrintLine(j, "</tr>")

            Next
            PrintLine(j, "</table><p>")
            PrintLine(j, "<br><p>")
            by = 0

        Next
        ' The link list is repeated at the bottom only when more than ten teachers were written,
        ' using the same ten-per-paragraph grouping.
        If LineCnt > 10 Then
            cnt = 0
            For ik = 1 To WKintPrnOptTeach(0).iNum
                k = WKintPrnOptTeach(ik).iNum

                If cnt < 10 Then
                Else
                    PrintLine(j, "<p>")
                    cnt = 0
                End If
                cnt = cnt + 1
                Print(j, "<A href=""#" + Trim(Teach(k).strName) + """>" + Trim(Teach(k).strName) + "</A>　")
            Next

            PrintLine(j, "<br>")
        End If

        PrintLine(j, "</font>")
        PrintLine(j, "</body>")
        PrintLine(j, "</html>")
        FileClose(j)
        ' The completion message is shown only when GBolTextFile is set.
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        Exit Sub

ErrorHandler:
        ' Each known file error number gets its own message, and after any of them the routine
        ' ends without writing the page.
        Select Case Err.Number
            Case 53  '指定されたファイルが見つかりません。
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 55  '指定されたファイルが使用中か、指定したフォルダが見つかりません。
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 57  'デバイス I/O エラー
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 61  '書き込みができません
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 70  'ディスクに書き込みできません。
                ' Choosing Retry resumes at FileOpen and tries the file again.
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            ' As with error 70, answering Retry to this message resumes at FileOpen, and Cancel
            ' ends the routine.
            Case 68, 71  'ディスクの準備ができていません
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If

            Case 75, 76  'パス/ファイルのアクセスエラー, パスが見つかりません
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")

        End Select

    End Sub
End Module

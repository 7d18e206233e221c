' Writes the timetable of each class chosen in WKintPrnOptClass to a file picked through
' MainAndSub.fstrGetPathName, either as comma-delimited text (prnClsKekaDispF) or as an HTML page
' (prnClsKekaDispH). Both walk the chosen classes in list order and, for each class, every day and
' period of Define2.InClass2020. Each slot is turned into up to four text lines by the fstr
' helpers, and slots whose intNum(0) is at least 1 are counted. Both set the module's intLetters
' from gintLetters and read global flags that decide which lines appear. A cancelled path dialog
' ends either sub before any file is opened, and a failed open is reported in a dialog, with Retry
' offered for some errors.
Option Strict Off
Option Explicit On
Partial Module prin

    'クラス授業一覧用

    '制約項目用
    'E_ChkParaに使います

    '1999/01/26  Add Start

    'クラスの授業時間割（テキスト出力）
    Public Sub prnClsKekaDispF()
        ' Text export: for each chosen class this writes a name line, a day-header line, up to
        ' four lines per period and a total line. Write and WriteLine emit comma-separated fields
        ' with strings in quotes, so a period label written by Write and the twelve cells from
        ' WriteLine end up on one line.
        Dim intFileKind As Integer = -8
        Dim strPathName As String
        Dim intFileNo, intRow, intClass, intIdx, intTotal As Integer
        Dim strFile As String
        Dim intDay, intHour, intDH As Integer
        Dim strL(), strJ(), strT(), strR() As String
        Dim intD As Integer
        Dim strDay() As String
        Dim strDefName As String = "クラス時間割.txt"

        ' An empty path means the dialog was cancelled, so nothing is opened or written.
        strPathName = MainAndSub.fstrGetPathName(intFileKind, strDefName)
        If strPathName = "" Then
            Exit Sub
        End If

        ' A gintLetters of 6 becomes 99 in intLetters; any other value is copied unchanged.
        intLetters = gintLetters
        If gintLetters = 6 Then
            intLetters = 99
        End If
        strFile = strPathName
        intFileNo = FreeFile()
        On Error GoTo L0
        FileOpen(intFileNo, strFile, OpenMode.Output)
        ' Only FileOpen is routed to L0; a failure while writing closes the file and raises an
        ' exception to the caller instead of showing a dialog.
        On Error GoTo WriteErr
        WriteLine(intFileNo, "＜クラスの授業時間割＞")
        ' The slot arrays span indexes 0 to 16 and strDay spans 0 to 14. Index 0 is never filled,
        ' and only indexes 1 to gintDay receive values.
        strL = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        strJ = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        strT = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        strR = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        strDay = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        ' Entry 0 of WKintPrnOptClass holds the number of chosen classes, and entries 1 to that
        ' number hold class indexes. With a count of 0 the file holds only its title line.
        If WKintPrnOptClass(0).iNum > 0 Then
            For intIdx = 1 To WKintPrnOptClass(0).iNum
                intClass = WKintPrnOptClass(intIdx).iNum
                intTotal = 0
                WriteLine(intFileNo, " ")
                WriteLine(intFileNo, "クラス名 ", sPH & Trim(Define.Class_Renamed(intClass).strName))
                For intD = 1 To Define.gintDay
                    ' When gintCSVDATE is 1, the per-day gstrCSVDATE labels replace the day names
                    ' from Define.gstrDay.
                    If gintCSVDATE = 1 Then
                        strDay(intD) = gstrCSVDATE(intD)
                    Else
                        strDay(intD) = Define.gstrDay(intD)
                    End If
                Next intD
                ' Exactly twelve day fields are written whatever gintDay is. For a five-day week,
                ' the last seven fields are empty strings but are still present.
                WriteLine(intFileNo, " ", strDay(1), strDay(2), strDay(3), strDay(4), strDay(5), strDay(6), strDay(7), strDay(8), strDay(9), strDay(10), strDay(11), strDay(12))
                For intHour = 1 To Define.gintHour
                    strL = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strJ = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strT = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strR = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    For intDay = 1 To Define.gintDay
                        intDH = (intDay - 1) * 8 + intHour
                        ' A slot counts toward the total when its intNum(0) is 1 or more. For
                        ' example, 20 such slots in the week give the closing line 合計時間, 20, 時間.
                        If Define2.InClass2020(intClass).DDHH(intDay)(intHour).intNum(0) >= 1 Then
                            intTotal = intTotal + 1
                        End If
                        ' When intHOPT(1) is below 29 the fstrJ helpers format the slot and
                        ' receive only the slot. Otherwise the fstrS helpers are used and also
                        ' receive the class number and 1.
                        If Define2.InClass2020(intClass).DDHH(intDay)(intHour).intHOPT(1) < 29 Then
                            strL(intDay) = fstrJL(Define2.InClass2020(intClass).DDHH(intDay)(intHour))
                            strT(intDay) = fstrJT(Define2.InClass2020(intClass).DDHH(intDay)(intHour))
                            strR(intDay) = fstrJR(Define2.InClass2020(intClass).DDHH(intDay)(intHour))
                            strJ(intDay) = fstrJJ(Define2.InClass2020(intClass).DDHH(intDay)(intHour))
                        Else
                            strL(intDay) = fstrSL(Define2.InClass2020(intClass).DDHH(intDay)(intHour), intClass, 1)
                            strT(intDay) = fstrST(Define2.InClass2020(intClass).DDHH(intDay)(intHour), intClass, 1)
                            strR(intDay) = fstrSR(Define2.InClass2020(intClass).DDHH(intDay)(intHour), intClass, 1)
                            strJ(intDay) = fstrSS(Define2.InClass2020(intClass).DDHH(intDay)(intHour), intClass, 1)
                        End If
                    Next intDay
                    ' gintCCflg gives each line a position from 1 to 4: index 1 for strL, 2 for
                    ' strT, 4 for strR and 3 for strJ. A line whose flag lies outside 1 to 4 is
                    ' left out. Two lines given the same position are both written at that
                    ' position, in the order they are checked here.
                    For intRow = 1 To 4
                        If gintCCflg(1) = intRow Then
                            ' Only the line in position 1 starts with the period label; the others
                            ' start with a blank field so the day columns stay aligned. If no line
                            ' is set to position 1, that period's label never appears.
                            If intRow = 1 Then
                                Write(intFileNo, Define.gstrHour(intHour))
                            Else
                                Write(intFileNo, " ")
                            End If
                            WriteLine(intFileNo, strL(1), strL(2), strL(3), strL(4), strL(5), strL(6), strL(7), strL(8), strL(9), strL(10), strL(11), strL(12))
                        End If
                        If gintCCflg(2) = intRow Then
                            If intRow = 1 Then
                                Write(intFileNo, Define.gstrHour(intHour))
                            Else
                                Write(intFileNo, " ")
                            End If
                            WriteLine(intFileNo, strT(1), strT(2), strT(3), strT(4), strT(5), strT(6), strT(7), strT(8), strT(9), strT(10), strT(11), strT(12))
                        End If
                        If gintCCflg(4) = intRow Then
                            If intRow = 1 Then
                                Write(intFileNo, Define.gstrHour(intHour))
                            Else
                                Write(intFileNo, " ")
                            End If
                            WriteLine(intFileNo, strR(1), strR(2), strR(3), strR(4), strR(5), strR(6), strR(7), strR(8), strR(9), strR(10), strR(11), strR(12))
                        End If
                        If gintCCflg(3) = intRow Then
                            If intRow = 1 Then
                                Write(intFileNo, Define.gstrHour(intHour))
                            Else
                                Write(intFileNo, " ")
                            End If
                            WriteLine(intFileNo, strJ(1), strJ(2), strJ(3), strJ(4), strJ(5), strJ(6), strJ(7), strJ(8), strJ(9), strJ(10), strJ(11), strJ(12))
                        End If
                    Next intRow
                Next intHour
                ' The total covers every day and period of this class and is reset before the next
                ' class.
                WriteLine(intFileNo, "合計時間", intTotal, " 時間")
                intTotal = 0
            Next intIdx
        End If
        FileClose(intFileNo)
        ' Once the file is closed, later errors no longer jump to L0 or WriteErr.
        On Error GoTo 0
        ' GBolTextFile decides whether the completion message printEnd is shown.
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        Exit Sub

WriteErr:

        Dim exWrite As Exception = Err.GetException()
        FileClose(intFileNo)
        Throw exWrite
L0:
        ' Only a failed FileOpen reaches this point. For errors 70, 68 and 71, Retry makes Resume
        ' run FileOpen again. Any other error, or Cancel, shows a message and ends the sub with
        ' nothing written.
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
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
    End Sub

    'クラスの授業時間割（HTML出力）
    Public Sub prnClsKekaDispH()
        ' HTML export: builds one page with an index of links at the top, one table for each
        ' chosen class whose gintPrnOptClass FLG is 1, and a second index at the bottom when more
        ' than ten classes were chosen.
        Dim intClsCount As Integer
        Dim intFileKind As Integer = -16
        Dim strPathName As String
        Dim intFileNo, intWidth, intLinkCnt, intClass, intD As Integer
        Dim strZoku As String
        Dim intTotal, intIdx As Integer
        Dim strFile As String
        Dim intDay As Integer
        Dim strDay() As String
        Dim intDD, intHour, intDH As Integer
        Dim strL(), strJ(), strT(), strR() As String
        Dim strDefName As String = "ClassJikan.html"

        strPathName = MainAndSub.fstrGetPathName(intFileKind, strDefName)
        If strPathName = "" Then
            Exit Sub
        End If

        intLetters = gintLetters
        If gintLetters = 6 Then
            intLetters = 99
        End If
        strFile = strPathName
        intFileNo = FreeFile()
        ' Only FileOpen is routed to L0. After On Error GoTo 0, any error while writing goes to
        ' the caller as an exception.
        On Error GoTo L0
        FileOpen(intFileNo, strFile, OpenMode.Output)
        On Error GoTo 0
        PrintLine(intFileNo, "<html>")
        PrintLine(intFileNo, "<head>")
        PrintLine(intFileNo, "<Title>＜クラスの授業時間割＞</Title>")
        PrintLine(intFileNo, "</head>")
        PrintLine(intFileNo, "<body>")
        ' The font size from gstrHTMLSize wraps the whole body and is repeated inside every cell.
        PrintLine(intFileNo, "<font size=""" & Define.gstrHTMLSize & """>")
        PrintLine(intFileNo, "<A NAME=""TOP""></A>")
        Print(intFileNo, "<p>＜クラスの授業時間割＞　<A href=""" & Define.gstrHTMLHome & """>戻る</A><br>")
        intLinkCnt = 0
        strZoku = ""
        ' The top index lists only the selected classes whose FLG is 1, as only those get a table.
        For intIdx = 1 To WKintPrnOptClass(0).iNum
            intClass = WKintPrnOptClass(intIdx).iNum
            ' intClsCount counts every chosen class, including those whose FLG is not 1, and later
            ' decides whether the bottom index is written.
            intClsCount = intClsCount + 1
            If gintPrnOptClass(intClass).FLG = 1 Then
            ' A new paragraph starts after ten links, or when strZoku1 differs from that of the
            ' previously linked class. For example, twelve classes sharing one strZoku1 give a
            ' paragraph of ten links and then one of two.
            If intLinkCnt >= 10 Or strZoku <> Define.Class_Renamed(intClass).strZoku1 Then
                PrintLine(intFileNo, "<p>")
                intLinkCnt = 0
            End If
            intLinkCnt = intLinkCnt + 1
            strZoku = Define.Class_Renamed(intClass).strZoku1
            Print(intFileNo, "<A href=""#" & Trim(Define.Class_Renamed(intClass).strName) & """>" & Trim(Define.Class_Renamed(intClass).strName) & "</A>　")
            End If
        Next intIdx
        PrintLine(intFileNo, "<br>")
        strDay = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        For intDay = 1 To Define.gintDay
            ' When gintPrintDATE is 1, gstrPrintDATE supplies the day labels instead of the names
            ' from gstrDay.
            If gintPrintDATE = 1 Then
                strDay(intDay) = gstrPrintDATE(intDay)
            Else
                ' fstrMoji receives intLetters, so a gintLetters of 6 reaches it as 99.
                strDay(intDay) = fstrMoji(Define.gstrDay(intDay), intLetters, 1)
            End If
        Next intDay
        ' 90 percent is split evenly over the days and truncated, beside the 5% period column.
        ' With 6 days each column gets 15%; with 7 days Int(12.857) gives 12%.
        intWidth = CInt(Int(90 / Define.gintDay))
        strL = New String(16) {}
        strJ = New String(16) {}
        strT = New String(16) {}
        strR = New String(16) {}
        For intIdx = 1 To WKintPrnOptClass(0).iNum
            intClass = WKintPrnOptClass(intIdx).iNum
            If gintPrnOptClass(intClass).FLG = 1 Then
                intTotal = 0
                ' When gintCColorFlg is 1, the heading colours the name with
                ' fstrRGBbColor(lngColor) and uses Print without a line end, and the PrintLine
                ' that follows ends that line.
                If Define.gintCColorFlg = 1 Then
                    ' The anchor name is the trimmed class name, which matches the href of the
                    ' index links.
                    Print(intFileNo, "<p><A NAME=""" & Trim(Define.Class_Renamed(intClass).strName) & """>クラス：　<font color=" & fstrRGBbColor(Define.Class_Renamed(intClass).lngColor) & ">" & Trim(Define.Class_Renamed(intClass).strName) & "</font></A> 　<A href=""#TOP"">TOPへ</A><br>　")
                Else
                    PrintLine(intFileNo, "<p><A NAME=""" & Trim(Define.Class_Renamed(intClass).strName) & """>クラス：　" & Trim(Define.Class_Renamed(intClass).strName) & "</A> 　<A href=""#TOP"">TOPへ</A><br>")
                End If
                PrintLine(intFileNo, " ")
                PrintLine(intFileNo, "<table border width=""95%""; cellpadding = ""4"" > ")
                PrintLine(intFileNo, "<tr>")
                PrintLine(intFileNo, "<td width=""5%""> </td>")
                For intD = 1 To Define.gintDay
                    PrintLine(intFileNo, "<td width=""" & intWidth & "%""><font size=""" & Define.gstrHTMLSize & """><center>" & Trim(strDay(intD)) & "</center></font></td>")
                Next intD
                PrintLine(intFileNo, "</tr>")
                For intHour = 1 To Define.gintHour
                    strL = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strJ = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strT = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strR = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    For intDD = 1 To Define.gintDay
                        intDH = (intDD - 1) * 8 + intHour
                        If Define2.InClass2020(intClass).DDHH(intDD)(intHour).intNum(0) >= 1 Then
                            intTotal = intTotal + 1
                        End If
                        ' Unlike the text export, there is no intHOPT check here: every slot goes
                        ' through the fstrJS..H helpers along with the class number and 1.
                        strL(intDD) = fstrJSLH(Define2.InClass2020(intClass).DDHH(intDD)(intHour), intClass, 1)
                        strT(intDD) = fstrJSTH(Define2.InClass2020(intClass).DDHH(intDD)(intHour), intClass, 1)
                        strR(intDD) = fstrJSRH(Define2.InClass2020(intClass).DDHH(intDD)(intHour), intClass, 1)
                        strJ(intDD) = fstrJJSSH(Define2.InClass2020(intClass).DDHH(intDD)(intHour), intClass, 1)
                    Next intDD
                    PrintLine(intFileNo, "<tr>")
                    PrintLine(intFileNo, "<td><font size=""" & Define.gstrHTMLSize & """><center>" & Trim(Define.gstrHour(intHour)) & "</center></font></td>")
                    For intD = 1 To Define.gintDay
                        Print(intFileNo, "<td><font size=""" & Define.gstrHTMLSize & """>")
                        ' gintCPflg only switches each line on when above 0. The order is fixed as
                        ' strL, strT, strR, strJ, and every shown line except strJ ends in <br>.
                        If gintCPflg(1) > 0 Then
                            Print(intFileNo, Trim(strL(intD)) & "<br>")
                        End If
                        If gintCPflg(2) > 0 Then
                            Print(intFileNo, Trim(strT(intD)) & "<br>")
                        End If
                        If gintCPflg(4) > 0 Then
                            Print(intFileNo, Trim(strR(intD)) & "<br>")
                        End If
                        If gintCPflg(3) > 0 Then
                            Print(intFileNo, Trim(strJ(intD)))
                        End If
                        PrintLine(intFileNo, "</font></td>")
                    Next intD
                    PrintLine(intFileNo, "</tr>")
                Next intHour
                PrintLine(intFileNo, "</table><p>")
                PrintLine(intFileNo, "<br><p>")
                intTotal = 0
            End If
        Next intIdx
        ' The bottom index repeats the top index, with the same FLG filter and the same grouping
        ' by ten links or by strZoku1.
        If intClsCount > 10 Then
            intLinkCnt = 0
            strZoku = ""
            For intIdx = 1 To WKintPrnOptClass(0).iNum
                intClass = WKintPrnOptClass(intIdx).iNum
                If gintPrnOptClass(intClass).FLG = 1 Then
                    If intLinkCnt >= 10 Or strZoku <> Define.Class_Renamed(intClass).strZoku1 Then
                        PrintLine(intFileNo, "<p>")
                        intLinkCnt = 0
                    End If
                    intLinkCnt = intLinkCnt + 1
                    strZoku = Define.Class_Renamed(intClass).strZoku1
                    Print(intFileNo, "<A href=""#" & Trim(Define.Class_Renamed(intClass).strName) & """>" & Trim(Define.Class_Renamed(intClass).strName) & "</A>　")
                End If
            Next intIdx
            PrintLine(intFileNo, "<br>")
        End If
        PrintLine(intFileNo, "</font>")
        PrintLine(intFileNo, "</body>")
        PrintLine(intFileNo, "</html>")
        FileClose(intFileNo)
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        Exit Sub
L0:
        ' Same handling as the text export: Retry on 70, 68 or 71 resumes at FileOpen, and any
        ' other case ends the sub after a message without writing the page.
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
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
    End Sub
End Module

' Writes a text file with each selected room's weekly timetable, using the path returned by
' fstrGetPathName. For each room listed in WKintPrnOptRoom whose gintPrnOptRoom flag is 1, it
' writes the room name, a row of day headings, and up to four rows per hour. Those rows hold cell
' text from fstrJSL, fstrJSC, fstrJST and fstrJJSS, ordered by gintRCflg. Each room ends with its
' count of occupied slots. Open errors show a message, and some offer a retry; write errors close
' the file and are rethrown.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module prin

    Public Sub prnRomKekaDispF()
        Dim i As String
        Dim ii As Integer
        Dim j, x, y, s As Integer
        Dim k, m, o As Integer
        Dim d As Integer

        i = fstrGetPathName(-8, "教室時間割.txt")

        ' An empty path writes nothing, and the sub returns without a message.
        If i = "" Then
        Else
            ' Sets intLetters from gintLetters, with 6 replaced by 99, before any cell text is
            ' built.
            intLetters = gintLetters
            If gintLetters = 6 Then intLetters = 99
            Dim logFILE As String = i
            j = FreeFile()
            ' Only FileOpen is covered by this handler; a Resume from ERR_PROC retries that open,
            ' and errors while writing close the file and go to the caller.
            On Error GoTo ERR_PROC
            FileOpen(j, logFILE, OpenMode.Output)
            On Error GoTo WriteErr

            WriteLine(j, "＜教室の授業時間割＞")

            Dim strDay(16) As String
            Dim strHour(16) As String
            Dim strSee(16) As String
            Dim strSub(16) As String

            Dim str(16) As String
            ' All seventeen headings start empty so that days past gintDay print as empty fields
            ' in the fixed twelve-column heading row.
            str(0) = "" : str(1) = "" : str(2) = "" : str(3) = "" : str(4) = "" : str(5) = "" : str(6) = "" : str(7) = ""
            str(8) = "" : str(9) = "" : str(10) = "" : str(11) = "" : str(12) = "" : str(13) = "" : str(14) = "" : str(15) = "" : str(16) = ""

            ' Element 0 of WKintPrnOptRoom holds the number of entries, and entries 1 onward hold
            ' room indices into Room, InRoom2020 and gintPrnOptRoom.
            For x = 1 To WKintPrnOptRoom(0).iNum
                s = WKintPrnOptRoom(x).iNum
                If gintPrnOptRoom(s).FLG = 1 Then
                    ' y counts the day and hour slots of this room whose intNum(0) is at least 1;
                    ' it is printed as the room total.
                    y = 0
                    WriteLine(j, " ") : WriteLine(j, "教室名", " " & Trim(Room(s).strName))
                    For m = 1 To gintDay
                        If gintCSVDATE = 1 Then
                            str(m) = gstrCSVDATE(m)
                        Else
                            str(m) = gstrDay(m)
                        End If
                    Next
                    ' Always prints twelve day columns, whatever gintDay is, so the file keeps a
                    ' fixed column count.
                    WriteLine(j, " ", str(1), str(2), str(3), str(4), str(5), str(6), str(7), str(8), str(9), str(10), str(11), str(12))
                    For m = 1 To gintHour
                        ' Cleared for every hour so that days beyond gintDay print as empty fields
                        ' rather than text from the previous hour.
                        For k = 0 To 16
                            strDay(k) = "" : strHour(k) = "" : strSub(k) = "" : strSee(k) = ""
                        Next
                        For d = 1 To gintDay
                            ii = (d - 1) * 8 + m
                            If InRoom2020(s).DDHH(d)(m).intNum(0) < 1 Then
                            Else
                                y += 1
                            End If
                            ' With Option Strict Off, the comparison combined with Or 1 is nonzero
                            ' in every case, so all four texts are built for each day.
                            If InRoom2020(s).DDHH(d)(m).intHOPT(1) < 14 * 2 + 1 Or 1 Then
                                strHour(d) = fstrJSL(InRoom2020(s).DDHH(d)(m), s, 2)
                                strSee(d) = fstrJSC(InRoom2020(s).DDHH(d)(m), s, 2)
                                strSub(d) = fstrJST(InRoom2020(s).DDHH(d)(m), s, 2)
                                strDay(d) = fstrJJSS(InRoom2020(s).DDHH(d)(m), s, 2)
                            End If
                        Next

                        ' o is the output position from 1 to 4, and gintRCflg(1) to gintRCflg(4)
                        ' give the positions of the hour, subject, see and day rows. For example,
                        ' if gintRCflg(2) = 1, the subject row comes first and begins with the
                        ' hour label gstrHour(m), while later rows begin with a blank field. Two
                        ' flags with the same value print both rows at that position, and a flag
                        ' outside 1 to 4 leaves its row out.
                        For o = 1 To 4

                            If gintRCflg(1) = o Then
                                If o = 1 Then Write(j, gstrHour(m)) Else Write(j, " ")
                                WriteLine(j, strHour(1), strHour(2), strHour(3), strHour(4), strHour(5), strHour(6), strHour(7), strHour(8), strHour(9), strHour(10), strHour(11), strHour(12))
                            End If
                            If gintRCflg(2) = o Then
                                If o = 1 Then Write(j, gstrHour(m)) Else Write(j, " ")
                                WriteLine(j, strSub(1), strSub(2), strSub(3), strSub(4), strSub(5), strSub(6), strSub(7), strSub(8), strSub(9), strSub(10), strSub(11), strSub(12))
                            End If
                            If gintRCflg(4) = o Then
                                If o = 1 Then Write(j, gstrHour(m)) Else Write(j, " ")
                                WriteLine(j, strSee(1), strSee(2), strSee(3), strSee(4), strSee(5), strSee(6), strSee(7), strSee(8), strSee(9), strSee(10), strSee(11), strSee(12))
                            End If
                            If gintRCflg(3) = o Then
                                If o = 1 Then Write(j, gstrHour(m)) Else Write(j, " ")
                                WriteLine(j, strDay(1), strDay(2), strDay(3), strDay(4), strDay(5), strDay(6), strDay(7), strDay(8), strDay(9), strDay(10), strDay(11), strDay(12))
                            End If
                        Next
                    Next m
                    WriteLine(j, "合計時間", y, " 時間")
                    y = 0
                End If
            Next
            FileClose(j)
            On Error GoTo 0
            ' The completion message appears only when GBolTextFile is True.
            If GBolTextFile = True Then
                MsgBox(printEnd, , "終了")
            End If
            Exit Sub

WriteErr:
            ' The exception is taken from Err before FileClose, so the closing call cannot replace
            ' what is rethrown.
            Dim exWrite As Exception = Err.GetException()
            FileClose(j)
            Throw exWrite

' For codes 70, 68 and 71, choosing Retry resumes at FileOpen. Every other choice or code exits
' without writing anything.
ERR_PROC:
            Select Case Err.Number
                Case 53
                    MsgBox("指定されたファイルが見つかりません。", vbExclamation, "エラー")
                Case 55
                    MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", vbExclamation, "エラー")
                Case 57
                    MsgBox("デバイス I/O エラーが起きました。", vbExclamation, "エラー")
                Case 61
                    MsgBox("ディスクの空き容量が不足しています。", vbExclamation, "エラー")
                Case 70
                    If MsgBox("ディスクに書き込みできません。", vbRetryCancel + vbCritical + vbQuestion, "エラー") = vbRetry Then Resume
                Case 68, 71
                    If MsgBox("ディスクの準備ができていません。", vbRetryCancel + vbCritical + vbQuestion, "エラー") = vbRetry Then Resume
                Case 75, 76
                    MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", vbExclamation, "エラー")
                Case Else
                    MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", vbExclamation, "エラー")
            End Select
            Exit Sub

        End If
    End Sub

End Module

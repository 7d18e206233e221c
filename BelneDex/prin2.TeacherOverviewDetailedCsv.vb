' Exports the teacher timetable as a comma-separated text file, with one block of rows per entry
' in WKPrnTable. It opens the output file, writes a heading, one or two header rows for days and
' periods, then for each entry up to four rows (lesson, class, room, and the x.sName text), each
' with one cell per day-period pair. Row order comes from the gintTCflg values, cell text comes
' from sPTEAJCRLT filling x, and the gintCSV* globals pick the name variant and cell marking. File
' and disk errors jump to L0, which shows a message, may retry, and closes the file.
Partial Module prin2

    '----- UPDATE 2014/10/07
    Public Sub prnTeaKekaRanFA()
        Dim strTEAKEKARAN As String
        Dim strBUF1 As String
        Dim strBUF2 As String
        Dim strBUF3 As String
        Dim intDAY As Integer
        Dim intPeriod As Integer
        Dim intNUM As Integer
        Dim intL As Integer
        Dim intFileNum As Integer
        Dim x As tblCRLTStar
        Dim strPathFileName As String

        Dim j As Integer
        Dim k As Integer
        Dim all As Integer

        Dim intTeaCls As Integer
        Dim intTCount As Integer

        Dim TMPARY As String
        Dim cAry(255) As String
        Dim intCount2 As Integer
        Dim intCount1 As Integer
        Dim tmpArray() As String        'カンマ区切り・重複束縛対応
        Dim i As Integer

        Dim intPRN As Integer
        Dim intTEAOPTPRNFLG As Integer

        x = Nothing
        intTCount = 0
        intTEAOPTPRNFLG = 2

        '20210509 詳細設定による印刷対象先生を使用する/しないに従う
        intTeaCls = -8
        strPathFileName = "先生一覧.txt"
        ' intTeaCls is first passed as -8 together with the file name to get the output path; the
        ' same variable is reused later as the teacher index.
        strTEAKEKARAN = fstrGetPathName(intTeaCls, strPathFileName)

        ' An empty path ends the routine before any file is opened, so the error handler never
        ' runs for this case.
        If strTEAKEKARAN = "" Then
            Exit Sub
        End If
        ' This runs before the loop below reads WKPrnTable, so its call order matters.
        Call sPTEAJCount(WKintPrnOptTeach)
        intLetters = gintLetters
        ' A letter setting of 6 is turned into 99 before it is passed as the length argument to
        ' every fstrMoji call below.
        If gintLetters = 6 Then
            intLetters = 99
        End If


        '１．ファイルオープン（使用するファイル番号が勝手に決まる）
        intFileNum = FreeFile()
        strBUF1 = strTEAKEKARAN
        ' From here on, any runtime error, including one inside the write loops, jumps to L0 with
        ' the file possibly still open.
        On Error GoTo L0

        ''結果先生別一覧
        Call FileOpen(intFileNum, strBUF1, OpenMode.Output)

        WriteLine(intFileNum, "＜先生の授業時間割一覧＞") '見出し

        'タイトル印刷
        ReDim cAry(255)
        ' The array is reset to 256 empty strings so that only the first-period column of each day
        ' gets a label.
        cAry = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        For intDAY = 1 To gintDay
            If gintCSVDATE = 1 Then
                ' The label goes to index 1 + (day-1) * periods per day; with 6 periods, days 1, 2
                ' and 3 land at 1, 7 and 13, and the other columns stay blank.
                cAry(1 + (intDAY - 1) * gintHour) = gstrCSVDATE(intDAY)
            Else
                cAry(1 + (intDAY - 1) * gintHour) = gstrDay(intDAY)
            End If
        Next

        ' The day label row is only written when gintOBIFLG is zero or less. The leading space
        ' fills the column that holds teacher names in the data rows.
        If gintOBIFLG <= 0 Then
            Write(intFileNum, " ")
            For intDAY = 1 To gintDay * gintHour
                Write(intFileNum, cAry(intDAY))
            Next intDAY
            WriteLine(intFileNum, "")
        End If

        ReDim cAry(255)
        cAry = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
        ' The second header row also starts with a blank first cell, so its period columns line up
        ' with the data cells.
        Write(intFileNum, " ")
        For intDAY = 1 To gintDay
            For intPeriod = 1 To gintHour
                ' When gintOBIFLG is positive, each column shows its gintobiNum value instead of a
                ' period label, and values below 1 are written as a single space.
                If gintOBIFLG > 0 Then
                    intPRN = gintobiNum(intDAY, intPeriod)
                    If 1 <= intPRN Then
                        Write(intFileNum, CStr(intPRN))
                    Else
                        Write(intFileNum, " ")
                    End If
                Else
                    Write(intFileNum, gstrHour(intPeriod))
                End If
            Next intPeriod
        Next

        WriteLine(intFileNum, "")

        ' Index 0 of WKPrnTable holds the number of entries, and entries 1 to that count are
        ' printed; if it is 0 or less, only the headings are written.
        If WKPrnTable(0).iNum > 0 Then 'WKPrnTable(0).iNum = 先生リストの累積値????
            For j = 1 To WKPrnTable(0).iNum
                intTCount = intTCount + 1
                ' Each entry's iNum is used as the index into Teach for the name and the per-slot
                ' iOPT values.
                intTeaCls = WKPrnTable(j).iNum
                ' k is the output position. A row type n is written at position k when
                ' gintTCflg(n) equals k, so a type whose flag is outside 1 to 4 is never written.
                ' If several flags share one k, the order is lesson, class, room, then x.sName.
                For k = 1 To 4
                    If gintTCflg(1) = k Then
                        ' Only the row written first (k = 1), and only when the entry's iCNT is 1,
                        ' carries the trimmed teacher name; every other row starts with sPH alone.
                        If k = 1 And WKPrnTable(j).iCNT = 1 Then
                            Write(intFileNum, sPH & Trim(Teach(intTeaCls).strName))
                        Else
                            Write(intFileNum, sPH)
                        End If
                        For intDAY = 1 To gintDay
                            For intPeriod = 1 To gintHour
                                ' sPTEAJCRLT fills x for this day and period, and the row then
                                ' reads x.intL, x.intC, x.intR or x.sName from it.
                                Call sPTEAJCRLT(intDAY, intPeriod, WKPrnTable(j), x)
                                ' gintCSVRYAKU values 0, 1 and 2 choose strName, strName1 or
                                ' strName2 of the lesson, and the class and room rows below follow
                                ' the same rule.
                                Select Case gintCSVRYAKU
                                    Case 0
                                        strBUF1 = fstrMoji(Lesson(x.intL).strName, intLetters, 1)
                                    Case 1
                                        strBUF1 = fstrMoji(Lesson(x.intL).strName1, intLetters, 1)
                                    Case 2
                                        strBUF1 = fstrMoji(Lesson(x.intL).strName2, intLetters, 1)
                                End Select
                                ' With gintCSVKome set, a slot whose teacher iOPT.iNM value is
                                ' above 89 is written as sPH plus ※ whatever its lesson is. Any
                                ' other non-empty text gets sPH in front, and empty cells stay
                                ' empty.
                                If gintCSVKome > 0 Then
                                    If Teach(intTeaCls).iOPT.iNM(intDAY, intPeriod) > 89 Then
                                        strBUF1 = sPH & "※"
                                    Else
                                        If strBUF1 <> "" Then
                                            strBUF1 = sPH & strBUF1
                                        End If
                                    End If
                                End If
                                Write(intFileNum, strBUF1)
                            Next intPeriod
                        Next intDAY
                        WriteLine(intFileNum, "")
                    End If
                    ' The class row has the same layout as the lesson row, but takes its name from
                    ' Class_Renamed through x.intC.
                    If gintTCflg(2) = k Then
                        If k = 1 And WKPrnTable(j).iCNT = 1 Then
                            Write(intFileNum, sPH & Trim(Teach(intTeaCls).strName))
                        Else
                            Write(intFileNum, sPH)
                        End If
                        For intDAY = 1 To gintDay
                            For intPeriod = 1 To gintHour
                                Call sPTEAJCRLT(intDAY, intPeriod, WKPrnTable(j), x)
                                Select Case gintCSVRYAKU
                                    Case 0
                                        strBUF2 = fstrMoji(Class_Renamed(x.intC).strName, intLetters, 1)
                                    Case 1
                                        strBUF2 = fstrMoji(Class_Renamed(x.intC).strName1, intLetters, 1)
                                    Case 2
                                        strBUF2 = fstrMoji(Class_Renamed(x.intC).strName2, intLetters, 1)
                                End Select
                                If gintCSVKome > 0 Then
                                    If Teach(intTeaCls).iOPT.iNM(intDAY, intPeriod) > 89 Then
                                        strBUF2 = sPH & "※"
                                    Else
                                        If strBUF2 <> "" Then
                                            strBUF2 = sPH & strBUF2
                                        End If
                                    End If
                                End If
                                Write(intFileNum, strBUF2)
                            Next intPeriod
                        Next intDAY
                        WriteLine(intFileNum, "")
                    End If
                    ' The room row is checked third, before the x.sName row, so when gintTCflg(4)
                    ' and gintTCflg(3) are equal, room comes first in the file.
                    If gintTCflg(4) = k Then
                        If k = 1 And WKPrnTable(j).iCNT = 1 Then
                            Write(intFileNum, sPH & Trim(Teach(intTeaCls).strName))
                        Else
                            Write(intFileNum, sPH)
                        End If
                        For intDAY = 1 To gintDay
                            For intPeriod = 1 To gintHour
                                Call sPTEAJCRLT(intDAY, intPeriod, WKPrnTable(j), x)
                                'UPDATE 2013/04/11 メニューの指導方法①②③の順③②①により変更
                                Select Case gintCSVRYAKU
                                    Case 0
                                        strBUF3 = fstrMoji(Room(x.intR).strName, intLetters, 1)
                                    Case 1
                                        strBUF3 = fstrMoji(Room(x.intR).strName1, intLetters, 1)
                                    Case 2
                                        strBUF3 = fstrMoji(Room(x.intR).strName2, intLetters, 1)
                                End Select
                                If gintCSVKome > 0 Then
                                    If Teach(intTeaCls).iOPT.iNM(intDAY, intPeriod) > 89 Then
                                        strBUF3 = sPH & "※"
                                    Else
                                        If strBUF3 <> "" Then
                                            strBUF3 = sPH & strBUF3
                                        End If
                                    End If
                                End If
                                Write(intFileNum, strBUF3)
                            Next intPeriod
                        Next intDAY
                        WriteLine(intFileNum, "")
                    End If
                    ' This row has no name variant choice, because it always uses x.sName from
                    ' sPTEAJCRLT. The ※ marking still applies.
                    If gintTCflg(3) = k Then
                        If k = 1 And WKPrnTable(j).iCNT = 1 Then
                            Write(intFileNum, sPH & Trim(Teach(intTeaCls).strName))
                        Else
                            Write(intFileNum, sPH)
                        End If
                        For intDAY = 1 To gintDay
                            For intPeriod = 1 To gintHour
                                Call sPTEAJCRLT(intDAY, intPeriod, WKPrnTable(j), x)
                                ' strBUF2 is reused here. Any value it held from the class row is
                                ' overwritten for every cell.
                                strBUF2 = fstrMoji(x.sName, intLetters, 1)
                                If gintCSVKome > 0 Then
                                    If Teach(intTeaCls).iOPT.iNM(intDAY, intPeriod) > 89 Then
                                        strBUF2 = sPH & "※"
                                    Else
                                        If strBUF2 <> "" Then
                                            strBUF2 = sPH & strBUF2
                                        End If
                                    End If
                                End If
                                Write(intFileNum, strBUF2)
                            Next intPeriod
                        Next intDAY
                        WriteLine(intFileNum, "")
                    End If
                Next k
            Next j
        End If

        ' The file is closed before the completion message, so the file is complete by the time
        ' the message appears.
        FileClose(intFileNum)

        ' A completion message is shown only when GBolTextFile is True; otherwise the routine
        ' returns without any notice.
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub
' Each error number gets its own message box, and after the Select the file is closed whether or
' not anything was written.
L0:
        con("error")
        '   エラーであればエラーメッセージ出力して終了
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
                ' Style 18 is Abort/Retry/Ignore with the critical icon. Choosing Retry runs
                ' Resume, which re-executes the statement that failed; any other answer falls
                ' through to closing the file.
                If MsgBox("ディスクに書き込みできません。", 18, "エラー") = vbRetry Then
                    Resume
                End If
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", 18, "エラー") = vbRetry Then
                    Resume
                End If
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
        ' Error trapping is turned off before FileClose so that a close failure, such as when the
        ' open itself failed, does not re-enter the handler.
        On Error Resume Next
        FileClose(intFileNum)

    End Sub

End Module

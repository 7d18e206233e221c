' Writes the class timetable list to a comma-delimited text file chosen by the user. The file
' holds a title record, an optional day-label record and a period or band-number record. After
' those, each entry of WKPrnTable gets up to four records giving the lesson, teacher, room and
' coordinator name for every day and period slot. sPCLSJCount runs with WKintPrnOptClass before
' any output, and sPCLSJCRLT fills one shared tblCRLTStar per slot, which each record loop then
' reads. gintCCflg decides which of the four records appear and in what order, and file errors go
' to one handler that reports them and, for some codes, writes the whole file again.
Option Strict Off
Option Explicit On
Partial Module prin2
    Public Sub prnClsKekaRanFA()

        '-------------------------------------------------------------------------------
        '機能      :クラスの授業時間割を出力する
        '
        '返り値    :なし
        '
        '機能説明　:クラスの授業時間割を出力する
        '
        '備考      :
        '
        '-------------------------------------------------------------------------------

        Dim SaveFileName As String
        Dim fnum As Integer
        Dim strw As String
        Dim intCL As Integer
        Dim intD As Integer
        Dim typCOM As tblCRLTStar
        Dim FN As Integer
        Dim strw1 As String
        Dim strw2 As String
        Dim strw3 As String
        Dim strw4 As String
        Dim intErrNo As Integer

        ' typCOM is a single instance reused for every slot; each sPCLSJCRLT call overwrites it,
        ' so its fields describe only the slot most recently requested.
        typCOM = New tblCRLTStar

        FN = -8
        strw4 = "クラス一覧.txt"
        SaveFileName = fstrGetPathName(FN, strw4)
        ' An empty path ends the routine before any file is opened or any message is shown.
        If SaveFileName = "" Then
            Exit Sub
        End If

        Call sPCLSJCount(WKintPrnOptClass)
        intLetters = gintLetters
        If gintLetters = 6 Then
            intLetters = 99
        End If

        strw = SaveFileName
' Retry in the error handler resumes here, so a fresh file number is taken and the file is
' reopened in Output mode, which empties it and rewrites every record from the title onward.
SaveRetry:
        fnum = FreeFile
        ' The handler stays active through every later write and close, so a failure partway
        ' through the records also lands in SaveErrHandler.
        On Error GoTo SaveErrHandler
        FileOpen(fnum, SaveFileName, OpenMode.Output)


        Dim intII As Integer
        Dim WSTR() As String
        Dim YCNT As Integer
        Dim DCNT As Integer
        Dim R1 As Integer
        Dim C As Integer
        Dim powR As Integer
        Dim strName As String

        'タイトルを書き込む------------------------------------------------------------------------------------------------------------------------
        WriteLine(fnum, "＜クラスの授業時間割一覧＞")

        '時間割の罫線の上の時間目と曜日を書き込む------------------------------------------------------------------------------------------------------------------------
        ReDim WSTR(255)
        ' Slots without a day label stay empty, so only the first period column of each day
        ' carries text; for example, with gintHour 6, day 2 goes to index 7 and indexes 8 to 12
        ' stay blank. gintDay * gintHour must not exceed 239, the highest index of this array.
        WSTR = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        For DCNT = 1 To gintDay
            ' A gintCSVDATE of 1 takes date strings from gstrCSVDATE instead of weekday names from
            ' gstrDay.
            If gintCSVDATE = 1 Then
                WSTR(1 + (DCNT - 1) * gintHour) = gstrCSVDATE(DCNT)
            Else
                WSTR(1 + (DCNT - 1) * gintHour) = gstrDay(DCNT)
            End If
        Next
        ' The day-label record is written only when gintOBIFLG is zero or less; with bands on, the
        ' file goes straight from the title to the band-number record.
        If Not (gintOBIFLG > 0) Then
            ' Write emits quoted, comma-separated fields and WriteLine ends the record; this
            ' leading blank field lines the labels up with the class-name column of later records.
            Write(fnum, " ")
            For YCNT = 1 To gintDay * gintHour
                Write(fnum, WSTR(YCNT))
            Next
            WriteLine(fnum, "")
        End If
        WSTR = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        Write(fnum, " ")  '行頭の罫線分１ブランクを空ける


        For DCNT = 1 To gintDay
            For YCNT = 1 To gintHour


                ' With gintOBIFLG set, each slot shows its band number from gintobiNum, or a
                ' single blank when that number is zero or less; otherwise each slot shows the
                ' period label gstrHour(YCNT), repeated for every day.
                If gintOBIFLG > 0 Then
                    C = gintobiNum(DCNT, YCNT)
                    If C > 0 Then
                        Write(fnum, CStr(C))
                    Else
                        Write(fnum, " ")
                    End If

                Else
                    Write(fnum, gstrHour(YCNT))
                End If

            Next
        Next

        'OPT1
        'FA:2行目で改行
        'PM:改行不要
        WriteLine(fnum, "")
        '--------------------------------------------------------------
        If WKPrnTable(0).iNum > 0 Then
            For R1 = 1 To WKPrnTable(0).iNum
                intCL = WKPrnTable(R1).iNum

                ' powR is the output position 1 to 4, and each block writes its record when its
                ' gintCCflg entry equals the current position: index 1 places the lesson, 2 the
                ' teacher, 4 the room and 3 the coordinator. For example, gintCCflg(2)=1 and
                ' gintCCflg(1)=2 give teacher then lesson. A value outside 1 to 4 suppresses that
                ' record, and equal values print both records at that position in block order.
                For powR = 1 To 4  '教師,科目,教室
                    If gintCCflg(1) = powR Then

                        ' The class name appears only on the record in position 1 and only when
                        ' the row's iCNT is 1; every other record starts with sPH alone so its
                        ' columns still line up.
                        If powR = 1 And WKPrnTable(R1).iCNT = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(intCL).strName))
                        Else
                            Write(fnum, sPH)
                        End If

                        For DCNT = 1 To gintDay
                            For YCNT = 1 To gintHour
                                ' Fills typCOM for this day, period and row; the lesson, teacher
                                ' and room indexes read next come from it.
                                sPCLSJCRLT(DCNT, YCNT, WKPrnTable(R1), typCOM)

                                ' gintCSVRYAKU picks the name field printed (0 strName, 1
                                ' strName1, 2 strName2), and fstrMoji then shortens it according
                                ' to gintLetters.
                                Select Case gintCSVRYAKU
                                    Case 0
                                        strw1 = fstrMoji(Lesson(typCOM.intL).strName, gintLetters, 1)
                                    Case 1
                                        strw1 = fstrMoji(Lesson(typCOM.intL).strName1, gintLetters, 1)
                                    Case 2
                                        strw1 = fstrMoji(Lesson(typCOM.intL).strName2, gintLetters, 1)
                                End Select

                                ' Only non-empty names get the sPH prefix, so a slot with no name
                                ' stays an empty field.
                                If strw1 <> "" Then
                                    strw1 = sPH & strw1
                                End If
                                Write(fnum, strw1)
                            Next
                        Next
                        WriteLine(fnum, "")
                    End If
                    If gintCCflg(2) = powR Then

                        If powR = 1 And WKPrnTable(R1).iCNT = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(intCL).strName))
                        Else
                            Write(fnum, sPH)
                        End If

                        For DCNT = 1 To gintDay
                            For YCNT = 1 To gintHour
                                sPCLSJCRLT(DCNT, YCNT, WKPrnTable(R1), typCOM)

                                Select Case gintCSVRYAKU
                                    Case 0
                                        strw2 = fstrMoji(Teach(typCOM.intT).strName, gintLetters, 1)
                                    Case 1
                                        strw2 = fstrMoji(Teach(typCOM.intT).strName1, gintLetters, 1)
                                    Case 2
                                        strw2 = fstrMoji(Teach(typCOM.intT).strName2, gintLetters, 1)
                                End Select

                                If strw2 <> "" Then
                                    strw2 = sPH & strw2
                                End If
                                Write(fnum, strw2)
                            Next
                        Next
                        WriteLine(fnum, "")
                    End If
                    If gintCCflg(4) = powR Then

                        If powR = 1 And WKPrnTable(R1).iCNT = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(intCL).strName))
                        Else
                            Write(fnum, sPH)
                        End If
                        For DCNT = 1 To gintDay
                            For YCNT = 1 To gintHour
                                sPCLSJCRLT(DCNT, YCNT, WKPrnTable(R1), typCOM)


                                Select Case gintCSVRYAKU
                                    Case 0
                                        strw3 = fstrMoji(Room(typCOM.intR).strName, gintLetters, 1)
                                    Case 1
                                        strw3 = fstrMoji(Room(typCOM.intR).strName1, gintLetters, 1)
                                    Case 2
                                        strw3 = fstrMoji(Room(typCOM.intR).strName2, gintLetters, 1)
                                End Select

                                If strw3 <> "" Then
                                    strw3 = sPH & strw3
                                End If
                                Write(fnum, strw3)
                            Next
                        Next
                        WriteLine(fnum, "")
                    End If
                    ' Output position is checked against gintCCflg(3) here, after the room record,
                    ' so when two flags share a position the coordinator record comes last.
                    If gintCCflg(3) = powR Then
                        '授業コーディネータの記入
                        If powR = 1 And WKPrnTable(R1).iCNT = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(intCL).strName))
                        Else
                            Write(fnum, sPH)
                        End If
                        For DCNT = 1 To gintDay
                            For YCNT = 1 To gintHour
                                sPCLSJCRLT(DCNT, YCNT, WKPrnTable(R1), typCOM)

                                ' Coordinator text comes straight from typCOM.sName, so
                                ' gintCSVRYAKU has no effect on this record.
                                strName = fstrMoji(typCOM.sName, gintLetters, 1)

                                If strName <> "" Then
                                    strName = sPH & strName
                                End If
                                Write(fnum, strName)
                            Next
                        Next
                        WriteLine(fnum, "")
                    End If
                Next powR
            Next R1
        End If
        FileClose(fnum)
        ' The completion message depends on GBolTextFile; the file has already been written and
        ' closed either way.
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        ' Leaves before the label so normal completion never runs the error handler.
        Exit Sub
SaveErrHandler:
        ' The number is saved first because the following On Error statement clears Err; Resume
        ' Next then lets FileClose run even if the file never opened.
        intErrNo = Err.Number
        On Error Resume Next
        FileClose(fnum)
        ' Codes 70, 68 and 71 offer Retry, which resumes at SaveRetry; every other code, and
        ' Cancel, only shows the message and lets the routine end with the file closed.
        Select Case intErrNo
            Case 53
                strw = "指定されたファイルが見つかりません。"
                MsgBox(strw, MsgBoxStyle.Exclamation, "エラー")
            Case 55
                strw = "指定されたファイルが使用中か、指定したフォルダが見つかりません。"
                MsgBox(strw, MsgBoxStyle.Exclamation, "エラー")
            Case 57
                strw = "デバイス I/O エラーが起きました。"
                MsgBox(strw, MsgBoxStyle.Exclamation, "エラー")
            Case 61
                strw = "ディスクの空き容量が不足しています。"
                MsgBox(strw, MsgBoxStyle.Exclamation, "エラー")
            Case 70
                strw = "ディスクに書き込みできません。"
                If MsgBox(strw, MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume SaveRetry
            Case 68, 71
                strw = "ディスクの準備ができていません。"
                If MsgBox(strw, MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume SaveRetry
            Case 75, 76
                strw = "パスまたはフォルダが無効です。ディスクに書き込みできません。"
                MsgBox(strw, MsgBoxStyle.Exclamation, "エラー")
            Case Else
                strw = "保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。"
                MsgBox(strw, MsgBoxStyle.Exclamation, "エラー")
        End Select


    End Sub

End Module

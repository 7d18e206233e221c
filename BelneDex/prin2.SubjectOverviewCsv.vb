' Exports the selected subjects' timetable as comma-separated text to a file picked through
' fstrGetPathName, in one of two layouts. prnLsnKekaRanF writes rows per subject with one column
' per day-period slot, and prnLsnKekaRanTF writes rows per slot with one column per subject. Both
' read the same shared state: the selection list WKintPrnOptLesson (count at index 0, subject
' indices from 1), the cell data in InLesson2020, the day and period labels, and gintLCflg.
' gintLCflg sets which of four detail rows appear and in what order. Each cell's intHOPT(1) picks
' a fstrJ* or fstrS* formatter, and both routines share the same file-error handling.
Option Strict Off
Option Explicit On

Partial Module prin2

    Public Sub prnLsnKekaRanF()

        Dim i As String

        Dim fuairu As Integer
        Dim bufjs As String
        Dim retry As Short
        Dim j As Integer
        Dim day As Integer

        ' An empty path means no file was chosen, so the export stops before any file is opened or
        ' any shared value is changed.
        i = fstrGetPathName(-8, "科目一覧.txt")

        If i = "" Then Exit Sub

        ' intLetters is shared state set before any cell is formatted. It copies gintLetters,
        ' except that 6 becomes 99.
        intLetters = gintLetters
        If gintLetters = 6 Then intLetters = 99

        Dim bagumi, hour As Integer
        bufjs = i
        ' FreeFile gives an unused file number. The error trap is armed only after this, so any
        ' failure from the open onward goes to ErrHandler, which closes this number.
        fuairu = FreeFile()
        On Error GoTo ErrHandler
        FileOpen(fuairu, bufjs, OpenMode.Output)
        ' Write emits comma-separated fields with strings quoted, and WriteLine also ends the
        ' record. Each run of Write calls closed by a WriteLine below therefore forms one CSV row.
        WriteLine(fuairu, "＜科目の授業時間割一覧＞")

        ' kei holds the day-label row at indices 1 to gintDay*gintHour. That product must stay
        ' within 255, or the index raises an error that ends in the Case Else message.
        Dim sss, kei(255) As String
        Dim bunkat, abc As Integer

        For j = 0 To 255
            kei(j) = ""
        Next

        ' Each day's label goes in the first slot of its block. For example, with 5 days and 6
        ' periods, labels land at 1, 7, 13, 19 and 25, and every other slot stays empty.
        For day = 1 To gintDay
            If gintCSVDATE = 1 Then
                kei(1 + (day - 1) * gintHour) = gstrCSVDATE(day)
            Else
                kei(1 + (day - 1) * gintHour) = gstrDay(day)
            End If
        Next

        ' The day-label row is written only when gintOBIFLG is not positive; otherwise the
        ' numbered row below is the only header. The leading blank field sits above the
        ' subject-name column.
        If Not gintOBIFLG > 0 Then
            Write(fuairu, " ")
            For bagumi = 1 To gintDay * gintHour
                Write(fuairu, kei(bagumi))
            Next
            WriteLine(fuairu, "")
        End If

        For j = 0 To 255
            kei(j) = ""
        Next

        Write(fuairu, " ")

        Dim kn, k, tH, tD, hhh As String

        ' The second header row has one field per slot, in the same day-major order as the data
        ' rows. It holds the gintobiNum value (blank when zero or less) or the period name.
        For day = 1 To gintDay
            For hour = 1 To gintHour

                If gintOBIFLG > 0 Then
                    bagumi = gintobiNum(day, hour)
                    If bagumi > 0 Then
                        Write(fuairu, CStr(bagumi))
                    Else
                        Write(fuairu, " ")
                    End If
                Else
                    Write(fuairu, gstrHour(hour))
                End If

            Next
        Next
        WriteLine(fuairu, "")

        ' When the selection count at index 0 is zero, no data rows follow and the file holds only
        ' the title and headers.
        If WKintPrnOptLesson(0).iNum > 0 Then
            For bunkat = 1 To WKintPrnOptLesson(0).iNum
                bagumi = WKintPrnOptLesson(bunkat).iNum

                ' abc is the output position 1 to 4. Each detail kind is written at the position
                ' stored in its gintLCflg entry, so the flags set the row order. A kind whose flag
                ' lies outside 1 to 4 is never written, and kinds sharing a position come out in
                ' the order checked here: entries 1, 2, 4, then 3.
                For abc = 1 To 4
                    If gintLCflg(1) = abc Then

                        ' Only the row at position 1 carries the subject name after sPH; later
                        ' rows carry sPH alone. If no flag equals 1, the subject's name does not
                        ' appear in the file.
                        If abc = 1 Then
                            Write(fuairu, sPH & Trim(Lesson(bagumi).strName))
                        Else
                            Write(fuairu, sPH)
                        End If

                        For day = 1 To gintDay
                            For hour = 1 To gintHour
                                ' A cell whose intHOPT(1) is below 29 is formatted by fstrJT.
                                ' Otherwise fstrST also receives the subject index and 3. The
                                ' other three kinds use the same split.
                                If InLesson2020(bagumi).DDHH(day)(hour).intHOPT(1) < 29 Then
                                    k = fstrJT(InLesson2020(bagumi).DDHH(day)(hour))
                                Else
                                    k = fstrST(InLesson2020(bagumi).DDHH(day)(hour), bagumi, 3)
                                End If
                                Write(fuairu, k)
                            Next
                        Next
                        WriteLine(fuairu, "")

                    End If

                    ' Same row shape as above, with cell text from fstrJC or fstrSC.
                    If gintLCflg(2) = abc Then

                        If abc = 1 Then
                            Write(fuairu, sPH & Trim(Lesson(bagumi).strName))
                        Else
                            Write(fuairu, sPH)
                        End If

                        For day = 1 To gintDay
                            For hour = 1 To gintHour
                                If InLesson2020(bagumi).DDHH(day)(hour).intHOPT(1) < 29 Then
                                    sss = fstrJC(InLesson2020(bagumi).DDHH(day)(hour))
                                Else
                                    sss = fstrSC(InLesson2020(bagumi).DDHH(day)(hour), bagumi, 3)
                                End If
                                Write(fuairu, sss)
                            Next
                        Next
                        WriteLine(fuairu, "")

                    End If

                    ' Same row shape, with cell text from fstrJR or fstrSR; gintLCflg(4) is
                    ' checked before gintLCflg(3).
                    If gintLCflg(4) = abc Then

                        If abc = 1 Then
                            Write(fuairu, sPH & Trim(Lesson(bagumi).strName))
                        Else
                            Write(fuairu, sPH)
                        End If

                        For day = 1 To gintDay
                            For hour = 1 To gintHour

                                If InLesson2020(bagumi).DDHH(day)(hour).intHOPT(1) < 29 Then
                                    kn = fstrJR(InLesson2020(bagumi).DDHH(day)(hour))
                                Else
                                    kn = fstrSR(InLesson2020(bagumi).DDHH(day)(hour), bagumi, 3)
                                End If

                                Write(fuairu, kn)
                            Next
                        Next
                        WriteLine(fuairu, "")
                    End If

                    ' Checked last, so at a position shared with another kind this row comes after
                    ' it. Cell text comes from fstrJJ or fstrSS.
                    If gintLCflg(3) = abc Then

                        If abc = 1 Then
                            Write(fuairu, sPH & Trim(Lesson(bagumi).strName))
                        Else
                            Write(fuairu, sPH)
                        End If

                        For day = 1 To gintDay
                            For hour = 1 To gintHour

                                If InLesson2020(bagumi).DDHH(day)(hour).intHOPT(1) < 29 Then
                                    kn = fstrJJ(InLesson2020(bagumi).DDHH(day)(hour))
                                Else
                                    kn = fstrSS(InLesson2020(bagumi).DDHH(day)(hour), bagumi, 3)
                                End If

                                Write(fuairu, kn)
                            Next
                        Next
                        WriteLine(fuairu, "")

                    End If

                Next
            Next
        End If
        ' The file is closed on success in every case; the completion message appears only when
        ' GBolTextFile is True.
        FileClose(fuairu)
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub

' The file is closed after the message. Only codes 70, 68 and 71 offer Retry. Every other
' code ends the export after one message.
ErrHandler:
        ' Resume re-runs the statement that failed, so Retry repeats the open or write in place.
        ' Cancel drops out of the Select like the other cases.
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
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
        ' Resume Next keeps an error raised by this close from re-entering the handler.
        On Error Resume Next
        FileClose(fuairu)

    End Sub

    ''' <summary>
    ''' Transposed layout with one header row of subject names. Then, for every day and period, up
    ''' to four rows follow, each starting with a slot label and holding one field per selected
    ''' subject.
    ''' </summary>
    Public Sub prnLsnKekaRanTF()

        Dim i As String

        Dim fuairu As Integer
        Dim bufjs As String
        Dim retry As Short
        Dim kkk, ii, i4, hhh As Integer

        ' The same path choice, early exit on an empty path, and intLetters setup as in
        ' prnLsnKekaRanF.
        i = fstrGetPathName(-8, "科目一覧.txt")

        If i = "" Then Exit Sub

        intLetters = gintLetters
        If gintLetters = 6 Then intLetters = 99

        Dim j As Integer

        Dim kugiri, day, hour As Integer
        Dim pp As Integer
        bufjs = i
        fuairu = FreeFile()
        On Error GoTo ErrHandler
        FileOpen(fuairu, bufjs, OpenMode.Output)
        WriteLine(fuairu, "＜科目の授業時間割一覧＞")

        Dim ss, kn, k, tH, tD As String

        ' The header starts with a label field, then sPH and the trimmed name of each selected
        ' subject in selection order. These columns line up with the cell fields written per slot
        ' below.
        Write(fuairu, "科目名 ")

        For kkk = 1 To WKintPrnOptLesson(0).iNum
            j = WKintPrnOptLesson(kkk).iNum

            Write(fuairu, sPH & Trim(Lesson(j).strName))
        Next
        WriteLine(fuairu, "")

        ' Slots are walked day-major. For example, 5 days and 6 periods give 30 slot groups, each
        ' holding as many rows as there are gintLCflg entries equal to 1 to 4.
        For day = 1 To gintDay
            For hour = 1 To gintHour

                ii = day : hhh = hour

                pp = (ii - 1) * 8 + hhh

                ' i4 is the output position, as abc is in prnLsnKekaRanF. Each detail kind is
                ' written at its gintLCflg position and checked in the order 1, 2, 4, 3.
                For i4 = 1 To 4

                    If gintLCflg(1) = i4 Then

                        ' Only the position-1 row gets a label. With gintOBIFLG set, the label is
                        ' the gintobiNum value when positive. Otherwise it is the date or day name
                        ' joined to the period name by a space. All other rows get a single blank.
                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, hhh) > 0 And i4 = 1 Then
                                tH = CStr(gintobiNum(ii, hhh))
                            Else
                                tH = " "
                            End If
                        Else
                            If i4 = 1 Then
                                If gintCSVDATE = 1 Then
                                    tH = Trim(gstrCSVDATE(day)) & " " & Trim(gstrHour(hour))
                                Else
                                    tH = Trim(gstrDay(day)) & " " & Trim(gstrHour(hour))
                                End If
                            Else
                                tH = " "
                            End If
                        End If

                        Write(fuairu, tH)

                        If WKintPrnOptLesson(0).iNum > 0 Then
                            For kkk = 1 To WKintPrnOptLesson(0).iNum
                                j = WKintPrnOptLesson(kkk).iNum
                                ' The cell split matches the other routine: intHOPT(1) below 29
                                ' goes to fstrJT; otherwise fstrST gets the subject index and 3.
                                If InLesson2020(j).DDHH(ii)(hhh).intHOPT(1) < 29 Then
                                    tD = fstrJT(InLesson2020(j).DDHH(ii)(hhh))
                                Else
                                    tD = fstrST(InLesson2020(j).DDHH(ii)(hhh), j, 3)
                                End If
                                Write(fuairu, tD)
                            Next
                        End If
                        WriteLine(fuairu, "")

                    End If

                    ' Same row shape, labelled only at position 1, with cell text from fstrJC or
                    ' fstrSC.
                    If gintLCflg(2) = i4 Then

                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, hhh) > 0 And i4 = 1 Then
                                tH = CStr(gintobiNum(ii, hhh))
                            Else
                                tH = " "
                            End If
                        Else
                            If i4 = 1 Then
                                If gintCSVDATE = 1 Then
                                    tH = Trim(gstrCSVDATE(day)) & " " & Trim(gstrHour(hour))
                                Else
                                    tH = Trim(gstrDay(day)) & " " & Trim(gstrHour(hour))
                                End If
                            Else
                                tH = " "
                            End If
                        End If

                        Write(fuairu, tH)

                        If WKintPrnOptLesson(0).iNum > 0 Then
                            For kkk = 1 To WKintPrnOptLesson(0).iNum
                                j = WKintPrnOptLesson(kkk).iNum
                                If InLesson2020(j).DDHH(ii)(hhh).intHOPT(1) < 29 Then
                                    tD = fstrJC(InLesson2020(j).DDHH(ii)(hhh))
                                Else
                                    tD = fstrSC(InLesson2020(j).DDHH(ii)(hhh), j, 3)
                                End If
                                Write(fuairu, tD)
                            Next
                        End If
                        WriteLine(fuairu, "")

                    End If

                    ' Same row shape, with cell text from fstrJR or fstrSR.
                    If gintLCflg(4) = i4 Then

                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, hhh) > 0 And i4 = 1 Then
                                tH = CStr(gintobiNum(ii, hhh))
                            Else
                                tH = " "
                            End If
                        Else
                            If i4 = 1 Then
                                If gintCSVDATE = 1 Then
                                    tH = Trim(gstrCSVDATE(day)) & " " & Trim(gstrHour(hour))
                                Else
                                    tH = Trim(gstrDay(day)) & " " & Trim(gstrHour(hour))
                                End If
                            Else
                                tH = " "
                            End If
                        End If

                        Write(fuairu, tH)


                        If WKintPrnOptLesson(0).iNum > 0 Then
                            For kkk = 1 To WKintPrnOptLesson(0).iNum
                                j = WKintPrnOptLesson(kkk).iNum
                                If InLesson2020(j).DDHH(ii)(hhh).intHOPT(1) < 29 Then
                                    tD = fstrJR(InLesson2020(j).DDHH(ii)(hhh))
                                Else
                                    tD = fstrSR(InLesson2020(j).DDHH(ii)(hhh), j, 3)
                                End If
                                Write(fuairu, tD)
                            Next
                        End If
                        WriteLine(fuairu, "")

                    End If

                    ' Checked last within the slot, so at a shared position it follows the other
                    ' kinds. Cell text comes from fstrJJ or fstrSS.
                    If gintLCflg(3) = i4 Then

                        If gintOBIFLG > 0 Then
                            If gintobiNum(ii, hhh) > 0 And i4 = 1 Then
                                tH = CStr(gintobiNum(ii, hhh))
                            Else
                                tH = " "
                            End If
                        Else
                            If i4 = 1 Then
                                If gintCSVDATE = 1 Then
                                    tH = Trim(gstrCSVDATE(day)) & " " & Trim(gstrHour(hour))
                                Else
                                    tH = Trim(gstrDay(day)) & " " & Trim(gstrHour(hour))
                                End If
                            Else
                                tH = " "
                            End If
                        End If

                        Write(fuairu, tH)

                        If WKintPrnOptLesson(0).iNum > 0 Then
                            For kkk = 1 To WKintPrnOptLesson(0).iNum
                                j = WKintPrnOptLesson(kkk).iNum
                                If InLesson2020(j).DDHH(ii)(hhh).intHOPT(1) < 29 Then
                                    tD = fstrJJ(InLesson2020(j).DDHH(ii)(hhh))
                                Else
                                    tD = fstrSS(InLesson2020(j).DDHH(ii)(hhh), j, 3)
                                End If
                                Write(fuairu, tD)
                            Next
                        End If
                        WriteLine(fuairu, "")

                    End If

                Next

            Next
        Next

        ' On success the file is closed before the optional completion message, which depends on
        ' GBolTextFile.
        FileClose(fuairu)
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub

ErrHandler:
        ' The handling matches prnLsnKekaRanF: Retry on 70, 68 or 71 resumes at the failed
        ' statement. Every other path shows one message, then closes the file.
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
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
        On Error Resume Next
        FileClose(fuairu)

    End Sub

End Module

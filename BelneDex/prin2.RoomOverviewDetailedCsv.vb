' Exports the room timetable overview as a comma-separated text file. It asks for an output path,
' has sPROMJCount prepare the WKPrnTable list of rooms, then writes a title line, a day header, an
' hour header and, for each listed room, up to four rows of per-slot cells fetched through
' sPROMJCRLT. The globals gintDay, gintHour, gintRCflg, gintCSVRYAKU and gintOBIFLG set the grid
' size, the row order, the name variant and the header style. File errors jump to a handler that
' shows a message, may retry the failing statement, and closes the file.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin2
	
	''' <summary>
	''' Writes one header block and then one group of rows per room in WKPrnTable; each data row has
	''' a leading room-name field followed by gintDay times gintHour slot fields, ordered day by
	''' day.
	''' </summary>
	Sub prnRomKekaRanFA()
		
        Dim strSRYFILENAME As String
        Dim strSRYPATH As String
        Dim intSRYMAXC1 As Integer
        Dim strSRYBUFFS1 As String
        Dim strSRYBUFFS2 As String
        Dim strSRYBUFFS3 As String
        ' Reused for every slot: each sPROMJCRLT call refills it before its intL, intT, intC and
        ' sName are read.
        Dim tblSRYCRLT As prin2.tblCRLTStar
        Dim intSRYCNT As Integer
        Dim intSRYI As Integer
        Dim intSRYJ As Integer
        Dim intSRYIDAY As Integer
        Dim intSRYIHOUR As Integer
        Dim strSRYBUFFS As String
        Dim intSRYIND As Integer
        Dim strArr3() As String

        Dim intH As Integer
        Dim intFile As Integer

        '初期値の設定
        tblSRYCRLT = New prin2.tblCRLTStar

        intSRYMAXC1 = -8

        ' An empty path ends the procedure before any file is opened or anything is written.
        strSRYFILENAME = MainAndSub.fstrGetPathName(intSRYMAXC1, "教室一覧.txt")
        If strSRYFILENAME = "" Then
            Exit Sub
        End If

        ' =================================================================================
        '   印刷用変数に値を設定するサブルーチン（教室一覧表）
        ' =================================================================================

        Call sPROMJCount(WKintPrnOptRoom)

        intLetters = gintLetters
        ' A gintLetters value of 6 is stored in intLetters as 99; any other value is copied
        ' unchanged.
        If gintLetters = 6 Then
            intLetters = 99
        End If

        strSRYPATH = strSRYFILENAME

        'ファイルオープン
        intFile = FreeFile()
        ' The handler is armed only from here on, so failures in the path lookup or in sPROMJCount
        ' are not caught by it.
        On Error GoTo Err_Renamed
        ' Output mode creates the file or overwrites an existing one.
        FileOpen(intFile, strSRYPATH, OpenMode.Output)

        ' Write emits quoted, comma-separated fields, and WriteLine ends the record.
        WriteLine(intFile, "＜教室の授業時間割一覧＞")

        ReDim strArr3(255)

        ' The array holds 256 slots indexed 0 to 255, but only slots 1 to gintDay*gintHour are
        ' read, so that product must stay at or below 255.
        strArr3 = New String(255) {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        For intSRYIDAY = 1 To gintDay
            If gintCSVDATE = 1 Then
                ' Each day label goes only in the first hour column of its day, leaving the other
                ' columns empty. For example, with gintHour = 6, day 2 goes in slot 7 and slots 8
                ' to 12 stay blank. A gintCSVDATE of 1 selects the date text instead of the
                ' weekday name.
                strArr3(1 + (intSRYIDAY - 1) * gintHour) = gstrCSVDATE(intSRYIDAY)
            Else
                strArr3(1 + (intSRYIDAY - 1) * gintHour) = gstrDay(intSRYIDAY)
            End If
        Next

        ' The day header is written only when gintOBIFLG is zero or less. The leading " " fills
        ' the room-name column so that the labels line up with the slot columns.
        If gintOBIFLG <= 0 Then
            Write(intFile, " ")
            For intSRYCNT = 1 To gintDay * gintHour
                Write(intFile, strArr3(intSRYCNT))
            Next
            WriteLine(intFile, "")
        End If

        strArr3 = New String(255) {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        ' The hour header is always written, again with a blank first field for the room-name
        ' column.
        Write(intFile, " ")

        For intSRYIDAY = 1 To gintDay
            For intSRYIHOUR = 1 To gintHour
                If gintOBIFLG > 0 Then
                    ' With gintOBIFLG set, each slot shows its gintobiNum number, and a value of
                    ' zero or less becomes a blank cell; otherwise the gstrHour label for that
                    ' hour is used.
                    intH = gintobiNum(intSRYIDAY, intSRYIHOUR)
                    If intH > 0 Then
                        Write(intFile, CStr(intH))
                    Else
                        Write(intFile, " ")
                    End If
                Else
                    Write(intFile, gstrHour(intSRYIHOUR))
                End If
            Next
        Next
        WriteLine(intFile, "")

        ' Entry 0 holds the count of rooms; entries 1 to that count each carry a Room index in
        ' iNum.
        If WKPrnTable(0).iNum > 0 Then
            For intSRYI = 1 To WKPrnTable(0).iNum
                intSRYJ = WKPrnTable(intSRYI).iNum
                ' intSRYIND is the output position from 1 to 4, and gintRCflg(k) names the
                ' position of row kind k: 1 lesson, 2 teacher, 4 class, 3 sName. For example,
                ' gintRCflg(1)=2, (2)=1, (3)=4, (4)=3 prints teacher, lesson, class, then name. A
                ' kind whose flag is outside 1 to 4 is never printed, and kinds sharing a position
                ' print in the order lesson, teacher, class, name.
                For intSRYIND = 1 To 4
                    If gintRCflg(1) = intSRYIND Then
                        ' The room name appears only on the position-1 row and only when iCNT is
                        ' 1; every other row starts with sPH alone.
                        If (intSRYIND = 1) And (WKPrnTable(intSRYI).iCNT = 1) Then
                            Write(intFile, sPH & Trim(Room(intSRYJ).strName))
                        Else
                            Write(intFile, sPH)
                        End If
                        For intSRYIDAY = 1 To gintDay
                            For intSRYIHOUR = 1 To gintHour
                                ' Called again for every slot of every row kind, so each kind
                                ' reads freshly filled data for the same day, hour and room entry.
                                Call sPROMJCRLT(intSRYIDAY, intSRYIHOUR, WKPrnTable(intSRYI), tblSRYCRLT)
                                ' gintCSVRYAKU selects the name variant: 0 uses strName, 1 uses
                                ' strName1 and 2 uses strName2.
                                Select Case gintCSVRYAKU
                                    Case 0
                                        strSRYBUFFS1 = fstrMoji(Lesson(tblSRYCRLT.intL).strName, gintLetters, 1)
                                    Case 1
                                        strSRYBUFFS1 = fstrMoji(Lesson(tblSRYCRLT.intL).strName1, gintLetters, 1)
                                    Case 2
                                        strSRYBUFFS1 = fstrMoji(Lesson(tblSRYCRLT.intL).strName2, gintLetters, 1)
                                End Select

                                ' sPH is added only to non-empty text, so slots with nothing in
                                ' them remain empty fields.
                                If strSRYBUFFS1 <> "" Then
                                    strSRYBUFFS1 = sPH & strSRYBUFFS1
                                End If
                                Write(intFile, strSRYBUFFS1)
                            Next
                        Next
                        WriteLine(intFile, "")
                    End If
                    If gintRCflg(2) = intSRYIND Then
                        If (intSRYIND = 1) And (WKPrnTable(intSRYI).iCNT = 1) Then
                            Write(intFile, sPH & Trim(Room(intSRYJ).strName))
                        Else
                            Write(intFile, sPH)
                        End If
                        For intSRYIDAY = 1 To gintDay
                            For intSRYIHOUR = 1 To gintHour
                                Call sPROMJCRLT(intSRYIDAY, intSRYIHOUR, WKPrnTable(intSRYI), tblSRYCRLT)
                                Select Case gintCSVRYAKU
                                    Case 0
                                        ' The teacher row looks up Teach by the slot's intT.
                                        strSRYBUFFS2 = fstrMoji(Teach(tblSRYCRLT.intT).strName, gintLetters, 1)
                                    Case 1
                                        strSRYBUFFS2 = fstrMoji(Teach(tblSRYCRLT.intT).strName1, gintLetters, 1)
                                    Case 2
                                        strSRYBUFFS2 = fstrMoji(Teach(tblSRYCRLT.intT).strName2, gintLetters, 1)
                                End Select

                                If strSRYBUFFS2 <> "" Then
                                    strSRYBUFFS2 = sPH & strSRYBUFFS2
                                End If
                                Write(intFile, strSRYBUFFS2)
                            Next
                        Next
                        WriteLine(intFile, "")
                    End If
                    If gintRCflg(4) = intSRYIND Then
                        If (intSRYIND = 1) And (WKPrnTable(intSRYI).iCNT = 1) Then
                            Write(intFile, sPH & Trim(Room(intSRYJ).strName))
                        Else
                            Write(intFile, sPH)
                        End If
                        For intSRYIDAY = 1 To gintDay
                            For intSRYIHOUR = 1 To gintHour
                                Call sPROMJCRLT(intSRYIDAY, intSRYIHOUR, WKPrnTable(intSRYI), tblSRYCRLT)
                                Select Case gintCSVRYAKU
                                    Case 0
                                        ' The class row looks up Class_Renamed by the slot's intC.
                                        strSRYBUFFS3 = fstrMoji(Class_Renamed(tblSRYCRLT.intC).strName, gintLetters, 1)
                                    Case 1
                                        strSRYBUFFS3 = fstrMoji(Class_Renamed(tblSRYCRLT.intC).strName1, gintLetters, 1)
                                    Case 2
                                        strSRYBUFFS3 = fstrMoji(Class_Renamed(tblSRYCRLT.intC).strName2, gintLetters, 1)
                                End Select

                                If strSRYBUFFS3 <> "" Then
                                    strSRYBUFFS3 = sPH & strSRYBUFFS3
                                End If
                                Write(intFile, strSRYBUFFS3)
                            Next
                        Next
                        WriteLine(intFile, "")
                    End If
                    If gintRCflg(3) = intSRYIND Then
                        If (intSRYIND = 1) And (WKPrnTable(intSRYI).iCNT = 1) Then
                            Write(intFile, sPH & Trim(Room(intSRYJ).strName))
                        Else
                            Write(intFile, sPH)
                        End If
                        For intSRYIDAY = 1 To gintDay
                            For intSRYIHOUR = 1 To gintHour
                                Call sPROMJCRLT(intSRYIDAY, intSRYIHOUR, WKPrnTable(intSRYI), tblSRYCRLT)
                                ' This row takes sName straight from the slot record, so
                                ' gintCSVRYAKU has no effect on it.
                                strSRYBUFFS = fstrMoji(tblSRYCRLT.sName, gintLetters, 1)
                                If strSRYBUFFS <> "" Then
                                    strSRYBUFFS = sPH & strSRYBUFFS
                                End If
                                Write(intFile, strSRYBUFFS)
                            Next
                        Next
                        WriteLine(intFile, "")
                    End If
                Next intSRYIND
            Next intSRYI
        End If

        ' Closes the file on the normal path, before the completion message.
        FileClose(intFile)

        ' ファイル出力終了のメッセージ
        If GBolTextFile = True Then
            ' The completion message appears only when GBolTextFile is True.
            Call MsgBox(printEnd, , "終了")
        End If

Exit_Renamed:
        ' Leaves before the handler label, so the normal path never runs the error code.
        Exit Sub

        ' =================================================================================
        '   エラー処理
        ' =================================================================================

Err_Renamed:
        ' The cases match standard Visual Basic runtime error numbers for file and disk failures.
        Select Case Err.Number

            ' ファイルが見つからない
            Case 53
                Call MsgBox("指定されたファイルが見つかりません。", vbExclamation, "エラー")

            ' ファイルをオープンできない
            Case 55
                Call MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", vbExclamation, "エラー")

            ' デバイス I/O エラー
            Case 57
                Call MsgBox("デバイス I/O エラーが起きました。", vbExclamation, "エラー")

            ' フロッピーディスクの容量オーバー
            Case 61
                Call MsgBox("ディスクの空き容量が不足しています。", vbExclamation, "エラー")

            ' ディスクに書き込みできない（読み込み専用）
            Case 70
                If MsgBox("ディスクに書き込みできません。", vbExclamation + vbRetryCancel, "エラー") = vbRetry Then
                    ' Resume runs the failing statement again, whether that was FileOpen or a
                    ' Write partway through the output.
                    Resume
                End If

            ' ディスクの準備ができていない
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", vbExclamation + vbRetryCancel, "エラー") = vbRetry Then
                    Resume
                End If

            ' パスまたはフォルダが無効
            Case 75, 76
                Call MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", vbExclamation, "エラー")

            ' その他のエラー
            Case Else
                Call MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", vbExclamation, "エラー")
        End Select
        ' Resume Next keeps FileClose from raising a second error when the handle was never
        ' opened.
        On Error Resume Next
        FileClose(intFile)

    End Sub

End Module

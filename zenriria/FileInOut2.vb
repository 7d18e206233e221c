' Loads a saved timetable data file into the shared tables of the 定義, Define2, filedefine and
' basFileN modules. The file is read as Shift_JIS text, has every double quote removed and is
' split on CRLF. funGetIdexFile then walks the lines with one running index, iTime, so the
' sections must come in a fixed order: header and settings, options, CLASS:, ROOM:, LESSON:,
' TEACH:, SJYUGYO:, JUGYO:, then the four grids J-CLASS:, J-Room:, J-Lesson: and J-Teach:. Later
' sections are range-checked against counts read by earlier ones. After parsing it builds the slot
' numbering and weekday tables and reports failures in message boxes.
Imports System.IO.Directory
Imports System.IO
Public Module FileInOut2
    ''' <summary>
    ''' Returns 1 on success. It returns 0 or 55 when the file cannot be opened, 0 when the file is
    ''' marked as being edited, and Err.Number (for example 1099) when parsing fails. A call made
    ''' while another load is still running also returns 1, without reading anything.
    ''' </summary>
    Public Function funGetIdexFile(ByRef FileName As String) As Integer
        Dim intI As Integer
        Dim intJ As Integer
        Dim intK As Integer
        Dim itmp As Integer
        Dim iTime As Integer
        Dim iEnd As Integer
        Dim idat As Integer
        Dim str1 As String
        Dim p() As String
        Dim cc() As String
        Dim flg As String
        Dim strCHK As String
        Dim chrTmp(48) As Char


        '機能：ファイルの読み込み
        '引数：FileName    入力    読み込むファイル名
        '返値：1 読み込み成功、それ以外 失敗
        Dim strF As String
        Dim tCHECK As String
        tCHECK = ""
        ' Static, so it keeps its value between calls. It is True only while a load is in
        ' progress, and it guards against the function being entered again before that load
        ' finishes.
        Static pStart As Boolean

        funGetIdexFile = 1
        ' A second entry, for example from an event raised by a message box, leaves at once.
        ' 定義.GintFileSuccess stays untouched.
        If pStart Then Exit Function
        pStart = True

        定義.GintFileSuccess = 0

        ' From here the default result is 0. The open-error branches below that do not set their
        ' own result leave it at 0.
        funGetIdexFile = 0
        ' Runs until Exit Do after a successful read, or until an Exit Function. The retry
        ' branches use Continue Do to reopen the file from scratch.
        Do While (1 < 2)
            Try
                ' The encoding is fixed to Shift_JIS, and byte order mark detection is turned off
                ' (False). The last argument is the buffer size.
                Dim ss As New System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), _
                                                     False, 1)

                tCHECK = ss.ReadToEnd
                ss.Close()
                ss.Dispose()
                ' Every double quote is removed from the whole text, so quoted CSV fields become
                ' plain comma-separated values. A field can never contain a comma.
                tCHECK = Replace(tCHECK, Chr(34), "")           ''補助記号がないようで・・・
                ' Rows are split only on CRLF, with empty rows kept, so blank lines still take up
                ' an index. A file with bare LF line endings would come out as a single row.
                cc = tCHECK.Split(New String() {vbCrLf}, StringSplitOptions.None)
                GC.Collect()
            Catch h As Exception
                ' Every failure path clears the guard. The retry branches set it again before
                ' looping.
                pStart = False
                ' FileNotFoundException and DirectoryNotFoundException derive from IOException, so
                ' they must be tested before the IOException branch or they would be caught there.
                ' This branch exits with the default result 0.
                If TypeOf (h) Is IO.FileNotFoundException Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                    Exit Function
                ElseIf TypeOf (h) Is IO.DirectoryNotFoundException Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")
                    funGetIdexFile = 55
                    Exit Function
                ElseIf TypeOf (h) Is IO.IOException Then
                    ' Any other IO error (for example a sharing conflict) offers a retry. Yes
                    ' reopens the file, and No returns 55.
                    If MsgBox(h.Message.ToString & vbCrLf & "再試行しますか？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        pStart = True
                        Continue Do
                    End If
                    funGetIdexFile = 55
                    Exit Function
                ElseIf TypeOf (h) Is UnauthorizedAccessException Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    MsgBox(h.Message.ToString, MsgBoxStyle.Exclamation, "ファイルアクセスエラー")
                    funGetIdexFile = 55
                    Exit Function
                ElseIf (Err.Number = 61) Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                ElseIf (Err.Number = 62) Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                ElseIf (Err.Number = 70) Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    ' Retry resets the result and the guard and reads the file again. Cancel exits
                    ' with 0.
                    If MsgBox("ディスクが準備されていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                        funGetIdexFile = 0
                        pStart = True
                        Continue Do
                    End If
                    Exit Function
                ElseIf (Err.Number = 68 Or Err.Number = 71) Then
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                    If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                        funGetIdexFile = 0
                        pStart = True
                        Continue Do
                    End If
                Else
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
                End If
                ' Reached after every branch that does not retry, including the 68/71 branch when
                ' Cancel is chosen.
                Exit Function
            End Try
            ' Only a successful read gets here. cc now holds one string per file row.
            Exit Do
        Loop

        ' Any exception from here on, such as an index past the end of a row, a failed CInt or a
        ' raised 1098/1099, goes to the Catch at the end. That Catch turns Err.Number into the
        ' return value.
        Try
            iTime = 0
            ' Row 0 is the file header. Its second field is the file state.
            p = Split(cc(iTime), ",")
            If Not p Is Nothing AndAlso p(0) <> "" Then
                If p.Length > 1 Then
                    ' TryParse leaves 0 in GintFileState when the field is not numeric. State 2
                    ' marks a file still being edited as a test timetable, and the load stops with
                    ' result 0 before any table is changed.
                    Integer.TryParse(p(1), 定義.GintFileState)
                    If 定義.GintFileState = 2 Then
                        MsgBox("試験時間割の編集中のファイルのため、読み込みを中止しました。", MsgBoxStyle.OkOnly, "未完成のファイル")
                        pStart = False
                        funGetIdexFile = 0
                        Exit Function
                    End If
                End If
            End If
            ' Row 1 is skipped, so row 2 is the next one read.
            iTime = iTime + 1
            iTime = iTime + 1
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            ' p(0) is compared as a number with 2000. A value other than 2000 raises 1098. A
            ' non-numeric value fails the conversion and ends in the general error message.
            If p(0) <> 2000 Then
                Err.Raise(1098)
            End If
            定義.gSavedDate = p(3)
            定義.gSavedTime = p(4)
            ' Row 3 must start with the marker HEAD:, otherwise 1099 is raised.
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            If p(0) <> "HEAD:" Then
                Err.Raise(1099)
            End If
            ' Row 4 holds six integers, stored in gintGakko(1) to gintGakko(6), and a name in
            ' field 6.
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            定義.gstrGName = p(6)
            For i = 0 To 5
                定義.gintGakko(i + 1) = CInt(p(i))
            Next i
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            定義.gstrJName = p(0)
            定義.gintHiruyasumi = CInt(p(1))
            ' Day row: field 0 is the day count and the following fields are the day names, copied
            ' into gstrDay starting at index 1.
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            定義.gintDay = CInt(p(0))
            ' gstrDay is only grown when there are more than 14 days. Array.Copy fails if the row
            ' carries more names than the array can hold.
            If (定義.gintDay > 14) Then Array.Resize(定義.gstrDay, 定義.gintDay + 1)
            Array.Copy(p.Clone, 1, 定義.gstrDay, 1, p.Length - 1)
            ' The hour row has the same layout. gstrHour is grown only past 16 hours.
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            定義.gintHour = CInt(p(0))
            If (定義.gintHour > 16) Then Array.Resize(定義.gstrHour, 定義.gintHour + 1)
            Array.Copy(p.Clone, 1, 定義.gstrHour, 1, p.Length - 1)
            ' The maxima only grow, to the file's counts, and are then capped at 8 hours and 12
            ' days. For example, gintHour 10 with gintHMAX 6 gives 10, which is then capped to 8.
            ' The caps match the 12 x 8 slot grid built after parsing.
            If 定義.gintHour > filedefine.gintHMAX Then filedefine.gintHMAX = 定義.gintHour
            If filedefine.gintHMAX > 8 Then filedefine.gintHMAX = 8
            If 定義.gintDay > filedefine.gintDMAX Then filedefine.gintDMAX = 定義.gintDay
            If filedefine.gintDMAX > 12 Then filedefine.gintDMAX = 12

            定義.gintKihon = fileinout.fstriNMExpand(cc(iTime))
            ' Row 8 was decoded by fstriNMExpand into gintKihon. Row 9's first field is kept in
            ' strF and only checked against OPTION: after row 10 is read.
            iTime = iTime + 1
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            strF = p(0)
            p = Split(cc(iTime), ",")
            ' Row 10's first field is the LHR name. Row 11 is skipped by the second increment
            ' below.
            If (Not p Is Nothing) AndAlso p.Length > 0 Then
                Define2.GSTRLHRname = p(0)
            End If
            iTime = iTime + 1
            iTime = iTime + 1
            ' The marker check is deferred until here. On a bad file, Define2.GSTRLHRname has
            ' already been overwritten before 1099 is raised.
            If strF <> "OPTION:" Then
                Err.Raise(1099)
            End If
            ' The count row is followed by gintOPTKamMAX + 1 rows (indices 0 to the count), each
            ' holding four integers.
            p = Split(cc(iTime), ",")
            iTime = iTime + 1
            定義.gintOPTKamMAX = CInt(p(0))
            For i = 0 To 定義.gintOPTKamMAX
                p = cc(iTime).Split(","c)
                For j = 0 To 3
                    定義.gintOPTKam(j, i) = CInt(p(j))
                Next j
                iTime = iTime + 1
            Next i
            ' One row of seven option values, read in this fixed order.
            p = cc(iTime).Split(","c)
            定義.gintSIKO = CInt(p(0))
            定義.gintABC = CInt(p(1))
            定義.gintONAJI = CInt(p(2))
            定義.gintOPTMAX = CInt(p(3))
            定義.gintOPTREN = CInt(p(4))
            定義.gintOPTGOZEN = CInt(p(5))
            定義.gintOPTYOKO = CInt(p(6))
            iTime = iTime + 1

            ' The next row's first field is a flag held in itmp. It is applied to
            ' basFileN.gintObiflg below.
            p = cc(iTime).Split(","c)
            itmp = CInt(p(0))
            ' A stored value above 1 has 100 subtracted, so 101 becomes 1. The values 0 and 1 are
            ' kept as they are.
            If 定義.gintOPTYOKO > 1 Then
                定義.gintOPTYOKO = 定義.gintOPTYOKO - 100
            End If

            ' One more row follows the flag row and is stepped over before the CLASS: marker row.
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            ' A flag of 0 keeps the magnitude of the current gintObiflg but makes it non-positive.
            ' For example, 3 becomes -3. Any other value is taken from the file.
            If itmp = 0 Then
                basFileN.gintObiflg = -System.Math.Abs(basFileN.gintObiflg)
            Else
                basFileN.gintObiflg = itmp
            End If
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            strF = p(0)
            定義.gintClass = CInt(p(1))
            ' The count is parsed from p(1) before the marker is checked. A non-numeric count
            ' therefore fails as a conversion error, not as 1099.
            If strF <> "CLASS:" Then
                Err.Raise(1099)
            End If
            ' The array gets gintClass + 2 slots. The records fill indices 0 to gintClass.
            ReDim Preserve 定義.Class_Renamed(定義.gintClass + 1)
            定義.FixClass(定義.Class_Renamed)
            ' Each class record spans five rows. Three are read, and the last two are skipped by
            ' the double increment at the end of the loop. Index 0 is read like the others, but
            ' its names are blanked afterwards.
            For i = 0 To 定義.gintClass                              'class  navi vb
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Class_Renamed(i).intNum = CInt(p(0))
                定義.Class_Renamed(i).strName = CStr(p(1))
                定義.Class_Renamed(i).strName1 = CStr(p(2))
                定義.Class_Renamed(i).strName2 = CStr(p(3))
                定義.Class_Renamed(i).strsCHOOL = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Class_Renamed(i).intRoom = CInt(p(0))
                定義.Class_Renamed(i).intLEN = CInt(p(1))
                定義.Class_Renamed(i).strZoku1 = CStr(p(2))
                定義.Class_Renamed(i).strZoku2 = CStr(p(3))
                定義.Class_Renamed(i).strZoku3 = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Class_Renamed(i).iLock = CInt(p(0))
                定義.Class_Renamed(i).strZoku4 = ""
                定義.Class_Renamed(i).iOPT = fileinout.fstriNMExpand(CStr(p(1)))
                ' Option cell (0,7) equal to 2 sets optMASK to 1. Any other value clears it to 0.
                If 定義.Class_Renamed(i).iOPT.iNM(0, 7) = 2 Then '同一担任
                    定義.Class_Renamed(i).optMASK = 1
                Else
                    定義.Class_Renamed(i).optMASK = 0
                End If

                iTime = iTime + 1
                iTime = iTime + 1
            Next i
            ' filedefine.gintCMAX always follows the class count of the last loaded file.
            filedefine.gintCMAX = 定義.gintClass
            定義.Class_Renamed(0).strName = ""
            定義.Class_Renamed(0).strName1 = ""
            定義.Class_Renamed(0).strName2 = ""
            iTime = iTime + 1
            ' After the last class record, iTime points at its final skipped row, so one increment
            ' lands on the ROOM: marker.
            p = cc(iTime).Split(","c)
            定義.gintRoom = CInt(p(1))
            If p(0) <> "ROOM:" Then
                Err.Raise(1099)
            End If
            ReDim Preserve 定義.Room(定義.gintRoom + 1)
            定義.FixClass(定義.Room)
            ' Room records use the same five-row layout as class records: three rows are read and
            ' two are skipped.
            For i = 0 To 定義.gintRoom                  'room  navi vb
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Room(i).intNum = CInt(p(0))
                定義.Room(i).strName = CStr(p(1))
                定義.Room(i).strName1 = CStr(p(2))
                定義.Room(i).strName2 = CStr(p(3))
                定義.Room(i).strsCHOOL = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Room(i).intRoom = CInt(p(0))
                定義.Room(i).intLEN = CInt(p(1))
                定義.Room(i).strZoku1 = CStr(p(2))
                定義.Room(i).strZoku2 = CStr(p(3))
                定義.Room(i).strZoku3 = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Room(i).iLock = CInt(p(0))
                定義.Room(i).strZoku4 = ""
                定義.Room(i).iOPT = fileinout.fstriNMExpand(CStr(p(1)))
                iTime = iTime + 1
                iTime = iTime + 1
            Next i
            定義.Room(0).strName = ""
            定義.Room(0).strName1 = ""
            定義.Room(0).strName2 = ""
            ' The next row is the LESSON: marker. Its second field is the lesson count.
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            定義.gintLesson = CInt(p(1))
            If p(0) <> "LESSON:" Then
                Err.Raise(1099)
            End If
            ' This is ReDim without Preserve, so earlier lesson data is discarded before FixLesson
            ' runs on the new array.
            ReDim 定義.Lesson(定義.gintLesson + 1)
            定義.FixLesson(定義.Lesson)
            ' Each lesson record spans five rows. Rows 1 to 3 hold names, attributes and options,
            ' row 4 holds int2DayWKEND, and row 5 is skipped.
            For i = 0 To 定義.gintLesson
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Lesson(i).intNum = CInt(p(0))
                定義.Lesson(i).strName = CStr(p(1))
                定義.Lesson(i).strName1 = CStr(p(2))
                定義.Lesson(i).strName2 = CStr(p(3))
                定義.Lesson(i).strsCHOOL = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Lesson(i).intRoom = CInt(p(0))
                定義.Lesson(i).intLEN = CInt(p(1))
                定義.Lesson(i).strZoku1 = CStr(p(2))
                定義.Lesson(i).strZoku2 = CStr(p(3))
                定義.Lesson(i).strZoku3 = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Lesson(i).iLock = CInt(p(0))
                ' A room index above the room count just loaded is reset to 0. For this check,
                ' ROOM: must be parsed before LESSON:.
                If 定義.Lesson(i).intRoom > 定義.gintRoom Then 定義.Lesson(i).intRoom = 0
                定義.Lesson(i).iOPT = fileinout.fstriNMExpand(CStr(p(1)))
                定義.Lesson(i).intNOCount = 定義.Lesson(i).iOPT.iNM(0, 8)
                定義.Lesson(i).int2PerDay = 定義.Lesson(i).iOPT.iNM(0, 7) - 1
                ' Option cells hold 1 or 2, and subtracting 1 gives a 0/1 flag. Anything else
                ' becomes 0: a cell of 2 gives 1, a cell of 0 gives -1 and then 0, and a cell of 3
                ' gives 2 and then 0.
                If 定義.Lesson(i).int2PerDay < 0 Or 定義.Lesson(i).int2PerDay > 1 Then 定義.Lesson(i).int2PerDay = 0
                定義.Lesson(i).int2DayRun = 定義.Lesson(i).iOPT.iNM(0, 6) - 1
                If 定義.Lesson(i).int2DayRun < 0 Or 定義.Lesson(i).int2DayRun > 1 Then 定義.Lesson(i).int2DayRun = 0
                ' Option cell (0,5) equal to 2 sets optMASK to 1.
                If 定義.Lesson(i).iOPT.iNM(0, 5) = 2 Then
                    定義.Lesson(i).optMASK = 1
                Else
                    定義.Lesson(i).optMASK = 0
                End If
                定義.Lesson(i).int2NoAFTN = 定義.Lesson(i).iOPT.iNM(0, 4) - 1
                If 定義.Lesson(i).int2NoAFTN < 0 Or 定義.Lesson(i).int2NoAFTN > 1 Then 定義.Lesson(i).int2NoAFTN = 0
                ' The fourth row's first field is int2DayWKEND. An empty field makes CInt fail and
                ' the load stops.
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                If Not p(0) Is Nothing Then
                    定義.Lesson(i).int2DayWKEND = CInt(p(0))
                End If

                ' Skips the fifth row of the record.
                iTime = iTime + 1
            Next i
            filedefine.gintLMAX = 定義.gintLesson
            定義.Lesson(0).strName = ""
            定義.Lesson(0).strName1 = ""
            定義.Lesson(0).strName2 = ""
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            定義.gintTeach = CInt(p(1))
            If p(0) <> "TEACH:" Then
                Err.Raise(1099)
            End If
            ' Teacher records span four rows each, with no skipped rows. After the last row, iTime
            ' points at that record's final row.
            ReDim Preserve 定義.Teach(定義.gintTeach + 1)
            定義.FixTeach(定義.Teach)
            For i = 0 To 定義.gintTeach
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Teach(i).intNum = CInt(p(0))
                定義.Teach(i).strName = CStr(p(1))
                定義.Teach(i).strName1 = CStr(p(2))
                定義.Teach(i).strName2 = CStr(p(3))
                定義.Teach(i).strsCHOOL = CStr(p(4))
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Teach(i).intRoom = CInt(p(0))
                定義.Teach(i).intLEN = CInt(p(1))
                定義.Teach(i).strZoku1 = CStr(p(2))
                定義.Teach(i).strZoku2 = CStr(p(3))
                定義.Teach(i).strZoku3 = CStr(p(4))
                定義.Teach(i).strZoku4 = CStr(p(5))
                定義.Teach(i).strZoku5 = CStr(p(6))

                Dim s As String = CStr(p(7))
                定義.Teach(i).opt1JKN = 0
                定義.Teach(i).strZoku6 = ""
                定義.Teach(i).opt1JKN = CInt(p(7))
                定義.Teach(i).optONAJ = CInt(p(8))
                定義.Teach(i).optNJKN = CInt(p(9))
                定義.Teach(i).strZoku6 = CStr(p(10))

                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Teach(i).optRENZOK = CInt(p(0))
                定義.Teach(i).optMAX = CInt(p(1))
                定義.Teach(i).optMASK = CInt(p(2))
                定義.Teach(i).iLock = CInt(p(3))
                定義.Teach(i).iOPT = fileinout.fstriNMExpand(CStr(p(4)))
                ' A length of 0 in the file is stored as 1.
                If 定義.Teach(i).intLEN = 0 Then 定義.Teach(i).intLEN = 1
                ' intRoom is checked against the class count, not the room count. Outside 1 to
                ' gintClass it is reset to 0 and strZoku3 is cleared with it.
                If 定義.Teach(i).intRoom > 定義.gintClass Or 定義.Teach(i).intRoom <= 0 Then
                    定義.Teach(i).intRoom = 0
                    定義.Teach(i).strZoku3 = ""
                End If
                iTime = iTime + 1

                p = cc(iTime).Split(","c)
                定義.Teach(i).optRENs = CInt(p(0))
                定義.Teach(i).optRENBRK = CInt(p(1))
                定義.Teach(i).opt1JKin = CInt(p(2))
                定義.Teach(i).optGOZEN = CInt(p(3))
                定義.Teach(i).optTCLSRen = CInt(p(4))
                ' Leaves iTime on the fourth row, so the next record or the SJYUGYO: marker starts
                ' one row further on.
                iTime = iTime + 1
            Next i
            定義.Teach(0).strName = ""
            定義.Teach(0).strName1 = ""
            定義.Teach(0).strName2 = ""
            filedefine.gintTMAX = 定義.gintTeach
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            定義.gintSJyugyo = CInt(p(1))
            ' The grouped-lesson section follows. Its records are variable-length, because their
            ' row count depends on the counts read inside each record.
            If p(0) <> "SJYUGYO:" Then
                Err.Raise(1099)                               '1099
            End If
            ReDim Preserve 定義.Sentaku(定義.gintSJyugyo + 1)
            Define2.InitTbGOUDO(定義.Sentaku)
            ' itmp is reset for each record. It becomes 1 when any member row has an invalid class
            ' or lesson index, and that wipes the day/hour placements of the whole record further
            ' down.
            For i = 0 To 定義.gintSJyugyo                  'tblSJYUGYO
                itmp = 0
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Sentaku(i).intNum = CInt(p(0))
                定義.Sentaku(i).strName = p(1)
                定義.Sentaku(i).strName1 = p(2)
                定義.Sentaku(i).strName2 = p(3)
                ' An empty short name or alternate name falls back to the full name.
                If Trim(定義.Sentaku(i).strName1) = "" Then 定義.Sentaku(i).strName1 = 定義.Sentaku(i).strName
                If Trim(定義.Sentaku(i).strName2) = "" Then 定義.Sentaku(i).strName2 = 定義.Sentaku(i).strName
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Sentaku(i).iLock = CInt(p(0))
                定義.Sentaku(i).iOPT = fileinout.fstriNMExpand(CStr(p(1))).iNM.Clone
                ' This row holds only the member count. Members are numbered 0 to intCRLTMAX, and
                ' each member takes three rows: indices, a flag string and names.
                iTime = iTime + 1
                定義.Sentaku(i).intCRLTMAX = CInt(cc(iTime))
                ' JName(0) is cleared on every pass. Because of that, after the loop the default
                ' for JName(0) is always worked out from strName whenever at least one member was
                ' read.
                For j = 0 To 定義.Sentaku(i).intCRLTMAX
                    定義.Sentaku(i).JName(0) = ""
                    chrTmp = "                 "
                    iTime = iTime + 1
                    p = cc(iTime).Split(","c)
                    定義.Sentaku(i).CRLT(j).intC = CInt(p(0))
                    定義.Sentaku(i).CRLT(j).intL = CInt(p(1))
                    定義.Sentaku(i).CRLT(j).intR = CInt(p(2))
                    定義.Sentaku(i).CRLT(j).intT = CInt(p(3))
                    定義.Sentaku(i).CRLT(j).intG = CInt(p(4))
                    iTime = iTime + 1
                    p = cc(iTime).Split(","c)
                    定義.Sentaku(i).CRLT(j).jFlg = CStr((p(0))).PadRight(33).Replace(vbNullChar, " ").ToCharArray
                    ' PadRight(33) guarantees at least 33 characters. A longer string is cut to 33
                    ' (indices 0 to 32) by ReDim Preserve, so jFlg always has length 33.
                    If 定義.Sentaku(i).CRLT(j).jFlg Is Nothing Then
                        ReDim 定義.Sentaku(i).CRLT(j).jFlg(32)
                    ElseIf 定義.Sentaku(i).CRLT(j).jFlg.Length <> 33 Then
                        ReDim Preserve 定義.Sentaku(i).CRLT(j).jFlg(32)
                    End If
                    iTime = iTime + 1
                    p = cc(iTime).Split(","c)
                    ' Member 0 is neither range-checked nor named. Its names come from the default
                    ' rule below.
                    If j > 0 Then
                        ' A bad class or lesson index is reset to 0 and marks the record through
                        ' itmp. A bad room or teacher index is only reset, without marking the
                        ' record.
                        If 定義.Sentaku(i).CRLT(j).intC > 定義.gintClass Or 定義.Sentaku(i).CRLT(j).intC <= 0 Then
                            定義.Sentaku(i).CRLT(j).intC = 0
                            itmp = 1
                        End If
                        If 定義.Sentaku(i).CRLT(j).intR > 定義.gintRoom Or 定義.Sentaku(i).CRLT(j).intR <= 0 Then 定義.Sentaku(i).CRLT(j).intR = 0
                        If 定義.Sentaku(i).CRLT(j).intL > 定義.gintLesson Or 定義.Sentaku(i).CRLT(j).intL <= 0 Then
                            定義.Sentaku(i).CRLT(j).intL = 0
                            itmp = 1
                        End If
                        If 定義.Sentaku(i).CRLT(j).intT > 定義.gintTeach Or 定義.Sentaku(i).CRLT(j).intT <= 0 Then 定義.Sentaku(i).CRLT(j).intT = 0
                        ' A name row with exactly three fields gives the name and its two
                        ' variants, and empty variants fall back to the name. Any other field
                        ' count uses the whole trimmed row, passed through fstrCRcut, for all
                        ' three.
                        If Not p Is Nothing AndAlso p.Length = 3 Then
                            定義.Sentaku(i).JName(j) = CStr(p(0))
                            定義.Sentaku(i).JName1(j) = CStr(p(1))
                            If Trim(定義.Sentaku(i).JName1(j)) = "" Then 定義.Sentaku(i).JName1(j) = 定義.Sentaku(i).JName(j)
                            定義.Sentaku(i).JName2(j) = CStr(p(2))
                            If Trim(定義.Sentaku(i).JName2(j)) = "" Then 定義.Sentaku(i).JName2(j) = 定義.Sentaku(i).JName(j)
                        Else
                            chrTmp = cc(iTime)
                            定義.Sentaku(i).JName(j) = Module1.fstrCRcut(Trim(chrTmp), 0)
                            定義.Sentaku(i).JName1(j) = Module1.fstrCRcut(Trim(chrTmp), 0)
                            定義.Sentaku(i).JName2(j) = Module1.fstrCRcut(Trim(chrTmp), 0)
                        End If
                    End If
                Next j
                ' The default label is chosen from the end or start of strName. Two padding spaces
                ' let Right work on names shorter than the suffix: for example, 職員会議 ends in 会議
                ' and is labelled 会議, while a one-character name never matches.
                If Trim(定義.Sentaku(i).JName(0)) = "" Then
                    ' The 委員会 test takes three characters, so its padding has one more,
                    ' full-width, space.
                    If Right("  " & Trim(定義.Sentaku(i).strName), 2) = "会議" _
                                Or Right("  " & Trim(定義.Sentaku(i).strName), 2) = "科会" _
                                Or Right("  " & Trim(定義.Sentaku(i).strName), 2) = "年会" _
                                Or Right("  " & Trim(定義.Sentaku(i).strName), 2) = "部会" _
                                Or Right("  　" & Trim(定義.Sentaku(i).strName), 3) = "委員会" Then
                        定義.Sentaku(i).JName(0) = "会議"
                        定義.Sentaku(i).JName1(0) = "会議"
                        定義.Sentaku(i).JName2(0) = "会議"
                    ElseIf Right("  " & Trim(定義.Sentaku(i).strName), 2) = "実習" Then
                        定義.Sentaku(i).JName(0) = "実習"
                        定義.Sentaku(i).JName1(0) = "実習"
                        定義.Sentaku(i).JName2(0) = "実習"
                    ElseIf Left(Trim(定義.Sentaku(i).strName) & "  ", 2) = "総合" Then
                        定義.Sentaku(i).JName(0) = "総合"
                        定義.Sentaku(i).JName1(0) = "総合"
                        定義.Sentaku(i).JName2(0) = "総合"
                    Else
                        定義.Sentaku(i).JName(0) = "同時展開"
                        定義.Sentaku(i).JName1(0) = "同時展開"
                        定義.Sentaku(i).JName2(0) = "同時展開"
                    End If
                End If

                ' This row gives numMAX (the number of placement rows), the group maximum, and
                ' whether groups are enabled (any value above 0).
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.Sentaku(i).numMAX = CInt(p(0))
                定義.Sentaku(i).intGroupMax = CInt(p(1))
                定義.Sentaku(i).bolGroupEnabled = CInt(p(2)) > 0
                ' The FileState row may be blank. Then FileState keeps its initialised value, and
                ' a non-numeric value gives 0.
                iTime = iTime + 1
                If cc(iTime) <> "" Then
                    Dim s As String = cc(iTime)
                    p = s.Split(","c)
                    If p.Length > 0 Then
                        Integer.TryParse(p(0), 定義.Sentaku(i).FileState)
                    End If
                End If
                ' One row between FileState and the placements is stepped over. The placement loop
                ' increments before each read.
                iTime = iTime + 1

                ' Placements are numbered from 1 to numMAX, one row of five integers each: day,
                ' hour, hour option and two numbers (Jnum, Knum).
                For j = 1 To 定義.Sentaku(i).numMAX
                    iTime = iTime + 1
                    p = cc(iTime).Split(","c)
                    定義.Sentaku(i).intDnum(j) = CInt(p(0))
                    定義.Sentaku(i).intHnum(j) = CInt(p(1))
                    定義.Sentaku(i).intHOPT(j) = CInt(p(2))
                    定義.Sentaku(i).intJnum(j) = CInt(p(3))
                    定義.Sentaku(i).intKnum(j) = CInt(p(4))
                    ' When any member had an invalid class or lesson, every placement of this
                    ' record loses its day and hour. The item is then unplaced.
                    If itmp > 0 Then
                        定義.Sentaku(i).intDnum(j) = 0
                        定義.Sentaku(i).intHnum(j) = 0
                    End If
                    ' Knum may not be larger than the row's own index j. Jnum is shifted by the
                    ' same amount. For example, j=2, Knum=3 and Jnum=4 give Jnum=3 and Knum=2.
                    If 定義.Sentaku(i).intKnum(j) > j Then
                        定義.Sentaku(i).intJnum(j) = j + 定義.Sentaku(i).intJnum(j) - 定義.Sentaku(i).intKnum(j)
                        定義.Sentaku(i).intKnum(j) = j
                        ' When the shift drops Jnum to 0 or below, both are reset to j. For
                        ' example, j=1, Knum=3 and Jnum=1 give Jnum=-1 at first, and then both
                        ' become 1.
                        If 定義.Sentaku(i).intJnum(j) <= 0 Or 定義.Sentaku(i).intKnum(j) <= 0 Then
                            定義.Sentaku(i).intJnum(j) = j
                            定義.Sentaku(i).intKnum(j) = j
                        End If
                    End If
                Next j
            Next i
            定義.Sentaku(0).strName = ""
            定義.Sentaku(0).strName1 = ""
            定義.Sentaku(0).strName2 = ""
            filedefine.gintSMAX = 定義.gintSJyugyo
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            定義.gintJyugyo = CInt(p(1))
            If p(0) <> "JUGYO:" Then
                Err.Raise(1099)                               '1099
            End If
            ReDim Preserve 定義.JUGYO(定義.gintJyugyo + 1)
            定義.InitTbJYUGYO(定義.JUGYO)
            For i = 0 To 定義.gintJyugyo                  'tblJYUGYO
                ' Single lessons use the same itmp marking as grouped lessons, but only for their
                ' one member, CRLT(0).
                itmp = 0
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.JUGYO(i).intNum = CInt(p(0))
                定義.JUGYO(i).strName = p(1)
                定義.JUGYO(i).strName1 = p(2)
                定義.JUGYO(i).strName2 = p(3)
                iTime = iTime + 1
                p = cc(iTime).Split(","c)
                定義.JUGYO(i).iLock = CInt(p(0))
                定義.JUGYO(i).iOPT = fileinout.fstriNMExpand(CStr(p(1))).iNM.Clone
                iTime = iTime + 1
                ' One row holds the class, lesson, room and teacher indices followed by the
                ' 33-character flag string, which is truncated or padded the same way as for
                ' grouped lessons.
                p = cc(iTime).Split(","c)
                定義.JUGYO(i).CRLT(0).intC = CInt(p(0))
                定義.JUGYO(i).CRLT(0).intL = CInt(p(1))
                定義.JUGYO(i).CRLT(0).intR = CInt(p(2))
                定義.JUGYO(i).CRLT(0).intT = CInt(p(3))
                定義.JUGYO(i).CRLT(0).jFlg = CStr((p(4))).PadRight(33).Replace(vbNullChar, " ").ToCharArray
                If 定義.JUGYO(i).CRLT(0).jFlg.Length <> 33 Then ReDim Preserve 定義.JUGYO(i).CRLT(0).jFlg(32)
                定義.JUGYO(i).strName = Module1.fstrCRcut(定義.JUGYO(i).strName, 0)
                定義.JUGYO(i).strName1 = Module1.fstrCRcut(定義.JUGYO(i).strName1, 0)
                定義.JUGYO(i).strName2 = Module1.fstrCRcut(定義.JUGYO(i).strName2, 0)
                ' A class or lesson index out of range marks the lesson through itmp. Room and
                ' teacher indices are only reset to 0.
                If 定義.JUGYO(i).CRLT(0).intC > 定義.gintClass Or 定義.JUGYO(i).CRLT(0).intC <= 0 Then
                    定義.JUGYO(i).CRLT(0).intC = 0
                    itmp = 1
                End If
                If 定義.JUGYO(i).CRLT(0).intR > 定義.gintRoom Or 定義.JUGYO(i).CRLT(0).intR <= 0 Then 定義.JUGYO(i).CRLT(0).intR = 0
                If 定義.JUGYO(i).CRLT(0).intL > 定義.gintLesson Or 定義.JUGYO(i).CRLT(0).intL <= 0 Then
                    定義.JUGYO(i).CRLT(0).intL = 0
                    itmp = 1
                End If
                If 定義.JUGYO(i).CRLT(0).intT > 定義.gintTeach Or 定義.JUGYO(i).CRLT(0).intT <= 0 Then 定義.JUGYO(i).CRLT(0).intT = 0
                ' A bare count row (no commas) gives numMAX, the number of placement rows that
                ' follow.
                iTime = iTime + 1
                定義.JUGYO(i).numMAX = CInt(cc(iTime)) '授業時数の設定
                iTime = iTime + 1
                If cc(iTime) <> "" Then
                    Dim s As String = cc(iTime)
                    p = s.Split(","c)
                    If p.Length > 0 Then
                        Integer.TryParse(p(0), 定義.JUGYO(i).FileState)
                    End If
                End If

                ' As in the grouped section, one row after FileState is stepped over before the
                ' placements.
                iTime = iTime + 1
                For j = 1 To 定義.JUGYO(i).numMAX
                    iTime = iTime + 1
                    p = cc(iTime).Split(","c)
                    定義.JUGYO(i).intDnum(j) = CInt(p(0))
                    定義.JUGYO(i).intHnum(j) = CInt(p(1))
                    定義.JUGYO(i).intHOPT(j) = CInt(p(2))
                    定義.JUGYO(i).intJnum(j) = CInt(p(3))
                    定義.JUGYO(i).intKnum(j) = CInt(p(4))
                    ' Negative days or hours are clamped to 0 before the itmp wipe and the
                    ' Knum/Jnum normalisation, which match the grouped-lesson rules.
                    If 定義.JUGYO(i).intDnum(j) < 0 Then 定義.JUGYO(i).intDnum(j) = 0
                    If 定義.JUGYO(i).intHnum(j) < 0 Then 定義.JUGYO(i).intHnum(j) = 0
                    If itmp > 0 Then
                        定義.JUGYO(i).intDnum(j) = 0
                        定義.JUGYO(i).intHnum(j) = 0
                    End If
                    If 定義.JUGYO(i).intKnum(j) > j Then
                        定義.JUGYO(i).intJnum(j) = j + 定義.JUGYO(i).intJnum(j) - 定義.JUGYO(i).intKnum(j)
                        定義.JUGYO(i).intKnum(j) = j
                        If 定義.JUGYO(i).intJnum(j) <= 0 Or 定義.JUGYO(i).intKnum(j) <= 0 Then
                            定義.JUGYO(i).intJnum(j) = j
                            定義.JUGYO(i).intKnum(j) = j
                        End If
                    End If
                Next j
            Next i
            定義.JUGYO(0).strName = ""
            定義.JUGYO(0).strName1 = ""
            定義.JUGYO(0).strName2 = ""
            定義.JUGYO(0).CRLT(0).intC = 0
            定義.JUGYO(0).CRLT(0).intR = 0
            定義.JUGYO(0).CRLT(0).intL = 0
            定義.JUGYO(0).CRLT(0).intT = 0

            'J-CLASS:
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            ' The four grid sections must keep this order and these exact, case-sensitive markers.
            ' The comparison does not ignore case.
            If p(0) <> "J-CLASS:" Then
                Err.Raise(1099)                               '1099
            End If
            ' Both the In and Hn class grids are resized to the class count and initialised. Only
            ' the In grid is filled from the file.
            ReDim Preserve Define2.InClass2020(定義.gintClass + 1)
            Define2.InitTbINand2(Define2.InClass2020)
            ReDim Preserve Define2.HnClass2020(定義.gintClass + 1)
            Define2.InitTbINand2(Define2.HnClass2020)
            ' One block for every class 0 to gintClass, every day 0 to gintDay and every hour 0 to
            ' gintHour, including the 0 indices. The row count therefore depends on the counts
            ' read earlier.
            For idat = 0 To 定義.gintClass
                For intJ = 0 To 定義.gintDay
                    For intK = 0 To 定義.gintHour
                        iTime = iTime + 1
                        ' Each cell starts with a count row N. The For bound is evaluated once, so
                        ' N+1 entry rows follow (intI 0 to N), and the first of them overwrites
                        ' intNum(0). For example, N=2 gives three entry rows, plus one flag row.
                        Define2.InClass2020(idat).DDHH(intJ)(intK).intNum(0) = CInt(cc(iTime))  '第１集計データ数
                        For intI = 0 To Define2.InClass2020(idat).DDHH(intJ)(intK).intNum(0)
                            iTime = iTime + 1
                            p = cc(iTime).Split(","c)
                            Define2.InClass2020(idat).DDHH(intJ)(intK).intNum(intI) = CInt(p(0))
                            Define2.InClass2020(idat).DDHH(intJ)(intK).intKnum(intI) = CInt(p(1))
                            Define2.InClass2020(idat).DDHH(intJ)(intK).intJnum(intI) = CInt(p(2))
                            Define2.InClass2020(idat).DDHH(intJ)(intK).intHOPT(intI) = CInt(p(3))
                        Next intI
                        ' The flag row holds six values converted with CByte. A value outside 0 to
                        ' 255 overflows and ends the load.
                        iTime = iTime + 1
                        p = cc(iTime).Split(","c)
                        Define2.InClass2020(idat).DDHH(intJ)(intK).iBADCount = CByte(p(0))
                        Define2.InClass2020(idat).DDHH(intJ)(intK).iBadFLG1 = CByte(p(1))
                        Define2.InClass2020(idat).DDHH(intJ)(intK).iBadFLG2 = CByte(p(2))
                        Define2.InClass2020(idat).DDHH(intJ)(intK).iBadFLG3 = CByte(p(3))
                        Define2.InClass2020(idat).DDHH(intJ)(intK).iBadFLG4 = CByte(p(4))
                        Define2.InClass2020(idat).DDHH(intJ)(intK).iBadFLG5 = CByte(p(5))
                    Next intK
                Next intJ
            Next idat
            'J-Room:
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            If p(0) <> "J-Room:" Then
                Err.Raise(1099)                               '1099
            End If
            ' The room grids follow the same cell layout. Both In and Hn room arrays are resized
            ' and initialised.
            ReDim Preserve Define2.InRoom2020(定義.gintRoom + 1)
            ReDim Preserve Define2.HnRoom2020(定義.gintRoom + 1)
            Define2.InitTbINand2(Define2.InRoom2020)
            Define2.InitTbINand2(Define2.HnRoom2020)
            For idat = 0 To 定義.gintRoom
                For intJ = 0 To 定義.gintDay
                    For intK = 0 To 定義.gintHour
                        iTime = iTime + 1
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).intNum(0) = CInt(cc(iTime))  '第１集計データ数
                        For intI = 0 To Define2.InRoom2020(idat).DDHH(intJ)(intK).intNum(0)
                            iTime = iTime + 1
                            p = cc(iTime).Split(","c)
                            Define2.InRoom2020(idat).DDHH(intJ)(intK).intNum(intI) = CInt(p(0))
                            Define2.InRoom2020(idat).DDHH(intJ)(intK).intKnum(intI) = CInt(p(1))
                            Define2.InRoom2020(idat).DDHH(intJ)(intK).intJnum(intI) = CInt(p(2))
                            Define2.InRoom2020(idat).DDHH(intJ)(intK).intHOPT(intI) = CInt(p(3))
                        Next intI
                        iTime = iTime + 1
                        p = cc(iTime).Split(","c)
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).iBADCount = CByte(p(0))
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).iBadFLG1 = CByte(p(1))
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).iBadFLG2 = CByte(p(2))
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).iBadFLG3 = CByte(p(3))
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).iBadFLG4 = CByte(p(4))
                        Define2.InRoom2020(idat).DDHH(intJ)(intK).iBadFLG5 = CByte(p(5))
                    Next intK
                Next intJ
            Next idat
            'J-Lesson:
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            If p(0) <> "J-Lesson:" Then
                Err.Raise(1099)                               '1099
            End If
            ' For lessons only the In grid is resized and initialised here.
            ReDim Preserve Define2.InLesson2020(定義.gintLesson + 1)
            Define2.InitTbINand2(Define2.InLesson2020)
            For idat = 0 To 定義.gintLesson
                For intJ = 0 To 定義.gintDay
                    For intK = 0 To 定義.gintHour

                        iTime = iTime + 1
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).intNum(0) = CInt(cc(iTime)) '第１集計データ数
                        For intI = 0 To Define2.InLesson2020(idat).DDHH(intJ)(intK).intNum(0)
                            iTime = iTime + 1
                            p = cc(iTime).Split(","c)
                            Define2.InLesson2020(idat).DDHH(intJ)(intK).intNum(intI) = CInt(p(0))
                            Define2.InLesson2020(idat).DDHH(intJ)(intK).intKnum(intI) = CInt(p(1))
                            Define2.InLesson2020(idat).DDHH(intJ)(intK).intJnum(intI) = CInt(p(2))
                            Define2.InLesson2020(idat).DDHH(intJ)(intK).intHOPT(intI) = CInt(p(3))
                        Next intI
                        iTime = iTime + 1
                        p = cc(iTime).Split(","c)
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).iBADCount = CByte(p(0))
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).iBadFLG1 = CByte(p(1))
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).iBadFLG2 = CByte(p(2))
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).iBadFLG3 = CByte(p(3))
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).iBadFLG4 = CByte(p(4))
                        Define2.InLesson2020(idat).DDHH(intJ)(intK).iBadFLG5 = CByte(p(5))
                    Next intK
                Next intJ
            Next idat
            'J_TEACH
            iTime = iTime + 1
            p = cc(iTime).Split(","c)
            If p(0) <> "J-Teach:" Then
                Err.Raise(1099)                               '1099
            End If
            ' The teacher grids are last. Both In and Hn arrays are resized and initialised, and
            ' the In grid is filled from the file.
            ReDim Preserve Define2.InTeach2020(定義.gintTeach + 1)
            ReDim Preserve Define2.HnTeach2020(定義.gintTeach + 1)
            Define2.InitTbINand2(Define2.InTeach2020)
            Define2.InitTbINand2(Define2.HnTeach2020)
            For idat = 0 To 定義.gintTeach
                For intJ = 0 To 定義.gintDay
                    For intK = 0 To 定義.gintHour

                        iTime = iTime + 1
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).intNum(0) = CInt(cc(iTime))  '第１集計データ数
                        For intI = 0 To Define2.InTeach2020(idat).DDHH(intJ)(intK).intNum(0)
                            iTime = iTime + 1
                            p = cc(iTime).Split(","c)
                            Define2.InTeach2020(idat).DDHH(intJ)(intK).intNum(intI) = CInt(p(0))
                            Define2.InTeach2020(idat).DDHH(intJ)(intK).intKnum(intI) = CInt(p(1))
                            Define2.InTeach2020(idat).DDHH(intJ)(intK).intJnum(intI) = CInt(p(2))
                            Define2.InTeach2020(idat).DDHH(intJ)(intK).intHOPT(intI) = CInt(p(3))
                        Next intI
                        iTime = iTime + 1
                        p = cc(iTime).Split(","c)
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).iBADCount = CByte(p(0))
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).iBadFLG1 = CByte(p(1))
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).iBadFLG2 = CByte(p(2))
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).iBadFLG3 = CByte(p(3))
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).iBadFLG4 = CByte(p(4))
                        Define2.InTeach2020(idat).DDHH(intJ)(intK).iBadFLG5 = CByte(p(5))
                    Next intK
                Next intJ
            Next idat

            GC.Collect()


            fileinout.sJSSETALL()
            itmp = 0
            ' The 96 slots form a 12-day by 8-hour grid, matching the caps on gintDMAX and
            ' gintHMAX. Slot icha maps to day Int((icha-1)/8)+1 and hour (icha-1) Mod 8+1, so icha
            ' 10 is day 2, hour 2.
            For icha = 1 To 96
                idat = Int((icha - 1) / 8) + 1
                intJ = (icha - 1) Mod 8 + 1
                ' The clear at index icha never erases a number written earlier, because those
                ' were written at indices no larger than the running count. So entries 1 to obiMAX
                ' are filled and the rest are 0.
                basFileN.gintNumobi(icha) = 0
                ' Only slots whose base code is 1, 9 or 57 get consecutive numbers. gintobiNum
                ' maps slot to number, and gintNumobi maps number back to slot. For example, if
                ' only slots 3 and 10 qualify, gintobiNum(3)=1, gintobiNum(10)=2, gintNumobi(1)=3
                ' and gintNumobi(2)=10.
                If (定義.gintKihon.iNM(idat, intJ) = 1 Or 定義.gintKihon.iNM(idat, intJ) = 9) Or 定義.gintKihon.iNM(idat, intJ) = 57 Then
                    itmp = itmp + 1
                    basFileN.gintobiNum(icha) = itmp
                    basFileN.gintNumobi(itmp) = icha
                Else
                    basFileN.gintobiNum(icha) = 0
                End If
            Next icha
            basFileN.obiMAX = itmp
            ' Each day name is matched by a kanji or a lowercase three-letter English
            ' abbreviation, giving 0 for Monday up to 6 for Sunday.
            For intJ = 1 To filedefine.gintDMAX
                If (InStr(定義.gstrDay(intJ), "月") > 0 Or InStr(定義.gstrDay(intJ), "mon") > 0) Then
                    filedefine.gintYOBI(intJ) = 0
                ElseIf (InStr(定義.gstrDay(intJ), "火") > 0 Or InStr(定義.gstrDay(intJ), "tue") > 0) Then
                    filedefine.gintYOBI(intJ) = 1
                ElseIf (InStr(定義.gstrDay(intJ), "水") > 0 Or InStr(定義.gstrDay(intJ), "wed") > 0) Then
                    filedefine.gintYOBI(intJ) = 2
                ElseIf (InStr(定義.gstrDay(intJ), "木") > 0 Or InStr(定義.gstrDay(intJ), "thu") > 0) Then
                    filedefine.gintYOBI(intJ) = 3
                ElseIf (InStr(定義.gstrDay(intJ), "金") > 0 Or InStr(定義.gstrDay(intJ), "fri") > 0) Then
                    filedefine.gintYOBI(intJ) = 4
                ElseIf (InStr(定義.gstrDay(intJ), "土") > 0 Or InStr(定義.gstrDay(intJ), "sat") > 0) Then
                    filedefine.gintYOBI(intJ) = 5
                ElseIf (InStr(定義.gstrDay(intJ), "日") > 0 Or InStr(定義.gstrDay(intJ), "sun") > 0) Then
                    filedefine.gintYOBI(intJ) = 6
                Else
                    ' An unrecognised name gets a weekday from its position. For example, day 9
                    ' gives (9-1) Mod 7 = 1.
                    filedefine.gintYOBI(intJ) = (intJ - 1) Mod 7
                End If
            Next intJ
            ' The path is compared as a string with the auto-backup path from the registry. By
            ' default that is the application path followed by the backup file name. A match shows
            ' a warning telling the user to save under a new name.
            If FileName = GetSetting(定義.gconstRegName, "OPTION", "SAVEPATH", GetSetting(定義.gconstRegName, "USER", "AplPath", ".\") & "自動バックアップ.ide") Then
                MsgBox("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。", 48, "注意")
            End If
            pStart = False
            GC.Collect()
            定義.GintFileSuccess = 1
            funGetIdexFile = 1
            Exit Function
        Catch ex As Exception
            ' The user is asked a yes/no question. Yes opens the file with the legacy FileOpen in
            ' Input mode and closes it again, and any error from that is ignored.
            If MsgBox("システムのエンコード", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                Try
                    Dim aname As Integer = FreeFile()
                    FileOpen(aname, FileName, OpenMode.Input)
                    FileClose(aname)
                Catch ex2 As Exception
                End Try
            End If
            pStart = False
            ' The Visual Basic error number becomes the return value. For example, a wrong section
            ' marker returns 1099.
            funGetIdexFile = Err.Number()

            Select Case Err.Number()
                ' Error 9, an index past the end of an array, usually comes from a short row or a
                ' truncated file. It gets the message about damaged data or a different character
                ' encoding.
                Case 9
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                ' Raised by the check on the third row.
                Case 1098
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                ' Raised by every section-marker mismatch. The message says the file is damaged or
                ' is not a file of this application.
                Case 1099
                    MsgBox("指定されたファイルは、データが壊れているか、サンプルのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                ' Any other failure, such as a bad number or a CByte overflow, shows the general
                ' read-error message and resets gstrDESTPATH.
                Case Else
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    fileout.gstrDESTPATH = fileout.gstrDataFileName
            End Select
        End Try
        ' Reached only from the parse-error Catch above. Success leaves earlier through Exit
        ' Function.
        pStart = False
    End Function
End Module

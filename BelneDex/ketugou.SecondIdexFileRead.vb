' Loads a comma-separated timetable data file into the module's shared arrays and counters,
' replacing what they held. funGetIdexFileM reads the whole file as Shift_JIS text, strips the
' double quotes and splits it into lines. It then walks those lines with one row counter: first
' fixed header rows, then the CLASS:, ROOM:, LESSON:, TEACH:, SJYUGYO: and JUGYO: sections in that
' order. Each section starts with a marker line that carries its entry count. Later sections check
' their references against counts read earlier, so the section order cannot change. Read failures
' can be retried through message boxes, and every parse failure ends in one handler that maps the
' error number to a message.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.IO

Imports BelneDex.colorSet

Imports BelneDex.frmAdjust
Imports BelneDex.Define
Imports BelneDex.print
Imports BelneDex.chg
Imports BelneDex.sub2
Imports BelneDex.Grid1
Imports BelneDex.fileinout
Imports BelneDex.sub2023

Partial Module ketugou
    ''' <summary>
    ''' Returns 1 without reading anything if the static busy flag is already set. It returns 0
    ''' after a full load, 55 when the user declines a retry offered for a folder or I/O error, and
    ''' otherwise Err.Number of the failure. On success the M-prefixed globals, gSavedDate and
    ''' gSavedTime hold the file's contents.
    ''' </summary>
    Public Function funGetIdexFileM(ByRef FileName As String) As Integer
        Dim strsBind() As String
        Dim i1 As Integer
        Dim J As Integer
        ' Static, so it keeps its value between calls and blocks a second load while one is
        ' running. Each exit path below sets it back to False, and each retry sets it to True
        ' again.
        Static bolERR As Boolean
        Dim k As Integer
        Dim strZen As String
        Dim ts() As String
        Dim tb() As Object

        ' Holds the raw text of a name line in the SJYUGYO section when that line doesn't split
        ' into exactly three fields.
        Dim Buf2(48) As Char

        Dim st As String = ""
        ' This value is returned only when the busy flag was already set. Once the flag is taken,
        ' the result becomes 0 and is overwritten on failure.
        funGetIdexFileM = 1

        If bolERR = True Then

        Else
            bolERR = True
            funGetIdexFileM = 0
' Retries jump here and read the file again from the start, with StxtRow and all parsing redone.
ReLoadID:
            Try
                ' The whole file is read at once in Shift_JIS. Every later step works on the
                ' in-memory line array, not on the stream.
                Using objReader As New System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), False, 1)
                    st = objReader.ReadToEnd()
                    objReader.Close()
                    objReader.Dispose()
                End Using
                ' Removes every double quote, so quoted fields compare bare against markers such
                ' as "HEAD:". A comma inside quotes still splits the field.
                st = Replace(st, """", "")
                ' Splits on CRLF only, and StringSplitOptions.None keeps empty lines, so each
                ' record stays at its fixed row position. A file with bare LF endings becomes one
                ' line, and the parse then runs past the array end.
                strsBind = st.Split(New String() {vbCrLf}, StringSplitOptions.None)
                System.GC.Collect()
            Catch Exp As Exception
                bolERR = False
                ' FileNotFoundException and DirectoryNotFoundException both derive from
                ' IOException. They must be tested before the IOException branch, or that branch
                ' would take them.
                If TypeOf Exp Is System.IO.FileNotFoundException Then
                    MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                    ' In a VB Catch block, Err is filled from the caught exception, so the number
                    ' returned here comes from that exception.
                    funGetIdexFileM = Err.Number
                    Exit Function
                ElseIf TypeOf Exp Is System.IO.DirectoryNotFoundException Then
                    ' Answering Yes retries with no limit; answering No returns 55.
                    If MsgBox("フォルダが見つかりません。" & vbCrLf & "再試行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        ' Both outcomes jump back to the read with the busy flag set again.
                        If TryNETDrive(FileName) Then
                            bolERR = True
                            GoTo ReLoadID
                        Else
                            bolERR = True
                            GoTo ReLoadID
                        End If
                    Else
                        MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")
                        funGetIdexFileM = 55
                        Exit Function
                    End If
                ElseIf TypeOf Exp Is System.IO.IOException Then
                    ' The exception's own message is shown. Yes rereads the file; No returns 55
                    ' without a further message.
                    If MsgBox(Exp.Message.ToString & vbCrLf & "再試行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        bolERR = True
                        GoTo ReLoadID
                    Else
                        funGetIdexFileM = 55
                        Exit Function
                    End If
                ElseIf TypeOf Exp Is System.UnauthorizedAccessException Then
                    ' Shows a message only and then falls through to return Err.Number below.
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                Else

                    ' Branches here that neither retry nor exit return the error number below.
                    Select Case Err.Number
                        ' Only codes 70, 71 and 68 offer a retry. Cancel there, and every other
                        ' code, reaches the return of Err.Number.
                        Case 61
                            MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                        Case 62
                            MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                        Case 70
                            If MsgBox("ディスクが準備されていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                                funGetIdexFileM = 0
                                bolERR = True
                                GoTo ReLoadID
                            Else
                            End If

                        Case 71, 68
                            If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                                funGetIdexFileM = 0
                                bolERR = True
                                GoTo ReLoadID
                            Else

                            End If
                        Case Else
                            MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    End Select
                End If
                funGetIdexFileM = Err.Number
                Exit Function
            End Try

            Try
                ' StxtRow is the only cursor, and rows 0 and 1 are skipped. Up to the OPTION:
                ' block it points at the next unread row after each read. From the CLASS: marker
                ' on, it points at the row just read and is advanced before each read, so every
                ' bare increment stands for a row that must exist in the file.
                Dim StxtRow As Integer = 0

                StxtRow = StxtRow + 1 ' 文字列の行数カウント用

                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ' Row 2 is read here, but the counter moves on before the check, so the check
                ' below still tests row 2's fields.
                ts = Split(strsBind(StxtRow), ",")

                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ' The first field of row 2 must equal 2000, or error 1098 is raised. The
                ' comparison converts the text to a number, so non-numeric text throws a cast
                ' error and ends in the general message instead.
                If ts(0) <> 2000 Then Err.Raise(1098)

                ' Fields 3 and 4 of row 2 become the saved date and time globals.
                gSavedDate = ts(3)
                gSavedTime = ts(4)

                ts = Split(strsBind(StxtRow), ",")
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ' Row 3 must start with HEAD:, otherwise 1099 is raised.
                If ts(0) <> "HEAD:" Then Err.Raise(1099)

                ts = Split(strsBind(StxtRow), ",")
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ' Row 4 holds six numbers, copied to MintGakko(1) to MintGakko(6), then a name in
                ' field 6.
                MstrGName = ts(6)
                For i1 = 0 To 5
                    MintGakko(i1 + 1) = CInt(ts(i1))
                Next i1

                ts = Split(strsBind(StxtRow), ",")
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                MstrJName = ts(0)
                MintHiruyasumi = CInt(ts(1))

                ts = Split(strsBind(StxtRow), ",") '曜日数
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                MintDay = CInt(ts(0))
                ' The array grows only past 14 entries. Array.Copy copies every field after the
                ' first, not MintDay of them, so the row must not hold more names than the array
                ' has room for. For example, "5,a,b,c,d,e" gives MintDay 5 and fills MstrDay(1) to
                ' MstrDay(5).
                If MintDay > 14 Then ReDim Preserve MstrDay(MintDay)
                Array.Copy(ts.Clone, 1, MstrDay, 1, ts.Length - 1)
                ts = Split(strsBind(StxtRow), ",")
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                MintHour = CInt(ts(0))
                ' Same layout as the day row, with a growth threshold of 16.
                If MintHour > 16 Then ReDim Preserve MstrHour(MintHour)
                Array.Copy(ts.Clone, 1, MstrHour, 1, ts.Length - 1)
                ' Row 8 is passed whole, commas included, to fstrMiNMExpand.
                MintKihon = fstrMiNMExpand(strsBind(StxtRow))
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ts = Split(strsBind(StxtRow), ",")
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ' Row 9's first field is kept and tested only after rows 10 and 11 are skipped.
                strZen = ts(0)
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用

                If strZen <> "OPTION:" Then Err.Raise(1099)

                ts = Split(strsBind(StxtRow), ",")
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ' Row 12 holds the last option index, so MintOPTKamMAX + 1 rows of four values
                ' follow. With 2 they are rows 13 to 15, leaving the counter at 16.
                MintOPTKamMAX = CInt(ts(0))
                For i1 = 0 To MintOPTKamMAX
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    For J = 0 To 3
                        MintOPTKam(J, i1) = CShort(tb(J))
                    Next J
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                Next i1

                ' One row is skipped, one value is read, and two more rows are skipped. With an
                ' option maximum of 2, this puts the CLASS: marker at row 19.
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ts = strsBind(StxtRow).Split(New Char() {","c})
                Dim ii2 As Integer
                ii2 = ts(0)
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ts = strsBind(StxtRow).Split(New Char() {","c})
                strZen = ts(0)
                ' The count is converted before the marker is tested, so a non-numeric second
                ' field fails as a conversion error rather than 1099.
                MintClass = CShort(ts(1))
                If strZen <> "CLASS:" Then Err.Raise(1099)
                ' Entries 0 to MintClass are all read from the file, so the file holds MintClass +
                ' 1 class records. The array keeps one more slot beyond them.
                ReDim Preserve MClass(MintClass + 1)
                Call FixClass(MClass)

                ' Each record spans five lines: names, attributes, lock plus option text, and two
                ' lines that are passed over.
                For i1 = 0 To MintClass
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MClass(i1).intNum = CInt(tb(0))
                    MClass(i1).strName = CStr(tb(1))
                    MClass(i1).strName1 = CStr(tb(2))
                    MClass(i1).strName2 = CStr(tb(3))
                    MClass(i1).strsCHOOL = CStr(tb(4))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MClass(i1).intRoom = CInt(tb(0))
                    MClass(i1).intLEN = CInt(tb(1))
                    MClass(i1).strZoku1 = CStr(tb(2))
                    MClass(i1).strZoku2 = CStr(tb(3))
                    MClass(i1).strZoku3 = CStr(tb(4))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MClass(i1).iLock = CInt(tb(0))
                    MClass(i1).strZoku4 = ""
                    MClass(i1).iOPT = fstrMiNMExpand(CStr(tb(1)))
                    ' The colour and print-order fields are filled from the expanded option data.
                    ilColorJunCONV(MClass(i1).iOPT, MClass(i1).lngColor, MClass(i1).intPRTJun)
                    ' The mask is 1 only when option cell (0, 7) equals 2; any other value gives
                    ' 0.
                    If MClass(i1).iOPT.iNM(0, 7) = 2 Then MClass(i1).optMASK = 1 Else MClass(i1).optMASK = 0

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用


                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用

                Next i1
                ' Entry 0 is read like the others, but its names are blanked. Later range checks
                ' map bad references to 0, so entry 0 acts as the empty choice.
                MClass(0).strName = "" : MClass(0).strName1 = "" : MClass(0).strName2 = ""
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                ts = strsBind(StxtRow).Split(New Char() {","c})
                MintRoom = CShort(ts(1))
                ' The room count is converted before the ROOM: marker is tested, as for classes,
                ' and each room uses the same five-line layout.
                If ts(0) <> "ROOM:" Then Err.Raise(1099)
                ReDim Preserve MRoom(MintRoom + 1)
                Call FixClass(MRoom)
                For i1 = 0 To MintRoom
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用

                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MRoom(i1).intNum = CInt(tb(0))

                    MRoom(i1).strName = CStr(tb(1))
                    MRoom(i1).strName1 = CStr(tb(2))
                    MRoom(i1).strName2 = CStr(tb(3))
                    MRoom(i1).strsCHOOL = CStr(tb(4))
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MRoom(i1).intRoom = CInt(tb(0))
                    MRoom(i1).intLEN = CInt(tb(1))
                    MRoom(i1).strZoku1 = CStr(tb(2))
                    MRoom(i1).strZoku2 = CStr(tb(3))
                    MRoom(i1).strZoku3 = CStr(tb(4))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MRoom(i1).iLock = CInt(tb(0))
                    MRoom(i1).strZoku4 = ""
                    MRoom(i1).iOPT = fstrMiNMExpand(CStr(tb(1)))
                    ilColorJunCONV(MRoom(i1).iOPT, MRoom(i1).lngColor, MRoom(i1).intPRTJun)
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用


                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                Next i1
                MRoom(0).strName = "" : MRoom(0).strName1 = "" : MRoom(0).strName2 = ""
                ' Room 0's length depends on gSPFlg2, the same flag that later lets a placement
                ' keep an empty room without being marked invalid.
                If gSPFlg2 > 0 Then
                    MRoom(0).intLEN = 20
                Else
                    MRoom(0).intLEN = 1
                End If

                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                tb = strsBind(StxtRow).Split(New Char() {","c})
                MintLesson = CShort(tb(1))
                If tb(0) <> "LESSON:" Then Err.Raise(1099)
                ' Unlike the other sections, this ReDim has no Preserve, so the lesson array
                ' starts fresh before FixLesson runs.
                ReDim MLesson(MintLesson + 1)
                Call FixLesson(MLesson)
                For i1 = 0 To MintLesson
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MLesson(i1).intNum = CInt(tb(0))
                    MLesson(i1).strName = CStr(tb(1))
                    MLesson(i1).strName1 = CStr(tb(2))
                    MLesson(i1).strName2 = CStr(tb(3))
                    MLesson(i1).strsCHOOL = CStr(tb(4))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MLesson(i1).intRoom = CInt(tb(0))
                    MLesson(i1).intLEN = CInt(tb(1))
                    MLesson(i1).strZoku1 = CStr(tb(2))
                    MLesson(i1).strZoku2 = CStr(tb(3))
                    MLesson(i1).strZoku3 = CStr(tb(4))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MLesson(i1).iLock = CInt(tb(0))
                    ' Only the upper bound is checked here, against the room count read earlier.
                    ' This is why the ROOM: section must precede LESSON:.
                    If MLesson(i1).intRoom > MintRoom Then MLesson(i1).intRoom = 0
                    MLesson(i1).iOPT = fstrMiNMExpand(CStr(tb(1)))
                    ilColorJunCONV(MLesson(i1).iOPT, MLesson(i1).lngColor, MLesson(i1).intPRTJun)
                    MLesson(i1).intNOCount = MLesson(i1).iOPT.iNM(0, 8)
                    ' Each option cell stores its flag plus one, and the value is then limited to
                    ' 0 or 1. For example, a cell value of 2 gives 1, while 1, 0 or 5 give 0. The
                    ' same rule applies to the next-day and afternoon flags below.
                    MLesson(i1).int2PerDay = MLesson(i1).iOPT.iNM(0, 7) - 1
                    If MLesson(i1).int2PerDay < 0 Or MLesson(i1).int2PerDay > 1 Then MLesson(i1).int2PerDay = 0
                    MLesson(i1).int2DayRun = MLesson(i1).iOPT.iNM(0, 6) - 1
                    If MLesson(i1).int2DayRun < 0 Or MLesson(i1).int2DayRun > 1 Then MLesson(i1).int2DayRun = 0
                    If MLesson(i1).iOPT.iNM(0, 5) = 2 Then MLesson(i1).optMASK = 1 Else MLesson(i1).optMASK = 0
                    MLesson(i1).int2NoAFTN = MLesson(i1).iOPT.iNM(0, 4) - 1
                    If MLesson(i1).int2NoAFTN < 0 Or MLesson(i1).int2NoAFTN > 1 Then MLesson(i1).int2NoAFTN = 0
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    ' The fourth line's first field is always stored. Only a line with three or
                    ' more fields sets both extra values. A line with one or two fields copies
                    ' int2NoAFTN into intCareAFTN and leaves int2PDEach unchanged.
                    If tb(0) Is Nothing Then
                    Else
                        MLesson(i1).int2DayWKEND = CInt(tb(0))
                        If tb.Length > 2 Then
                            MLesson(i1).intCareAFTN = CInt(tb(1))
                            MLesson(i1).int2PDEach = CInt(tb(2))
                        Else
                            MLesson(i1).intCareAFTN = MLesson(i1).int2NoAFTN
                        End If
                    End If
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                Next i1
                ' Lesson entry 0's names are blanked so that entry 0 stays the empty choice, as
                ' for classes and rooms.
                MLesson(0).strName = "" : MLesson(0).strName1 = "" : MLesson(0).strName2 = ""
                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                tb = strsBind(StxtRow).Split(New Char() {","c})
                MintTeach = CShort(tb(1))
                If tb(0) <> "TEACH:" Then Err.Raise(1099)
                ' Teacher records also span five lines, but the second line carries eleven fields
                ' and the fourth carries five or six option values.
                ReDim Preserve MTeach(MintTeach + 1)
                Call FixTeach(MTeach)
                For i1 = 0 To MintTeach
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MTeach(i1).intNum = CInt(tb(0))

                    MTeach(i1).strName = CStr(tb(1))
                    MTeach(i1).strName1 = CStr(tb(2))
                    MTeach(i1).strName2 = CStr(tb(3))

                    MTeach(i1).strsCHOOL = CStr(tb(4))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MTeach(i1).intRoom = CInt(tb(0))
                    MTeach(i1).intLEN = CInt(tb(1))
                    MTeach(i1).strZoku1 = CStr(tb(2))
                    MTeach(i1).strZoku2 = CStr(tb(3))
                    MTeach(i1).strZoku3 = CStr(tb(4))
                    MTeach(i1).strZoku4 = CStr(tb(5))
                    MTeach(i1).strZoku5 = CStr(tb(6))
                    strZen = CStr(tb(7))
                    MTeach(i1).opt1JKN = 0
                    MTeach(i1).strZoku6 = ""
                    ' Field 7 of the second line sets opt1JKN, and fields 8 to 10 follow it.
                    MTeach(i1).opt1JKN = CInt(tb(7))
                    MTeach(i1).optONAJ = CInt(tb(8))
                    MTeach(i1).optNJKN = CInt(tb(9))
                    MTeach(i1).strZoku6 = CStr(tb(10))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MTeach(i1).optRENZOK = CInt(tb(0))
                    MTeach(i1).optMAX = CInt(tb(1))
                    MTeach(i1).optMASK = CInt(tb(2))
                    MTeach(i1).iLock = CInt(tb(3))
                    MTeach(i1).iOPT = fstrMiNMExpand(CStr(tb(4)))
                    ' A stored length of 0 is treated as 1.
                    If MTeach(i1).intLEN = 0 Then MTeach(i1).intLEN = 1
                    ' A teacher's intRoom is bounded by the class count, not the room count. A
                    ' zero, negative or too-large value is reset to 0, and strZoku3 is cleared
                    ' with it.
                    If MTeach(i1).intRoom > MintClass Or MTeach(i1).intRoom <= 0 Then MTeach(i1).intRoom = 0 : MTeach(i1).strZoku3 = ""
                    ilColorJunCONV(MTeach(i1).iOPT, MTeach(i1).lngColor, MTeach(i1).intPRTJun)
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MTeach(i1).optRENs = CShort(tb(0))
                    MTeach(i1).optRENBRK = CShort(tb(1))
                    MTeach(i1).opt1JKin = CShort(tb(2))
                    MTeach(i1).optGOZEN = CShort(tb(3))
                    MTeach(i1).optTCLSRen = CShort(tb(4))
                    ' The sixth field is optional; when the line has only five fields, optGakunen
                    ' is not assigned.
                    If tb.Length > 5 Then MTeach(i1).optGakunen = CShort(tb(5))
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                Next i1

                MTeach(0).strName = "" : MTeach(0).strName1 = "" : MTeach(0).strName2 = ""
                ' Teacher 0's length depends on gSPFlg, the same flag that tolerates empty teacher
                ' references in placements below.
                If gSPFlg > 0 Then
                    MTeach(0).intLEN = 10
                Else
                    MTeach(0).intLEN = 1
                End If

                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                tb = strsBind(StxtRow).Split(New Char() {","c})
                MintSJyugyo = CShort(tb(1))
                If tb(0) <> "SJYUGYO:" Then Err.Raise(1099)
                ReDim Preserve MSentaku(MintSJyugyo + 1)
                Call InitTbGOUDO(MSentaku)
                For i1 = 0 To MintSJyugyo
                    ' k marks that the current record holds an invalid reference, and it is reset
                    ' for each record. Once set, it clears the day and hour of all of that
                    ' record's placements further down.
                    k = 0
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MSentaku(i1).intNum = CInt(tb(0))
                    MSentaku(i1).strName = CStr(tb(1))
                    MSentaku(i1).strName1 = CStr(tb(2))
                    MSentaku(i1).strName2 = CStr(tb(3))

                    ' Blank short names fall back to the full name.
                    If Trim(MSentaku(i1).strName1) = "" Then MSentaku(i1).strName1 = MSentaku(i1).strName
                    If Trim(MSentaku(i1).strName2) = "" Then MSentaku(i1).strName2 = MSentaku(i1).strName

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MSentaku(i1).iLock = CInt(tb(0))
                    ' Only a copy of the expanded iNM matrix is kept here, not the whole expanded
                    ' result.
                    MSentaku(i1).iOPT = fstrMiNMExpand(CStr(tb(1))).iNM.Clone
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    ' This line holds a single integer, the last entry index. Entries 0 to
                    ' intCRLTMAX follow, three lines each.
                    MSentaku(i1).intCRLTMAX = CInt(strsBind(StxtRow))
                    For j = 0 To MSentaku(i1).intCRLTMAX
                        ' JName(0) is cleared on every pass, and nothing in the loop sets index 0.
                        ' So whenever the loop runs at least once, the label is chosen from the
                        ' name below.
                        MSentaku(i1).JName(0) = ""
                        Buf2 = "                 "
                        StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                        tb = strsBind(StxtRow).Split(New Char() {","c})
                        MSentaku(i1).CRLT(j).intC = CInt(tb(0))
                        MSentaku(i1).CRLT(j).intL = CInt(tb(1))
                        MSentaku(i1).CRLT(j).intR = CInt(tb(2))
                        MSentaku(i1).CRLT(j).intT = CInt(tb(3))
                        MSentaku(i1).CRLT(j).intG = CInt(tb(4))

                        StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                        tb = strsBind(StxtRow).Split(New Char() {","c})
                        ' The flag text is padded to 33 characters, with nulls replaced by spaces.
                        ' A longer field is cut to its first 33 characters by the ReDim Preserve
                        ' below. For example, a 40-character field keeps characters 0 to 32.
                        MSentaku(i1).CRLT(j).jFlg = (CStr(tb(0)).PadRight(33).Replace(vbNullChar, " ").ToCharArray)
                        If MSentaku(i1).CRLT(j).jFlg Is Nothing Then
                            ReDim MSentaku(i1).CRLT(j).jFlg(32)
                        Else
                            If MSentaku(i1).CRLT(j).jFlg.Length <> 33 Then ReDim Preserve MSentaku(i1).CRLT(j).jFlg(32)
                        End If

                        StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                        tb = strsBind(StxtRow).Split(New Char() {","c})
                        ' Entry 0's indices are neither range-checked nor given names; only
                        ' entries 1 and up are.
                        If j > 0 Then
                            ' Any class, room, lesson or teacher index outside 1 to its count
                            ' becomes 0. That also sets k, except for an empty room when gSPFlg2 >
                            ' 0 or an empty teacher when gSPFlg > 0.
                            If MSentaku(i1).CRLT(j).intC > MintClass Or MSentaku(i1).CRLT(j).intC <= 0 Then MSentaku(i1).CRLT(j).intC = 0 : k = 1
                            If MSentaku(i1).CRLT(j).intR > MintRoom Or MSentaku(i1).CRLT(j).intR <= 0 Then
                                MSentaku(i1).CRLT(j).intR = 0
                                If gSPFlg2 > 0 Then
                                Else : k = 1
                                End If
                            End If
                            If MSentaku(i1).CRLT(j).intL > MintLesson Or MSentaku(i1).CRLT(j).intL <= 0 Then MSentaku(i1).CRLT(j).intL = 0 : k = 1
                            If MSentaku(i1).CRLT(j).intT > MintTeach Or MSentaku(i1).CRLT(j).intT <= 0 Then
                                MSentaku(i1).CRLT(j).intT = 0
                                If gSPFlg > 0 Then
                                Else : k = 1
                                End If
                            End If
                            ' Exactly three fields give three separate names, and blank ones fall
                            ' back to the first. Any other field count uses the whole raw line,
                            ' commas included and trimmed, for all three names.
                            If tb IsNot Nothing AndAlso tb.Length = 3 Then
                                MSentaku(i1).JName(j) = CStr(tb(0))
                                MSentaku(i1).JName1(j) = CStr(tb(1))
                                If Trim(MSentaku(i1).JName1(j)) = "" Then MSentaku(i1).JName1(j) = MSentaku(i1).JName(j)
                                MSentaku(i1).JName2(j) = CStr(tb(2))
                                If Trim(MSentaku(i1).JName2(j)) = "" Then MSentaku(i1).JName2(j) = MSentaku(i1).JName(j)
                            Else
                                ' Assigning a String to the Char array replaces Buf2 with that
                                ' line's characters, whatever its length.
                                Buf2 = strsBind(StxtRow)
                                MSentaku(i1).JName(j) = fstrCRcut(Trim(New String(Buf2)), 0)
                                MSentaku(i1).JName1(j) = fstrCRcut(Trim(New String(Buf2)), 0)
                                MSentaku(i1).JName2(j) = fstrCRcut(Trim(New String(Buf2)), 0)
                            End If
                        End If
                    Next j
                    ' The names are padded on the left so that Right works on names shorter than
                    ' the suffix. For example, a name ending in 会議, 科会, 年会, 部会 or 委員会 gets the 会議
                    ' label, one ending in 実習 gets 実習, and one starting with 総合 gets 総合. Every
                    ' other name gets 同時展開.
                    If Trim(MSentaku(i1).JName(0)) = "" Then
                        If Right("  " & Trim(MSentaku(i1).strName), 2) = "会議" Or Right("  " & Trim(MSentaku(i1).strName), 2) = "科会" Or Right("  " & Trim(MSentaku(i1).strName), 2) = "年会" Or Right("  " & Trim(MSentaku(i1).strName), 2) = "部会" Or Right("  　" & Trim(MSentaku(i1).strName), 3) = "委員会" Then
                            MSentaku(i1).JName(0) = "会議" : MSentaku(i1).JName1(0) = "会議" : MSentaku(i1).JName2(0) = "会議"
                        ElseIf Right("  " & Trim(MSentaku(i1).strName), 2) = "実習" Then
                            MSentaku(i1).JName(0) = "実習" : MSentaku(i1).JName1(0) = "実習" : MSentaku(i1).JName2(0) = "実習"
                        ElseIf Left(Trim(MSentaku(i1).strName) & "  ", 2) = "総合" Then
                            MSentaku(i1).JName(0) = "総合" : MSentaku(i1).JName1(0) = "総合" : MSentaku(i1).JName2(0) = "総合"

                        Else

                            MSentaku(i1).JName(0) = "同時展開" : MSentaku(i1).JName1(0) = "同時展開" : MSentaku(i1).JName2(0) = "同時展開"
                        End If


                    End If

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    ts = strsBind(StxtRow).Split(New Char() {","c})
                    ' The placement count, the group maximum, and a group switch that is on for
                    ' any value above 0.
                    MSentaku(i1).numMAX = CInt(ts(0))
                    MSentaku(i1).intGroupMax = CInt(ts(1))
                    MSentaku(i1).bolGroupEnabled = If(CInt(ts(2)) > 0, True, False)

                    ' Two rows are passed over before the numMAX placement rows, each with day,
                    ' hour, hour option, and the J and K values.
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    For j = 1 To MSentaku(i1).numMAX
                        StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                        tb = strsBind(StxtRow).Split(New Char() {","c})
                        MSentaku(i1).intDnum(j) = CShort(tb(0))
                        MSentaku(i1).intHnum(j) = CShort(tb(1))
                        MSentaku(i1).intHOPT(j) = CShort(tb(2))
                        MSentaku(i1).intJnum(j) = CShort(tb(3))
                        MSentaku(i1).intKnum(j) = CShort(tb(4))
                        If k > 0 Then MSentaku(i1).intDnum(j) = 0 : MSentaku(i1).intHnum(j) = 0
                        ' A K value larger than the placement's own position j is pulled back to
                        ' j, and J is shifted by the same amount. For example, j = 2, J = 5, K = 4
                        ' gives J = 3, K = 2. If j = 1, J = 2, K = 3, J becomes 0, so both are
                        ' reset to 1.
                        If MSentaku(i1).intKnum(j) > j Then
                            MSentaku(i1).intJnum(j) = CShort(j + MSentaku(i1).intJnum(j) - MSentaku(i1).intKnum(j))
                            MSentaku(i1).intKnum(j) = CShort(j)
                            If MSentaku(i1).intJnum(j) <= 0 Or MSentaku(i1).intKnum(j) <= 0 Then
                                MSentaku(i1).intJnum(j) = CShort(j)
                                MSentaku(i1).intKnum(j) = CShort(j)
                            End If
                        End If
                    Next j

                    ' Colour and print order come from the cloned option matrix through
                    ' ilColorJunCONV2, after the placements are read.
                    colorSet.ilColorJunCONV2(MSentaku(i1).iOPT, MSentaku(i1).lngColor, MSentaku(i1).intPRTJun)


                Next i1
                MSentaku(0).strName = "" : MSentaku(0).strName1 = "" : MSentaku(0).strName2 = ""


                StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                tb = strsBind(StxtRow).Split(New Char() {","c})
                MintJyugyo = CShort(tb(1))
                If tb(0) <> "JUGYO:" Then Err.Raise(1099)
                ' JUGYO records hold a single entry, CRLT(0), read from their third line. Its
                ' indices are checked the same way as SJYUGYO entries 1 and up.
                ReDim Preserve MJUGYO(MintJyugyo + 1)
                Call InitTbJYUGYO(MJUGYO)
                For i1 = 0 To MintJyugyo
                    k = 0
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MJUGYO(i1).intNum = CInt(tb(0))
                    MJUGYO(i1).strName = CStr(tb(1))
                    MJUGYO(i1).strName1 = CStr(tb(2))
                    MJUGYO(i1).strName2 = CStr(tb(3))

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MJUGYO(i1).iLock = CInt(tb(0))
                    MJUGYO(i1).iOPT = fstrMiNMExpand(CStr(tb(1))).iNM.Clone
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    tb = strsBind(StxtRow).Split(New Char() {","c})
                    MJUGYO(i1).CRLT(0).intC = CInt(tb(0))
                    MJUGYO(i1).CRLT(0).intL = CInt(tb(1))
                    MJUGYO(i1).CRLT(0).intR = CInt(tb(2))
                    MJUGYO(i1).CRLT(0).intT = CInt(tb(3))
                    ' The same 33-character rule applies to the flag text in field 4.
                    MJUGYO(i1).CRLT(0).jFlg = (CStr(tb(4)).PadRight(33).Replace(vbNullChar, " ").ToCharArray)
                    If MJUGYO(i1).CRLT(0).jFlg.Length <> 33 Then ReDim Preserve MJUGYO(i1).CRLT(0).jFlg(32)

                    ' Names are passed through fstrCRcut here, after the fields are stored rather
                    ' than while they are read.
                    MJUGYO(i1).strName = fileinout.fstrCRcut(MJUGYO(i1).strName, 0)
                    MJUGYO(i1).strName1 = fileinout.fstrCRcut(MJUGYO(i1).strName1, 0)
                    MJUGYO(i1).strName2 = fileinout.fstrCRcut(MJUGYO(i1).strName2, 0)

                    If MJUGYO(i1).CRLT(0).intC > MintClass Or MJUGYO(i1).CRLT(0).intC <= 0 Then MJUGYO(i1).CRLT(0).intC = 0 : k = 1
                    If MJUGYO(i1).CRLT(0).intR > MintRoom Or MJUGYO(i1).CRLT(0).intR <= 0 Then
                        MJUGYO(i1).CRLT(0).intR = 0
                        If gSPFlg2 > 0 Then
                        Else : k = 1
                        End If
                    End If
                    If MJUGYO(i1).CRLT(0).intL > MintLesson Or MJUGYO(i1).CRLT(0).intL <= 0 Then MJUGYO(i1).CRLT(0).intL = 0 : k = 1
                    If MJUGYO(i1).CRLT(0).intT > MintTeach Or MJUGYO(i1).CRLT(0).intT <= 0 Then
                        MJUGYO(i1).CRLT(0).intT = 0
                        If gSPFlg > 0 Then
                        Else : k = 1
                        End If
                    End If

                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    ' The placement count is one whole line, followed by two rows that are passed
                    ' over.
                    MJUGYO(i1).numMAX = CInt(strsBind(StxtRow))
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    StxtRow = StxtRow + 1 ' 文字列の行数カウント用
                    For j = 1 To MJUGYO(i1).numMAX
                        StxtRow = StxtRow + 1 ' 文字列の行数カウント用

                        tb = strsBind(StxtRow).Split(New Char() {","c})
                        MJUGYO(i1).intDnum(j) = CShort(tb(0))
                        MJUGYO(i1).intHnum(j) = CShort(tb(1))
                        MJUGYO(i1).intHOPT(j) = CShort(tb(2))
                        MJUGYO(i1).intJnum(j) = CShort(tb(3))
                        MJUGYO(i1).intKnum(j) = CShort(tb(4))
                        ' Negative day and hour values are raised to 0. Unlike in SJYUGYO, this
                        ' happens before the invalid-reference reset.
                        If MJUGYO(i1).intDnum(j) < 0 Then MJUGYO(i1).intDnum(j) = 0
                        If MJUGYO(i1).intHnum(j) < 0 Then MJUGYO(i1).intHnum(j) = 0
                        If k > 0 Then MJUGYO(i1).intDnum(j) = 0 : MJUGYO(i1).intHnum(j) = 0
                        If MJUGYO(i1).intKnum(j) > j Then
                            MJUGYO(i1).intJnum(j) = CShort(j + MJUGYO(i1).intJnum(j) - MJUGYO(i1).intKnum(j))
                            MJUGYO(i1).intKnum(j) = CShort(j)

                            If MJUGYO(i1).intJnum(j) <= 0 Or MJUGYO(i1).intKnum(j) <= 0 Then
                                MJUGYO(i1).intJnum(j) = CShort(j) : MJUGYO(i1).intKnum(j) = CShort(j)
                            End If
                        End If

                    Next j
                Next i1
                ' Entry 0 is blanked, including its four indices, so it matches the empty entry 0
                ' of every other section.
                MJUGYO(0).strName = "" : MJUGYO(0).strName1 = "" : MJUGYO(0).strName2 = ""
                MJUGYO(0).CRLT(0).intC = 0 : MJUGYO(0).CRLT(0).intR = 0 : MJUGYO(0).CRLT(0).intL = 0 : MJUGYO(0).CRLT(0).intT = 0

                ' MsTanninSet runs for classes 1 to MintClass, only after all sections are loaded,
                ' and only when both classes and teachers exist.
                If MintClass > 0 And MintTeach > 0 Then
                    For s = 1 To MintClass
                        Call MsTanninSet(s)
                    Next
                End If
                ' The backup path comes from the stored SAVEPATH setting. Its default is the
                ' stored application path, itself defaulting to ".\", joined to a fixed file name.
                ' The string comparison is exact, so the same file named by a different path
                ' doesn't match.
                If FileName = GetSetting(gconstRegName, "OPTION", "SAVEPATH", GetSetting(gconstRegName, "USER", "AplPath", ".\") & "自動バックアップ.ide") Then

                    MsgBox("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。", MsgBoxStyle.Exclamation, "注意")

                End If

                ' The success path clears the busy flag and returns 0, which was set when the flag
                ' was taken.
                bolERR = False
                GC.Collect()
                Exit Function

            Catch ex As Exception
                ' The number is saved first because the inner Try below can catch a new exception
                ' and overwrite Err.
                Dim errNo As Integer = Err.Number
                ' Yes only opens the file in Input mode and closes it again. Any error there is
                ' discarded, and the result stays errNo.
                If MsgBox("システムのエンコード", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, "") = MsgBoxResult.Yes Then

                    Try
                        Dim nFile2 As Integer
                        nFile2 = FreeFile()
                        FileOpen(nFile2, FileName, OpenMode.Input)
                        FileClose(nFile2)
                    Catch exp As Exception

                    End Try

                End If

                bolERR = False
                funGetIdexFileM = errNo
                ' Error 9, subscript out of range, comes from a file with fewer lines, or a line
                ' with fewer fields, than the layout expects. 1098 comes from the row 2 check, and
                ' 1099 from any missing section marker.
                Select Case errNo
                    Case 9 'InvalidFile
                        MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                    Case 1098
                        MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                    Case 1099 'InvalidFileIde
                        MsgBox("指定されたファイルは、データが壊れているか、サンプルのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                    Case Else
                        MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                End Select
            End Try
            ' This is reached only after the parse handler, which has already cleared the flag.
            bolERR = False

        End If
    End Function

End Module

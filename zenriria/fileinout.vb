' Loads a comma-separated, Shift_JIS-encoded timetable file into the program's global tables, and
' hands ".idex" files to a separate reader. FunGetIdeFileJ reads the whole file, then walks its
' lines in one fixed order: header, sizes, option grid, classes, rooms, lessons, teachers,
' selective blocks, ordinary lessons, and four per-cell occupancy tables. Along the way it clamps
' any reference that points outside a table read earlier. fstriNMExpand decodes the fixed-width
' day-by-period grids used throughout, and it relies on gintDay and gintHour already being set.
' After parsing, sJSSETALL empties the occupancy counts and books every placed piece again; the
' loader then numbers the usable grid cells and maps day labels to weekdays, while
' subPutRecentFiles keeps a most-recent-first file list in the user's settings.
Option Strict Off
Option Explicit On
Imports System.IO

Module fileinout

    Public errSJUGYO As Short '選択授業の情報がないもの
    ' Only FunGetIdeFileJ uses these (FileInOut2.vb beside this file names them filedefine.*): maxima, weekdays, band slots.
    Public gintDMAX, gintHMAX, gintCMAX, gintLMAX, gintTMAX, gintSMAX As Integer, gintYOBI(14), gintNumobi(96) As Integer

    ''' <summary>
    ''' Returns 1 on success, and also when a call is already running. Returns 0 when the file is
    ''' missing, access is refused or a disk retry is cancelled, and 55 when a folder or I/O error
    ''' is not retried. A parsing failure returns the runtime error number (1098 for a bad or absent
    ''' first line, 1099 for a missing section tag), and .idex files return whatever funGetIdexFile
    ''' returns. GintFileSuccess becomes 1 only on full success.
    ''' </summary>
    Public Function FunGetIdeFileJ(ByVal FileName As String) As Short

        ' The extension test is an exact, case-sensitive string comparison, so a file ending in
        ' ".IDEX" is parsed by the text reader below.
        If Path.GetExtension(FileName) = ".idex" Then
            FunGetIdeFileJ = FileInOut2.funGetIdexFile(FileName)
            Exit Function
        End If

        Dim i As Integer
        Dim h As Integer
        Dim s As Integer
        Dim o, x As Integer
        Dim y As Integer ' 行位置

        Dim j, p, k As Short '＊16-09-10

        Dim flgOPT As Integer

        Dim wkLines() As String ' 行分解用
        Dim wksplit() As String ' 文字列分解用
        Dim wkSLine As String ' 1行
        Dim ch(48) As Char '###
        Dim wkf() As Object '###
        Dim str As String '###
        Dim wks As String

        Dim strBuf As String
        ' Static, so the flag persists across calls and turns away a call that arrives while
        ' another is still running; every exit taken after it is set clears it again.
        Static FileInUse As Boolean
        strBuf = ""
        FunGetIdeFileJ = 1


        ' A re-entrant call returns the 1 set just above without reading anything; once the guard
        ' is taken the result is reset to 0.
        If FileInUse Then Exit Function
        FileInUse = True
        Define.GintFileSuccess = 0
        FunGetIdeFileJ = 0

        ' The loop exists only to retry the read: each retry branch sets FileInUse back to True
        ' (the Catch cleared it) and uses Continue Do, and every other path leaves through Exit Do
        ' or Exit Function.
        Do
            Try
                ' The False argument turns off byte-order-mark detection, so the bytes are always
                ' decoded as Shift_JIS.
                Using sr As New IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), False, 1)
                    strBuf = sr.ReadToEnd
                    sr.Close()
                End Using
                ' All double quotes are dropped before splitting, so quoted fields read as plain
                ' text; a comma inside quotes still splits the field.
                strBuf = Replace(strBuf, """", "")
                ' Only CR+LF ends a line. A file with bare LF endings becomes a single element,
                ' and the first access to wkLines(1) then fails out of range.
                wkLines = strBuf.Split(New String() {vbCrLf}, StringSplitOptions.None)
                GC.Collect()

                Exit Do
            Catch ex As Exception
                FileInUse = False

                If TypeOf ex Is FileNotFoundException Then
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                    Err().Clear()
                    Exit Function
                ElseIf TypeOf ex Is DirectoryNotFoundException Then 'Path/File access error
                    ' フォルダが見つかりません。
                    If MsgBox("フォルダが見つかりません。" + vbCrLf + "再試行しますか？", _
                    MsgBoxStyle.Critical + MsgBoxStyle.YesNo, _
                    "ファイルアクセスエラー") = MsgBoxResult.Yes Then

                        FileInUse = True
                        Continue Do

                    Else
                        gstrDESTPATH = gstrDataFileName

                        MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")
                        Err().Clear()

                        FunGetIdeFileJ = 55
                        Exit Function
                    End If

                ElseIf TypeOf ex Is IOException Then
                    If MsgBox(ex.Message.ToString + vbCrLf + "再試行しますか？", _
             MsgBoxStyle.Critical + MsgBoxStyle.YesNo, _
             "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        FileInUse = True
                        Continue Do
                    Else
                        FunGetIdeFileJ = 55
                        Exit Function
                    End If

                ElseIf TypeOf ex Is UnauthorizedAccessException Then
                    gstrDESTPATH = gstrDataFileName
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "エラー")
                    Err().Clear()
                    Exit Function
                Else

                    ' Inside a Catch, Err() reflects the caught exception, so these cases select
                    ' on the runtime error number that exception maps to.
                    Select Case Err().Number
                        Case 61 'Disk full
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("ディスクの空き容量が不足しています。", _
                            MsgBoxStyle.Exclamation, "エラー")
                            Err().Clear()
                        Case 62 'Input past end of file
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("時間割データが壊れています。正しく読み込めませんでした。", _
                            MsgBoxStyle.Exclamation, "エラー")
                            Err().Clear()
                        Case 70
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクが準備されていません。", _
                                      MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, _
                                      "エラー") = MsgBoxResult.Retry Then
                                FunGetIdeFileJ = 0
                                Err().Clear()
                                FileInUse = True
                                Continue Do
                            Else
                                Err().Clear()
                                Exit Function
                            End If
                        Case 68, 71
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクの準備ができていません。", _
                                      MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, _
                                      "エラー") = MsgBoxResult.Retry Then
                                FunGetIdeFileJ = 0
                                Err().Clear()
                                FileInUse = True
                                Continue Do
                            Else
                                Err().Clear()
                            End If

                        Case Else
                            MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", _
                            MsgBoxStyle.Exclamation, "エラー")
                            gstrDESTPATH = gstrDataFileName
                            Err().Clear()
                    End Select

                End If
            End Try
            Exit Do
        Loop

        Try '
            ' Covers both an empty file and a read that failed above without leaving the function;
            ' either one becomes error 1098.
            If wkLines Is Nothing OrElse wkLines.Length = 0 Then
                Err().Raise(1098)
            End If

            wksplit = Split(wkLines(0), ",")

            ' Under Option Strict Off the first field is converted to a number for this test.
            ' "2000" passes, and a non-numeric field fails the conversion and ends in the generic
            ' read-error message.
            If wksplit(0) <> 2000 Then Err().Raise(1098)

            ' Fields 3 and 4 of the first line are kept as the saved date and time, so that line
            ' needs at least five fields.
            gSavedDate = wksplit(3)
            gSavedTime = wksplit(4)

            '################################################################################
            '## 研究用 2000年データのチェック　その１
            '#     ヘッダーのチェック
            '################################################################################

            wksplit = Split(wkLines(1), ",")

            If wksplit(0) <> "HEAD:" Then
                Err().Raise(1099)
            End If

            wksplit = Split(wkLines(2), ",")

            gstrGName = wksplit(6)
            For h = 0 To 5
                gintGakko(h + 1) = wksplit(h)
            Next h

            wksplit = Split(wkLines(3), ",")
            gstrJName = wksplit(0)
            gintHiruyasumi = wksplit(1)

            '  '##最大値設定
            wksplit = Split(wkLines(4), ",")
            ' Field 0 is the day count and fields 1 to 14 are the day labels, copied to gstrDay(1)
            ' to (14); the line must have at least 15 fields or Array.Copy throws.
            gintDay = wksplit(0)
            Array.Copy(wksplit, 1, gstrDay, 1, 14)

            wksplit = Split(wkLines(5), ",")
            gintHour = wksplit(0)
            ' The whole line is copied from index 0, so gstrHour(0) holds the period count and
            ' gstrHour(1) onward hold the period labels.
            Array.Copy(wksplit, 0, gstrHour, 0, wksplit.Length)

            '  '# 曜日最大値や時間数は以前の設定を維持する
            '  '# 以前の設定が現在の設定を上回ればそれを採用
            If gintHour > gintHMAX Then gintHMAX = gintHour
            ' gintHMAX only grows. With a previous value of 7, a file with 6 periods leaves it at
            ' 7, and one with 10 sets 10, which the cap then cuts to 8. Days follow the same rule
            ' with a cap of 12.
            If gintHMAX > 8 Then gintHMAX = 8

            If gintDay > gintDMAX Then gintDMAX = gintDay
            If gintDMAX > 12 Then gintDMAX = 12

            ' Must stay after gintDay and gintHour are read, because fstriNMExpand sizes its
            ' decode from them; this grid and every later one is decoded with the current file's
            ' day and period counts.
            gintKihon = fstriNMExpand(wkLines(6))
            '#---------------------------------------------------------------------------

            wksplit = Split(wkLines(7), ",")
            str = wksplit(0)

            If str <> "OPTION:" Then Err().Raise(1099)


            wksplit = Split(wkLines(8), ",")
            gintOPTKamMAX = wksplit(0)

            '## オプション
            For h = 0 To gintOPTKamMAX
                y = h + 9
                wkf = wkLines(y).Split(","c)
                For i = 0 To 3
                    gintOPTKam(i, h) = wkf(i)
                Next
            Next h

            y += 1
            wkf = wkLines(y).Split(","c)
            gintSIKO = wkf(0)
            gintABC = wkf(1) '###ABC設定
            gintONAJI = wkf(2) '###同じぱぱーん
            gintOPTMAX = wkf(3)
            gintOPTREN = wkf(4)
            gintOPTGOZEN = wkf(5)
            gintOPTYOKO = wkf(6) '### H17.4上記全てなら1 連続中上記ならー1

            y += 1
            wksplit = wkLines(y).Split(","c)
            flgOPT = wksplit(0)
            wkSLine = wksplit(4)
            wks = wksplit(5)

            ' A stored value above 1 carries an offset of 100; for example, 101 becomes 1.
            If gintOPTYOKO > 1 Then
                gintOPTYOKO = gintOPTYOKO - 100
            End If

            ' A zero flag keeps the magnitude gintObiflg had before the load but forces it
            ' negative (3 becomes -3, and -3 stays -3); any other flag replaces it.
            If flgOPT = 0 Then

                gintObiflg = -Math.Abs(gintObiflg)

            Else

                gintObiflg = flgOPT

            End If

            y += 1
            wksplit = wkLines(y).Split(","c)

            str = wksplit(0)
            ' Each section starts with a tag line whose field 1 is the highest index. Records run
            ' from 0 to that index inclusive, three lines per record, so a count of 5 means 6
            ' records and 18 lines. The array keeps one spare slot above the last record.
            gintClass = wksplit(1)
            If str <> "CLASS:" Then Err().Raise(1099)
            ReDim Preserve Class_Renamed(gintClass + 1)
            FixClass(Class_Renamed)

            ' The three lines are: number and names; room, length and three attributes; lock flag
            ' and the encoded option grid.
            For h = 0 To gintClass
                y += 1
                wkf = wkLines(y).Split(","c)
                Class_Renamed(h).intNum = wkf(0)
                Class_Renamed(h).strName = wkf(1)
                Class_Renamed(h).strName1 = wkf(2)
                Class_Renamed(h).strName2 = wkf(3)
                Class_Renamed(h).strsCHOOL = wkf(4)

                y += 1
                wkf = wkLines(y).Split(","c)
                Class_Renamed(h).intRoom = wkf(0)
                Class_Renamed(h).intLEN = wkf(1)
                Class_Renamed(h).strZoku1 = wkf(2)
                Class_Renamed(h).strZoku2 = wkf(3)
                Class_Renamed(h).strZoku3 = wkf(4)

                y += 1
                wkf = wkLines(y).Split(","c)
                Class_Renamed(h).iLock = wkf(0) '###
                Class_Renamed(h).strZoku4 = "" '###
                ' FUNCTION:
                Class_Renamed(h).iOPT = fstriNMExpand(wkf(1)) '###
                ' Row 0 of the decoded grid holds per-record flags rather than a day; column 7
                ' equal to 2 sets the mask. When gintHour is below 7 that column is never decoded
                ' and stays 0, so the mask is 0.
                If Class_Renamed(h).iOPT.iNM(0, 7) = 2 Then '###
                    Class_Renamed(h).optMASK = 1 'end of サブ条件追加
                Else '###
                    Class_Renamed(h).optMASK = 0
                End If '###
            Next h

            gintCMAX = gintClass
            ' Slot 0 is read like the others but its names are blanked afterwards, so index 0,
            ' which invalid references are reset to, shows as empty.
            Class_Renamed(0).strName = ""
            Class_Renamed(0).strName1 = ""
            Class_Renamed(0).strName2 = ""

            y += 1
            wksplit = wkLines(y).Split(","c)
            gintRoom = wksplit(1)
            If wksplit(0) <> "ROOM:" Then Err().Raise(1099)
            ' Rooms use the same three-line record as classes, without the mask flag.
            ReDim Preserve Room(gintRoom + 1)
            FixClass(Room)

            For h = 0 To gintRoom
                y += 1
                wkf = wkLines(y).Split(","c)
                Room(h).intNum = wkf(0)
                Room(h).strName = wkf(1)
                Room(h).strName1 = wkf(2)
                Room(h).strName2 = wkf(3)
                Room(h).strsCHOOL = wkf(4)

                y += 1
                wkf = wkLines(y).Split(","c)
                Room(h).intRoom = wkf(0)
                Room(h).intLEN = wkf(1)
                Room(h).strZoku1 = wkf(2)
                Room(h).strZoku2 = wkf(3)
                Room(h).strZoku3 = wkf(4)

                y += 1
                wkf = wkLines(y).Split(","c)
                Room(h).iLock = wkf(0) '###
                Room(h).strZoku4 = "" '###
                ' FUNCTION:
                Room(h).iOPT = fstriNMExpand(wkf(1)) '###
            Next h
            Room(0).strName = ""
            Room(0).strName1 = ""
            Room(0).strName2 = ""
            '#-----------------------------------------------------------------------
            y += 1
            wkf = wkLines(y).Split(","c)
            gintLesson = wkf(1)
            If wkf(0) <> "LESSON:" Then Err().Raise(1099)
            ' Unlike the other sections, this ReDim has no Preserve, so every previous lesson
            ' entry is discarded before FixLesson runs.
            ReDim Lesson(gintLesson + 1)
            FixLesson(Lesson)

            For h = 0 To gintLesson
                y += 1
                wkf = wkLines(y).Split(","c)
                Lesson(h).intNum = wkf(0)
                Lesson(h).strName = wkf(1)
                Lesson(h).strName1 = wkf(2)
                Lesson(h).strName2 = wkf(3)
                Lesson(h).strsCHOOL = wkf(4)

                y += 1
                wkf = wkLines(y).Split(","c)
                Lesson(h).intRoom = wkf(0)
                Lesson(h).intLEN = wkf(1)
                Lesson(h).strZoku1 = wkf(2)
                Lesson(h).strZoku2 = wkf(3)
                Lesson(h).strZoku3 = wkf(4)


                y += 1
                wkf = wkLines(y).Split(","c)
                Lesson(h).iLock = wkf(0) '###
                ' Room references are checked against gintRoom, which is why the ROOM section has
                ' to be read before LESSON.
                If Lesson(h).intRoom > gintRoom Then
                    Lesson(h).intRoom = 0
                End If
                ' FUNCTION:
                Lesson(h).iOPT = fstriNMExpand(wkf(1)) '###
                ' Flags come from row 0 of the lesson's grid. Column 8 is a count. Columns 7, 6
                ' and 4 hold 1 or 2 and become 0 or 1 after subtracting 1, and any other value is
                ' forced to 0; for example, column 7 = 2 gives int2PerDay 1, while 0 gives -1 and
                ' then 0. Column 5 equal to 2 sets optMASK. Columns above gintHour decode as 0.
                Lesson(h).intNOCount = Lesson(h).iOPT.iNM(0, 8)
                Lesson(h).int2PerDay = Lesson(h).iOPT.iNM(0, 7) - 1 '###
                If Lesson(h).int2PerDay < 0 Or Lesson(h).int2PerDay > 1 Then '### 速設
                    Lesson(h).int2PerDay = 0
                End If
                Lesson(h).int2DayRun = Lesson(h).iOPT.iNM(0, 6) - 1 '###
                If Lesson(h).int2DayRun < 0 Or Lesson(h).int2DayRun > 1 Then '### 速設
                    Lesson(h).int2DayRun = 0
                End If
                If Lesson(h).iOPT.iNM(0, 5) = 2 Then '###
                    Lesson(h).optMASK = 1 'end of サブ条件追加
                Else '###
                    Lesson(h).optMASK = 0
                End If '###
                Lesson(h).int2NoAFTN = Lesson(h).iOPT.iNM(0, 4) - 1 '###
                If Lesson(h).int2NoAFTN < 0 Or Lesson(h).int2NoAFTN > 1 Then '### 速設
                    Lesson(h).int2NoAFTN = 0
                End If
            Next h
            gintLMAX = gintLesson
            Lesson(0).strName = ""
            Lesson(0).strName1 = ""
            Lesson(0).strName2 = ""
            '#-----------------------------------------------------------------------
            y += 1
            wkf = wkLines(y).Split(","c)
            ' Teacher records also take three lines, but the second line has eight fields: room,
            ' length, five attributes, and a packed option string in field 7.
            gintTeach = wkf(1)
            If wkf(0) <> "TEACH:" Then Err().Raise(1099)
            ReDim Preserve Teach(gintTeach + 1)
            FixTeach(Teach)

            For h = 0 To gintTeach
                y += 1
                wkf = wkLines(y).Split(","c)
                Teach(h).intNum = wkf(0)
                Teach(h).strName = wkf(1)
                Teach(h).strName1 = wkf(2)
                Teach(h).strName2 = wkf(3)
                Teach(h).strsCHOOL = wkf(4)

                y += 1
                wkf = wkLines(y).Split(","c)
                Teach(h).intRoom = wkf(0)
                Teach(h).intLEN = wkf(1)
                Teach(h).strZoku1 = wkf(2)
                Teach(h).strZoku2 = wkf(3)
                Teach(h).strZoku3 = wkf(4)
                Teach(h).strZoku4 = wkf(5)
                Teach(h).strZoku5 = wkf(6)

                ' The packed string is read by position: character 1 goes to opt1JKN, character 2
                ' to optONAJ unless it is "-", characters 3-4 to optNJKN, and the rest to
                ' strZoku6. "2305AB" gives 2, 3, 5 and "AB"; "1-12" gives 1, 0, 12 and "". A
                ' string of one to three characters sets only opt1JKN, and a non-digit in
                ' positions 2-4 makes CShort throw, which fails the load.
                wkSLine = wkf(7)
                Teach(h).opt1JKN = 0 '#1行で平日
                Teach(h).strZoku6 = ""
                If wkSLine <> "" Then
                    Teach(h).opt1JKN = Val(Left(wkSLine, 1)) '#1行で平日
                    If Len(wkSLine) >= 4 Then
                        If Mid(wkSLine, 2, 1) <> "-" Then
                            Teach(h).optONAJ = CShort(Mid(wkSLine, 2, 1))
                        Else
                            Teach(h).optONAJ = 0
                        End If
                    End If

                    If Len(wkSLine) >= 4 Then
                        Teach(h).optNJKN = CShort(Mid(wkSLine, 3, 2)) '#3-4行目2桁
                    End If

                    If Len(wkSLine) > 4 Then
                        Teach(h).strZoku6 = Mid(wkSLine, 5)  ' 5行目以降
                    End If
                End If

                y += 1
                wkf = wkLines(y).Split(","c)
                Teach(h).optRENZOK = wkf(0) '###
                Teach(h).optMAX = wkf(1) '###
                Teach(h).optMASK = wkf(2) '###
                Teach(h).iLock = wkf(3) '###

                Teach(h).iOPT = fstriNMExpand(wkf(4))

                If Teach(h).intLEN = 0 Then
                    Teach(h).intLEN = 1
                End If
                ' A teacher's intRoom is checked against the class count, not the room count; an
                ' out-of-range value is cleared together with strZoku3.
                If Teach(h).intRoom > gintClass Or Teach(h).intRoom <= 0 Then
                    Teach(h).intRoom = 0
                    Teach(h).strZoku3 = ""
                End If

            Next h
            Teach(0).strName = ""
            Teach(0).strName1 = ""
            Teach(0).strName2 = ""
            gintTMAX = gintTeach
            '#-----------------------------------------------------------------------
            y += 1
            wkf = wkLines(y).Split(","c)

            ' Each selective block has a names line, a lock-and-grid line, a line with its highest
            ' component index, that many plus one component lines, a placement-count line, and one
            ' line per placement.
            gintSJyugyo = wkf(1)
            If wkf(0) <> "SJYUGYO:" Then Err().Raise(1099)
            ReDim Preserve Sentaku(gintSJyugyo + 1)
            InitTbGOUDO(Sentaku)

            For h = 0 To gintSJyugyo
                o = 0
                y += 1
                wkf = wkLines(y).Split(","c)
                Sentaku(h).intNum = wkf(0)
                Sentaku(h).strName = wkf(1)
                Sentaku(h).strName1 = wkf(2)
                Sentaku(h).strName2 = wkf(3)

                If Trim(Sentaku(h).strName1) = "" Then Sentaku(h).strName1 = Sentaku(h).strName
                If Trim(Sentaku(h).strName2) = "" Then Sentaku(h).strName2 = Sentaku(h).strName


                y += 1
                wkf = wkLines(y).Split(","c)
                Sentaku(h).iLock = wkf(0)
                ' Cloning gives iOPT its own array instead of the one inside the tbl1416 returned
                ' by the decoder.
                Sentaku(h).iOPT = fstriNMExpand(wkf(1)).iNM.Clone

                y += 1
                Sentaku(h).intCRLTMAX = wkLines(y)
                For i = 0 To Sentaku(h).intCRLTMAX
                    ' JName(0) is cleared on every pass, so once the loop has run it is empty and
                    ' the default label below is always applied.
                    Sentaku(h).JName(0) = ""
                    ch = "                 "
                    y += 1
                    wkf = wkLines(y).Split(","c)
                    Sentaku(h).CRLT(i).intC = wkf(0)
                    Sentaku(h).CRLT(i).intL = wkf(1)
                    Sentaku(h).CRLT(i).intR = wkf(2)
                    Sentaku(h).CRLT(i).intT = wkf(3)
                    ' Pads the field to 33 characters and turns embedded null characters into
                    ' spaces, so "10" becomes "10" followed by 31 spaces. A field longer than 33
                    ' keeps its length here and is cut to 33 by the ReDim Preserve below, leaving
                    ' jFlg with indices 0 to 32.
                    Sentaku(h).CRLT(i).jFlg = CStr(wkf(4)).PadRight(33).Replace(vbNullChar, " "c).ToCharArray

                    If IsNothing(Sentaku(h).CRLT(i).jFlg) Then
                        Sentaku(h).CRLT(i).jFlg = New Char(32) {}

                    ElseIf Sentaku(h).CRLT(i).jFlg.Length <> 33 Then
                        ReDim Preserve Sentaku(h).CRLT(i).jFlg(32)

                    End If

                    ' Under Option Strict Off the string converts to a character array exactly as
                    ' long as the field, replacing the buffer set above.
                    ch = wkf(5)

                    ' Component 0 is stored without checks; only components 1 and up are validated
                    ' and named.
                    If i > 0 Then

                        ' An invalid class or lesson reference marks the whole block through o,
                        ' which later clears every placement's day and period. An invalid room or
                        ' teacher reference is only reset to 0.
                        If Sentaku(h).CRLT(i).intC > gintClass Or Sentaku(h).CRLT(i).intC <= 0 Then
                            Sentaku(h).CRLT(i).intC = 0
                            o = 1
                        End If
                        If Sentaku(h).CRLT(i).intR > gintRoom Or Sentaku(h).CRLT(i).intR <= 0 Then
                            Sentaku(h).CRLT(i).intR = 0
                        End If
                        If Sentaku(h).CRLT(i).intL > gintLesson Or Sentaku(h).CRLT(i).intL <= 0 Then
                            Sentaku(h).CRLT(i).intL = 0
                            o = 1
                        End If
                        If Sentaku(h).CRLT(i).intT > gintTeach Or Sentaku(h).CRLT(i).intT <= 0 Then
                            Sentaku(h).CRLT(i).intT = 0
                        End If

                        ' A name over 16 characters holds three fixed-width names: characters
                        ' 1-16, 17-32, and 33 onward. A 20-character field gives JName as the
                        ' first 16 characters and JName1 as the last 4; JName2 is blank and falls
                        ' back to JName.
                        If Len(Trim(New String(ch))) > 16 Then
                            Sentaku(h).JName(i) = Trim(Mid(New String(ch), 1, 16))
                            Sentaku(h).JName1(i) = Trim(Mid(New String(ch), 17, 16))
                            If Trim(Sentaku(h).JName1(i)) = "" Then Sentaku(h).JName1(i) = Sentaku(h).JName(i)

                            Sentaku(h).JName2(i) = Trim(Mid(New String(ch), 33))
                            If Trim(Sentaku(h).JName2(i)) = "" Then Sentaku(h).JName2(i) = Sentaku(h).JName(i)

                        Else
                            Sentaku(h).JName(i) = Trim(New String(ch))
                            Sentaku(h).JName1(i) = Trim(New String(ch))
                            Sentaku(h).JName2(i) = Trim(New String(ch))
                        End If
                    End If
                Next i

                ' The default label depends on the block name: one of the listed two-character
                ' suffixes or the three-character 委員会 gives 会議, a 実習 suffix gives 実習, a 総合 prefix
                ' gives 総合, and anything else gives 同時展開.
                If Trim(Sentaku(h).JName(0)) = "" Then
                    If Right("  " + Trim(Sentaku(h).strName), 2) = "会議" Or _
                       Right("  " + Trim(Sentaku(h).strName), 2) = "科会" Or _
                       Right("  " + Trim(Sentaku(h).strName), 2) = "年会" Or _
                       Right("  " + Trim(Sentaku(h).strName), 2) = "部会" Or _
                       Right("  　" + Trim(Sentaku(h).strName), 3) = "委員会" Then
                        Sentaku(h).JName(0) = "会議"
                        Sentaku(h).JName1(0) = "会議"
                        Sentaku(h).JName2(0) = "会議"
                    ElseIf Right("  " + Trim(Sentaku(h).strName), 2) = "実習" Then
                        Sentaku(h).JName(0) = "実習"
                        Sentaku(h).JName1(0) = "実習"
                        Sentaku(h).JName2(0) = "実習"
                    ElseIf Left(Trim(Sentaku(h).strName) + "  ", 2) = "総合" Then
                        Sentaku(h).JName(0) = "総合"
                        Sentaku(h).JName1(0) = "総合"
                        Sentaku(h).JName2(0) = "総合"
                    Else
                        Sentaku(h).JName(0) = "同時展開"
                        Sentaku(h).JName1(0) = "同時展開"
                        Sentaku(h).JName2(0) = "同時展開"
                    End If
                End If


                y += 1

                ' Placements are numbered from 1, so index 0 of the placement arrays is not read.
                Sentaku(h).numMAX = wkLines(y)
                For i = 1 To Sentaku(h).numMAX
                    y += 1
                    wkf = wkLines(y).Split(","c)
                    Sentaku(h).intDnum(i) = wkf(0)

                    Sentaku(h).intHnum(i) = wkf(1)
                    Sentaku(h).intHOPT(i) = wkf(2)
                    Sentaku(h).intJnum(i) = wkf(3)
                    Sentaku(h).intKnum(i) = wkf(4)
                    '###H24.6該当曜日時限テーブル分割禁止なら
                    If o > 0 Then
                        Sentaku(h).intDnum(i) = 0
                        Sentaku(h).intHnum(i) = 0
                    End If

                    ' An intKnum larger than the placement's position i is pulled back to i, and
                    ' intJnum is lowered by the same amount. For example, at i = 2 with intJnum 5
                    ' and intKnum 4, both drop by 2, to 3 and 2. If intJnum would fall to 0 or
                    ' below (i = 1, intJnum 1, intKnum 3 gives -1), both are set to i.
                    If Sentaku(h).intKnum(i) > i Then
                        Sentaku(h).intJnum(i) = i + Sentaku(h).intJnum(i) - Sentaku(h).intKnum(i)
                        Sentaku(h).intKnum(i) = i
                        If Sentaku(h).intJnum(i) <= 0 Or Sentaku(h).intKnum(i) <= 0 Then
                            Sentaku(h).intJnum(i) = i
                            Sentaku(h).intKnum(i) = i
                        End If
                    End If
                Next i
            Next h
            Sentaku(0).strName = ""
            Sentaku(0).strName1 = ""
            Sentaku(0).strName2 = ""

            gintSMAX = gintSJyugyo

            '#--------------------------------------------------------------------------
            y += 1
            wkf = wkLines(y).Split(","c)
            gintJyugyo = wkf(1)
            If wkf(0) <> "JUGYO:" Then Err().Raise(1099)
            ReDim Preserve JUGYO(gintJyugyo + 1)
            InitTbJYUGYO(JUGYO)

            ' Each ordinary lesson has a names line, a lock-and-grid line, one component line
            ' stored as CRLT(0), a placement-count line, and one line per placement.
            For h = 0 To gintJyugyo
                o = 0
                y += 1
                wkf = wkLines(y).Split(","c)
                JUGYO(h).intNum = wkf(0)
                JUGYO(h).strName = wkf(1)
                JUGYO(h).strName1 = wkf(2)
                JUGYO(h).strName2 = wkf(3)
                y += 1
                wkf = wkLines(y).Split(","c)
                JUGYO(h).iLock = wkf(0)
                JUGYO(h).iOPT = fstriNMExpand(wkf(1)).iNM.Clone
                y += 1
                wkf = wkLines(y).Split(","c)

                JUGYO(h).CRLT(0).intC = wkf(0)
                JUGYO(h).CRLT(0).intL = wkf(1)
                JUGYO(h).CRLT(0).intR = wkf(2)
                JUGYO(h).CRLT(0).intT = wkf(3)
                ' Same 33-character rule as for selective components.
                JUGYO(h).CRLT(0).jFlg = CStr(wkf(4)).PadRight(33).Replace(vbNullChar, " "c).ToCharArray
                If JUGYO(h).CRLT(0).jFlg.Length <> 33 Then
                    ReDim Preserve JUGYO(h).CRLT(0).jFlg(32)
                End If

                JUGYO(h).strName = JUGYO(h).strName
                JUGYO(h).strName1 = JUGYO(h).strName1
                JUGYO(h).strName2 = JUGYO(h).strName2

                ' As for selective components, a bad class or lesson reference sets o and unplaces
                ' every placement of this lesson, while a bad room or teacher reference is only
                ' cleared.
                If JUGYO(h).CRLT(0).intC > gintClass Or JUGYO(h).CRLT(0).intC <= 0 Then
                    JUGYO(h).CRLT(0).intC = 0
                    o = 1
                End If
                If JUGYO(h).CRLT(0).intR > gintRoom Or JUGYO(h).CRLT(0).intR <= 0 Then
                    JUGYO(h).CRLT(0).intR = 0
                End If
                If JUGYO(h).CRLT(0).intL > gintLesson Or JUGYO(h).CRLT(0).intL <= 0 Then
                    JUGYO(h).CRLT(0).intL = 0
                    o = 1
                End If
                If JUGYO(h).CRLT(0).intT > gintTeach Or JUGYO(h).CRLT(0).intT <= 0 Then
                    JUGYO(h).CRLT(0).intT = 0
                End If

                y += 1
                JUGYO(h).numMAX = wkLines(y)

                For i = 1 To JUGYO(h).numMAX
                    y += 1
                    wkf = wkLines(y).Split(","c)

                    JUGYO(h).intDnum(i) = wkf(0)
                    JUGYO(h).intHnum(i) = wkf(1)
                    JUGYO(h).intHOPT(i) = wkf(2)
                    JUGYO(h).intJnum(i) = wkf(3)
                    JUGYO(h).intKnum(i) = wkf(4)

                    ' Negative day or period values are treated as unplaced (0).
                    If JUGYO(h).intDnum(i) < 0 Then JUGYO(h).intDnum(i) = 0
                    If JUGYO(h).intHnum(i) < 0 Then JUGYO(h).intHnum(i) = 0

                    If o > 0 Then ' Errの設定
                        JUGYO(h).intDnum(i) = 0
                        JUGYO(h).intHnum(i) = 0
                    End If

                    If JUGYO(h).intKnum(i) > i Then
                        JUGYO(h).intJnum(i) = i + JUGYO(h).intJnum(i) - JUGYO(h).intKnum(i)
                        JUGYO(h).intKnum(i) = i
                        If JUGYO(h).intJnum(i) <= 0 Or JUGYO(h).intKnum(i) <= 0 Then
                            JUGYO(h).intJnum(i) = i
                            JUGYO(h).intKnum(i) = i
                        End If
                    End If
                Next i
            Next h
            ' Slot 0 is blanked, including its component, so a zero lesson reference resolves to
            ' an empty entry.
            JUGYO(0).strName = ""
            JUGYO(0).strName1 = ""
            JUGYO(0).strName2 = ""
            JUGYO(0).CRLT(0).intC = 0
            JUGYO(0).CRLT(0).intR = 0
            JUGYO(0).CRLT(0).intL = 0
            JUGYO(0).CRLT(0).intT = 0
            '#--------------------------------------------------------------------------
            y += 1
            wkf = wkLines(y).Split(","c)
            If wkf(0) <> "J-CLASS:" Then Err().Raise(1099)
            ReDim Preserve InClass2020(gintClass + 1)
            ReDim Preserve InClass2020(gintClass + 1)

            InitTbINand2(InClass2020)

            ' The four occupancy sections (class, room, lesson, teacher) hold a cell for every
            ' entity from 0, day 0 to gintDay and period 0 to gintHour. Each cell is a count line
            ' n, then n + 1 entry lines of four fields (i from 0 to n), then one line of six iBAD
            ' fields.
            For h = 0 To gintClass
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        y += 1
                        InClass2020(h).DDHH(s)(x).intNum(0) = wkLines(y)

                        ' The For bound is fixed when the loop starts, so overwriting intNum(0)
                        ' with the first entry's field 0 does not change how many lines are read.
                        For i = 0 To InClass2020(h).DDHH(s)(x).intNum(0)
                            y += 1
                            wkf = wkLines(y).Split(","c)
                            InClass2020(h).DDHH(s)(x).intNum(i) = wkf(0)
                            InClass2020(h).DDHH(s)(x).intKnum(i) = wkf(1)
                            InClass2020(h).DDHH(s)(x).intJnum(i) = wkf(2)
                            InClass2020(h).DDHH(s)(x).intHOPT(i) = wkf(3)
                        Next i
                        y += 1
                        wkf = wkLines(y).Split(","c)
                        InClass2020(h).DDHH(s)(x).iBADCount = wkf(0)
                        InClass2020(h).DDHH(s)(x).iBadFLG1 = wkf(1)
                        InClass2020(h).DDHH(s)(x).iBadFLG2 = wkf(2)
                        InClass2020(h).DDHH(s)(x).iBadFLG3 = wkf(3)
                        InClass2020(h).DDHH(s)(x).iBadFLG4 = wkf(4)
                        InClass2020(h).DDHH(s)(x).iBadFLG5 = wkf(5)
                    Next x, s, h

            '#-------------------------------------------------------------------
            y += 1
            wkf = wkLines(y).Split(","c)

            If wkf(0) <> "J-Room:" Then Err().Raise(1099)
            ReDim Preserve InRoom2020(gintRoom + 1)
            ReDim Preserve InRoom2020(gintRoom + 1)

            InitTbINand2(InRoom2020)

            For h = 0 To gintRoom
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        y += 1
                        InRoom2020(h).DDHH(s)(x).intNum(0) = wkLines(y)
                        For i = 0 To InRoom2020(h).DDHH(s)(x).intNum(0)
                            y += 1
                            wkf = wkLines(y).Split(","c)
                            InRoom2020(h).DDHH(s)(x).intNum(i) = wkf(0)
                            InRoom2020(h).DDHH(s)(x).intKnum(i) = wkf(1)
                            InRoom2020(h).DDHH(s)(x).intJnum(i) = wkf(2)
                            InRoom2020(h).DDHH(s)(x).intHOPT(i) = wkf(3)

                        Next i

                        y += 1
                        wkf = wkLines(y).Split(","c)
                        InRoom2020(h).DDHH(s)(x).iBADCount = wkf(0)
                        InRoom2020(h).DDHH(s)(x).iBadFLG1 = wkf(1)
                        InRoom2020(h).DDHH(s)(x).iBadFLG2 = wkf(2)
                        InRoom2020(h).DDHH(s)(x).iBadFLG3 = wkf(3)
                        InRoom2020(h).DDHH(s)(x).iBadFLG4 = wkf(4)
                        InRoom2020(h).DDHH(s)(x).iBadFLG5 = wkf(5)

                    Next x, s, h

            y += 1
            wkf = wkLines(y).Split(","c)

            If wkf(0) <> "J-Lesson:" Then Err().Raise(1099)
            ReDim Preserve InLesson2020(gintLesson + 1)
            ReDim Preserve InLesson2020(gintLesson + 1)
            InitTbINand2(InLesson2020)

            For h = 0 To gintLesson
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        y += 1
                        InLesson2020(h).DDHH(s)(x).intNum(0) = wkLines(y)
                        For i = 0 To InLesson2020(h).DDHH(s)(x).intNum(0)
                            y += 1
                            wkf = wkLines(y).Split(","c)
                            InLesson2020(h).DDHH(s)(x).intNum(i) = wkf(0)
                            InLesson2020(h).DDHH(s)(x).intKnum(i) = wkf(1)
                            InLesson2020(h).DDHH(s)(x).intJnum(i) = wkf(2)
                            InLesson2020(h).DDHH(s)(x).intHOPT(i) = wkf(3)
                        Next i
                        y += 1
                        wkf = wkLines(y).Split(","c)
                        InLesson2020(h).DDHH(s)(x).iBADCount = wkf(0)
                        InLesson2020(h).DDHH(s)(x).iBadFLG1 = wkf(1)
                        InLesson2020(h).DDHH(s)(x).iBadFLG2 = wkf(2)
                        InLesson2020(h).DDHH(s)(x).iBadFLG3 = wkf(3)
                        InLesson2020(h).DDHH(s)(x).iBadFLG4 = wkf(4)
                        InLesson2020(h).DDHH(s)(x).iBadFLG5 = wkf(5)
                    Next x, s, h

            y += 1
            wkf = wkLines(y).Split(","c)

            If wkf(0) <> "J-Teach:" Then Err().Raise(1099)
            ReDim Preserve InTeach2020(gintTeach + 1)
            ReDim Preserve InTeach2020(gintTeach + 1)
            InitTbINand2(InTeach2020)


            For h = 0 To gintTeach
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        y += 1
                        InTeach2020(h).DDHH(s)(x).intNum(0) = wkLines(y)
                        For i = 0 To InTeach2020(h).DDHH(s)(x).intNum(0)
                            y += 1
                            wkf = wkLines(y).Split(","c)
                            InTeach2020(h).DDHH(s)(x).intNum(i) = wkf(0)
                            InTeach2020(h).DDHH(s)(x).intKnum(i) = wkf(1)
                            InTeach2020(h).DDHH(s)(x).intJnum(i) = wkf(2)
                            InTeach2020(h).DDHH(s)(x).intHOPT(i) = wkf(3)
                        Next i

                        y += 1
                        wkf = wkLines(y).Split(","c)

                        InTeach2020(h).DDHH(s)(x).iBADCount = wkf(0)
                        InTeach2020(h).DDHH(s)(x).iBadFLG1 = wkf(1)
                        InTeach2020(h).DDHH(s)(x).iBadFLG2 = wkf(2)
                        InTeach2020(h).DDHH(s)(x).iBadFLG3 = wkf(3)
                        InTeach2020(h).DDHH(s)(x).iBadFLG4 = wkf(4)
                        InTeach2020(h).DDHH(s)(x).iBadFLG5 = wkf(5)
                    Next x, s, h

            GC.Collect()
            ' sJSSETALL clears the counts of the four occupancy tables and books them again from
            ' JUGYO and Sentaku, so it must run after both are loaded; it leaves the iBAD fields
            ' read above untouched.
            sJSSETALL()
            FileInUse = False

            ' Numbers the usable cells of gintKihon over a fixed 12-day by 8-period grid, the same
            ' limits gintDMAX and gintHMAX are capped at. Flat index i maps to day k =
            ' Int((i-1)/8)+1 and period p = ((i-1) Mod 8)+1, so i = 9 is day 2, period 1, and i =
            ' 96 is day 12, period 8.
            j = 0
            For i = 1 To 96
                k = Int((i - 1) / 8) + 1
                p = (((i - 1) Mod 8) + 1)

                ' j never exceeds i, so clearing index i here never erases a gintNumobi entry that
                ' an earlier pass wrote. Entries above gintObiMax stay 0.
                gintNumobi(i) = 0

                ' Cells holding 1, 9 or 57 get consecutive numbers in both directions. If only day
                ' 1, periods 1 and 3 qualify, then gintobiNum(1,1) = 1, gintobiNum(1,3) = 2,
                ' gintNumobi(1) = 1, gintNumobi(2) = 3, and gintObiMax ends at 2.
                If gintKihon.iNM(k, p) = 1 Or gintKihon.iNM(k, p) = 9 Or gintKihon.iNM(k, p) = 57 Then
                    j += 1
                    gintobiNum(k, p) = j
                    gintNumobi(j) = i
                Else
                    gintobiNum(k, p) = 0
                End If
            Next i
            gintObiMax = j
            '## End Of 研究用 2000年データ--------------------------------------------------------------

            '## 研究用 2000年データの曜日をCHECKして変換　2003.4
            '## ＣＨＥＣＫして変換する

            For k = 1 To gintDMAX
                ' Labels are matched by substring with a case-sensitive compare, so "Mon" does not
                ' match and falls to the position rule. The 日 test must stay last, because labels
                ' such as 月曜日 contain 日 and would otherwise all map to 6.
                If InStr(gstrDay(k), "月", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "mon", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 0
                ElseIf InStr(gstrDay(k), "火", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "tue", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 1
                ElseIf InStr(gstrDay(k), "水", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "wed", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 2
                ElseIf InStr(gstrDay(k), "木", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "thu", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 3
                ElseIf InStr(gstrDay(k), "金", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "fri", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 4
                ElseIf InStr(gstrDay(k), "土", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "sat", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 5
                ElseIf InStr(gstrDay(k), "日", CompareMethod.Binary) > 0 Or InStr(gstrDay(k), "sun", CompareMethod.Binary) > 0 Then
                    gintYOBI(k) = 6
                Else
                    ' An unrecognised label takes its position instead: the eighth day column gets
                    ' (8-1) Mod 7 = 0.
                    gintYOBI(k) = (k - 1) Mod 7
                End If
            Next k
            FileInUse = False

            GintFileSuccess = 1

            FunGetIdeFileJ = 1

        Catch ex As Exception

            FileInUse = False

            ' A parse error is returned as its runtime error number. Reading past the end of
            ' wkLines or of a split line is an out-of-range index, which VB reports as 9.
            FunGetIdeFileJ = Err().Number

            Select Case Err().Number
                Case 9
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", _
                  MsgBoxStyle.Exclamation, "エラー")
                    Err().Clear()
                Case 1098
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", _
                    MsgBoxStyle.Exclamation, "エラー")
                    Err().Clear()
                Case 1099
                    MsgBox("指定されたファイルは、データが壊れているか、ルミナのＡＩ時間割 のファイルではありません。読み込むことができません。", _
                  MsgBoxStyle.Exclamation, "エラー")
                    Err().Clear()

                Case Else
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", _
                    MsgBoxStyle.Exclamation, "エラー")
                    gstrDESTPATH = gstrDataFileName
                    Err().Clear()


            End Select


        End Try

        FileInUse = False

        Exit Function


    End Function
End Module

Partial Module MainAndSub

    ''' <summary>
    ''' Resets each lesson's and block's iOPT grid to the gintKihon template and overwrites its
    ''' placed cells, while booking the placements back into the occupancy tables. It leaves totals
    ''' in gintKOMA (placement rows of complete lessons and blocks) and gintNOKORI (rows with
    ''' neither day nor period). Blocks with an incomplete component or no placements are counted in
    ''' AIgogo.errSJUGYO, which this routine only ever increments, so repeated calls add up.
    ''' </summary>
    Public Sub sJSSETALL(Optional ByVal bFLG As Boolean = False)

        ' A failing statement, such as an index outside a table, is skipped and the loops carry
        ' on, so one bad entry does not stop the rebuild.
        On Error Resume Next
        Dim h, i, O2, s, x, y, flgA, j, k, p As Short
        Dim jCR As Integer
        j = 0
        gintNOKORI = 0

        ' The class, room, subject and teacher tables (In*2020) are rebuilt from the placed pieces,
        ' as MsJSSETALL does for the merge tables: emptied here, each placed block is booked again
        ' below (sJSetKakutei/sJSetTujyo, sJSetKakutei2/sJSetTujyo2), so pieces taken off or fixed
        ' by setting JUGYO/Sentaku alone leave no stale entry.
        sInEmpty(InClass2020) : sInEmpty(InRoom2020) : sInEmpty(InLesson2020) : sInEmpty(InTeach2020)

        '# 通常授業
        If gintJyugyo > 0 Then
            For h = 1 To gintJyugyo
                ' Each lesson starts from a fresh clone of the template, so cells set by an
                ' earlier call do not survive.
                JUGYO(h).iOPT = gintKihon.iNM.Clone '全曜日時限不可７でテンプレート設定
                ' Only lessons with all four references nonzero are booked or counted; a reference
                ' the loader found invalid is 0 and excludes the lesson here.
                If JUGYO(h).CRLT(0).intC <> 0 And JUGYO(h).CRLT(0).intR <> 0 And JUGYO(h).CRLT(0).intL <> 0 And JUGYO(h).CRLT(0).intT <> 0 Then

                    If JUGYO(h).numMAX > 0 Then
                        y = 0
                        jCR = 0
                        For i = 1 To JUGYO(h).numMAX
                            ' A row is booked only when its intJnum differs from the previous
                            ' row's, so consecutive rows sharing an intJnum are booked once, by
                            ' the first. With rows 1-3 placed and intJnum 1, 1, 2, rows 1 and 3
                            ' are booked. jCR is updated even for unplaced rows, so a placed row
                            ' right after an unplaced one with the same intJnum is not booked.
                            If JUGYO(h).intDnum(i) > 0 And JUGYO(h).intHnum(i) > 0 And jCR <> JUGYO(h).intJnum(i) Then
                                ' intHOPT above 19 selects sJSetKakutei, and such rows are never
                                ' counted in gintNOKORI below.
                                If JUGYO(h).intHOPT(i) > 19 Then
                                    sJSetKakutei(h, i, 0, JUGYO(h).intDnum(i), JUGYO(h).intHnum(i))
                                Else
                                    sJSetTujyo(h, i, 0, JUGYO(h).intDnum(i), JUGYO(h).intHnum(i), JUGYO(h).intKnum(i))
                                End If
                            End If
                            jCR = JUGYO(h).intJnum(i)
                            If JUGYO(h).intDnum(i) > 0 And JUGYO(h).intHnum(i) > 0 Then
                                JUGYO(h).iOPT(JUGYO(h).intDnum(i), JUGYO(h).intHnum(i)) = JUGYO(h).intHOPT(i)
                            End If
                            If JUGYO(h).intHOPT(i) > 19 Then '合わせ
                                k = JUGYO(h).intDnum(i)
                                O2 = JUGYO(h).intHnum(i)
                                flgA = 0
                                For p = 1 To JUGYO(h).numMAX
                                    If JUGYO(h).intJnum(i) = JUGYO(h).intJnum(p) Then flgA += 1
                                Next p
                                y = JUGYO(h).intJnum(i)
                                ' j counts every placement row of a complete lesson, and the total
                                ' becomes gintKOMA.
                                j += 1
                            Else
                                y = JUGYO(h).intJnum(i)
                                j += 1
                                ' Only rows with both day and period 0 count as remaining; a row
                                ' with just one of them 0 counts in gintKOMA but not here.
                                If JUGYO(h).intDnum(i) = 0 And JUGYO(h).intHnum(i) = 0 Then
                                    gintNOKORI += 1
                                End If
                            End If
                        Next i
                    End If
                End If
            Next h
        End If

        '# 選択授業
        If gintSJyugyo > 0 Then
            For O2 = 1 To gintSJyugyo
                Sentaku(O2).iOPT = gintKihon.iNM.Clone '全曜日時限不可７でテンプレート設定
                flgA = 0
                If Sentaku(O2).intCRLTMAX > 0 Then
                    For h = 1 To Sentaku(O2).intCRLTMAX
                        ' Each incomplete component adds one, so a block with two bad components
                        ' adds 2. flgA then makes the block skip its placements entirely.
                        If Sentaku(O2).CRLT(h).intC = 0 Or Sentaku(O2).CRLT(h).intR = 0 Or Sentaku(O2).CRLT(h).intL = 0 Or Sentaku(O2).CRLT(h).intT = 0 Then
                            AIgogo.errSJUGYO += 1
                            flgA = 1
                        End If
                    Next h

                    If flgA = 0 Then

                        ' A complete block with no placements also counts as an error.
                        If Sentaku(O2).numMAX = 0 Then
                            AIgogo.errSJUGYO += 1
                        Else

                            y = 0
                            jCR = 0
                            For i = 1 To Sentaku(O2).numMAX
                                If Sentaku(O2).intDnum(i) > 0 And Sentaku(O2).intHnum(i) > 0 And jCR <> Sentaku(O2).intJnum(i) Then
                                    ' Selective blocks use 39 as the threshold where ordinary
                                    ' lessons use 19; booking and counting otherwise follow the
                                    ' ordinary-lesson loop.
                                    If Sentaku(O2).intHOPT(i) > 39 Then
                                        sJSetKakutei2(O2, i, 0, Sentaku(O2).intDnum(i), Sentaku(O2).intHnum(i))
                                    Else
                                        sJSetTujyo2(O2, i, 0, Sentaku(O2).intDnum(i), Sentaku(O2).intHnum(i))
                                    End If
                                End If
                                jCR = Sentaku(O2).intJnum(i)

                                If Sentaku(O2).intDnum(i) > 0 And Sentaku(O2).intHnum(i) > 0 Then
                                    Sentaku(O2).iOPT(Sentaku(O2).intDnum(i), Sentaku(O2).intHnum(i)) = Sentaku(O2).intHOPT(i)
                                End If

                                If Sentaku(O2).intHOPT(i) > 39 Then '合わせ
                                    k = Sentaku(O2).intDnum(i)
                                    h = Sentaku(O2).intHnum(i)
                                    flgA = 0
                                    For p = 1 To Sentaku(O2).numMAX
                                        If Sentaku(O2).intJnum(i) = Sentaku(O2).intJnum(p) Then flgA += 1
                                    Next p
                                    y = Sentaku(O2).intJnum(i)
                                    j += 1
                                Else
                                    y = Sentaku(O2).intJnum(i)
                                    j += 1

                                    If Sentaku(O2).intDnum(i) = 0 And Sentaku(O2).intHnum(i) = 0 Then
                                        gintNOKORI += 1
                                    End If
                                End If
                            Next i
                        End If
                    End If
                End If
            Next O2
        End If
        ' Lets pending window messages be processed before the totals are stored.
        Application.DoEvents()
        ' The total covers only complete lessons and blocks; for example, 3 rows in one lesson
        ' plus 2 in one block give 5.
        gintKOMA = j
    End Sub

    ' Empties every cell of one of the In*2020 tables (the count in intNum(0)).
    Private Sub sInEmpty(ByVal tbl() As TblIN2020)
        ' Null tables and null rows are skipped. The loop variables may be copies, but intNum is
        ' an array, so the write reaches the table itself. Only the count is cleared; the entries
        ' and iBAD fields stay.
        If tbl Is Nothing Then Exit Sub
        For Each t As TblIN2020 In tbl
            If t.DDHH Is Nothing Then Continue For
            For Each dd As tblINDH2020() In t.DDHH
                If dd Is Nothing Then Continue For
                For Each c As tblINDH2020 In dd
                    If c.intNum IsNot Nothing Then c.intNum(0) = 0
                Next
            Next
        Next
    End Sub

End Module

Partial Module fileinout

    ''' <summary>
    ''' Decodes a grid string into a 13-by-17 tbl1416. For each day from 0 to gintDay it reads two
    ''' characters per period for periods 0 to gintHour, then skips one separator character; every
    ''' other cell stays 0.
    ''' </summary>
    Public Function fstriNMExpand(ByVal inST As String) As tbl1416
        Dim STARTK As Short
        Dim j As Short ' Index Iterator
        Dim i As Short
        Dim wkY As tbl1416
        wkY = New tbl1416
        wkY.Initialize()

        STARTK = 1

        ' Clears all 13 × 17 cells first, so cells beyond the current day and period counts read
        ' as 0.
        For j = 0 To 12
            For i = 0 To 16
                wkY.iNM(j, i) = 0
            Next i
        Next j

        ' With gintDay = 1 and gintHour = 2, day 0 reads characters 1-2, 3-4 and 5-6 and skips 7,
        ' and day 1 reads 8-9, 10-11 and 12-13. Val gives 0 for blank pairs, and Mid past the end
        ' of a short string yields "" and so 0, leaving trailing cells at 0.
        For j = 0 To gintDay
            For i = 0 To gintHour
                wkY.iNM(j, i) = Val(Mid(inST, STARTK, 2))
                STARTK += 2
            Next i
            STARTK += 1
        Next j
        fstriNMExpand = wkY
    End Function

    ''' <summary>
    ''' Puts sAddFile in slot 1 of the recent-file list kept with GetSetting/SaveSetting and pushes
    ''' older entries down one slot; a file already listed is moved up rather than duplicated.
    ''' </summary>
    Public Sub subPutRecentFiles(ByRef sAddFile As String)
        '最近使ったファイルの登録

        On Error Resume Next
        Dim siLoop As Short
        Dim sChange, sChange2 As String

        ' The count and limit are loaded into the globals before the empty check, so even an empty
        ' argument refreshes them (defaults 0 and 10).
        giRecentNumber = CShort(GetSetting("cyvibex", "Recent", "Num", 0))
        giRecentNumMAX = CShort(GetSetting("cyvibex", "Recent", "Max", 10))

        If sAddFile = "" Then Exit Sub

        sChange = sAddFile
        ' Each pass writes the carried value into slot n and carries slot n's old value on. With
        ' the list A, B, C and B added, slot 1 gets B and carries A, then slot 2 gets A and finds
        ' the old B, so the list becomes B, A, C.
        For siLoop = 1 To giRecentNumber
            ' Str puts a leading space before a positive number and Trim removes it, so the keys
            ' are "1", "2", and so on.
            sChange2 = GetSetting("cyvibex", "Recent", Trim(Str(siLoop)), "")
            SaveSetting("cyvibex", "Recent", Trim(Str(siLoop)), sChange)
            ' Stopping here either drops the old copy of a duplicate, or ends the shift at an
            ' empty slot inside the counted range, which the carried entry has just filled; Num is
            ' not changed in either case.
            If sChange2 = sAddFile Then Exit Sub
            If sChange2 = "" Then Exit Sub
            sChange = sChange2
        Next siLoop
        ' When the shift ran through every slot, the carried last entry goes into a new slot if
        ' the count is below the limit, and is dropped otherwise. With limit 3 and list A, B, C,
        ' adding D gives D, A, B.
        If giRecentNumber < giRecentNumMAX Then
            giRecentNumber = giRecentNumber + 1
            SaveSetting("cyvibex", "Recent", Trim(Str(giRecentNumber)), sChange)
            SaveSetting("cyvibex", "Recent", "Num", CStr(giRecentNumber))
        End If
        Err().Clear()

    End Sub


End Module

' Loads a Shift-JIS timetable data file and merges chosen sections of it into the program's global
' tables, appending new entries after those already present. The whole file is read into memory,
' double quotes are stripped, and the text is split on CRLF; one line cursor then walks
' fixed-layout blocks that open with marker lines such as HEAD:, OPTION:, CLASS:, ROOM:, LESSON:,
' TEACH:, SJYUGYO: and JUGYO:, raising 1098 or 1099 when a marker does not match. Positions 1 to 6
' of sReadFLG choose what is taken: H for header and option settings, C, R, L and T for class,
' room, lesson and teacher entries, and J for both SJYUGYO and JUGYO. Chosen sections grow their
' arrays and shift the file's cross-references by the counts held before the merge, while unchosen
' sections are stepped over line by line. A busy flag blocks re-entry, and a parse failure
' restores the saved counts.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Module FileInOut2

    ''' <summary>
    ''' Returns 1 when a load is already in progress, 0 after a completed merge, 55 when a folder or
    ''' I/O error is not retried, and Err.Number from the failures that reach the end of either
    ''' catch block.
    ''' </summary>
    Public Function funGetIdexFileSetting(ByRef FileName As String, sReadFLG As String) As Integer
        Dim intRetCode As Integer
        ' iii is the line cursor into sFile; every step that consumes a line advances it, so each
        ' skip count in the unselected branches must equal the number of lines in the block it
        ' passes over.
        Dim j, iii As Integer
        Dim iiii As Integer
        Dim JUGYOgakkyu As Integer
        Dim Kakan As Integer
        ' s is reused: it holds the option row count or the value later stored in gintOBIFLG, and
        ' the record-row count when SJYUGYO and JUGYO blocks are skipped.
        Dim s As Integer
        Dim sFile() As String     'ファイル文字列読み込み配列
        Dim vSpilt As String() ' ReadlineしてSplit文字列を受け取る
        Dim value() As Object

        ' Receives a whole name line as characters when a SJYUGYO name line does not split into
        ' exactly three fields.
        Dim achrTemp(48) As Char
        ' Runs before the busy check, so it also runs when the call is turned away as re-entrant.
        AI2020.LearningClear()

        Dim strWork As String
        Dim cmd As String
        Dim wMin As Integer, wMax As Integer
        ' Snapshot of the six entry counts before merging; they are the offsets added to
        ' file-relative indexes and the values restored if parsing fails.
        Dim COUNTClass, COUNTRoom, COUNTLesson, COUNTTeach, COUNTSJyugyo, COUNTJyugyo As Integer
        Dim wrk3 As Integer
        Dim ili As Define.tbl1416
        Dim anlFileReadAll As String = ""

        ' The value returned untouched when GetIdexFileSettingBusy is already set.
        intRetCode = 1
        ' GetIdexFileSettingBusy prevents re-entry: a second call during a load returns 1 without touching data. Each
        ' catch clears it before returning.
        If GetIdexFileSettingBusy Then
        Else
            GetIdexFileSettingBusy = True
            MainAndSub.subSetOptReg()

            strWork = gstrOptReg
            intRetCode = 0
' Every retry path jumps back here and rereads the whole file from the start.
TryNewFile1:
            Try
                'ファイル読み込み
                Using oFile As StreamReader = New StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), False, 1)
                    anlFileReadAll = oFile.ReadToEnd()
                    oFile.Close()
                    oFile.Dispose()
                End Using

                ' Removing every double quote lets quoted CSV fields be split as bare text; a
                ' comma inside a quoted field still splits it.
                anlFileReadAll = Replace(anlFileReadAll, Chr(34), "")
                ' Only CRLF separates lines, and the indexes of this array are what the cursor
                ' counts.
                sFile = anlFileReadAll.Split(New String() {vbCrLf}, StringSplitOptions.None)
                System.GC.Collect()
            Catch ex As Exception
                ' Cleared first so every exit from this catch leaves the flag off; the retry
                ' branches set it again before jumping back.
                GetIdexFileSettingBusy = False
                ' A missing file resets gstrDESTPATH to gstrDataFileName and returns intRetCode as
                ' it stands, which is 0 at this point.
                If TypeOf ex Is FileNotFoundException Then
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("指定されたファイルが見つかりません。", vbExclamation, "エラー")
                    Return intRetCode
                ElseIf TypeOf ex Is DirectoryNotFoundException Then
                    ' Yes first offers the path to TryNETDrive and retries whatever it returns; No
                    ' resets gstrDESTPATH and returns 55.
                    If MsgBox("フォルダが見つかりません。" & vbCrLf & "再試行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        If TryNETDrive(FileName) Then
                            GoTo TryNewFile1
                        End If
                        GetIdexFileSettingBusy = True
                        GoTo TryNewFile1
                    End If
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("パスまたはフォルダが無効です。", vbExclamation, "エラー")
                    intRetCode = 55
                    Return intRetCode
                ElseIf TypeOf ex Is IOException Then
                    If MsgBox(ex.Message.ToString() & vbCrLf & "再試行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        ' The catch cleared GetIdexFileSettingBusy, so it is set again before reading once more.
                        GetIdexFileSettingBusy = True
                        GoTo TryNewFile1
                    End If
                    intRetCode = 55
                    Return intRetCode
                ElseIf TypeOf ex Is UnauthorizedAccessException Then
                    ' Access denied shows the exception message and falls through to return
                    ' Err.Number.
                    MsgBox(ex.Message, vbExclamation, "エラー")
                Else
                    ' Inside a Catch, Err.Number holds the Visual Basic error number derived from
                    ' the caught exception, so these cases select on that mapping.
                    Select Case Err.Number
                        Case 61
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("ディスクの空き容量が不足しています。", vbExclamation, "エラー")
                        Case 62
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("時間割データが壊れています。正しく読み込めませんでした。", vbExclamation, "エラー")
                        Case 70
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクが準備されていません。", MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "エラー") = MsgBoxResult.Retry Then
                                intRetCode = 0
                                GetIdexFileSettingBusy = True
                                GoTo TryNewFile1
                            End If
                            Return intRetCode
                        Case 68, 71
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "エラー") = MsgBoxResult.Retry Then
                                intRetCode = 0
                                GetIdexFileSettingBusy = True
                                GoTo TryNewFile1
                            End If
                        Case Else
                            MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", vbExclamation, "エラー")
                            gstrDESTPATH = gstrDataFileName
                    End Select
                End If
                ' Every case that does not return or retry earlier, including the access-denied
                ' branch, ends here with Err.Number as the result.
                intRetCode = Err.Number
                Return intRetCode
            End Try

            Try
                iii = 0
                ' The final catch copies these back into the globals, so a failed merge leaves the
                ' counts as they were.
                COUNTClass = gintClass : COUNTRoom = gintRoom : COUNTLesson = gintLesson
                COUNTTeach = gintTeach : COUNTSJyugyo = gintSJyugyo : COUNTJyugyo = gintJyugyo

                ' The file lines at indexes 0 and 1 are passed over; the ID line is at index 2.
                iii = iii + 1
                iii = iii + 1

                '『ID名』,読込み
                vSpilt = Split(sFile(iii), ",")
                iii = iii + 1

                ' With Option Strict Off the first field is converted to a number for this
                ' comparison, so non-numeric text fails with a conversion error instead of raising
                ' 1098.
                If vSpilt(0) <> 2000 Then Err.Raise(1098)

                ' Only with H in position 1 are the saved date and time taken from fields 3 and 4
                ' of the ID line.
                If Mid(sReadFLG, 1, 1) = "H" Then
                    gSavedDate = CDate(vSpilt(3))
                    gSavedTime = CDate(vSpilt(4))
                End If

                '『"HEAD:",学校数,区分数,自動保存フラグ,日付,時間,ファイル名,バック数』読込み
                vSpilt = Split(sFile(iii), ",")
                iii = iii + 1
                ' The HEAD: marker is checked after the cursor has already moved to the next line.
                If vSpilt(0) <> "HEAD:" Then Err.Raise(1099)

                If Mid(sReadFLG, 1, 1) = "H" Then
                    'アライアンス学校数
                    '『学校名,学校名,学校名,学校名,学校名,学校名,学校名』読込み
                    vSpilt = Split(sFile(iii), ",")
                    iii = iii + 1
                    ' Field 6 is gstrGName and fields 0 to 5 fill gintGakko(1) to gintGakko(6), so
                    ' this line needs at least seven fields.
                    gstrGName = vSpilt(6)

                    '学校数
                    For iiii = 0 To 5
                        gintGakko(iiii + 1) = vSpilt(iiii)
                    Next

                    '時間割名,昼休使用,限数
                    vSpilt = Split(sFile(iii), ",")
                    iii = iii + 1
                    gstrJName = vSpilt(0)
                    gintHiruyasumi = vSpilt(1)

                    '曜日数
                    vSpilt = Split(sFile(iii), ",")
                    iii = iii + 1
                    gintDay = CInt(vSpilt(0))

                    ' gstrDay is grown only when more than 14 days are given; names are copied
                    ' from field 1 onward into index 1 onward, so index 0 keeps its old content,
                    ' and a line with more names than gstrDay has slots fails in Array.Copy.
                    If gintDay > 14 Then Array.Resize(gstrDay, gintDay + 1)
                    Array.Copy(vSpilt.Clone, 1, gstrDay, 1, vSpilt.Length - 1)

                    '時数
                    vSpilt = Split(sFile(iii), ",")
                    iii = iii + 1
                    gintHour = CInt(vSpilt(0))

                    ' Same layout as the day line, with 16 as the threshold for growing gstrHour.
                    If gintHour > 16 Then Array.Resize(gstrHour, gintHour + 1)
                    Array.Copy(vSpilt.Clone, 1, gstrHour, 1, vSpilt.Length - 1)

                    '基本設定
                    gintKihon = MainAndSub.fstriNMExpand(sFile(iii))
                    iii = iii + 1
                Else
                    ' Without H the five header lines for schools, name, days, hours and basic
                    ' settings are stepped over.
                    iii = iii + 5
                End If

                ' This is the OPTION: marker line; its first field is checked only after the
                ' following option line has been read.
                vSpilt = Split(sFile(iii), ",")
                iii = iii + 1
                cmd = vSpilt(0)
                'オプション制約条件
                vSpilt = Split(sFile(iii), ",")

                ' The option line is read in place and assigned whatever sReadFLG holds. With five
                ' or more fields, field 1 goes into Gint_OPT_DAYS_ONOFF (0 when TryParse fails)
                ' and fields 2 to 4 are split on colons for CL_OPT_DAYS_ONOFF; shorter lines reset
                ' both.
                If vSpilt IsNot Nothing AndAlso vSpilt.Length > 0 Then
                    GSTRLHRname = vSpilt(0)
                    If vSpilt.Length >= 5 Then
                        Int32.TryParse(vSpilt(1), Gint_OPT_DAYS_ONOFF)
                        CLOPT_DAYS_ONOFF = New CL_OPT_DAYS_ONOFF(vSpilt(2).Split(":"), vSpilt(3).Split(":"), vSpilt(4).Split(":"))
                    Else
                        Gint_OPT_DAYS_ONOFF = 0
                        CLOPT_DAYS_ONOFF = New CL_OPT_DAYS_ONOFF()
                    End If
                End If
                ' Steps past the option line and then a blank line, leaving the cursor on the
                ' option-row count.
                iii = iii + 1
                iii = iii + 1 '空白行
                If cmd <> "OPTION:" Then Err.Raise(1099)

                If Mid(sReadFLG, 1, 1) = "H" Then

                    vSpilt = Split(sFile(iii), ",")
                    iii = iii + 1

                    ' gintOPTKamMAX is the last row index, not a count: 2 means three rows (0, 1
                    ' and 2), each giving four integers to gintOPTKam(0..3, row).
                    gintOPTKamMAX = CInt(vSpilt(0))

                    For iiii = 0 To gintOPTKamMAX
                        value = sFile(iii).Split(",")
                        For j = 0 To 3
                            gintOPTKam(j, iiii) = CInt(value(j))
                        Next

                        iii = iii + 1
                    Next
                    ' The flag line is read in place; fields 0 to 8 are required, fields 9 and 10
                    ' are read together when the line has more than nine fields, and field 11 when
                    ' it has more than eleven.
                    value = sFile(iii).Split(",")
                    gintSIKO = CInt(value(0))
                    gintABC = CInt(value(1))
                    gintONAJI = CInt(value(2))
                    gintOPTMAX = CInt(value(3))
                    gintOPTREN = CInt(value(4))
                    gintOPTGOZEN = CInt(value(5))
                    gintOPTYOKO = CInt(value(6))
                    gintOPT1JKN = CInt(value(7))
                    gintOPT1JKI = CInt(value(8))
                    If value.Length > 9 Then
                        gintONAJIJS = CInt(value(9))
                        gintONAJIJSEN = CInt(value(10))
                        If value.Length > 11 Then
                            gintNoTndm = CInt(value(11))
                        End If
                    End If

                    ' Moves to the next line, whose first field is kept in s for gintOBIFLG and
                    ' whose second is gintOPTRENBRK.
                    iii = iii + 1
                    vSpilt = sFile(iii).Split(",")
                    s = CInt(vSpilt(0))

                    gintOPTRENBRK = CInt(vSpilt(1))

                    ' Any value above 1 sets gintTCLSRen and has 100 subtracted, so 101 gives
                    ' gintTCLSRen 1 and gintOPTYOKO 1; 0 or 1 clear gintTCLSRen and leave
                    ' gintOPTYOKO as read.
                    If gintOPTYOKO > 1 Then
                        gintTCLSRen = 1
                        gintOPTYOKO = gintOPTYOKO - 100
                    Else
                        gintTCLSRen = 0
                    End If

                Else

                    ' Without H the count line is read only to step over count + 1 option rows and
                    ' then the flag line, leaving the cursor where the H branch leaves it; s then
                    ' holds that count and is not used for gintOBIFLG.
                    vSpilt = Split(sFile(iii), ",")
                    iii = iii + 1
                    s = CInt(vSpilt(0))

                    For iiii = 0 To s
                        iii = iii + 1
                    Next
                    iii = iii + 1
                End If

                ' Both branches arrive with the cursor on the line that held s; this steps past
                ' it.
                iii = iii + 1
                vSpilt = sFile(iii).Split(",")

                If Mid(sReadFLG, 1, 1) = "H" Then
                    ' A zero keeps the old magnitude of gintOBIFLG but forces it non-positive, so
                    ' 3 becomes -3 and -3 stays -3; any other value replaces it.
                    If s = 0 Then
                        gintOBIFLG = -Math.Abs(gintOBIFLG)
                    Else
                        gintOBIFLG = s
                    End If
                End If

                iii = iii + 1
                'CLASS：　
                vSpilt = sFile(iii).Split(",")
                cmd = vSpilt(0)

                ' Field 1 is the file's entry count; the loop below runs from the current count up
                ' to the current count plus that number.
                JUGYOgakkyu = CInt(vSpilt(1))
                wrk3 = gintClass + JUGYOgakkyu
                COUNTClass = gintClass

                If cmd <> "CLASS:" Then Err.Raise(1099)

                ' With C set, gintClass grows by the file's count and both class arrays are
                ' resized, keeping existing entries, to one past the new count.
                If Mid(sReadFLG, 2, 1) = "C" Then

                    '拡張追加後の範囲の設定
                    gintClass = gintClass + JUGYOgakkyu

                    ReDim Preserve Class_Renamed(gintClass + 1)
                    FixClass(Class_Renamed)

                    ReDim Preserve InClass2020(gintClass + 1)
                    InitTbINand2(InClass2020)

                End If

                ' The first pass, iiii = COUNTClass, always steps over the file's first five-line
                ' block, and file block k lands at COUNTClass + k. With 10 existing classes and a
                ' count of 3, the loop covers 10 to 13, blocks 1 to 3 become entries 11 to 13, and
                ' gintClass ends at 13; without C every block is skipped.
                For iiii = COUNTClass To wrk3

                    If Mid(sReadFLG, 2, 1) = "C" AndAlso iiii <> COUNTClass Then
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        ' The entry number comes from the position in the merged array; field 0 of
                        ' the name line is not used.
                        Class_Renamed(iiii).intNum = iiii
                        Class_Renamed(iiii).strName = value(1)
                        Class_Renamed(iiii).strName1 = value(2)
                        Class_Renamed(iiii).strName2 = value(3)
                        Class_Renamed(iiii).strsCHOOL = value(4)

                        'クラス・講師　教室NO クラス数 属性１〜３
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Class_Renamed(iiii).intRoom = CInt(value(0))
                        Class_Renamed(iiii).intLEN = CInt(value(1))
                        Class_Renamed(iiii).strZoku1 = value(2)
                        Class_Renamed(iiii).strZoku2 = value(3)
                        Class_Renamed(iiii).strZoku3 = value(4)

                        'ロック制約 
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Class_Renamed(iiii).iLock = CInt(value(0))  'ロック度合い
                        Class_Renamed(iiii).strZoku4 = ""

                        ' ili from field 1 of the lock line goes only to ilColorJunCONV for
                        ' lngColor and intPRTJun; the option table is the clone of the basic
                        ' settings.
                        ili = MainAndSub.fstriNMExpand(value(1))
                        Class_Renamed(iiii).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                        colorSet.ilColorJunCONV(ili, Class_Renamed(iiii).lngColor, Class_Renamed(iiii).intPRTJun)
                        ' optMASK is tested on the cloned basic settings, row 0 column 7, so every
                        ' class read in one call gets the same value.
                        If Class_Renamed(iiii).iOPT.iNM(0, 7) = 2 Then Class_Renamed(iiii).optMASK = 1 Else Class_Renamed(iiii).optMASK = 0

                        ' The fourth and fifth lines of the block are not read.
                        iii = iii + 1
                        iii = iii + 1
                    Else
                        '非所属クラス
                        iii = iii + 5
                    End If
                Next iiii

                'ROOM
                iii = iii + 1
                vSpilt = sFile(iii).Split(",")

                JUGYOgakkyu = CInt(vSpilt(1))
                wrk3 = gintRoom + JUGYOgakkyu
                COUNTRoom = gintRoom

                If vSpilt(0) <> "ROOM:" Then Err.Raise(1099)

                If Mid(sReadFLG, 3, 1) = "R" Then

                    '拡張追加後の範囲の設定
                    gintRoom = gintRoom + JUGYOgakkyu
                    ' Rooms follow the class pattern, with R in position 3 choosing whether they
                    ' are merged.
                    ReDim Preserve Room(gintRoom + 1)
                    ReDim Preserve InRoom2020(gintRoom + 1)
                    FixClass(Room)

                    InitTbINand2(InRoom2020)

                End If

                For iiii = COUNTRoom To wrk3

                    If Mid(sReadFLG, 3, 1) = "R" AndAlso iiii <> COUNTRoom Then
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Room(iiii).intNum = iiii
                        Room(iiii).strName = value(1)
                        Room(iiii).strName1 = value(2)
                        Room(iiii).strName2 = value(3)
                        Room(iiii).strsCHOOL = value(4)

                        'クラス・講師　教室NO クラス数 属性１〜３
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Room(iiii).intRoom = CInt(value(0))
                        Room(iiii).intLEN = CInt(value(1))
                        Room(iiii).strZoku1 = value(2)
                        Room(iiii).strZoku2 = value(3)
                        Room(iiii).strZoku3 = value(4)

                        'ロック制約 
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Room(iiii).iLock = CInt(value(0))  'ロック度合い
                        Room(iiii).strZoku4 = ""

                        Room(iiii).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))

                        ili = MainAndSub.fstriNMExpand(value(1))
                        colorSet.ilColorJunCONV(ili, Room(iiii).lngColor, Room(iiii).intPRTJun)

                        iii = iii + 1
                        iii = iii + 1
                        ' When classes were merged in the same call, intRoom from the file is
                        ' replaced by the index of the class whose name equals strZoku1, but only
                        ' if exactly one class has that name and it is not index 0; otherwise, and
                        ' always when classes were not merged, it becomes 0.
                        If Mid(sReadFLG, 2, 1) = "C" Then
                            wMin = Array.FindIndex(Class_Renamed, (Function(n) n.strName = Room(iiii).strZoku1))
                            wMax = Array.FindLastIndex(Class_Renamed, (Function(n) n.strName = Room(iiii).strZoku1))
                            If wMin = wMax AndAlso wMin > 0 Then
                                Room(iiii).intRoom = wMin
                            Else
                                Room(iiii).intRoom = 0
                            End If
                        Else
                            Room(iiii).intRoom = 0
                        End If

                    Else
                        '非所属クラス
                        iii = iii + 5
                    End If
                Next iiii

                'LESSON
                iii = iii + 1
                value = sFile(iii).Split(",")
                JUGYOgakkyu = CInt(value(1))
                wrk3 = gintLesson + JUGYOgakkyu
                COUNTLesson = gintLesson

                If (value(0) <> "LESSON:") Then Err.Raise(1099)

                ' Lessons follow the same pattern, with L in position 4.
                If Mid(sReadFLG, 4, 1) = "L" Then

                    '拡張追加後の範囲の設定
                    gintLesson = gintLesson + JUGYOgakkyu
                    ReDim Preserve Lesson(gintLesson + 1)
                    ReDim Preserve InLesson2020(gintLesson + 1)

                    FixLesson(Lesson)
                    InitTbINand2(InLesson2020)

                End If
                For iiii = COUNTLesson To wrk3

                    If Mid(sReadFLG, 4, 1) = "L" AndAlso iiii <> COUNTLesson Then
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Lesson(iiii).intNum = iiii
                        Lesson(iiii).strName = value(1)
                        Lesson(iiii).strName1 = value(2)
                        Lesson(iiii).strName2 = value(3)
                        Lesson(iiii).strsCHOOL = value(4)

                        'クラス・講師　教室NO クラス数 属性１〜３
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Lesson(iiii).intRoom = CInt(value(0))
                        Lesson(iiii).intLEN = CInt(value(1))
                        Lesson(iiii).strZoku1 = value(2)
                        Lesson(iiii).strZoku2 = value(3)
                        Lesson(iiii).strZoku3 = value(4)

                        'ロック制約 
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Lesson(iiii).iLock = CInt(value(0))  'ロック度合い
                        ' A nonzero room index is shifted by COUNTRoom when rooms were merged,
                        ' otherwise cleared, and anything beyond the new gintRoom is then cleared;
                        ' with 5 existing rooms, file room 2 becomes 7.
                        If Mid(sReadFLG, 3, 1) = "R" Then
                            If Lesson(iiii).intRoom <> 0 Then Lesson(iiii).intRoom += COUNTRoom
                        Else
                            Lesson(iiii).intRoom = 0
                        End If
                        If Lesson(iiii).intRoom > gintRoom Then Lesson(iiii).intRoom = 0

                        Lesson(iiii).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))

                        ili = MainAndSub.fstriNMExpand(value(1))
                        colorSet.ilColorJunCONV(ili, Lesson(iiii).lngColor, Lesson(iiii).intPRTJun)

                        ' Row 0 of ili carries lesson flags: column 8 is copied as intNOCount, and
                        ' columns 7, 6 and 4 minus 1 give int2PerDay, int2DayRun and int2NoAFTN,
                        ' each forced to 0 unless the result is 0 or 1, so a stored 2 gives 1 and
                        ' a stored 0 or 3 gives 0.
                        Lesson(iiii).intNOCount = ili.iNM(0, 8)
                        Lesson(iiii).int2PerDay = ili.iNM(0, 7) - 1
                        If (Lesson(iiii).int2PerDay < 0) Or (Lesson(iiii).int2PerDay > 1) Then
                            Lesson(iiii).int2PerDay = 0
                        End If
                        Lesson(iiii).int2DayRun = ili.iNM(0, 6) - 1
                        If (Lesson(iiii).int2DayRun < 0) Or (Lesson(iiii).int2DayRun > 1) Then
                            Lesson(iiii).int2DayRun = 0
                        End If
                        ' Column 5 equal to 2 sets optMASK; any other value clears it.
                        If ili.iNM(0, 5) = 2 Then
                            Lesson(iiii).optMASK = 1
                        Else
                            Lesson(iiii).optMASK = 0
                        End If
                        Lesson(iiii).int2NoAFTN = ili.iNM(0, 4) - 1
                        If (Lesson(iiii).int2NoAFTN < 0) Or (Lesson(iiii).int2NoAFTN > 1) Then
                            Lesson(iiii).int2NoAFTN = 0
                        End If

                        ' The fourth line gives int2DayWKEND; with more than two fields it also
                        ' gives intCareAFTN and int2PDEach, otherwise intCareAFTN copies
                        ' int2NoAFTN and int2PDEach is not set here.
                        iii = iii + 1
                        value = sFile(iii).Split(",")
                        If value(0) IsNot Nothing Then
                            Lesson(iiii).int2DayWKEND = CInt(value(0))

                            If value.Length > 2 Then
                                Lesson(iiii).intCareAFTN = CInt(value(1))
                                Lesson(iiii).int2PDEach = CInt(value(2))
                            Else
                                Lesson(iiii).intCareAFTN = Lesson(iiii).int2NoAFTN
                            End If

                        End If

                        ' The fifth line of the block is not read.
                        iii = iii + 1
                    Else
                        '非所属クラス
                        iii = iii + 5
                    End If
                Next iiii

                'TEACH
                iii = iii + 1
                value = sFile(iii).Split(",")
                JUGYOgakkyu = CInt(value(1))
                wrk3 = gintTeach + JUGYOgakkyu
                COUNTTeach = gintTeach

                If (value(0) <> "TEACH:") Then Err.Raise(1099)

                ' Teachers follow the same pattern, with T in position 5.
                If Mid(sReadFLG, 5, 1) = "T" Then

                    '拡張追加後の範囲の設定
                    gintTeach = gintTeach + JUGYOgakkyu
                    ReDim Preserve Teach(gintTeach + 1)
                    ReDim Preserve InTeach2020(gintTeach + 1)

                    FixTeach(Teach)
                    InitTbINand2(InTeach2020)

                End If


                For iiii = COUNTTeach To wrk3

                    If Mid(sReadFLG, 5, 1) = "T" AndAlso iiii <> COUNTTeach Then
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Teach(iiii).intNum = iiii
                        Teach(iiii).strName = value(1)
                        Teach(iiii).strName1 = value(2)
                        Teach(iiii).strName2 = value(3)
                        Teach(iiii).strsCHOOL = value(4)

                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Teach(iiii).intRoom = CInt(value(0))
                        Teach(iiii).intLEN = CInt(value(1))
                        Teach(iiii).strZoku1 = value(2)
                        Teach(iiii).strZoku2 = value(3)
                        Teach(iiii).strZoku3 = value(4)

                        ' The second teacher line needs at least eleven fields: 0 to 4 as for
                        ' other entries, then strZoku4, strZoku5, opt1JKN, optONAJ, optNJKN and
                        ' strZoku6.
                        Teach(iiii).strZoku4 = value(5)
                        Teach(iiii).strZoku5 = value(6)
                        cmd = value(7)
                        Teach(iiii).opt1JKN = 0 : Teach(iiii).strZoku6 = ""
                        Teach(iiii).opt1JKN = value(7)
                        Teach(iiii).optONAJ = value(8)
                        Teach(iiii).optNJKN = value(9)
                        Teach(iiii).strZoku6 = value(10)

                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Teach(iiii).optRENZOK = CInt(value(0))
                        Teach(iiii).optMAX = CInt(value(1))
                        Teach(iiii).optMASK = CInt(value(2))
                        Teach(iiii).iLock = CInt(value(3))  'ロック度合い

                        ' Field 4 of the third line is expanded into ili for lngColor and
                        ' intPRTJun, as the lock line is for other entries.
                        ili = MainAndSub.fstriNMExpand(value(4))

                        Teach(iiii).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                        '時数０は１として計算する
                        If Teach(iiii).intLEN = 0 Then Teach(iiii).intLEN = 1

                        '2.0.3広域対応
                        If Mid(sReadFLG, 2, 1) = "C" Then
                            If Teach(iiii).intRoom <> 0 Then Teach(iiii).intRoom += COUNTClass
                        Else
                            Teach(iiii).intRoom = 0
                        End If

                        If Teach(iiii).intLEN = 0 Then Teach(iiii).intLEN = 1

                        If (Teach(iiii).intRoom > gintClass) Or (Teach(iiii).intRoom <= 0) Then
                            Teach(iiii).intRoom = 0 : Teach(iiii).strZoku3 = ""
                        End If

                        'オプション
                        colorSet.ilColorJunCONV(ili, Teach(iiii).lngColor, Teach(iiii).intPRTJun)

                        iii = iii + 1
                        value = sFile(iii).Split(",")
                        ' The fourth line holds five or six Short options; optGakunen is set only
                        ' when a sixth field is present.
                        Teach(iiii).optRENs = CShort(value(0))
                        Teach(iiii).optRENBRK = CShort(value(1))
                        Teach(iiii).opt1JKin = CShort(value(2))
                        Teach(iiii).optGOZEN = CShort(value(3))
                        Teach(iiii).optTCLSRen = CShort(value(4))
                        If value.Length > 5 Then Teach(iiii).optGakunen = CShort(value(5))  '学年制約追加

                        iii = iii + 1

                    Else
                        '非所属クラス
                        iii = iii + 5
                    End If
                Next iiii

                iii = iii + 1
                'SJYUGYO
                value = sFile(iii).Split(",")
                JUGYOgakkyu = CInt(value(1))
                wrk3 = gintSJyugyo + JUGYOgakkyu
                COUNTSJyugyo = gintSJyugyo

                If (value(0) <> "SJYUGYO:") Then Err.Raise(1099)

                ' J in position 6 governs both this section and JUGYO.
                If Mid(sReadFLG, 6, 1) = "J" Then

                    '拡張追加後の範囲の設定
                    gintSJyugyo = gintSJyugyo + JUGYOgakkyu
                    ' Length gintSJyugyo + 2 gives an upper bound of count + 1, matching the other
                    ' resized arrays.
                    Array.Resize(Sentaku, gintSJyugyo + 2)

                    InitTbGOUDO(Sentaku)
                End If
                ' Each SJYUGYO block has a name line, a lock line, a line with the highest CRLT
                ' index, three lines per CRLT row, a line with numMAX and group settings, two
                ' unread lines, and numMAX record rows; the skip branch walks the same shape.
                For iiii = COUNTSJyugyo To wrk3

                    If Mid(sReadFLG, 6, 1) = "J" AndAlso iiii <> COUNTSJyugyo Then
                        Kakan = 0
                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        Sentaku(iiii).intNum = iiii
                        Sentaku(iiii).strName = value(1)
                        Sentaku(iiii).strName1 = value(2)
                        Sentaku(iiii).strName2 = value(3)

                        ' Blank alternative names fall back to strName.
                        If Trim(Sentaku(iiii).strName1) = "" Then
                            Sentaku(iiii).strName1 = Sentaku(iiii).strName
                        End If
                        If Trim(Sentaku(iiii).strName2) = "" Then
                            Sentaku(iiii).strName2 = Sentaku(iiii).strName
                        End If

                        iii = iii + 1
                        value = sFile(iii).Split(",")
                        Sentaku(iiii).iLock = CInt(value(0))  'ロック度合い

                        Sentaku(iiii).iOPT = CType(gintKihon.iNM.Clone, Integer(,))

                        ili = MainAndSub.fstriNMExpand(value(1))

                        iii = iii + 1

                        ' intCRLTMAX is the highest row index, so rows 0 to intCRLTMAX are read,
                        ' each as a reference line, a jFlg line and a name line.
                        Sentaku(iiii).intCRLTMAX = CInt(sFile(iii))
                        For j = 0 To Sentaku(iiii).intCRLTMAX
                            Sentaku(iiii).JName(0) = ""

                            achrTemp = "                 "

                            'クラス･講師 番号
                            iii = iii + 1
                            value = sFile(iii).Split(",")

                            Sentaku(iiii).CRLT(j).intC = CInt(value(0))
                            Sentaku(iiii).CRLT(j).intL = CInt(value(1))
                            Sentaku(iiii).CRLT(j).intR = CInt(value(2))
                            Sentaku(iiii).CRLT(j).intT = CInt(value(3))
                            Sentaku(iiii).CRLT(j).intG = CInt(value(4))

                            ' References are file-relative: class, room and teacher indexes are
                            ' shifted by the matching pre-merge count only when nonzero, the
                            ' lesson index is shifted even when zero, and a kind whose section was
                            ' not merged is set to 0; with 4 existing teachers, file teacher 1
                            ' becomes 5.
                            If Mid(sReadFLG, 2, 1) = "C" Then
                                If Sentaku(iiii).CRLT(j).intC <> 0 Then Sentaku(iiii).CRLT(j).intC += COUNTClass
                            Else
                                Sentaku(iiii).CRLT(j).intC = 0
                            End If

                            If Mid(sReadFLG, 3, 1) = "R" Then
                                If Sentaku(iiii).CRLT(j).intR <> 0 Then Sentaku(iiii).CRLT(j).intR += COUNTRoom
                            Else
                                Sentaku(iiii).CRLT(j).intR = 0
                            End If

                            If Mid(sReadFLG, 4, 1) = "L" Then
                                Sentaku(iiii).CRLT(j).intL += COUNTLesson
                            Else
                                Sentaku(iiii).CRLT(j).intL = 0
                            End If
                            If Mid(sReadFLG, 5, 1) = "T" Then
                                If Sentaku(iiii).CRLT(j).intT <> 0 Then Sentaku(iiii).CRLT(j).intT += COUNTTeach
                            Else
                                Sentaku(iiii).CRLT(j).intT = 0
                            End If

                            iii = iii + 1
                            value = sFile(iii).Split(",")

                            ' The flag text is padded to at least 33 characters with NULs turned
                            ' into spaces, and the resize below cuts anything longer to exactly
                            ' 33, so "101" becomes 3 characters followed by 30 spaces.
                            Sentaku(iiii).CRLT(j).jFlg = CStr(value(0)).PadRight(33).Replace(Chr(0), " ").ToCharArray

                            If Sentaku(iiii).CRLT(j).jFlg Is Nothing Then
                                ReDim Sentaku(iiii).CRLT(j).jFlg(32)
                            ElseIf Sentaku(iiii).CRLT(j).jFlg.Length <> 33 Then
                                ReDim Preserve Sentaku(iiii).CRLT(j).jFlg(32)
                            End If

                            iii = iii + 1
                            value = sFile(iii).Split(",")

                            ' Row 0 is neither range-checked nor named. For later rows an index
                            ' outside 1 to the new count is cleared and Kakan is set, except when
                            ' the failing kind is a room with gSPFlg2 above 0 or a teacher with
                            ' gSPFlg above 0.
                            If j > 0 Then
                                If (Sentaku(iiii).CRLT(j).intC > gintClass) Or (Sentaku(iiii).CRLT(j).intC <= 0) Then
                                    Sentaku(iiii).CRLT(j).intC = 0 : Kakan = 1
                                End If
                                If (Sentaku(iiii).CRLT(j).intR > gintRoom) Or (Sentaku(iiii).CRLT(j).intR <= 0) Then
                                    Sentaku(iiii).CRLT(j).intR = 0 : If Not (gSPFlg2 > 0) Then Kakan = 1
                                End If
                                If (Sentaku(iiii).CRLT(j).intL > gintLesson) Or (Sentaku(iiii).CRLT(j).intL <= 0) Then
                                    Sentaku(iiii).CRLT(j).intL = 0 : Kakan = 1
                                End If
                                If (Sentaku(iiii).CRLT(j).intT > gintTeach) Or (Sentaku(iiii).CRLT(j).intT <= 0) Then
                                    Sentaku(iiii).CRLT(j).intT = 0 : If Not (gSPFlg > 0) Then Kakan = 1
                                End If

                                ' A name line with exactly three fields gives the three names,
                                ' blanks falling back to JName; any other shape takes the whole
                                ' trimmed line, passed through fstrCRcut, as all three names.
                                If value IsNot Nothing AndAlso value.Length = 3 Then
                                    Sentaku(iiii).JName(j) = value(0)
                                    Sentaku(iiii).JName1(j) = value(1)
                                    If Trim(Sentaku(iiii).JName1(j)) = "" Then
                                        Sentaku(iiii).JName1(j) = Sentaku(iiii).JName(j)
                                    End If
                                    Sentaku(iiii).JName2(j) = value(2)
                                    If Trim(Sentaku(iiii).JName2(j)) = "" Then
                                        Sentaku(iiii).JName2(j) = Sentaku(iiii).JName(j)
                                    End If
                                Else
                                    achrTemp = sFile(iii)

                                    Sentaku(iiii).JName(j) = fstrCRcut(Trim(New String(achrTemp)), 0)
                                    Sentaku(iiii).JName1(j) = fstrCRcut(Trim(New String(achrTemp)), 0)
                                    Sentaku(iiii).JName2(j) = fstrCRcut(Trim(New String(achrTemp)), 0)
                                End If

                            End If

                        Next j
                        ' JName(0) is emptied on each pass of the loop above and never filled
                        ' there, so a default is always applied: names ending in 会議, 科会, 年会, 部会 or
                        ' 委員会 give 会議, names ending in 実習 give 実習, names starting with 総合 give 総合,
                        ' and all others get 同時展開.
                        If Trim(Sentaku(iiii).JName(0)) = "" Then
                            If (Right("  " & Trim(Sentaku(iiii).strName), 2) = "会議") Or
                               (Right("  " & Trim(Sentaku(iiii).strName), 2) = "科会") Or
                               (Right("  " & Trim(Sentaku(iiii).strName), 2) = "年会") Or
                               (Right("  " & Trim(Sentaku(iiii).strName), 2) = "部会") Or
                               (Right("  　" & Trim(Sentaku(iiii).strName), 3) = "委員会") Then
                                Sentaku(iiii).JName(0) = "会議"
                                Sentaku(iiii).JName1(0) = "会議"
                                Sentaku(iiii).JName2(0) = "会議"
                            ElseIf Right("  " & Trim(Sentaku(iiii).strName), 2) = "実習" Then
                                Sentaku(iiii).JName(0) = "実習"
                                Sentaku(iiii).JName1(0) = "実習"
                                Sentaku(iiii).JName2(0) = "実習"
                            ElseIf Left(Trim(Sentaku(iiii).strName) & "  ", 2) = "総合" Then
                                Sentaku(iiii).JName(0) = "総合"
                                Sentaku(iiii).JName1(0) = "総合"
                                Sentaku(iiii).JName2(0) = "総合"
                            Else
                                Sentaku(iiii).JName(0) = "同時展開"
                                Sentaku(iiii).JName1(0) = "同時展開"
                                Sentaku(iiii).JName2(0) = "同時展開"
                            End If
                        End If
                        iii = iii + 1
                        vSpilt = sFile(iii).Split(",")
                        ' Field 2 above 0 enables grouping; the two lines after this one are not
                        ' read.
                        Sentaku(iiii).numMAX = CInt(vSpilt(0))
                        Sentaku(iiii).intGroupMax = CInt(vSpilt(1))
                        Sentaku(iiii).bolGroupEnabled = CInt(vSpilt(2)) > 0

                        iii = iii + 1
                        iii = iii + 1

                        ' Record rows run from 1 to numMAX, five Short fields each.
                        For j = 1 To Sentaku(iiii).numMAX

                            iii = iii + 1
                            value = sFile(iii).Split(",")

                            Sentaku(iiii).intDNum(j) = CType(value(0), Short)
                            Sentaku(iiii).intHNum(j) = CType(value(1), Short)
                            Sentaku(iiii).intHOPT(j) = CType(value(2), Short)
                            Sentaku(iiii).intJNum(j) = CType(value(3), Short)
                            Sentaku(iiii).intKNum(j) = CType(value(4), Short)

                            ' Kakan from the range checks zeroes intDNum and intHNum in every
                            ' record row of this entry.
                            If Kakan > 0 Then
                                Sentaku(iiii).intDNum(j) = 0
                                Sentaku(iiii).intHNum(j) = 0
                            End If

                            ' When intKNum exceeds its row number j, both values move down by the
                            ' same amount so intKNum equals j: j 3, intJNum 5, intKNum 4 gives 4
                            ' and 3. If that leaves 0 or less, both become j, so j 1, intJNum 1,
                            ' intKNum 3 gives 1 and 1.
                            If (Sentaku(iiii).intKNum(j) > j) Then
                                Sentaku(iiii).intJNum(j) = CShort(j + Sentaku(iiii).intJNum(j) - Sentaku(iiii).intKNum(j))
                                Sentaku(iiii).intKNum(j) = CShort(j)
                                If Sentaku(iiii).intJNum(j) <= 0 Or Sentaku(iiii).intKNum(j) <= 0 Then
                                    Sentaku(iiii).intJNum(j) = CShort(j)
                                    Sentaku(iiii).intKNum(j) = CShort(j)
                                End If
                            End If


                        Next j

                        colorSet.ilColorJunCONV2(ili.iNM, Sentaku(iiii).lngColor, Sentaku(iiii).intPRTJun)
                    Else
                        '非所属クラス
                        iii = iii + 3
                        ' The skip branch has moved three lines to the CRLT index line; it steps
                        ' over three lines per row, reads the numMAX line into s, then steps over
                        ' the two unread lines and s record rows.
                        For j = 0 To CInt(sFile(iii))
                            iii = iii + 3
                        Next j
                        iii = iii + 1 : s = CInt(sFile(iii).Split(",")(0))
                        iii = iii + 2 '先行仮登録
                        For j = 1 To s
                            iii = iii + 1
                        Next j
                    End If
                Next iiii

                iii = iii + 1
                'JYUGYO
                value = sFile(iii).Split(",")
                JUGYOgakkyu = CInt(value(1))
                wrk3 = gintJyugyo + JUGYOgakkyu
                COUNTJyugyo = gintJyugyo

                If (value(0) <> "JUGYO:") Then Err.Raise(1099)

                ' JUGYO is sized the same way as Sentaku.
                If Mid(sReadFLG, 6, 1) = "J" Then

                    '拡張追加後の範囲の設定
                    gintJyugyo = gintJyugyo + JUGYOgakkyu
                    Array.Resize(JUGYO, gintJyugyo + 2)
                    InitTbJYUGYO(JUGYO)

                End If

                ' Each JUGYO block has a name line, a lock line, one reference line whose field 4
                ' is jFlg, a numMAX line, two unread lines and numMAX record rows.
                For iiii = COUNTJyugyo To wrk3

                    If Mid(sReadFLG, 6, 1) = "J" AndAlso iiii <> COUNTJyugyo Then
                        Kakan = 0
                        iii = iii + 1
                        value = sFile(iii).Split(",")
                        JUGYO(iiii).intNum = iiii
                        JUGYO(iiii).strName = value(1)
                        JUGYO(iiii).strName1 = value(2)
                        JUGYO(iiii).strName2 = value(3)

                        iii = iii + 1
                        value = sFile(iii).Split(",")
                        JUGYO(iiii).iLock = CInt(value(0))  'ロック度合い

                        JUGYO(iiii).iOPT = CType(gintKihon.iNM.Clone, Integer(,))

                        iii = iii + 1
                        value = sFile(iii).Split(",")

                        JUGYO(iiii).CRLT(0).intC = CInt(value(0))
                        JUGYO(iiii).CRLT(0).intL = CInt(value(1))
                        JUGYO(iiii).CRLT(0).intR = CInt(value(2))
                        JUGYO(iiii).CRLT(0).intT = CInt(value(3))
                        JUGYO(iiii).CRLT(0).jFlg = CStr(value(4)).PadRight(33).Replace(Chr(0), " ").ToCharArray

                        If JUGYO(iiii).CRLT(0).jFlg.Length <> 33 Then ReDim Preserve JUGYO(iiii).CRLT(0).jFlg(32)

                        JUGYO(iiii).strName = fstrCRcut(JUGYO(iiii).strName, 0)
                        JUGYO(iiii).strName1 = fstrCRcut(JUGYO(iiii).strName1, 0)
                        JUGYO(iiii).strName2 = fstrCRcut(JUGYO(iiii).strName2, 0)

                        ' The single reference row follows the SJYUGYO shifting rules, but its
                        ' range check always applies.
                        If Mid(sReadFLG, 2, 1) = "C" Then
                            If JUGYO(iiii).CRLT(0).intC <> 0 Then JUGYO(iiii).CRLT(0).intC += COUNTClass
                        Else
                            JUGYO(iiii).CRLT(0).intC = 0
                        End If

                        If Mid(sReadFLG, 3, 1) = "R" Then
                            If JUGYO(iiii).CRLT(0).intR <> 0 Then JUGYO(iiii).CRLT(0).intR += COUNTRoom
                        Else
                            JUGYO(iiii).CRLT(0).intR = 0
                        End If
                        If Mid(sReadFLG, 4, 1) = "L" Then
                            JUGYO(iiii).CRLT(0).intL += COUNTLesson
                        Else
                            JUGYO(iiii).CRLT(0).intL = 0
                        End If
                        If Mid(sReadFLG, 5, 1) = "T" Then
                            If JUGYO(iiii).CRLT(0).intT <> 0 Then JUGYO(iiii).CRLT(0).intT += COUNTTeach
                        Else
                            JUGYO(iiii).CRLT(0).intT = 0
                        End If
                        If (JUGYO(iiii).CRLT(0).intC > gintClass) Or (JUGYO(iiii).CRLT(0).intC <= 0) Then
                            JUGYO(iiii).CRLT(0).intC = 0 : Kakan = 1
                        End If
                        If (JUGYO(iiii).CRLT(0).intR > gintRoom) Or (JUGYO(iiii).CRLT(0).intR <= 0) Then
                            JUGYO(iiii).CRLT(0).intR = 0 : If Not (gSPFlg2 > 0) Then Kakan = 1
                        End If
                        If (JUGYO(iiii).CRLT(0).intL > gintLesson) Or (JUGYO(iiii).CRLT(0).intL <= 0) Then
                            JUGYO(iiii).CRLT(0).intL = 0 : Kakan = 1
                        End If
                        If (JUGYO(iiii).CRLT(0).intT > gintTeach) Or (JUGYO(iiii).CRLT(0).intT <= 0) Then
                            JUGYO(iiii).CRLT(0).intT = 0 : If Not (gSPFlg > 0) Then Kakan = 1
                        End If

                        iii = iii + 1
                        JUGYO(iiii).numMAX = CInt(sFile(iii))
                        iii = iii + 1
                        iii = iii + 1

                        For j = 1 To JUGYO(iiii).numMAX
                            iii = iii + 1
                            value = sFile(iii).Split(",")

                            JUGYO(iiii).intDNum(j) = CType(value(0), Short)
                            JUGYO(iiii).intHNum(j) = CType(value(1), Short)
                            JUGYO(iiii).intHOPT(j) = CType(value(2), Short)
                            JUGYO(iiii).intJNum(j) = CType(value(3), Short)
                            JUGYO(iiii).intKNum(j) = CType(value(4), Short)
                            ' Negative intDNum and intHNum are clamped to 0 before the Kakan reset
                            ' and the intKNum adjustment, which work as for SJYUGYO rows.
                            If JUGYO(iiii).intDNum(j) < 0 Then JUGYO(iiii).intDNum(j) = 0
                            If JUGYO(iiii).intHNum(j) < 0 Then JUGYO(iiii).intHNum(j) = 0

                            If Kakan > 0 Then JUGYO(iiii).intDNum(j) = 0 : JUGYO(iiii).intHNum(j) = 0
                            If (JUGYO(iiii).intKNum(j) > j) Then
                                JUGYO(iiii).intJNum(j) = CShort(j + JUGYO(iiii).intJNum(j) - JUGYO(iiii).intKNum(j))
                                JUGYO(iiii).intKNum(j) = CShort(j)
                                If JUGYO(iiii).intJNum(j) <= 0 Or JUGYO(iiii).intKNum(j) <= 0 Then
                                    JUGYO(iiii).intJNum(j) = CShort(j)
                                    JUGYO(iiii).intKNum(j) = CShort(j)
                                End If
                            End If

                        Next j

                    Else
                        '非所属クラス
                        iii = iii + 4 : s = CInt(sFile(iii).Split(",")(0)) : iii = iii + 2
                        ' The skip branch has moved four lines to the numMAX line, read it into s
                        ' and stepped over the two unread lines; this steps over the s record
                        ' rows.
                        For j = 1 To s
                            iii = iii + 1
                        Next j
                    End If
                Next iiii

                iii = iii + 1
                value = sFile(iii).Split(",")

                ' Called after every section has been merged and the counts updated.
                sJSSETALL(False)

                Call SentakuPrepareAI()

                ' The selection arrays are resized, keeping their contents, to one past the new
                ' counts.
                ReDim Preserve gintSELClass(gintClass + 1)
                ReDim Preserve gintSELRoom(gintRoom + 1)
                ReDim Preserve gintSELLesson(gintLesson + 1)
                ReDim Preserve gintSELTeach(gintTeach + 1)

                InitDayAndHour()
                ' Teacher-to-class links are rebuilt by name across all entries, not only merged
                ' ones: a teacher whose strZoku3 matches a class name, compared trimmed and
                ' converted to narrow width, gets the first matching class index in intRoom, and
                ' that class gets the teacher's name in strZoku3, a later matching teacher
                ' overwriting it.
                If gintClass > 0 And gintTeach > 0 Then
                    '教師の所属クラスをコピー
                    For iiii = 1 To gintTeach
                        For j = 1 To gintClass
                            If StrConv(Trim(Teach(iiii).strZoku3), vbNarrow) = StrConv(Trim(Class_Renamed(j).strName), vbNarrow) Then
                                Teach(iiii).intRoom = j
                                Class_Renamed(j).strZoku3 = Trim(Teach(iiii).strName) : Exit For
                            End If
                        Next j
                    Next iiii

                End If

                ' GetSetting reads the saved SAVEPATH, defaulting to the AplPath setting (itself
                ' defaulting to .\) plus 自動バックアップ.ide; loading from exactly that path shows a
                ' warning to save under a new name at once.
                If FileName = GetSetting("belneDexT", "OPTION", "SAVEPATH", GetSetting("belneDexT", "USER", "AplPath", ".\") & "自動バックアップ.ide") Then MsgBox("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。", vbExclamation, "注意")

                ' Success returns intRetCode, which is still 0.
                GetIdexFileSettingBusy = False
                System.GC.Collect()
                Return intRetCode

            Catch ex As Exception
                ' The six counts are restored from the snapshot; arrays already resized and
                ' entries already written keep their new contents.
                GetIdexFileSettingBusy = False
                gintClass = COUNTClass : gintRoom = COUNTRoom : gintLesson = COUNTLesson
                gintTeach = COUNTTeach : gintSJyugyo = COUNTSJyugyo : gintJyugyo = COUNTJyugyo
                intRetCode = Err.Number
                ' Error 9 comes from indexing past the end of sFile or of a split line, 1098 from
                ' the ID check and 1099 from a marker check; only the remaining errors reset
                ' gstrDESTPATH.
                Select Case Err.Number
                    Case 9
                        MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", vbExclamation, "エラー")
                    Case 1098
                        MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", vbExclamation, "エラー")
                    Case 1099
                        MsgBox("指定されたファイルは、データが壊れているか、イデアのＡＩ時間割 のファイルではありません。読み込むことができません。", vbExclamation, "エラー")
                    Case Else
                        MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", vbExclamation, "エラー")
                        gstrDESTPATH = gstrDataFileName
                End Select
            End Try
            GetIdexFileSettingBusy = False
        End If
        ' Reached only when the busy flag turned the call away, so the result is 1.
        Return intRetCode
    End Function

End Module

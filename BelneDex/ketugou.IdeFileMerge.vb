' Reads a comma-separated, Shift-JIS timetable file and folds its classes, rooms, lessons,
' teachers, grouped lessons and single lessons into the tables already in memory. The whole file
' becomes an array of CRLF-separated lines, and one cursor, intX, walks it section by section in a
' fixed order, so each section depends on the one before having consumed exactly its own lines.
' For each record the code either finds a matching loaded entry or appends a clone, then writes
' the chosen index into the record's intNum so later sections can translate file indices into
' merged ones. Placements of newly appended lessons are tested against the occupancy tables
' InClass2020 and InTeach2020, and every step is logged to the fmLOG window. The module flag jc
' blocks a second merge from starting while this one runs.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Module ketugou
	
    ''' <summary>
    ''' Merges a saved timetable file into the loaded one. Returns 1 while another merge is running,
    ''' 55 when the user gives up after a folder or I/O error, the VB error number when parsing
    ''' stops on bad data, and 0 otherwise. NOKORIMsgFlg ends as 1 when a slot was sent back to
    ''' the pool with gintOPTMdbl and gintOPTDbl both set.
    ''' </summary>
    Public Function funMergeIdeFile(ByVal FileName As String) As Short

        ' Accumulates the log text. It starts from the log window's text and is written back to
        ' Text1 after each section, so the window grows as the merge goes on.
        Dim strRead As String

        ' One element per file line; every section reads from here through the cursor intX.
        Dim stbuf() As String
        Dim stbuf2() As String
        ' Loop counters reused by every section, so no section may rely on their value after
        ' another section's loop.
        Dim i, j As Integer
        Dim intno As Short
        Dim ii As Short
        ' cc, cb, ct, cs and ca hold the merged index chosen for the current class, room or
        ' lesson, teacher, grouped entry and single lesson. dup marks an entry whose class or
        ' lesson index was out of range, so all its placements are cleared.
        Dim cc, cb, ct, cs, ca, dup As Short
        ' Day and period of the placement currently being checked for an overlap.
        Dim yy, act As Short
        Dim E As Short

        ' Scratch field; it holds a section marker or the packed teacher option string, depending
        ' on where it is read.
        Dim idx, strWeek2 As String
        Dim s As Integer

        ' Class, lesson, room and teacher indices of one record, carried into the overlap checks
        ' and the log lines.
        Dim pC, pL, pR, pT As Short
        Dim WName As String

        Dim rc As Integer

        Dim strLogbuf As String

        ' Line cursor into stbuf. Every read advances it first, so between reads it points at the
        ' last line consumed.
        Dim intX As Integer

        ' Cleared so the flag reports only overlaps pooled during this call.
        NOKORIMsgFlg = 0

        E = 1

        Dim buf As String = ""

        E = 1

        ' A call made while jc is set returns 1 at once and leaves jc alone, so the running merge
        ' keeps ownership of the flag.
        If jc = True Then
            Return E
        End If
        jc = True

        ' From here E is 0, so read failures below that return E without setting it report 0, the
        ' same value as success.
        E = 0

' Retry target for the read. The Catch clears jc, so each branch that jumps back here sets it to
' True first.
StartHere_FUNMERGEFILE:

        Try

            Dim objStreamReader As StreamReader

            ' Shift-JIS is forced and byte-order-mark detection is off, so the file is always
            ' decoded as Shift-JIS whatever it starts with.
            objStreamReader = New StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), False, 1)

            ' This inner Try only makes sure the reader is disposed when ReadToEnd throws; the
            ' exception is rethrown to the outer Catch.
            Try
                buf = objStreamReader.ReadToEnd()
            Catch
                objStreamReader.Dispose()
                Throw
            End Try

            objStreamReader.Close()

            objStreamReader.Dispose()

            ' Every double quote is removed before the split, so quoted fields lose their quotes
            ' and a comma inside quotes still splits the field.
            buf = Replace(buf, """", "")

            ' Lines are split on CRLF only; with any other line end, lines stay joined and the
            ' fixed line positions read below no longer hold.
            stbuf = buf.Split(New String() {vbCrLf}, StringSplitOptions.None)

            GC.Collect()

        Catch ex As Exception

            ' jc is released first; each retry branch below sets it again before jumping back to
            ' the read.
            jc = False

            ' FileNotFoundException and DirectoryNotFoundException derive from IOException, so
            ' they must be tested before the IOException branch or they would get its generic
            ' retry prompt.
            If TypeOf ex Is FileNotFoundException Then

                ' Most error branches point gstrDESTPATH back at gstrDataFileName before
                ' reporting.
                gstrDESTPATH = gstrDataFileName

                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                Err.Clear()
                ' E is still 0 here, so a missing file returns 0.
                Return E

            ElseIf TypeOf ex Is DirectoryNotFoundException Then

                ' Yes repeats the whole read from StartHere_FUNMERGEFILE; No shows a second
                ' message and returns 55.
                If MsgBox("フォルダが見つかりません。" & vbCrLf & "再試行しますか？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                    jc = True
                    GoTo StartHere_FUNMERGEFILE
                Else
                    gstrDESTPATH = gstrDataFileName

                    MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")

                    Err.Clear()
                    E = 55
                    Return E
                End If

            ElseIf TypeOf ex Is IOException Then
                ' Any other I/O failure shows the exception's own message and offers the same
                ' retry-or-55 choice, without resetting gstrDESTPATH.
                If MsgBox(ex.Message.ToString + vbCrLf + "再試行しますか？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                    jc = True
                    GoTo StartHere_FUNMERGEFILE
                Else
                    E = 55
                    Return E
                End If

            ElseIf TypeOf ex Is UnauthorizedAccessException Then
                ' Access denial skips the error-number switch and returns 0 through HERE3.
                gstrDESTPATH = gstrDataFileName
                MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                GoTo HERE3

            End If

            ' For exceptions not matched above, Err.Number holds the VB error number of the caught
            ' exception, and each case picks a message from it; only 70, 68 and 71 offer a retry.
            Select Case Err.Number

                Case 61
                    gstrDESTPATH = gstrDataFileName

                    MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                    Err.Clear()

                Case 62
                    gstrDESTPATH = gstrDataFileName

                    MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    Err.Clear()

                Case 70
                    gstrDESTPATH = gstrDataFileName

                    If MsgBox("ディスクが準備されていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                        E = 0
                        Err.Clear()
                        jc = True
                        GoTo StartHere_FUNMERGEFILE
                    Else
                        Err.Clear()
                        Return E
                    End If

                Case 68, 71
                    gstrDESTPATH = gstrDataFileName

                    If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                        E = 0
                        Err.Clear()
                        jc = True
                        GoTo StartHere_FUNMERGEFILE
                    Else
                        ' Cancel here has no Return; control falls through to HERE3, which returns
                        ' 0 as well.
                        Err.Clear()
                    End If

                Case Else
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    gstrDESTPATH = gstrDataFileName

                    Err.Clear()

            End Select

HERE3:
            ' No branch of the read Catch goes on to parsing: each one returns or jumps back to
            ' the read.
            Return E

        End Try
        E = 0


        ' Reached only after the file was read in full; none of the merge tables is changed by
        ' this function before this point.
        subInitTBLM()

        Try
            fmLOG.Instance.Show()
            fmLOG.Instance.Text1.Text = "結合処理：" & vbCrLf & FileName & "を結合処理します" & vbCrLf

            ' Layout is suspended for the whole parse and resumed only on the success path at the
            ' end; DoEvents lets the window paint its first text.
            fmLOG.Instance.SuspendLayout()
            Application.DoEvents()

            strRead = fmLOG.Instance.Text1.Text

            ' Under Option Strict Off the first field is converted to a number for this
            ' comparison, so a non-numeric value raises a cast error rather than 1098; both end in
            ' the outer Catch.
            stbuf2 = Split(stbuf(0), ",")
            If stbuf2(0) <> 2000 Then Err.Raise(1098)

            stbuf2 = Split(stbuf(1), ",")
            ' Section markers are compared exactly, and any mismatch raises 1099 here and in every
            ' later section.
            If stbuf2(0) <> "HEAD:" Then Err.Raise(1099)

            stbuf2 = Split(stbuf(2), ",")

            MstrGName = stbuf2(6)

            For i = 0 To 5
                MintGakko(i + 1) = CInt(stbuf2(i))
            Next

            stbuf2 = Split(stbuf(3), ",")
            MstrJName = stbuf2(0)
            MintHiruyasumi = CInt(stbuf2(1))

            ' Field 0 is the day count and fields 1 to 14 are copied to MstrDay(1) to MstrDay(14);
            ' Array.Copy throws if the line has fewer than 15 fields, whatever MintDay says.
            stbuf2 = Split(stbuf(4), ",")
            MintDay = CInt(stbuf2(0))
            Array.Copy(stbuf2, 1, MstrDay, 1, 14)

            stbuf2 = Split(stbuf(5), ",")
            ' Fields 1 to 16 go to MstrHour(1) to MstrHour(16), so this line needs at least 17
            ' fields.
            MintHour = CInt(stbuf2(0))
            Array.Copy(stbuf2, 1, MstrHour, 1, 16)

            MintKihon = fstrMiNMExpand((stbuf(6)))

            'カスタム設定の読込み

            stbuf2 = Split(stbuf(7), ",")
            idx = stbuf2(0)
            If idx <> "OPTION:" Then Err.Raise(1099)

            ' The value is the highest row index, not a count: rows 9 to 9 + MintOPTKamMAX are
            ' read, so a value of 2 reads three rows.
            stbuf2 = Split(stbuf(8), ",")
            MintOPTKamMAX = CInt(stbuf2(0))

            Dim BufI As Integer = MintOPTKamMAX
            For i = 0 To BufI
                intX = i + 9
                Dim stdBufE() As String = stbuf(intX).Split(",")
                For j = 0 To 3
                    ' Each option row supplies four values, stored as MintOPTKam(0 to 3, i).
                    MintOPTKam(j, i) = CShort(stdBufE(j))
                Next
            Next
            intX = intX + 1

            intX = intX + 1
            stbuf2 = stbuf(intX).Split(",")
            s = stbuf2(0)
            strWeek2 = stbuf2(4)
            idx = stbuf2(5)

            intX = intX + 1
            stbuf2 = stbuf(intX).Split(",")
            ' The count in field 1 is converted before the CLASS: marker is checked, so a
            ' non-numeric count on a wrong line fails with a cast error instead of 1099.
            idx = stbuf2(0)

            MintClass = stbuf2(1)

            If idx <> "CLASS:" Then
                Err.Raise(1099)
            End If

            ' MClass gets count + 1 slots so that indices 1 to MintClass can be used and slot 0
            ' stays blank. InClass2020 is grown to cover the larger of the file's and the loaded
            ' class counts.
            ReDim Preserve MClass(MintClass + 1)
            ReDim Preserve InClass2020(Math.Max(MintClass, gintClass) + 1)

            Call FixClass(MClass)
            ' The three lines after the marker are skipped. Each read increments intX first, so
            ' the first record starts four lines below the marker.
            intX = intX + 3

            Dim StBufXX() As String

            Dim BufIZ As Integer = MintClass

            ' Each class record spans three lines: number, three names and school; then room,
            ' length and three attributes; then lock and the option string.
            For i = 1 To BufIZ
                intX = intX + 1
                Dim stdBufE() As String = stbuf(intX).Split(",")

                ' intNum first holds the number from the file and is replaced by the merged index
                ' at the end of this iteration.
                MClass(i).intNum = CInt(stdBufE(0))
                MClass(i).strName = stdBufE(1)
                MClass(i).strName1 = stdBufE(2)
                MClass(i).strName2 = stdBufE(3)
                MClass(i).strsCHOOL = stdBufE(4)

                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")

                MClass(i).intRoom = CInt(StBufXX(0))
                MClass(i).intLEN = CInt(StBufXX(1))
                MClass(i).strZoku1 = StBufXX(2)
                MClass(i).strZoku2 = StBufXX(3)
                MClass(i).strZoku3 = StBufXX(4)
                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")
                MClass(i).iLock = CInt(StBufXX(0))

                MClass(i).strZoku4 = ""
                MClass(i).iOPT = fstrMiNMExpand(StBufXX(1))
                ilColorJunCONV(MClass(i).iOPT, MClass(i).lngColor, MClass(i).intPRTJun)

                ' optMASK is 1 only when option cell (0,7) is exactly 2, and 0 for any other
                ' value.
                If MClass(i).iOPT.iNM(0, 7) = 2 Then
                    MClass(i).optMASK = 1
                Else
                    MClass(i).optMASK = 0
                End If

                ' A class matches only when strName, strName1 and strName2 are all equal. With
                ' gintOPTMC = 1 and i within the loaded count, the same index is tried first, then
                ' a scan from 1 keeps the first match. Otherwise, or when nothing matches, cc is
                ' gintClass + 1, which means append. With gintClass = 10, i = 3 matching only
                ' Class_Renamed(7) gives cc = 7, while i = 12 gives cc = 11 with no name
                ' comparison at all.
                cc = 0
                If i <= gintClass AndAlso gintOPTMC = 1 Then
                    If Class_Renamed(i).strName = MClass(i).strName AndAlso Class_Renamed(i).strName1 = MClass(i).strName1 AndAlso Class_Renamed(i).strName2 = MClass(i).strName2 Then
                        cc = i
                    Else
                        For intno = 1 To gintClass
                            If Class_Renamed(intno).strName = MClass(i).strName AndAlso Class_Renamed(intno).strName1 = MClass(i).strName1 AndAlso Class_Renamed(intno).strName2 = MClass(i).strName2 Then
                                cc = intno
                                Exit For
                            End If
                        Next intno
                        If cc = 0 Then
                            cc = gintClass + 1
                        End If
                    End If
                Else
                    cc = gintClass + 1
                End If

                ' Appending grows Class_Renamed and InClass2020 to the new count plus one and
                ' calls Initialize on the slots from one below the new count to one above it; for
                ' gintClass going from 5 to 6 that is slots 5, 6 and 7.
                If cc > gintClass Then '新しいクラス
                    gintClass = gintClass + 1
                    ReDim Preserve InClass2020(gintClass + 1)
                    ReDim Preserve Class_Renamed(gintClass + 1)

                    For rc = gintClass - 1 To gintClass + 1
                        InClass2020(rc).Initialize()
                        Class_Renamed(rc).Initialize()
                    Next rc

                    cc = gintClass

                    Class_Renamed(cc) = MClass(i).Clones()

                    strRead = strRead & "クラス " & Trim(Class_Renamed(cc).strName) & "を追加しました" & vbCrLf

                Else '同じクラス
                    strRead = strRead & "クラス " & Trim(Class_Renamed(cc).strName) & "を見つけました" & vbCrLf

                End If

                ' intNum now holds the merged class index.
                MClass(i).intNum = cc

            Next

            strRead = strRead & vbCrLf
            fmLOG.Instance.Text1.Text = strRead

            ' Slot 0 is never filled from the file; its names are blanked here.
            MClass(0).strName = ""
            MClass(0).strName1 = ""
            MClass(0).strName2 = ""

            'ROOM

            intX = intX + 1

            ' The ROOM section follows the CLASS layout: the count in field 1 is read before the
            ' marker is tested, three lines are skipped, and each record takes three lines.
            StBufXX = stbuf(intX).Split(",")


            MintRoom = StBufXX(1)

            If StBufXX(0) <> "ROOM:" Then
                Err.Raise(1099)
            End If

            ' MRoom gets count + 1 slots; InRoom2020 covers the larger of the file's and the
            ' loaded room counts.
            ReDim Preserve MRoom(MintRoom + 1)
            ReDim Preserve InRoom2020(Math.Max(MintRoom, gintRoom) + 1)

            Call FixClass(MRoom)
            intX = intX + 3

            Dim BufIY As Integer = MintRoom

            For i = 1 To BufIY
                intX = intX + 1
                Dim stdBufE() As String = stbuf(intX).Split(",")

                MRoom(i).intNum = CInt(stdBufE(0))
                MRoom(i).strName = stdBufE(1)
                MRoom(i).strName1 = stdBufE(2)
                MRoom(i).strName2 = stdBufE(3)
                MRoom(i).strsCHOOL = stdBufE(4)

                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")


                MRoom(i).intRoom = CInt(StBufXX(0))
                MRoom(i).intLEN = CInt(StBufXX(1))
                MRoom(i).strZoku1 = StBufXX(2)
                MRoom(i).strZoku2 = StBufXX(3)
                MRoom(i).strZoku3 = StBufXX(4)
                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")

                MRoom(i).iLock = CInt(StBufXX(0))

                MRoom(i).strZoku4 = ""
                MRoom(i).iOPT = fstrMiNMExpand(StBufXX(1))
                ilColorJunCONV(MRoom(i).iOPT, MRoom(i).lngColor, MRoom(i).intPRTJun)

                cb = 0
                ' Rooms use the class matching rule on the three names, with gintOPTMR as the
                ' switch and the result held in cb.
                If i <= gintRoom AndAlso gintOPTMR = 1 Then
                    If Room(i).strName = MRoom(i).strName AndAlso Room(i).strName1 = MRoom(i).strName1 AndAlso Room(i).strName2 = MRoom(i).strName2 Then
                        cb = i
                    Else
                        For intno = 1 To gintRoom
                            If Room(intno).strName = MRoom(i).strName AndAlso Room(intno).strName1 = MRoom(i).strName1 AndAlso Room(intno).strName2 = MRoom(i).strName2 Then
                                cb = intno
                                Exit For
                            End If
                        Next intno
                        If cb = 0 Then
                            cb = gintRoom + 1
                        End If
                    End If
                Else
                    cb = gintRoom + 1
                End If
                ' Appending a room grows Room and InRoom2020 and calls Initialize on the same
                ' three-slot range as for classes.
                If cb > gintRoom Then '新しい教室
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom + 1)
                    ReDim Preserve InRoom2020(gintRoom + 1)
                    For rc = gintRoom - 1 To gintRoom + 1
                        Room(rc).Initialize()
                        InRoom2020(rc).Initialize()
                    Next rc
                    cb = gintRoom
                    Room(cb) = MRoom(i).Clones()

                    strRead = strRead & "教室 " & Trim(Room(cb).strName) & "を追加しました" & vbCrLf
                Else '同じ教室
                    strRead = strRead & "教室 " & Trim(Room(cb).strName) & "を見つけました" & vbCrLf
                End If
                ' From here MRoom(n).intNum translates file room n into the merged room index. The
                ' LESSON section reads this, so rooms must be parsed before lessons.
                MRoom(i).intNum = cb
            Next

            strRead = strRead & vbCrLf

            MRoom(0).strName = ""
            MRoom(0).strName1 = ""
            MRoom(0).strName2 = ""
            MRoom(0).intLEN = 20

            'Lesson

            intX = intX + 1
            Dim StBufX() As String
            StBufX = stbuf(intX).Split(",")

            MintLesson = StBufX(1)

            If StBufX(0) <> "LESSON:" Then
                Err.Raise(1099)
            End If

            ' MLesson is re-dimensioned without Preserve, so its earlier contents are dropped
            ' before FixLesson runs on it.
            ReDim MLesson(MintLesson + 1)
            ReDim Preserve InLesson2020(Math.Max(MintLesson, gintLesson) + 1)

            Call FixLesson(MLesson)

            intX = intX + 3

            Dim BufIW As Integer = MintLesson

            ' Lesson records use the same three-line layout as classes and rooms.
            For i = 1 To BufIW
                intX = intX + 1
                Dim stdBufE() As String = stbuf(intX).Split(",")
                MLesson(i).intNum = CInt(stdBufE(0))
                MLesson(i).strName = stdBufE(1)
                MLesson(i).strName1 = stdBufE(2)
                MLesson(i).strName2 = stdBufE(3)
                MLesson(i).strsCHOOL = stdBufE(4)

                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")


                MLesson(i).intRoom = CInt(StBufXX(0))
                MLesson(i).intLEN = CInt(StBufXX(1))
                MLesson(i).strZoku1 = StBufXX(2)
                MLesson(i).strZoku2 = StBufXX(3)
                MLesson(i).strZoku3 = StBufXX(4)
                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")
                MLesson(i).iLock = CInt(StBufXX(0))
                ' A room index above the file's room count is set to 0 here and tested again after
                ' the option fields are derived.
                If MLesson(i).intRoom > MintRoom Then MLesson(i).intRoom = 0

                MLesson(i).iOPT = fstrMiNMExpand(StBufXX(1))
                ilColorJunCONV(MLesson(i).iOPT, MLesson(i).lngColor, MLesson(i).intPRTJun)
                ' The lesson flags come from fixed cells of option row 0. Cell (0,8) is copied as
                ' is. Cells (0,7), (0,6) and (0,4) are stored minus one and must come out as 0 or
                ' 1, otherwise 0: a stored 2 gives 1, a stored 1 gives 0, and a stored 0 or 3 also
                ' gives 0.
                MLesson(i).intNOCount = MLesson(i).iOPT.iNM(0, 8)
                MLesson(i).int2PerDay = MLesson(i).iOPT.iNM(0, 7) - 1
                If MLesson(i).int2PerDay < 0 OrElse MLesson(i).int2PerDay > 1 Then MLesson(i).int2PerDay = 0
                MLesson(i).int2DayRun = MLesson(i).iOPT.iNM(0, 6) - 1
                If MLesson(i).int2DayRun < 0 OrElse MLesson(i).int2DayRun > 1 Then MLesson(i).int2DayRun = 0
                ' For lessons optMASK comes from cell (0,5), not cell (0,7) as for classes; only
                ' the value 2 sets it.
                If MLesson(i).iOPT.iNM(0, 5) = 2 Then
                    MLesson(i).optMASK = 1
                Else
                    MLesson(i).optMASK = 0
                End If
                MLesson(i).int2NoAFTN = MLesson(i).iOPT.iNM(0, 4) - 1
                If MLesson(i).int2NoAFTN < 0 OrElse MLesson(i).int2NoAFTN > 1 Then MLesson(i).int2NoAFTN = 0

                If MLesson(i).intRoom > MintRoom Then MLesson(i).intRoom = 0
                ' A nonzero room index is translated through MRoom to the merged room index; 0
                ' stays 0.
                If MLesson(i).intRoom > 0 Then
                    MLesson(i).intRoom = MRoom(MLesson(i).intRoom).intNum
                End If
                ' iNM is replaced by a copy of a fresh expansion of the same field, and colour,
                ' print order and intNOCount are read again from that copy. The flags derived
                ' above keep their values from the first expansion.
                MLesson(i).iOPT.iNM = CType(fstrMiNMExpand(StBufXX(1)).iNM.Clone(), Integer(,))
                ilColorJunCONV(MLesson(i).iOPT, MLesson(i).lngColor, MLesson(i).intPRTJun)
                MLesson(i).intNOCount = MLesson(i).iOPT.iNM(0, 8)

                ' Lessons use the three-name match with gintOPTML as the switch; cb is reused to
                ' hold the result.
                cb = 0
                If i <= gintLesson AndAlso gintOPTML = 1 Then
                    If Lesson(i).strName = MLesson(i).strName AndAlso Lesson(i).strName1 = MLesson(i).strName1 AndAlso Lesson(i).strName2 = MLesson(i).strName2 Then
                        cb = i
                    Else
                        For intno = 1 To gintLesson
                            If Lesson(intno).strName = MLesson(i).strName AndAlso Lesson(intno).strName1 = MLesson(i).strName1 AndAlso Lesson(intno).strName2 = MLesson(i).strName2 Then
                                cb = intno
                                Exit For
                            End If
                        Next intno
                        If cb = 0 Then
                            cb = gintLesson + 1
                        End If
                    End If
                Else
                    cb = gintLesson + 1
                End If

                If cb > gintLesson Then '新しい科目
                    gintLesson = gintLesson + 1
                    ReDim Preserve Lesson(gintLesson + 1)
                    ReDim Preserve InLesson2020(gintLesson + 1)

                    For rc = gintLesson - 1 To gintLesson + 1
                        Lesson(rc).Initialize()
                        InLesson2020(rc).Initialize()
                    Next rc

                    cb = gintLesson
                    Lesson(cb) = MLesson(i).Clones()

                    strRead = strRead & "科目 " & Trim(Lesson(cb).strName) & "を追加しました" & vbCrLf
                Else '同じ科目
                    strRead = strRead & "科目 " & Trim(Lesson(cb).strName) & "を見つけました" & vbCrLf

                End If

                MLesson(i).intNum = cb
            Next

            strRead = strRead & vbCrLf
            fmLOG.Instance.Text1.Text = strRead

            MLesson(0).strName = ""
            MLesson(0).strName1 = ""
            MLesson(0).strName2 = ""

            'teach

            intX = intX + 1
            StBufX = stbuf(intX).Split(",")

            MintTeach = StBufX(1)

            If StBufX(0) <> "TEACH:" Then
                Err.Raise(1099)
            End If

            ReDim Preserve MTeach(MintTeach + 1)
            ReDim Preserve InTeach2020(Math.Max(MintTeach, gintTeach) + 1)

            Call FixTeach(MTeach)

            intX = intX + 3

            Dim BufIV As Integer = MintTeach

            ' Teacher records also take three lines, but the second line carries eight fields and
            ' the third carries five.
            For i = 1 To BufIV
                intX = intX + 1
                Dim stdBufE() As String = stbuf(intX).Split(",")
                MTeach(i).intNum = CInt(stdBufE(0))
                MTeach(i).strName = stdBufE(1)
                MTeach(i).strName1 = stdBufE(2)
                MTeach(i).strName2 = stdBufE(3)
                MTeach(i).strsCHOOL = stdBufE(4)

                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")

                MTeach(i).intRoom = CInt(StBufXX(0))
                MTeach(i).intLEN = CInt(StBufXX(1))
                MTeach(i).strZoku1 = StBufXX(2)
                MTeach(i).strZoku2 = StBufXX(3)
                MTeach(i).strZoku3 = StBufXX(4)
                MTeach(i).strZoku4 = StBufXX(5)
                MTeach(i).strZoku5 = StBufXX(6)
                ' Field 7 packs several teacher options into one string. Character 1 gives opt1JKN
                ' through Val, character 2 gives optONAJ unless it is '-', characters 3 to 4 give
                ' optNJKN, and anything from character 5 on goes to strZoku6. For "2-05ab" the
                ' result is opt1JKN 2, optONAJ 0, optNJKN 5 and strZoku6 "ab".
                idx = StBufXX(7)
                MTeach(i).opt1JKN = 0
                MTeach(i).strZoku6 = ""
                If idx <> "" Then
                    MTeach(i).opt1JKN = Val(Left(idx, 1))
                    ' optONAJ and optNJKN are set only when the string has at least four
                    ' characters; a shorter value such as "3" sets opt1JKN alone. A non-digit in
                    ' position 2 other than '-', or in positions 3 to 4, raises a cast error that
                    ' ends the merge.
                    If Len(idx) >= 4 Then
                        If Mid(idx, 2, 1) <> "-" Then
                            MTeach(i).optONAJ = CShort(Mid(idx, 2, 1))
                        Else
                            MTeach(i).optONAJ = 0
                        End If
                    End If
                    If Len(idx) >= 4 Then
                        MTeach(i).optNJKN = CShort(Mid(idx, 3, 2))
                    End If
                    If Len(idx) > 4 Then
                        MTeach(i).strZoku6 = Mid(idx, 5)
                    End If
                End If

                intX = intX + 1
                StBufXX = stbuf(intX).Split(",")
                ' The third line gives optRENZOK, optMAX, optMASK, the lock and the option string,
                ' in that order.
                MTeach(i).optRENZOK = CInt(StBufXX(0))
                MTeach(i).optMAX = CInt(StBufXX(1))
                MTeach(i).optMASK = CInt(StBufXX(2))
                MTeach(i).iLock = CInt(StBufXX(3))
                MTeach(i).iOPT = fstrMiNMExpand(StBufXX(4))

                ' A length of 0 becomes 1. The teacher's intRoom is checked against the file's
                ' class count, not its room count; outside 1 to MintClass it becomes 0 and
                ' strZoku3 is cleared with it.
                If MTeach(i).intLEN = 0 Then MTeach(i).intLEN = 1
                If MTeach(i).intRoom > MintClass OrElse MTeach(i).intRoom <= 0 Then
                    MTeach(i).intRoom = 0
                    MTeach(i).strZoku3 = ""
                End If
                ilColorJunCONV(MTeach(i).iOPT, MTeach(i).lngColor, MTeach(i).intPRTJun)

                ct = 0
                ' Teachers use the three-name match with gintOPTMT as the switch.
                If i <= gintTeach AndAlso gintOPTMT = 1 Then
                    If Teach(i).strName = MTeach(i).strName AndAlso Teach(i).strName1 = MTeach(i).strName1 AndAlso Teach(i).strName2 = MTeach(i).strName2 Then
                        ct = i
                    Else
                        For intno = 1 To gintTeach
                            If Teach(intno).strName = MTeach(i).strName AndAlso Teach(intno).strName1 = MTeach(i).strName1 AndAlso Teach(intno).strName2 = MTeach(i).strName2 Then
                                ct = intno
                                Exit For
                            End If
                        Next intno
                        If ct = 0 Then
                            ct = gintTeach + 1
                        End If
                    End If
                Else
                    ct = gintTeach + 1
                End If
                If ct > gintTeach Then '新しい先生
                    gintTeach = gintTeach + 1
                    ReDim Preserve Teach(gintTeach + 1)
                    ReDim Preserve InTeach2020(gintTeach + 1)
                    For rc = gintTeach - 1 To gintTeach + 1
                        Teach(rc).Initialize()
                        InTeach2020(rc).Initialize()
                    Next rc
                    ct = gintTeach
                    Teach(ct) = MTeach(i).Clones()
                    strRead = strRead & "先生 " & Trim(Teach(ct).strName) & "を追加しました" & vbCrLf
                Else '同じ先生
                    strRead = strRead & "先生 " & Trim(Teach(ct).strName) & "を見つけました" & vbCrLf
                End If

                MTeach(i).intNum = ct
            Next

            MTeach(0).strName = ""
            MTeach(0).strName1 = ""
            MTeach(0).strName2 = ""
            MTeach(0).intLEN = 10
            strRead = strRead & vbCrLf
            fmLOG.Instance.Text1.Text = strRead

            intX = intX + 1
            StBufX = stbuf(intX).Split(",")

            ' Grouped entries run from index 0 to MintSJyugyo inclusive, so the file holds one
            ' more record than the count, entry 0 included.
            MintSJyugyo = StBufX(1)

            If StBufX(0) <> "SJYUGYO:" Then
                Err.Raise(1099)
            End If

            ReDim Preserve MSentaku(MintSJyugyo + 1)
            Call InitTbGOUDO(MSentaku)

            Dim BufIU As Integer = MintSJyugyo
            For i = 0 To BufIU

                dup = 0
                intX = intX + 1
                StBufX = stbuf(intX).Split(",")
                MSentaku(i).intNum = CInt(StBufX(0))
                MSentaku(i).strName = StBufX(1)
                MSentaku(i).strName1 = StBufX(2)
                MSentaku(i).strName2 = StBufX(3)
                ' Blank short names take the full name, and the names filled in this way are the
                ' ones compared during matching below.
                If Trim(MSentaku(i).strName1) = "" Then MSentaku(i).strName1 = MSentaku(i).strName
                If Trim(MSentaku(i).strName2) = "" Then MSentaku(i).strName2 = MSentaku(i).strName

                intX = intX + 1
                StBufX = stbuf(intX).Split(",")
                MSentaku(i).iLock = CInt(StBufX(0))
                ' iOPT keeps its own copy of the expanded iNM array.
                MSentaku(i).iOPT = CType(fstrMiNMExpand(StBufX(1)).iNM.Clone(), Integer(,))

                intX = intX + 1
                ' A bare number line gives the highest CRLT row index; rows 0 to intCRLTMAX
                ' follow, one per line.
                MSentaku(i).intCRLTMAX = CInt(stbuf(intX))
                Dim BufIT As Integer = MSentaku(i).intCRLTMAX
                For j = 0 To BufIT

                    ' JName(0) is blanked on every pass and no row writes it, so once this loop
                    ' has run at least once the default label chosen below is always applied.
                    MSentaku(i).JName(0) = ""
                    WName = New String(" "c, 17)
                    intX = intX + 1
                    StBufX = stbuf(intX).Split(",")
                    MSentaku(i).CRLT(j).intC = CInt(StBufX(0))
                    MSentaku(i).CRLT(j).intL = CInt(StBufX(1))
                    MSentaku(i).CRLT(j).intR = CInt(StBufX(2))
                    MSentaku(i).CRLT(j).intT = CInt(StBufX(3))

                    ' jFlg is made exactly 33 characters: short values are padded with spaces, NUL
                    ' characters become spaces, and longer values are cut to their first 33 by
                    ' ReDim Preserve.
                    MSentaku(i).CRLT(j).jFlg = StBufX(4).PadRight(33).Replace(vbNullChar, " ").ToCharArray()
                    If MSentaku(i).CRLT(j).jFlg Is Nothing Then
                        MSentaku(i).CRLT(j).jFlg = New Char(32) {}
                    ElseIf MSentaku(i).CRLT(j).jFlg.Length <> 33 Then
                        ReDim Preserve MSentaku(i).CRLT(j).jFlg(32)
                    End If

                    WName = StBufX(5)
                    ' Row 0 is read but never range-checked or named; only rows 1 and up are.
                    If j > 0 Then

                        ' Indices outside 1 to the file's count become 0. A bad class or lesson
                        ' also sets dup, which later clears every placement of this entry; a bad
                        ' room or teacher only blanks that one index.
                        If MSentaku(i).CRLT(j).intC > MintClass OrElse MSentaku(i).CRLT(j).intC <= 0 Then
                            MSentaku(i).CRLT(j).intC = 0
                            dup = 1
                        End If

                        If MSentaku(i).CRLT(j).intR > MintRoom OrElse MSentaku(i).CRLT(j).intR <= 0 Then
                            MSentaku(i).CRLT(j).intR = 0
                        End If

                        If MSentaku(i).CRLT(j).intL > MintLesson OrElse MSentaku(i).CRLT(j).intL <= 0 Then
                            MSentaku(i).CRLT(j).intL = 0
                            dup = 1
                        End If

                        If MSentaku(i).CRLT(j).intT > MintTeach OrElse MSentaku(i).CRLT(j).intT <= 0 Then
                            MSentaku(i).CRLT(j).intT = 0
                        End If

                        ' A name longer than 16 characters after trimming is cut from the
                        ' untrimmed field into three 16-character parts: characters 1 to 16 for
                        ' JName, 17 to 32 for JName1, and 33 onward for JName2. A blank part takes
                        ' JName, so for a 20-character name JName2 equals JName.
                        If Len(Trim(WName)) > 16 Then
                            MSentaku(i).JName(j) = fileinout.fstrCRcut(Trim(Mid(WName, 1, 16)), 0)
                            MSentaku(i).JName1(j) = fileinout.fstrCRcut(Trim(Mid(WName, 17, 16)), 0)
                            If Trim(MSentaku(i).JName1(j)) = "" Then
                                MSentaku(i).JName1(j) = MSentaku(i).JName(j)
                            End If
                            MSentaku(i).JName2(j) = fileinout.fstrCRcut(Trim(Mid(WName, 33)), 0)
                            If Trim(MSentaku(i).JName2(j)) = "" Then
                                MSentaku(i).JName2(j) = MSentaku(i).JName(j)
                            End If
                        Else
                            MSentaku(i).JName(j) = fileinout.fstrCRcut(Trim(WName), 0)
                            MSentaku(i).JName1(j) = fileinout.fstrCRcut(Trim(WName), 0)
                            MSentaku(i).JName2(j) = fileinout.fstrCRcut(Trim(WName), 0)
                        End If

                    End If
                Next

                ' The label in JName(0) depends on the entry name: an ending of 会議, 科会, 年会, 部会 or
                ' 委員会 gives 会議, an ending of 実習 gives 実習, a start of 総合 gives 総合, and any other
                ' name gives 同時展開. The leading and trailing spaces let Right and Left work on
                ' names shorter than the suffix.
                If Trim(MSentaku(i).JName(0)) = "" Then
                    If Right("  " & Trim(MSentaku(i).strName), 2) = "会議" OrElse Right("  " & Trim(MSentaku(i).strName), 2) = "科会" OrElse Right("  " & Trim(MSentaku(i).strName), 2) = "年会" OrElse Right("  " & Trim(MSentaku(i).strName), 2) = "部会" OrElse Right("  　" & Trim(MSentaku(i).strName), 3) = "委員会" Then
                        MSentaku(i).JName(0) = "会議"
                        MSentaku(i).JName1(0) = "会議"
                        MSentaku(i).JName2(0) = "会議"
                    ElseIf Right("  " & Trim(MSentaku(i).strName), 2) = "実習" Then
                        MSentaku(i).JName(0) = "実習"
                        MSentaku(i).JName1(0) = "実習"
                        MSentaku(i).JName2(0) = "実習"
                    ElseIf Left(Trim(MSentaku(i).strName) & "  ", 2) = "総合" Then
                        MSentaku(i).JName(0) = "総合"
                        MSentaku(i).JName1(0) = "総合"
                        MSentaku(i).JName2(0) = "総合"
                    Else
                        MSentaku(i).JName(0) = "同時展開"
                        MSentaku(i).JName1(0) = "同時展開"
                        MSentaku(i).JName2(0) = "同時展開"
                    End If
                End If

                intX = intX + 1
                ' numMAX placement rows follow, indexed from 1; each gives day, period, intHOPT,
                ' intJnum and intKnum.
                MSentaku(i).numMAX = CInt(stbuf(intX))

                Dim BufIS As Integer = MSentaku(i).numMAX
                For j = 1 To BufIS
                    intX = intX + 1
                    StBufX = stbuf(intX).Split(",")
                    MSentaku(i).intDnum(j) = CShort(StBufX(0))
                    MSentaku(i).intHnum(j) = CShort(StBufX(1))
                    MSentaku(i).intHOPT(j) = CShort(StBufX(2))
                    MSentaku(i).intJnum(j) = CShort(StBufX(3))
                    MSentaku(i).intKnum(j) = CShort(StBufX(4))
                    ' An entry with a bad class or lesson keeps its rows, but every day and period
                    ' is zeroed, so none of them is placed.
                    If dup > 0 Then
                        MSentaku(i).intDnum(j) = 0
                        MSentaku(i).intHnum(j) = 0
                    End If
                    ' When intKnum points past the current row, both values are shifted down so
                    ' that intKnum equals the row and their difference stays the same. Row 2 with
                    ' J = 5 and K = 4 becomes J = 3, K = 2. If the shift leaves either value at 0
                    ' or below, as J = 1, K = 4 giving J = -1, both become 2.
                    If MSentaku(i).intKnum(j) > j Then
                        MSentaku(i).intJnum(j) = CShort(j + MSentaku(i).intJnum(j) - MSentaku(i).intKnum(j))
                        MSentaku(i).intKnum(j) = CShort(j)
                        If MSentaku(i).intJnum(j) <= 0 OrElse MSentaku(i).intKnum(j) <= 0 Then
                            MSentaku(i).intJnum(j) = CShort(j)
                            MSentaku(i).intKnum(j) = CShort(j)
                        End If
                    End If
                Next

                Call ilColorJunCONV2(MSentaku(i).iOPT, MSentaku(i).lngColor, MSentaku(i).intPRTJun)

                cs = 0
                ' A grouped entry matches only when its three names, intCRLTMAX and numMAX are
                ' equal and rows 1 to intCRLTMAX agree on class, room, lesson and teacher. The
                ' indices compared are the ones read from the file. Row 0 and the placements are
                ' not compared.
                If i <= gintSJyugyo AndAlso gintOPTMSAdd = 1 Then
                    If Sentaku(i).strName = MSentaku(i).strName AndAlso Sentaku(i).strName1 = MSentaku(i).strName1 AndAlso Sentaku(i).strName2 = MSentaku(i).strName2 AndAlso Sentaku(i).intCRLTMAX = MSentaku(i).intCRLTMAX AndAlso Sentaku(i).numMAX = MSentaku(i).numMAX Then
                        ' A mismatch sets ii to -1 before leaving the loop. A full pass leaves ii
                        ' at intCRLTMAX + 1, and with intCRLTMAX = 0 the loop does not run and ii
                        ' is 1, so the names and counts alone decide.
                        For ii = 1 To Sentaku(i).intCRLTMAX
                            If Sentaku(i).CRLT(ii).intC <> MSentaku(i).CRLT(ii).intC OrElse Sentaku(i).CRLT(ii).intR <> MSentaku(i).CRLT(ii).intR OrElse Sentaku(i).CRLT(ii).intL <> MSentaku(i).CRLT(ii).intL OrElse Sentaku(i).CRLT(ii).intT <> MSentaku(i).CRLT(ii).intT Then
                                ii = -1
                                Exit For
                            End If
                        Next
                        If ii > 0 Then
                            cs = CShort(i)
                        End If
                    End If
                    ' The scan skips entry 0. For i = 0, if the same-index test fails, cs stays 0,
                    ' the entry counts as found and no log line is written.
                    If cs = 0 AndAlso i <> 0 Then
                        For intno = 1 To gintSJyugyo
                            If Sentaku(intno).strName = MSentaku(i).strName AndAlso Sentaku(intno).strName1 = MSentaku(i).strName1 AndAlso Sentaku(intno).strName2 = MSentaku(i).strName2 AndAlso Sentaku(intno).intCRLTMAX = MSentaku(i).intCRLTMAX AndAlso Sentaku(intno).numMAX = MSentaku(i).numMAX Then
                                For ii = 1 To Sentaku(intno).intCRLTMAX
                                    If Sentaku(intno).CRLT(ii).intC <> MSentaku(i).CRLT(ii).intC OrElse Sentaku(intno).CRLT(ii).intR <> MSentaku(i).CRLT(ii).intR OrElse Sentaku(intno).CRLT(ii).intL <> MSentaku(i).CRLT(ii).intL OrElse Sentaku(intno).CRLT(ii).intT <> MSentaku(i).CRLT(ii).intT Then
                                        ii = -1
                                        Exit For
                                    End If
                                Next
                                If ii > 0 Then
                                    cs = intno
                                    Exit For
                                End If
                            End If
                        Next intno
                        If cs = 0 Then
                            cs = gintSJyugyo + 1
                        End If
                    End If
                Else
                    cs = gintSJyugyo + 1
                End If


                ' An appended grouped entry grows Sentaku and calls Initialize on the same
                ' three-slot range as the other tables.
                If cs > gintSJyugyo Then '新しい合同展開
                    gintSJyugyo = gintSJyugyo + 1
                    ReDim Preserve Sentaku(gintSJyugyo + 1)
                    For rc = gintSJyugyo - 1 To gintSJyugyo + 1
                        Sentaku(rc).Initialize()
                    Next rc
                    cs = gintSJyugyo
                    ' Unlike single lessons below, the appended grouped entry keeps the class,
                    ' room, lesson and teacher indices exactly as read from the file.
                    Sentaku(cs) = MSentaku(i).Clones()
                    strRead = strRead & "選択合同展開TT授業 " & Trim(Sentaku(cs).strName) & "を追加しました" & vbCrLf
                    ' Overlap checks run only for newly appended entries, and only when
                    ' gintOPTMdbl or gintOPTDbl is 1. For each placed slot, a row is tested only
                    ' if its own jFlg has the circle mark at the position equal to its row number.
                    If gintOPTMdbl = 1 OrElse gintOPTDbl = 1 Then

                        For j = 1 To MSentaku(i).numMAX
                            If MSentaku(i).intDnum(j) > 0 AndAlso MSentaku(i).intHnum(j) > 0 Then
                                For ii = 1 To MSentaku(i).intCRLTMAX
                                    If Mid(New String(MSentaku(i).CRLT(ii).jFlg), ii, 1) = "○" Then

                                        yy = MSentaku(i).intDnum(j)
                                        act = MSentaku(i).intHnum(j)

                                        pC = CShort(MSentaku(i).CRLT(ii).intC)
                                        pR = CShort(MSentaku(i).CRLT(ii).intR)
                                        pL = CShort(MSentaku(i).CRLT(ii).intL)
                                        pT = CShort(MSentaku(i).CRLT(ii).intT)

                                        ' There are three outcomes. With both options at 1, the
                                        ' slot goes back to the pool in the file record and in the
                                        ' appended copy, and NOKORIMsgFlg is set. With only
                                        ' gintOPTMdbl, a message box is shown and the overlap is
                                        ' kept. With only gintOPTDbl, the slot is pooled but the
                                        ' flag is not set. Each case adds a log line.
                                        If InClass2020(pC).DDHH(yy)(act).intNum(0) > 0 Then 'クラス重複
                                            If gintOPTMdbl = 1 Then
                                                If gintOPTDbl = 1 Then
                                                    NOKORIMsgFlg = 1
                                                    strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                                    MSentaku(i).intDnum(j) = 0
                                                    MSentaku(i).intHnum(j) = 0
                                                    ' Pooling zeroes day and period and lowers intHOPT
                                                    ' by 10 when it is above 39, so 45 becomes 35 and 39
                                                    ' is left as is.
                                                    If MSentaku(i).intHOPT(j) > 39 Then
                                                        MSentaku(i).intHOPT(j) = CShort(MSentaku(i).intHOPT(j) - 10)
                                                    End If
                                                    Sentaku(cs).intDnum(j) = 0
                                                    Sentaku(cs).intHnum(j) = 0
                                                    If Sentaku(cs).intHOPT(j) > 39 Then
                                                        Sentaku(cs).intHOPT(j) = CShort(Sentaku(cs).intHOPT(j) - 10)
                                                    End If
                                                Else
                                                    MsgBox(Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation, "授業の重複配置")
                                                    strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf
                                                End If
                                            ElseIf gintOPTDbl = 1 Then
                                                strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                                MSentaku(i).intDnum(j) = 0
                                                MSentaku(i).intHnum(j) = 0
                                                If MSentaku(i).intHOPT(j) > 39 Then
                                                    MSentaku(i).intHOPT(j) = CShort(MSentaku(i).intHOPT(j) - 10)
                                                End If
                                                Sentaku(cs).intDnum(j) = 0
                                                Sentaku(cs).intHnum(j) = 0
                                                If Sentaku(cs).intHOPT(j) > 39 Then
                                                    Sentaku(cs).intHOPT(j) = CShort(Sentaku(cs).intHOPT(j) - 10)
                                                End If
                                            Else
                                                strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf
                                            End If
                                        End If

                                        ' The teacher test uses the same yy and act as the class
                                        ' test, so a slot that overlaps on both is logged twice
                                        ' and can be lowered twice: an intHOPT of 55 becomes 45,
                                        ' then 35.
                                        If InTeach2020(pT).DDHH(yy)(act).intNum(0) > 0 Then '先生重複
                                            If gintOPTMdbl = 1 Then
                                                If gintOPTDbl = 1 Then
                                                    NOKORIMsgFlg = 1
                                                    strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                                    MSentaku(i).intDnum(j) = 0
                                                    MSentaku(i).intHnum(j) = 0
                                                    If MSentaku(i).intHOPT(j) > 39 Then
                                                        MSentaku(i).intHOPT(j) = CShort(MSentaku(i).intHOPT(j) - 10)
                                                    End If
                                                    Sentaku(cs).intDnum(j) = 0
                                                    Sentaku(cs).intHnum(j) = 0
                                                    If Sentaku(cs).intHOPT(j) > 39 Then
                                                        Sentaku(cs).intHOPT(j) = CShort(Sentaku(cs).intHOPT(j) - 10)
                                                    End If
                                                Else
                                                    MsgBox(Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation, "授業の重複配置")
                                                    strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf
                                                End If
                                            ElseIf gintOPTDbl = 1 Then
                                                strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                                MSentaku(i).intDnum(j) = 0
                                                MSentaku(i).intHnum(j) = 0
                                                If MSentaku(i).intHOPT(j) > 39 Then
                                                    MSentaku(i).intHOPT(j) = CShort(MSentaku(i).intHOPT(j) - 10)
                                                End If
                                                Sentaku(cs).intDnum(j) = 0
                                                Sentaku(cs).intHnum(j) = 0
                                                If Sentaku(cs).intHOPT(j) > 39 Then
                                                    Sentaku(cs).intHOPT(j) = CShort(Sentaku(cs).intHOPT(j) - 10)
                                                End If
                                            Else
                                                strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    End If
                Else
                    ' Matches are logged only for real entries; entry 0 is silent.
                    If i > 0 Then
                        strRead = strRead & "選択合同展開TT授業 " & Trim(Sentaku(cs).strName) & "を見つけました" & vbCrLf
                    End If

                End If
                MSentaku(i).intNum = cs
            Next
            strRead = strRead & vbCrLf
            fmLOG.Instance.Text1.Text = strRead

            MSentaku(0).strName = ""
            MSentaku(0).strName1 = ""
            MSentaku(0).strName2 = ""

            intX = intX + 1
            StBufX = stbuf(intX).Split(",")

            ' Single lessons also run from index 0 to MintJyugyo inclusive.
            MintJyugyo = StBufX(1)

            If StBufX(0) <> "JUGYO:" Then
                Err.Raise(1099)
            End If

            ReDim Preserve MJUGYO(MintJyugyo + 1)
            Call InitTbJYUGYO(MJUGYO)

            For i = 0 To MintJyugyo

                dup = 0
                intX = intX + 1
                StBufX = stbuf(intX).Split(",")
                MJUGYO(i).intNum = CInt(StBufX(0))
                MJUGYO(i).strName = StBufX(1)
                MJUGYO(i).strName1 = StBufX(2)
                MJUGYO(i).strName2 = StBufX(3)

                intX = intX + 1
                StBufX = stbuf(intX).Split(",")
                MJUGYO(i).iLock = CInt(StBufX(0))

                MJUGYO(i).iOPT = CType(fstrMiNMExpand(StBufX(1)).iNM.Clone(), Integer(,))
                intX = intX + 1
                StBufX = stbuf(intX).Split(",")
                MJUGYO(i).CRLT(0).intC = CInt(StBufX(0))
                MJUGYO(i).CRLT(0).intL = CInt(StBufX(1))
                MJUGYO(i).CRLT(0).intR = CInt(StBufX(2))
                MJUGYO(i).CRLT(0).intT = CInt(StBufX(3))

                ' jFlg is padded or cut to 33 characters, as for grouped rows.
                MJUGYO(i).CRLT(0).jFlg = StBufX(4).PadRight(33).Replace(vbNullChar, " ").ToCharArray()
                If MJUGYO(i).CRLT(0).jFlg.Length <> 33 Then
                    ReDim Preserve MJUGYO(i).CRLT(0).jFlg(32)
                End If

                MJUGYO(i).strName = fileinout.fstrCRcut(MJUGYO(i).strName, 0)
                MJUGYO(i).strName1 = fileinout.fstrCRcut(MJUGYO(i).strName1, 0)
                MJUGYO(i).strName2 = fileinout.fstrCRcut(MJUGYO(i).strName2, 0)

                ' The bounds rules are the same as for grouped rows, applied to the single
                ' CRLT(0): a bad class or lesson sets dup, a bad room or teacher only becomes 0.
                If MJUGYO(i).CRLT(0).intC > MintClass OrElse MJUGYO(i).CRLT(0).intC <= 0 Then
                    MJUGYO(i).CRLT(0).intC = 0
                    dup = 1
                End If

                If MJUGYO(i).CRLT(0).intR > MintRoom OrElse MJUGYO(i).CRLT(0).intR <= 0 Then
                    MJUGYO(i).CRLT(0).intR = 0
                End If

                If MJUGYO(i).CRLT(0).intL > MintLesson OrElse MJUGYO(i).CRLT(0).intL <= 0 Then
                    MJUGYO(i).CRLT(0).intL = 0
                    dup = 1
                End If

                If MJUGYO(i).CRLT(0).intT > MintTeach OrElse MJUGYO(i).CRLT(0).intT <= 0 Then
                    MJUGYO(i).CRLT(0).intT = 0
                End If

                intX = intX + 1
                MJUGYO(i).numMAX = CInt(stbuf(intX))

                Dim BufIR As Integer = MJUGYO(i).numMAX
                For j = 1 To BufIR
                    intX = intX + 1
                    StBufX = stbuf(intX).Split(",")

                    MJUGYO(i).intDnum(j) = CShort(StBufX(0))
                    MJUGYO(i).intHnum(j) = CShort(StBufX(1))
                    MJUGYO(i).intHOPT(j) = CShort(StBufX(2))
                    MJUGYO(i).intJnum(j) = CShort(StBufX(3))
                    MJUGYO(i).intKnum(j) = CShort(StBufX(4))

                    ' Negative days and periods are raised to 0 here; grouped entries have no such
                    ' clamp.
                    If MJUGYO(i).intDnum(j) < 0 Then
                        MJUGYO(i).intDnum(j) = 0
                    End If
                    If MJUGYO(i).intHnum(j) < 0 Then
                        MJUGYO(i).intHnum(j) = 0
                    End If
                    If dup > 0 Then
                        MJUGYO(i).intDnum(j) = 0
                        MJUGYO(i).intHnum(j) = 0
                    End If

                    If MJUGYO(i).intKnum(j) > j Then
                        MJUGYO(i).intJnum(j) = CShort(j + MJUGYO(i).intJnum(j) - MJUGYO(i).intKnum(j))
                        MJUGYO(i).intKnum(j) = CShort(j)
                        If MJUGYO(i).intJnum(j) <= 0 OrElse MJUGYO(i).intKnum(j) <= 0 Then
                            MJUGYO(i).intJnum(j) = CShort(j)
                            MJUGYO(i).intKnum(j) = CShort(j)
                        End If
                    End If
                Next

                ca = 0

                ' A single lesson matches on strName, the four indices of CRLT(0) and numMAX;
                ' strName1 and strName2 are not compared, and the indices compared are the file's
                ' untranslated ones. gintOPTMAdd switches matching on.
                If i <= gintJyugyo Then
                    If gintOPTMAdd = 1 Then
                        If JUGYO(i).strName = MJUGYO(i).strName AndAlso JUGYO(i).CRLT(0).intC = MJUGYO(i).CRLT(0).intC AndAlso JUGYO(i).CRLT(0).intR = MJUGYO(i).CRLT(0).intR AndAlso JUGYO(i).CRLT(0).intL = MJUGYO(i).CRLT(0).intL AndAlso JUGYO(i).CRLT(0).intT = MJUGYO(i).CRLT(0).intT AndAlso JUGYO(i).numMAX = MJUGYO(i).numMAX Then
                            ca = CShort(i)
                        Else
                            For intno = 1 To gintJyugyo
                                If JUGYO(intno).strName = MJUGYO(i).strName AndAlso JUGYO(intno).CRLT(0).intC = MJUGYO(i).CRLT(0).intC AndAlso JUGYO(intno).CRLT(0).intR = MJUGYO(i).CRLT(0).intR AndAlso JUGYO(intno).CRLT(0).intL = MJUGYO(i).CRLT(0).intL AndAlso JUGYO(intno).CRLT(0).intT = MJUGYO(i).CRLT(0).intT AndAlso JUGYO(intno).numMAX = MJUGYO(i).numMAX Then
                                    ca = intno
                                    Exit For
                                End If
                            Next intno
                            If ca = 0 Then
                                ca = gintJyugyo + 1
                            End If
                        End If
                    Else
                        ca = gintJyugyo + 1
                        ' Entry 0 is a placeholder and is never added.
                        If i = 0 Then ca = 0
                    End If
                Else
                    ca = gintJyugyo + 1
                End If

                ' An appended lesson grows JUGYO and calls Initialize on the same three-slot range
                ' as the other tables.
                If ca > gintJyugyo Then '新しい授業
                    gintJyugyo = gintJyugyo + 1
                    ReDim Preserve JUGYO(gintJyugyo + 1)
                    For rc = gintJyugyo - 1 To gintJyugyo + 1
                        JUGYO(rc).Initialize()
                    Next rc
                    ca = gintJyugyo
                    JUGYO(ca) = MJUGYO(i).Clones()

                    pC = MJUGYO(i).CRLT(0).intC
                    pR = MJUGYO(i).CRLT(0).intR
                    pL = MJUGYO(i).CRLT(0).intL
                    pT = MJUGYO(i).CRLT(0).intT
                    ' File indices are moved to the merged indices. 0 stays 0.
                    If pC > 0 Then pC = MClass(pC).intNum
                    If pR > 0 Then pR = MRoom(pR).intNum
                    If pL > 0 Then pL = MLesson(pL).intNum
                    If pT > 0 Then pT = MTeach(pT).intNum
                    JUGYO(ca).CRLT(0).intC = pC
                    JUGYO(ca).CRLT(0).intR = pR
                    JUGYO(ca).CRLT(0).intL = pL
                    JUGYO(ca).CRLT(0).intT = pT

                    ' The log line uses the translated indices, so it names the merged teacher and
                    ' class; an index of 0 names entry 0.
                    strRead = strRead & "授業 " & Trim(Teach(pT).strName) & "先生の" & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(JUGYO(ca).strName) & "を追加しました" & vbCrLf

                    ' Unlike the grouped check, no jFlg test is made here: every placed slot is
                    ' checked against the class and teacher of CRLT(0), using merged indices.
                    If gintOPTMdbl = 1 OrElse gintOPTDbl = 1 Then

                        For j = 1 To MJUGYO(i).numMAX

                            yy = MJUGYO(i).intDnum(j)
                            act = MJUGYO(i).intHnum(j)

                            If MJUGYO(i).intDnum(j) > 0 AndAlso MJUGYO(i).intHnum(j) > 0 Then

                                ' For a record named A whose lesson is named B, the log shows
                                ' "A(B)"; a blank name, or one equal to the lesson name, shows the
                                ' lesson name alone.
                                If Trim(MJUGYO(i).strName) <> "" Then
                                    If Trim(MJUGYO(i).strName) = Trim(Lesson(pL).strName) Then
                                        strLogbuf = Trim(Lesson(pL).strName)
                                    Else
                                        strLogbuf = Trim(MJUGYO(i).strName) & "(" & Trim(Lesson(pL).strName) & ")"
                                    End If
                                Else
                                    strLogbuf = Trim(Lesson(pL).strName)
                                End If

                                If InClass2020(pC).DDHH(yy)(act).intNum(0) > 0 Then 'クラス重複
                                    If gintOPTMdbl = 1 Then
                                        If gintOPTDbl = 1 Then
                                            NOKORIMsgFlg = 1
                                            strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                            MJUGYO(i).intDnum(j) = 0
                                            MJUGYO(i).intHnum(j) = 0
                                            ' The pool threshold for single lessons is an intHOPT
                                            ' above 19, not 39 as for grouped entries, so 25
                                            ' becomes 15 and 19 stays.
                                            If MJUGYO(i).intHOPT(j) > 19 Then
                                                MJUGYO(i).intHOPT(j) = CShort(MJUGYO(i).intHOPT(j) - 10)
                                            End If
                                            JUGYO(ca).intDnum(j) = 0
                                            JUGYO(ca).intHnum(j) = 0
                                            If JUGYO(ca).intHOPT(j) > 19 Then
                                                JUGYO(ca).intHOPT(j) = CShort(JUGYO(ca).intHOPT(j) - 10)
                                            End If
                                        Else
                                            MsgBox(Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation, "授業の重複配置")
                                            strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複しています" & vbCrLf
                                        End If
                                    ElseIf gintOPTDbl = 1 Then
                                        strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                        MJUGYO(i).intDnum(j) = 0
                                        MJUGYO(i).intHnum(j) = 0
                                        If MJUGYO(i).intHOPT(j) > 19 Then
                                            MJUGYO(i).intHOPT(j) = CShort(MJUGYO(i).intHOPT(j) - 10)
                                        End If
                                        JUGYO(ca).intDnum(j) = 0
                                        JUGYO(ca).intHnum(j) = 0
                                        If JUGYO(ca).intHOPT(j) > 19 Then
                                            JUGYO(ca).intHOPT(j) = CShort(JUGYO(ca).intHOPT(j) - 10)
                                        End If
                                    Else
                                        strRead = strRead & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複しています" & vbCrLf
                                    End If
                                End If

                                ' As with grouped entries, the teacher test reuses yy and act, so
                                ' a slot that overlaps on both class and teacher is pooled and
                                ' lowered twice.
                                If InTeach2020(pT).DDHH(yy)(act).intNum(0) > 0 Then '先生重複
                                    If gintOPTMdbl = 1 Then
                                        If gintOPTDbl = 1 Then
                                            strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                            NOKORIMsgFlg = 1
                                            MJUGYO(i).intDnum(j) = 0
                                            MJUGYO(i).intHnum(j) = 0
                                            If MJUGYO(i).intHOPT(j) > 19 Then
                                                MJUGYO(i).intHOPT(j) = CShort(MJUGYO(i).intHOPT(j) - 10)
                                            End If
                                            JUGYO(ca).intDnum(j) = 0
                                            JUGYO(ca).intHnum(j) = 0
                                            If JUGYO(ca).intHOPT(j) > 19 Then
                                                JUGYO(ca).intHOPT(j) = CShort(JUGYO(ca).intHOPT(j) - 10)
                                            End If
                                        Else
                                            MsgBox(Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation, "授業の重複配置")
                                            strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複しています" & vbCrLf
                                        End If
                                    ElseIf gintOPTDbl = 1 Then
                                        strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                        MJUGYO(i).intDnum(j) = 0
                                        MJUGYO(i).intHnum(j) = 0
                                        If MJUGYO(i).intHOPT(j) > 19 Then
                                            MJUGYO(i).intHOPT(j) = CShort(MJUGYO(i).intHOPT(j) - 10)
                                        End If
                                        JUGYO(ca).intDnum(j) = 0
                                        JUGYO(ca).intHnum(j) = 0
                                        If JUGYO(ca).intHOPT(j) > 19 Then
                                            JUGYO(ca).intHOPT(j) = CShort(JUGYO(ca).intHOPT(j) - 10)
                                        End If
                                    Else
                                        strRead = strRead & Trim(Teach(pT).strName) & "先生の" & Trim(gstrDay(yy)) & Trim(gstrHour(act)) & "に" & strLogbuf & "がほかの授業と重複しています" & vbCrLf
                                    End If
                                End If

                            End If
                        Next
                    End If

                Else
                    ' For an existing match the log uses the file's untranslated indices.
                    If i > 0 Then
                        pC = MJUGYO(i).CRLT(0).intC
                        pR = MJUGYO(i).CRLT(0).intR
                        pL = MJUGYO(i).CRLT(0).intL
                        pT = MJUGYO(i).CRLT(0).intT
                        strRead = strRead & "授業 " & Trim(Teach(pT).strName) & "先生の" & Trim(Class_Renamed(pC).strName) & "クラスの" & Trim(JUGYO(ca).strName) & "を見つけました" & vbCrLf

                    End If


                End If
                MJUGYO(i).intNum = ca
            Next
            strRead = strRead & vbCrLf
            fmLOG.Instance.Text1.Text = strRead

            ' Slot 0 gets blank names and zero indices after the loop.
            MJUGYO(0).strName = ""
            MJUGYO(0).strName1 = ""
            MJUGYO(0).strName2 = ""
            MJUGYO(0).CRLT(0).intC = 0
            MJUGYO(0).CRLT(0).intR = 0
            MJUGYO(0).CRLT(0).intL = 0
            MJUGYO(0).CRLT(0).intT = 0

            intX = intX + 1
            StBufX = stbuf(intX).Split(",")

            ' Only the J-CLASS: marker is checked; nothing after it is read, so the merge ends at
            ' this line.
            If StBufX(0) <> "J-CLASS:" Then
                Err.Raise(1099)
            End If

            strRead = strRead & vbCrLf & "結合の処理を終わりました。名前をつけて保存してください" & vbCrLf

            fmLOG.Instance.Text1.Text = strRead
            ' The caret is moved to the end so the window shows the final log lines.
            fmLOG.Instance.Text1.SelectionStart = fmLOG.Instance.Text1.Text.Length
            fmLOG.Instance.Text1.ScrollToCaret()

            fmLOG.Instance.ResumeLayout(True)
            System.Windows.Forms.Application.DoEvents()

            ' jc is cleared here on success and again after the Try, so the guard is released on
            ' both the success path and the error path.
            jc = False

            GC.Collect()

        Catch ex As Exception
            ' Any error here, including the 1098 and 1099 format checks, ends the merge with a
            ' message and returns the VB error number, as funGetIdeFileM does. Entries already
            ' added stay in the tables.
            E = Err.Number
            MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
            Exit Try
        End Try

        jc = False

        ' Returns 0 after a completed merge, or the error number set in the parse Catch.
        Return E
    End Function
End Module

' Appends the days of a second timetable file to the timetable already held in the module's global
' tables, so that one timetable covers both day ranges. The single function reads the file section
' by section: version, header, base pattern, options, then classes, rooms, subjects, teachers,
' grouped lessons and lessons. For each incoming record it either finds a matching existing entry
' or appends a new one, then copies the incoming days into slots offset by the old day count. Each
' incoming record's intNum is overwritten with its merged index, so later sections can translate
' their class, room, subject and teacher references; the sections therefore depend on being
' handled in file order. Progress lines are collected in msgTmp and shown in the log form, and
' blnThreadRunning keeps a second join from starting while one is in progress.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ketugou

    ''' <summary>
    ''' Returns 1 when blnThreadRunning is already set or when the combined day count would exceed
    ''' 12. Returns 0 after a complete join, and the run-time error number when the handler at L0
    ''' catches a failure. Changes already written to the global tables before a failure stay in
    ''' place; nothing is restored.
    ''' </summary>
    Public Function funJoinIdeFile(ByVal FileName As String) As Short

        Dim i As Short
        Dim j As Short
        Dim j2 As Short
        Dim k As Short
        Dim r As Short
        Dim r1 As Short
        Dim s0 As Integer
        Dim s1 As Short
        Dim TargetDay As Short
        Dim Target As Short
        Dim Target2 As Short
        Dim Target3 As Short
        Dim Target4 As Short
        Dim Target5 As Short
        Dim Target6 As Short
        Dim Target7 As Short

        Dim strTmp As String

        Dim fFile As Short

        Dim numCol As Integer
        Dim intRecord As Integer

        Dim dmyP$
        Dim dummy As Integer
        Dim dummy2 As Integer
        Dim wVer As Integer
        Dim wDataDate As String
        Dim wINHOPT As Integer
        Dim wINDOPT As Integer

        Dim instrP$

        Dim vMemo As String

        Dim msgTmp As String = ""

        ' Preset to 1 so that the early exit on the next line reports a refusal without touching
        ' the busy flag or opening the file.
        funJoinIdeFile = 1


        If blnThreadRunning Then Exit Function
        ' The flag is set before the error handler is armed. Every exit below, including the
        ' day-limit exit and the handler at L0, clears it again so later calls are not refused.
        blnThreadRunning = True
        On Error GoTo L0

        ' From here on a normal finish leaves 0 as the result.
        funJoinIdeFile = 0

        ' FreeFile returns an unused file number; it is kept in fFile so the error handler can
        ' close the same file.
        fFile = FreeFile()

        ' The Input calls read delimited fields strictly in sequence, so every read below must
        ' match the writer's field order. One missing or extra read shifts every later field and
        ' usually ends in a marker mismatch or a conversion error.
        FileOpen(fFile, FileName, OpenMode.Input)

        Call subInitTBLM()

        fmLOG.Instance.Show()
        ' This opening text is replaced, not appended to, once msgTmp is first written to the log
        ' form.
        fmLOG.Instance.Text1.Text = "連結処理：" & vbCrLf & FileName & "を連結処理します" & vbCrLf

        'VERSION
        Input(fFile, intRecord)
        ' These fields complete the version record; only intRecord, which must be 2000, is
        ' checked. The others are read just to advance the stream.
        Input(fFile, numCol)
        Input(fFile, wVer)
        Input(fFile, dmyP)
        Input(fFile, wDataDate)
        Input(fFile, dummy)


        'HEADER
        If intRecord <> 2000 Then Err.Raise(1099)

        ' The "HEAD:" marker is followed by a record value that is read but not checked.
        Input(fFile, strTmp)
        Input(fFile, intRecord)

        ' Every section starts with a marker string. Any mismatch raises 1099, which the handler
        ' reports as a damaged or foreign file.
        If strTmp <> "HEAD:" Then
            Err.Raise(1099)
        End If
        ' Header values go into the M-prefixed globals, kept apart from the g-prefixed ones of the
        ' current timetable. Within this function only MintDay, MstrDay, MintHour, MstrHour and
        ' the base pattern take part in the merge.
        Input(fFile, MintGakko(1))
        Input(fFile, MintGakko(2))
        Input(fFile, MintGakko(3))
        Input(fFile, MintGakko(4))
        Input(fFile, MintGakko(5))
        Input(fFile, MintGakko(6))
        Input(fFile, MstrGName)
        Input(fFile, MstrJName)
        Input(fFile, MintHiruyasumi)
        ' The layout is fixed: fourteen day labels and sixteen hour labels are always read,
        ' whatever MintDay and MintHour say.
        Input(fFile, MintDay)
        Input(fFile, MstrDay(1))
        Input(fFile, MstrDay(2))
        Input(fFile, MstrDay(3))
        Input(fFile, MstrDay(4))
        Input(fFile, MstrDay(5))
        Input(fFile, MstrDay(6))
        Input(fFile, MstrDay(7))
        Input(fFile, MstrDay(8))
        Input(fFile, MstrDay(9))
        Input(fFile, MstrDay(10))
        Input(fFile, MstrDay(11))
        Input(fFile, MstrDay(12))
        Input(fFile, MstrDay(13))
        Input(fFile, MstrDay(14))
        Input(fFile, MintHour)
        Input(fFile, MstrHour(1))
        Input(fFile, MstrHour(2))
        Input(fFile, MstrHour(3))
        Input(fFile, MstrHour(4))
        Input(fFile, MstrHour(5))
        Input(fFile, MstrHour(6))
        Input(fFile, MstrHour(7))
        Input(fFile, MstrHour(8))
        Input(fFile, MstrHour(9))
        Input(fFile, MstrHour(10))
        Input(fFile, MstrHour(11))
        Input(fFile, MstrHour(12))
        Input(fFile, MstrHour(13))
        Input(fFile, MstrHour(14))
        Input(fFile, MstrHour(15))
        Input(fFile, MstrHour(16))

        'kihon

        Input(fFile, strTmp)
        ' fstrMiNMExpand turns the stored string into a day-by-hour matrix. Clone gives MintKihon
        ' its own array rather than the one inside the returned value.
        MintKihon.iNM = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))


        ' The limit is checked after the header is parsed but before gintDay, gintHour or any
        ' per-entity table is changed, so a refused join leaves the current timetable as it was.
        ' Example: 8 current days plus 5 incoming gives 13 and is refused, while 6 plus 6 gives 12
        ' and is accepted.
        If gintDay + MintDay > 12 Then
            MsgBox("連結する時間割の日数の合計が１２日をこえるため連結処理できません。", MsgBoxStyle.Critical, "日数が多くなりすぎます")

            ' 連結処理をとりやめることを知らせる
            msgTmp &= "連結する時間割の日数の合計が１２日をこえるため連結処理できません" & vbCrLf
            msgTmp &= "連結処理を打ち切ります" & vbCrLf
            ' The file is closed here because this exit does not pass through the handler at L0.
            FileClose(fFile)
            funJoinIdeFile = 1

            blnThreadRunning = False

            Exit Function

        End If

        'ログに書き込む

        fmLOG.Instance.Text1.Text = msgTmp


        ' The hour count only grows. If the incoming file has more periods, the extra labels come
        ' from its header and gintHour is raised; if it has fewer, the current count is kept.
        ' Example: current 6, incoming 7 copies gstrHour(7) and sets gintHour to 7.
        If gintHour < MintHour Then
            For j = gintHour + 1 To MintHour
                gstrHour(j) = MstrHour(j)
            Next j
            gintHour = MintHour
        End If

        '以下両方のTTファイル内容を結合する

        TargetDay = gintDay

        ' TargetDay holds the old day count and is the offset for every incoming day index from
        ' here on. Example: with 5 current days and 3 incoming, incoming days 1..3 land at 6..8
        ' and gintDay becomes 8.
        gintDay = gintDay + MintDay
        For i = 1 To MintDay
            j = CShort(i + TargetDay)

            gstrDay(j) = MstrDay(i)
            ' Column 0 of the base matrix is copied as well, since k starts at 0; the per-entity
            ' copies below start at 1.
            For k = 0 To gintHour
                gintKihon.iNM(j, k) = MintKihon.iNM(i, k)
            Next k
        Next i

        '時間指定などのデータも更新する
        For i = 1 To MintDay
            ' Every existing class, room, subject, teacher, lesson and grouped lesson first
            ' receives the incoming base pattern on the new days, including slot 0 since the loops
            ' start there. Entries matched in the sections below then get these cells overwritten
            ' with their own data, so unmatched existing entries keep the base pattern.
            j = CShort(i + TargetDay)

            For k = 1 To gintHour
                For r = 0 To gintClass
                    Class_Renamed(r).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                Next r
                For r = 0 To gintRoom
                    Room(r).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                Next r
                For r = 0 To gintLesson
                    Lesson(r).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                Next r
                For r = 0 To gintTeach
                    Teach(r).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                Next r
                For r1 = 0 To gintJyugyo
                    ' JUGYO and Sentaku keep iOPT as a plain two-dimensional array; the other
                    ' tables keep it in an iNM field.
                    JUGYO(r1).iOPT(j, k) = gintKihon.iNM(j, k)
                Next r1
                For r1 = 0 To gintSJyugyo
                    Sentaku(r1).iOPT(j, k) = gintKihon.iNM(j, k)
                Next r1
            Next k
        Next i

        Input(fFile, strTmp)
        Input(fFile, intRecord)

        ' MintOPTKamMAX + 1 rows of four values are read into MintOPTKam. Example: a maximum of 2
        ' gives rows 0, 1 and 2, twelve values in all.
        If strTmp <> "OPTION:" Then Err.Raise(1099)
        Input(fFile, MintOPTKamMAX)
        For i = 0 To MintOPTKamMAX
            Input(fFile, MintOPTKam(0, i))
            Input(fFile, MintOPTKam(1, i))
            Input(fFile, MintOPTKam(2, i))
            Input(fFile, MintOPTKam(3, i))
        Next

        ' The values read from here through vMemo are consumed only to keep the stream aligned;
        ' none of them is used in the merge.
        Input(fFile, intRecord)
        Input(fFile, numCol)
        Input(fFile, wVer)
        Input(fFile, dummy)
        Input(fFile, wINHOPT)
        Input(fFile, wINDOPT)
        Input(fFile, dummy2)
        Input(fFile, intRecord)
        Input(fFile, numCol)
        Input(fFile, wVer)
        Input(fFile, strTmp)
        Input(fFile, instrP)
        Input(fFile, vMemo)
        msgTmp = msgTmp & vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp
        'CLASS

        Input(fFile, strTmp)
        Input(fFile, MintClass)
        If strTmp <> "CLASS:" Then Err.Raise(1099)
        ' Incoming tables span 0..count+1. Slot 0 receives the section's leading record, which is
        ' read but never merged, and file records occupy 1..count.
        ReDim MClass(MintClass + 1)

        For i = 0 To MintClass + 1
            MClass(i).Initialize()
        Next

        Input(fFile, MClass(0).intNum)
        Input(fFile, MClass(0).strName)
        Input(fFile, MClass(0).strName1)
        Input(fFile, MClass(0).strName2)
        Input(fFile, MClass(0).strsCHOOL)
        Input(fFile, MClass(0).intRoom)
        Input(fFile, MClass(0).intLEN)
        Input(fFile, MClass(0).strZoku1)
        Input(fFile, MClass(0).strZoku2)
        Input(fFile, MClass(0).strZoku3)
        Input(fFile, MClass(0).iLock)

        ' The pattern string that follows record 0 is read and discarded; each record below
        ' carries its own pattern string.
        Input(fFile, strTmp)

        ' The existing class table gets one extra slot while keeping its entries, and Initialize
        ' is run on every slot before merging starts.
        ReDim Preserve Class_Renamed(gintClass + 1)

        For i = 0 To gintClass + 1
            Class_Renamed(i).Initialize()
        Next

        On Error GoTo L0
        For i = 1 To MintClass

            Input(fFile, MClass(i).intNum)
            Input(fFile, MClass(i).strName)
            Input(fFile, MClass(i).strName1)
            Input(fFile, MClass(i).strName2)
            Input(fFile, MClass(i).strsCHOOL)
            Input(fFile, MClass(i).intRoom)
            Input(fFile, MClass(i).intLEN)
            Input(fFile, MClass(i).strZoku1)
            Input(fFile, MClass(i).strZoku2)
            Input(fFile, MClass(i).strZoku3)
            Input(fFile, MClass(i).iLock)

            Input(fFile, strTmp)
            ' Each incoming class gets its own copy of its expanded day-by-hour matrix, indexed by
            ' the incoming file's day numbers.
            MClass(i).iOPT.iNM = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))

            ' The expanded pattern, lngColor and intPRTJun are passed to colorSet.ilColorJunCONV
            ' before the record can be cloned. Whatever it sets on the record is therefore present
            ' in a newly added class.
            colorSet.ilColorJunCONV(MClass(i).iOPT, MClass(i).lngColor, MClass(i).intPRTJun)

            Target = 0

            ' A class merges into an existing one only when gintOPTMC is 1 and its file index is
            ' within the current count. The same index is tried first, then a scan of all existing
            ' classes, comparing strName, strName1 and strName2 exactly. Otherwise Target becomes
            ' gintClass + 1, meaning add. Example: incoming class 3 whose names equal existing
            ' class 5 gives Target 5.
            If i <= gintClass And gintOPTMC = 1 Then
                If Class_Renamed(i).strName = MClass(i).strName And Class_Renamed(i).strName1 = MClass(i).strName1 And Class_Renamed(i).strName2 = MClass(i).strName2 Then
                    Target = i
                Else
                    For k = 1 To gintClass
                        If Class_Renamed(k).strName = MClass(i).strName And Class_Renamed(k).strName1 = MClass(i).strName1 And Class_Renamed(k).strName2 = MClass(i).strName2 Then
                            Target = k
                            Exit For
                        End If
                    Next k
                    If Target = 0 Then Target = gintClass + 1
                End If
            Else
                Target = gintClass + 1
            End If

            ' To add, the count is raised first so that Target becomes the new last index. The
            ' table is then re-dimensioned to fit, and a clone of the incoming record is stored
            ' there.
            If Target > gintClass Then
                gintClass = gintClass + 1
                Target = gintClass

                ReDim Preserve Class_Renamed(gintClass)

                For k = 0 To gintClass
                    Class_Renamed(k).Initialize()
                Next

                Class_Renamed(Target) = MClass(i).Clones()

                msgTmp &= "クラス " & Trim(Class_Renamed(Target).strName) & "を追加しました" & vbCrLf
                ' The clone's matrix holds the incoming file's days in positions 1..MintDay. The
                ' old day positions 1..TargetDay are therefore refilled with the current base
                ' pattern before the incoming days are copied to their shifted positions.
                For j = 1 To TargetDay

                    For k = 1 To gintHour

                        Class_Renamed(Target).iOPT.iNM(j, k) = gintKihon.iNM(j, k)

                    Next k
                Next j
            Else
                msgTmp &= "クラス " & Trim(Class_Renamed(Target).strName) & "を見つけました" & vbCrLf

            End If

            'Data Add
            For j = 1 To MintDay
                ' Incoming day j goes to merged day j + TargetDay for both found and added
                ' classes, hours 1..gintHour. Example: TargetDay 5 sends incoming day 2 to day 7.
                j2 = CShort(j + TargetDay)

                For k = 1 To gintHour
                    Class_Renamed(Target).iOPT.iNM(j2, k) = MClass(i).iOPT.iNM(j, k)
                Next k
            Next j


            ' intNum now maps this file index to its merged index. Teacher records and both lesson
            ' sections use it to translate class references.
            MClass(i).intNum = Target


        Next i

check_CLASS:

        ' InClass2020 is resized with Preserve to the merged class count plus one.
        ReDim Preserve InClass2020(gintClass + 1)

        msgTmp &= vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp
        'ROOM

        Input(fFile, strTmp)
        Input(fFile, MintRoom)


        If strTmp <> "ROOM:" Then Err.Raise(1099)

        ' Rooms follow the same read, match and append steps as classes, using gintOPTMR as the
        ' switch for matching.
        ReDim MRoom(MintRoom + 1)

        For i = 0 To MintRoom + 1
            MRoom(i).Initialize()
        Next

        Input(fFile, MRoom(0).intNum)
        Input(fFile, MRoom(0).strName)
        Input(fFile, MRoom(0).strName1)
        Input(fFile, MRoom(0).strName2)
        Input(fFile, MRoom(0).strsCHOOL)
        Input(fFile, MRoom(0).intRoom)
        Input(fFile, MRoom(0).intLEN)
        Input(fFile, MRoom(0).strZoku1)
        Input(fFile, MRoom(0).strZoku2)
        Input(fFile, MRoom(0).strZoku3)
        Input(fFile, MRoom(0).iLock)

        Input(fFile, strTmp) 'BaseMi

        For i = 1 To MintRoom

            Input(fFile, MRoom(i).intNum)
            Input(fFile, MRoom(i).strName)
            Input(fFile, MRoom(i).strName1)
            Input(fFile, MRoom(i).strName2)
            Input(fFile, MRoom(i).strsCHOOL)
            Input(fFile, MRoom(i).intRoom)
            Input(fFile, MRoom(i).intLEN)
            Input(fFile, MRoom(i).strZoku1)
            Input(fFile, MRoom(i).strZoku2)
            Input(fFile, MRoom(i).strZoku3)
            Input(fFile, MRoom(i).iLock)

            Input(fFile, strTmp)
            MRoom(i).iOPT.iNM = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))

            colorSet.ilColorJunCONV(MRoom(i).iOPT, MRoom(i).lngColor, MRoom(i).intPRTJun)

            Target2 = 0

            ' A room matches only when gintOPTMR is 1 and the index is within the current count.
            ' The same index is compared first, then all rooms, by the three name fields.
            If i <= gintRoom And gintOPTMR = 1 Then
                If Room(i).strName = MRoom(i).strName And Room(i).strName1 = MRoom(i).strName1 And Room(i).strName2 = MRoom(i).strName2 Then
                    Target2 = i
                Else
                    For k = 1 To gintRoom
                        If Room(k).strName = MRoom(i).strName And Room(k).strName1 = MRoom(i).strName1 And Room(k).strName2 = MRoom(i).strName2 Then
                            Target2 = k
                            Exit For
                        End If
                    Next k
                    If Target2 = 0 Then Target2 = gintRoom + 1
                End If
            Else
                Target2 = gintRoom + 1
            End If

            If Target2 > gintRoom Then

                gintRoom = gintRoom + 1
                ' After growing, the room table keeps one spare slot past gintRoom, and Initialize
                ' runs over the entries up to gintRoom.
                ReDim Preserve Room(gintRoom + 1)

                For k = 0 To gintRoom
                    Room(k).Initialize()
                Next

                Target2 = gintRoom

                Room(Target2) = MRoom(i).Clones()

                msgTmp &= "教室 " & Trim(Room(Target2).strName) & "を追加しました" & vbCrLf
                For j = 1 To TargetDay

                    For k = 1 To gintHour

                        Room(Target2).iOPT.iNM(j, k) = gintKihon.iNM(j, k)

                    Next k
                Next j

            Else
                msgTmp &= "教室 " & Trim(Room(Target2).strName) & "を見つけました" & vbCrLf
            End If

            'Data Add
            For j = 1 To MintDay
                j2 = CShort(j + TargetDay)

                For k = 1 To gintHour
                    Room(Target2).iOPT.iNM(j2, k) = MRoom(i).iOPT.iNM(j, k)
                Next k
            Next j

            ' The merged room index is stored here so that subject records and lesson rows can
            ' translate their room references.
            MRoom(i).intNum = Target2

        Next i

check_ROOM:

        ' ReDim without Preserve discards InRoom2020's previous contents; every element starts at
        ' its default value.
        ReDim InRoom2020(gintRoom + 1)

        msgTmp &= vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp

        'LEssON
        Input(fFile, strTmp)
        Input(fFile, MintLesson)

        If strTmp <> "LESSON:" Then Err.Raise(1099)

        ' Subjects follow the same steps, with gintOPTML as the switch for matching.
        ReDim MLesson(MintLesson + 1)

        For i = 0 To MintLesson + 1
            MLesson(i).Initialize()
        Next

        Input(fFile, MLesson(0).intNum)
        Input(fFile, MLesson(0).strName)
        Input(fFile, MLesson(0).strName1)
        Input(fFile, MLesson(0).strName2)
        Input(fFile, MLesson(0).strsCHOOL)
        Input(fFile, MLesson(0).intRoom)
        Input(fFile, MLesson(0).intLEN)
        Input(fFile, MLesson(0).strZoku1)
        Input(fFile, MLesson(0).strZoku2)
        Input(fFile, MLesson(0).strZoku3)
        Input(fFile, MLesson(0).iLock)

        Input(fFile, strTmp) 'BaseMi

        For i = 1 To MintLesson

            Input(fFile, MLesson(i).intNum)
            Input(fFile, MLesson(i).strName)
            Input(fFile, MLesson(i).strName1)
            Input(fFile, MLesson(i).strName2)
            Input(fFile, MLesson(i).strsCHOOL)
            Input(fFile, MLesson(i).intRoom)
            Input(fFile, MLesson(i).intLEN)
            Input(fFile, MLesson(i).strZoku1)
            Input(fFile, MLesson(i).strZoku2)
            Input(fFile, MLesson(i).strZoku3)
            Input(fFile, MLesson(i).iLock)

            Input(fFile, strTmp)

            ' A room reference beyond the file's room count becomes 0. A positive one is
            ' translated through MRoom to the merged room index, which works only because rooms
            ' were merged first. Example: file room 2 merged as room 7 gives intRoom 7.
            If MLesson(i).intRoom > MintRoom Then MLesson(i).intRoom = 0

            If MLesson(i).intRoom > 0 Then
                MLesson(i).intRoom = MRoom(MLesson(i).intRoom).intNum
            End If
            MLesson(i).iOPT.iNM = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))

            colorSet.ilColorJunCONV(MLesson(i).iOPT, MLesson(i).lngColor, MLesson(i).intPRTJun)

            ' intNOCount is taken from cell (0, 8) of the expanded matrix.
            MLesson(i).intNOCount = MLesson(i).iOPT.iNM(0, 8)

            Target3 = 0
            ' Same matching rule as classes, by the three name fields, under gintOPTML.
            If i <= gintLesson And gintOPTML = 1 Then
                If Lesson(i).strName = MLesson(i).strName And Lesson(i).strName1 = MLesson(i).strName1 And Lesson(i).strName2 = MLesson(i).strName2 Then
                    Target3 = i
                Else
                    For k = 1 To gintLesson
                        If Lesson(k).strName = MLesson(i).strName And Lesson(k).strName1 = MLesson(i).strName1 And Lesson(k).strName2 = MLesson(i).strName2 Then
                            Target3 = k
                            Exit For
                        End If
                    Next k
                    If Target3 = 0 Then Target3 = gintLesson + 1
                End If
            Else
                Target3 = gintLesson + 1
            End If

            If Target3 > gintLesson Then

                gintLesson = gintLesson + 1
                ' The table keeps one spare slot, and the Initialize loop runs up to gintLesson +
                ' 1 to include it.
                ReDim Preserve Lesson(gintLesson + 1)

                For k = 0 To gintLesson + 1
                    Lesson(k).Initialize()
                Next
                Target3 = gintLesson
                Lesson(Target3) = MLesson(i).Clones()

                msgTmp &= "科目 " & Trim(Lesson(Target3).strName) & "を追加しました" & vbCrLf
                For j = 1 To TargetDay

                    For k = 1 To gintHour

                        Lesson(Target3).iOPT.iNM(j, k) = gintKihon.iNM(j, k)

                    Next k
                Next j
            Else
                msgTmp &= "科目 " & Trim(Lesson(Target3).strName) & "を見つけました" & vbCrLf
            End If

            'Data Add
            For j = 1 To MintDay
                j2 = CShort(j + TargetDay)

                For k = 1 To gintHour
                    Lesson(Target3).iOPT.iNM(j2, k) = MLesson(i).iOPT.iNM(j, k)
                Next k
            Next j

            ' The merged subject index is stored here for translating the subject references in
            ' both lesson sections.
            MLesson(i).intNum = Target3


        Next i


check_LESSON:

        ' InLesson2020 is also re-dimensioned without Preserve, so its earlier contents are
        ' dropped.
        ReDim InLesson2020(gintLesson + 1)

        msgTmp &= vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp
        'TEACH
        Input(fFile, strTmp)
        Input(fFile, MintTeach)


        If strTmp <> "TEACH:" Then Err.Raise(1099)

        ' Teacher records carry three more attribute strings and three opt fields beyond the class
        ' layout, and the reads must keep that order.
        ReDim MTeach(MintTeach + 1)

        For i = 0 To MintTeach + 1
            MTeach(i).Initialize()
        Next

        Input(fFile, MTeach(0).intNum)
        Input(fFile, MTeach(0).strName)
        Input(fFile, MTeach(0).strName1)
        Input(fFile, MTeach(0).strName2)
        Input(fFile, MTeach(0).strsCHOOL)
        Input(fFile, MTeach(0).intRoom)
        Input(fFile, MTeach(0).intLEN)
        Input(fFile, MTeach(0).strZoku1)
        Input(fFile, MTeach(0).strZoku2)
        Input(fFile, MTeach(0).strZoku3)
        Input(fFile, MTeach(0).strZoku4)
        Input(fFile, MTeach(0).strZoku5)
        Input(fFile, MTeach(0).strZoku6)
        Input(fFile, MTeach(0).optRENZOK)
        Input(fFile, MTeach(0).optMAX)
        Input(fFile, MTeach(0).optMASK)
        Input(fFile, MTeach(0).iLock)

        Input(fFile, strTmp) 'BaseMi


        For i = 1 To MintTeach


            Input(fFile, MTeach(i).intNum)
            Input(fFile, MTeach(i).strName)
            Input(fFile, MTeach(i).strName1)
            Input(fFile, MTeach(i).strName2)
            Input(fFile, MTeach(i).strsCHOOL)
            Input(fFile, MTeach(i).intRoom)
            Input(fFile, MTeach(i).intLEN)
            Input(fFile, MTeach(i).strZoku1)
            Input(fFile, MTeach(i).strZoku2)
            Input(fFile, MTeach(i).strZoku3)
            Input(fFile, MTeach(i).strZoku4)
            Input(fFile, MTeach(i).strZoku5)
            Input(fFile, MTeach(i).strZoku6)
            Input(fFile, MTeach(i).optRENZOK)
            Input(fFile, MTeach(i).optMAX)
            Input(fFile, MTeach(i).optMASK)
            Input(fFile, MTeach(i).iLock)

            Input(fFile, strTmp)

            MTeach(i).iOPT.iNM = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))
            ' An intLEN of 0 is raised to 1.
            If MTeach(i).intLEN = 0 Then MTeach(i).intLEN = 1

            ' The teacher's intRoom is bounded by the file's class count and translated through
            ' MClass, so it refers to a class rather than a room. Example: file class 4 added as
            ' merged class 12 gives intRoom 12.
            If MTeach(i).intRoom > MintClass Then MTeach(i).intRoom = 0

            If MTeach(i).intRoom > 0 Then
                MTeach(i).intRoom = MClass(MTeach(i).intRoom).intNum
            End If

            colorSet.ilColorJunCONV(MTeach(i).iOPT, MTeach(i).lngColor, MTeach(i).intPRTJun)

            Target4 = 0

            ' Same matching rule as classes, under gintOPTMT.
            If i <= gintTeach And gintOPTMT = 1 Then

                If Teach(i).strName = MTeach(i).strName And Teach(i).strName1 = MTeach(i).strName1 And Teach(i).strName2 = MTeach(i).strName2 Then
                    Target4 = i
                Else
                    For k = 1 To gintTeach
                        If Teach(k).strName = MTeach(i).strName And Teach(k).strName1 = MTeach(i).strName1 And Teach(k).strName2 = MTeach(i).strName2 Then
                            Target4 = k
                            Exit For
                        End If
                    Next k
                    If Target4 = 0 Then Target4 = gintTeach + 1
                End If
            Else
                Target4 = gintTeach + 1
            End If

            If Target4 > gintTeach Then
                gintTeach = gintTeach + 1
                ReDim Preserve Teach(gintTeach + 1)

                For k = 0 To gintTeach + 1
                    Teach(k).Initialize()
                Next

                Target4 = gintTeach
                Teach(Target4) = MTeach(i).Clones()
                msgTmp &= "先生 " & Trim(Teach(Target4).strName) & "を追加しました" & vbCrLf
                For j = 1 To TargetDay

                    For k = 1 To gintHour
                        Teach(Target4).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                    Next k
                Next j
            Else
                msgTmp &= "先生 " & Trim(Teach(Target4).strName) & "を見つけました" & vbCrLf
            End If

            'Data Add
            For j = 1 To MintDay
                j2 = CShort(j + TargetDay)

                For k = 1 To gintHour
                    Teach(Target4).iOPT.iNM(j2, k) = MTeach(i).iOPT.iNM(j, k)
                Next k
            Next j

            MTeach(i).intNum = Target4


        Next i

check_TEACH:

        ' InTeach2020 is resized with Preserve to the merged teacher count plus one.
        ReDim Preserve InTeach2020(gintTeach + 1)

        msgTmp &= vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp
        'FORMER
        Input(fFile, strTmp)
        Input(fFile, MintSJyugyo)

        ' Grouped lessons carry several CRLT rows plus a list of placements, each with day, hour,
        ' option and two index fields.
        If strTmp <> "SJYUGYO:" Then Err.Raise(1099)

        ReDim MSentaku(MintSJyugyo + 1)

        For i = 0 To MintSJyugyo + 1
            MSentaku(i).Initialize()
        Next

        Input(fFile, MSentaku(0).intNum)
        Input(fFile, MSentaku(0).strName)
        Input(fFile, MSentaku(0).strName1)
        Input(fFile, MSentaku(0).strName2)
        Input(fFile, MSentaku(0).iLock)

        Input(fFile, strTmp)
        ' For these records iOPT receives the expanded matrix directly.
        MSentaku(0).iOPT = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))

        ' Record 0's rows and placement list are read only to keep the stream aligned; record 0 is
        ' not merged.
        Input(fFile, MSentaku(0).intCRLTMAX)

        For s0 = 0 To MSentaku(0).intCRLTMAX
            Input(fFile, MSentaku(0).CRLT(0).intC)
            Input(fFile, MSentaku(0).CRLT(s0).intL)
            Input(fFile, MSentaku(0).CRLT(s0).intR)
            Input(fFile, MSentaku(0).CRLT(s0).intT)
            Input(fFile, MSentaku(0).CRLT(s0).jFlg)
            Input(fFile, MSentaku(0).JName(s0))
        Next

        'kami
        Input(fFile, MSentaku(0).numMAX)

        For s0 = 1 To MSentaku(0).numMAX
            Input(fFile, MSentaku(0).intDnum(s0))
            Input(fFile, MSentaku(0).intHnum(s0))
            Input(fFile, MSentaku(0).intHOPT(s0))
            Input(fFile, MSentaku(0).intJnum(s0))
            Input(fFile, MSentaku(0).intKnum(s0))
        Next

        For i = 1 To MintSJyugyo

            Input(fFile, MSentaku(i).intNum)
            Input(fFile, MSentaku(i).strName)
            Input(fFile, MSentaku(i).strName1)
            Input(fFile, MSentaku(i).strName2)
            Input(fFile, MSentaku(i).iLock)

            Input(fFile, strTmp)
            MSentaku(i).iOPT = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))

            Input(fFile, MSentaku(i).intCRLTMAX)

            ' intCRLTMAX + 1 rows are read, indexes 0..intCRLTMAX.
            For s0 = 0 To MSentaku(i).intCRLTMAX
                Input(fFile, MSentaku(i).CRLT(s0).intC)
                Input(fFile, MSentaku(i).CRLT(s0).intL)
                Input(fFile, MSentaku(i).CRLT(s0).intR)
                Input(fFile, MSentaku(i).CRLT(s0).intT)
                Input(fFile, MSentaku(i).CRLT(s0).jFlg)
                ' Every incoming row gets intG = 1, and the record gets intGroupMax = 1 after its
                ' rows are read.
                MSentaku(i).CRLT(s0).intG = 1
                Input(fFile, MSentaku(i).JName(s0))

                ' A reference above the current merged count becomes 0. Any other value is
                ' translated through the file's table to a merged index, so classes, rooms,
                ' subjects and teachers must all be merged before this section.
                If MSentaku(i).CRLT(s0).intC > gintClass Then
                    MSentaku(i).CRLT(s0).intC = 0
                Else
                    MSentaku(i).CRLT(s0).intC = MClass(MSentaku(i).CRLT(s0).intC).intNum
                End If

                If MSentaku(i).CRLT(s0).intR > gintRoom Then
                    MSentaku(i).CRLT(s0).intR = 0
                Else
                    MSentaku(i).CRLT(s0).intR = MRoom(MSentaku(i).CRLT(s0).intR).intNum
                End If

                If MSentaku(i).CRLT(s0).intL > gintLesson Then
                    MSentaku(i).CRLT(s0).intL = 0
                Else
                    MSentaku(i).CRLT(s0).intL = MLesson(MSentaku(i).CRLT(s0).intL).intNum
                End If

                If MSentaku(i).CRLT(s0).intT > gintTeach Then
                    MSentaku(i).CRLT(s0).intT = 0
                Else
                    MSentaku(i).CRLT(s0).intT = MTeach(MSentaku(i).CRLT(s0).intT).intNum
                End If

            Next s0

            MSentaku(i).intGroupMax = 1

            Input(fFile, MSentaku(i).numMAX)

            'TKOKUL
            For s0 = 1 To MSentaku(i).numMAX
                Input(fFile, MSentaku(i).intDnum(s0))
                Input(fFile, MSentaku(i).intHnum(s0))
                Input(fFile, MSentaku(i).intHOPT(s0))
                Input(fFile, MSentaku(i).intJnum(s0))
                Input(fFile, MSentaku(i).intKnum(s0))
                ' gintDay and gintHour already include the new days here. A placement whose day or
                ' hour lies beyond them is unplaced by zeroing both, and an intHOPT above 39 is
                ' lowered by 10. Example: 42 becomes 32.
                If MSentaku(i).intDnum(s0) > gintDay Or MSentaku(i).intHnum(s0) > gintHour Then
                    MSentaku(i).intDnum(s0) = 0
                    MSentaku(i).intHnum(s0) = 0
                    If MSentaku(i).intHOPT(s0) > 39 Then
                        MSentaku(i).intHOPT(s0) -= 10
                    End If
                End If
            Next s0

            ' The ilColorJunCONV2 variant is used because iOPT here is a plain array.
            colorSet.ilColorJunCONV2(MSentaku(i).iOPT, MSentaku(i).lngColor, MSentaku(i).intPRTJun)


            Target4 = 0
            ' Grouped lessons match on names, row count and, at the same index only, placement
            ' count. Rows 1..intCRLTMAX must also agree on the translated C, R, L and T values;
            ' row 0 is not compared.
            If i <= gintSJyugyo And gintOPTMSAdd = 1 Then
                If Sentaku(i).strName = MSentaku(i).strName And Sentaku(i).strName1 = MSentaku(i).strName1 And Sentaku(i).strName2 = MSentaku(i).strName2 And Sentaku(i).intCRLTMAX = MSentaku(i).intCRLTMAX And Sentaku(i).numMAX = MSentaku(i).numMAX Then
                    For k = 1 To Sentaku(i).intCRLTMAX
                        If Sentaku(i).CRLT(k).intC <> MSentaku(i).CRLT(k).intC Or Sentaku(i).CRLT(k).intR <> MSentaku(i).CRLT(k).intR Or Sentaku(i).CRLT(k).intL <> MSentaku(i).CRLT(k).intL Or Sentaku(i).CRLT(k).intT <> MSentaku(i).CRLT(k).intT Then
                            ' k = -1 marks a mismatch. A loop that runs to the end leaves k at
                            ' intCRLTMAX + 1, so k > 0 means every row matched. With intCRLTMAX 0
                            ' the body never runs, k stays 1, and the entry counts as a match.
                            k = -1
                            Exit For
                        End If
                    Next k
                    If k > 0 Then Target4 = i
                End If
                If Target4 = 0 And i > 0 Then
                    ' The scan over all existing entries drops the placement-count comparison and
                    ' takes the first entry whose rows all agree.
                    For j = 1 To gintSJyugyo
                        If Sentaku(j).strName = MSentaku(i).strName And Sentaku(j).strName1 = MSentaku(i).strName1 And Sentaku(j).strName2 = MSentaku(i).strName2 And Sentaku(j).intCRLTMAX = MSentaku(i).intCRLTMAX Then
                            For k = 1 To Sentaku(j).intCRLTMAX
                                If Sentaku(j).CRLT(k).intC <> MSentaku(i).CRLT(k).intC Or Sentaku(j).CRLT(k).intR <> MSentaku(i).CRLT(k).intR Or Sentaku(j).CRLT(k).intL <> MSentaku(i).CRLT(k).intL Or Sentaku(j).CRLT(k).intT <> MSentaku(i).CRLT(k).intT Then
                                    k = -1
                                    Exit For
                                End If
                            Next k
                            If k > 0 Then
                                Target4 = j
                                Exit For
                            End If
                        End If
                    Next j
                    If Target4 = 0 And i > 0 Then Target4 = gintSJyugyo + 1
                End If
            Else
                Target4 = gintSJyugyo + 1
            End If

            ' A matched entry is still passed over for a new one when the combined placement count
            ' would exceed 32. Example: 20 existing plus 15 incoming gives 35, so the incoming
            ' record is added separately.
            If Target4 > gintSJyugyo Or Sentaku(Target4).numMAX + MSentaku(i).numMAX > 32 Then

                gintSJyugyo = gintSJyugyo + 1

                ReDim Preserve Sentaku(gintSJyugyo + 1)

                For k = 0 To gintSJyugyo + 1
                    Sentaku(k).Initialize()
                Next

                Target4 = gintSJyugyo
                Sentaku(Target4) = MSentaku(i).Clones
                msgTmp &= "選択合同展開TT授業 " & Trim(Sentaku(Target4).strName) & "を追加しました" & vbCrLf
                ' numMAX is zeroed on the clone so the append below writes placements from slot 1
                ' and the final count equals the incoming count.
                Sentaku(Target4).numMAX = 0
                ' INITIAL

                For j = 1 To TargetDay

                    For k = 1 To gintHour

                        Sentaku(Target4).iOPT(j, k) = gintKihon.iNM(j, k)

                    Next k
                Next j
            Else
                msgTmp &= "選択合同展開TT授業 " & Trim(Sentaku(Target4).strName) & "を見つけて授業を連結しました" & vbCrLf
            End If

            'Data Add
            For j = 1 To MintDay
                ' Incoming days land at the offset positions, as for the other tables.
                j2 = CShort(j + TargetDay)

                For k = 1 To gintHour
                    Sentaku(Target4).iOPT(j2, k) = MSentaku(i).iOPT(j, k)
                Next k
            Next j


            For s0 = 1 To MSentaku(i).numMAX
                j2 = s0 + Sentaku(Target4).numMAX
                ' Placements are appended after the existing ones at slot s0 + old numMAX. Boolean
                ' arithmetic, allowed by Option Strict Off, turns True into -1, so a day d > 0
                ' becomes d + TargetDay while 0 (unplaced) stays 0. Example: TargetDay 5, d 2
                ' gives 2 - (-1 * 5) = 7.
                Sentaku(Target4).intDnum(j2) = MSentaku(i).intDnum(s0) - ((MSentaku(i).intDnum(s0) > 0) * TargetDay)
                Sentaku(Target4).intHnum(j2) = MSentaku(i).intHnum(s0)
                Sentaku(Target4).intHOPT(j2) = MSentaku(i).intHOPT(s0)
                ' intJnum and intKnum are shifted by the old numMAX, the same shift as the slot
                ' itself. Example: old numMAX 4, incoming intJnum 2 gives 6.
                Sentaku(Target4).intJnum(j2) = MSentaku(i).intJnum(s0) + Sentaku(Target4).numMAX
                Sentaku(Target4).intKnum(j2) = MSentaku(i).intKnum(s0) + Sentaku(Target4).numMAX
            Next s0

            For s1 = 1 To Sentaku(Target4).intCRLTMAX
                ' The Mid statement overwrites characters from position old numMAX + 1 with the
                ' first incoming-numMAX characters of the same-numbered incoming row's flags. It
                ' never lengthens the string, so only characters already present are replaced.
                ' Example: old numMAX 3, incoming 2 replaces characters 4 and 5.
                Mid(Sentaku(Target4).CRLT(s1).jFlg, Sentaku(Target4).numMAX + 1, MSentaku(i).numMAX) = Left(MSentaku(i).CRLT(s1).jFlg, MSentaku(i).numMAX)
            Next s1

            ' The count is updated last because every offset above needs the old value.
            Sentaku(Target4).numMAX = Sentaku(Target4).numMAX + MSentaku(i).numMAX
            MSentaku(i).intNum = Target4

        Next i

check_SENTAKU:


        msgTmp &= vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp
        'JUGYO
        Input(fFile, strTmp)
        Input(fFile, MintJyugyo)

        ' Lessons have a single CRLT row 0 and otherwise follow the grouped-lesson steps.
        If strTmp <> "JUGYO:" Then Err.Raise(1099)

        ReDim MJUGYO(MintJyugyo + 1)

        For i = 0 To MintJyugyo + 1
            MJUGYO(i).Initialize()
        Next

        Input(fFile, MJUGYO(0).intNum)
        Input(fFile, MJUGYO(0).strName)
        Input(fFile, MJUGYO(0).strName1)
        Input(fFile, MJUGYO(0).strName2)
        Input(fFile, MJUGYO(0).iLock)

        Input(fFile, strTmp)
        MJUGYO(0).iOPT = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))


        Input(fFile, MJUGYO(0).CRLT(0).intC)
        Input(fFile, MJUGYO(0).CRLT(0).intL)
        Input(fFile, MJUGYO(0).CRLT(0).intR)
        Input(fFile, MJUGYO(0).CRLT(0).intT)
        Input(fFile, MJUGYO(0).CRLT(0).jFlg)

        Input(fFile, MJUGYO(0).numMAX)

        For s0 = 1 To MJUGYO(0).numMAX

            Input(fFile, MJUGYO(0).intDnum(s0))
            Input(fFile, MJUGYO(0).intHnum(s0))
            Input(fFile, MJUGYO(0).intHOPT(s0))
            Input(fFile, MJUGYO(0).intJnum(s0))
            Input(fFile, MJUGYO(0).intKnum(s0))

        Next


        For i = 1 To MintJyugyo

            Input(fFile, MJUGYO(i).intNum)
            Input(fFile, MJUGYO(i).strName)
            Input(fFile, MJUGYO(i).strName1)
            Input(fFile, MJUGYO(i).strName2)
            Input(fFile, MJUGYO(i).iLock)

            Input(fFile, strTmp)
            MJUGYO(i).iOPT = CType(fstrMiNMExpand(strTmp).iNM.Clone(), Integer(,))

            Input(fFile, MJUGYO(i).CRLT(0).intC)
            Input(fFile, MJUGYO(i).CRLT(0).intL)
            Input(fFile, MJUGYO(i).CRLT(0).intR)
            Input(fFile, MJUGYO(i).CRLT(0).intT)
            Input(fFile, MJUGYO(i).CRLT(0).jFlg)

            ' The same translation as for grouped lessons: values above the merged counts become
            ' 0, and others map through the file tables.
            If MJUGYO(i).CRLT(0).intC > gintClass Then
                MJUGYO(i).CRLT(0).intC = 0
            Else
                MJUGYO(i).CRLT(0).intC = MClass(MJUGYO(i).CRLT(0).intC).intNum
            End If

            If MJUGYO(i).CRLT(0).intR > gintRoom Then
                MJUGYO(i).CRLT(0).intR = 0
            Else
                MJUGYO(i).CRLT(0).intR = MRoom(MJUGYO(i).CRLT(0).intR).intNum
            End If

            If MJUGYO(i).CRLT(0).intL > gintLesson Then
                MJUGYO(i).CRLT(0).intL = 0
            Else
                MJUGYO(i).CRLT(0).intL = MLesson(MJUGYO(i).CRLT(0).intL).intNum
            End If

            If MJUGYO(i).CRLT(0).intT > gintTeach Then
                MJUGYO(i).CRLT(0).intT = 0
            Else
                MJUGYO(i).CRLT(0).intT = MTeach(MJUGYO(i).CRLT(0).intT).intNum
            End If

            Input(fFile, MJUGYO(i).numMAX)

            For s0 = 1 To MJUGYO(i).numMAX
                Input(fFile, MJUGYO(i).intDnum(s0))
                Input(fFile, MJUGYO(i).intHnum(s0))
                Input(fFile, MJUGYO(i).intHOPT(s0))
                Input(fFile, MJUGYO(i).intJnum(s0))
                Input(fFile, MJUGYO(i).intKnum(s0))
                ' Out-of-range placements are unplaced as before, but here the intHOPT threshold
                ' is 19. Example: 25 becomes 15.
                If MJUGYO(i).intDnum(s0) > gintDay Or MJUGYO(i).intHnum(s0) > gintHour Then
                    MJUGYO(i).intDnum(s0) = 0
                    MJUGYO(i).intHnum(s0) = 0
                    If MJUGYO(i).intHOPT(s0) > 19 Then
                        MJUGYO(i).intHOPT(s0) -= 10
                    End If
                End If
            Next s0


            Target4 = 0
            ' Lessons match under gintOPTMAdd on strName and the translated C, R, L and T of row 0
            ' only; strName1 and strName2 are not compared.
            If i <= gintJyugyo And gintOPTMAdd = 1 Then
                If JUGYO(i).strName = MJUGYO(i).strName And JUGYO(i).CRLT(0).intC = MJUGYO(i).CRLT(0).intC And JUGYO(i).CRLT(0).intR = MJUGYO(i).CRLT(0).intR And JUGYO(i).CRLT(0).intL = MJUGYO(i).CRLT(0).intL And JUGYO(i).CRLT(0).intT = MJUGYO(i).CRLT(0).intT Then
                    Target4 = i
                Else
                    For j = 1 To gintJyugyo

                        If JUGYO(j).strName = MJUGYO(i).strName And JUGYO(j).CRLT(0).intC = MJUGYO(i).CRLT(0).intC And JUGYO(j).CRLT(0).intR = MJUGYO(i).CRLT(0).intR And JUGYO(j).CRLT(0).intL = MJUGYO(i).CRLT(0).intL And JUGYO(j).CRLT(0).intT = MJUGYO(i).CRLT(0).intT Then
                            Target4 = j
                            Exit For
                        End If

                    Next j

                    If Target4 = 0 And i > 0 Then Target4 = gintJyugyo + 1

                End If
            Else
                Target4 = gintJyugyo + 1
            End If

            ' The merged class and teacher indexes are kept for the log line, which looks up their
            ' names in the merged tables.
            Target5 = MJUGYO(i).CRLT(0).intC
            Target6 = MJUGYO(i).CRLT(0).intR
            j = MJUGYO(i).CRLT(0).intL
            Target7 = MJUGYO(i).CRLT(0).intT


            ' This section has no placement-count cap; a matched lesson always receives the
            ' incoming placements.
            If Target4 > gintJyugyo Then
                gintJyugyo = gintJyugyo + 1

                ReDim Preserve JUGYO(gintJyugyo + 1)

                For k = 0 To gintJyugyo + 1
                    JUGYO(k).Initialize()
                Next

                Target4 = gintJyugyo
                JUGYO(Target4) = MJUGYO(i).Clones()
                msgTmp &= "授業 " & Trim(Teach(Target7).strName) & "先生の" & Trim(Class_Renamed(Target5).strName) & "クラスの" & Trim(JUGYO(Target4).strName) & "を追加しました" & vbCrLf
                ' Zeroed so placements are appended from slot 1, as for grouped lessons.
                JUGYO(Target4).numMAX = 0

                For j = 1 To TargetDay

                    For k = 1 To gintHour

                        JUGYO(Target4).iOPT(j, k) = gintKihon.iNM(j, k)

                    Next k
                Next j
            Else
                msgTmp &= "授業 " & Trim(Teach(Target7).strName) & "先生の" & Trim(Class_Renamed(Target5).strName) & "クラスの" & Trim(JUGYO(Target4).strName) & "を見つけて授業を連結しました" & vbCrLf
            End If

            'Data Add
            For j = 1 To MintDay
                j2 = CShort(j + TargetDay)

                For k = 1 To gintHour
                    JUGYO(Target4).iOPT(j2, k) = MJUGYO(i).iOPT(j, k)


                Next k
            Next j
            ' Placements are appended with the same day shift and index offsets as grouped
            ' lessons, using the count before this record.
            For s0 = 1 To MJUGYO(i).numMAX
                j2 = s0 + JUGYO(Target4).numMAX
                JUGYO(Target4).intDnum(j2) = MJUGYO(i).intDnum(s0) - ((MJUGYO(i).intDnum(s0) > 0) * TargetDay)
                JUGYO(Target4).intHnum(j2) = MJUGYO(i).intHnum(s0)
                JUGYO(Target4).intHOPT(j2) = MJUGYO(i).intHOPT(s0)
                JUGYO(Target4).intJnum(j2) = MJUGYO(i).intJnum(s0) + JUGYO(Target4).numMAX
                JUGYO(Target4).intKnum(j2) = MJUGYO(i).intKnum(s0) + JUGYO(Target4).numMAX

            Next s0

            ' Only row 0's flag string is spliced in at the old count's offset, and the count is
            ' updated afterwards.
            Mid(JUGYO(Target4).CRLT(0).jFlg, JUGYO(Target4).numMAX + 1, MJUGYO(i).numMAX) = Left(MJUGYO(i).CRLT(0).jFlg, MJUGYO(i).numMAX)

            JUGYO(Target4).numMAX = JUGYO(Target4).numMAX + MJUGYO(i).numMAX
            MJUGYO(i).intNum = Target4

        Next i

        ' Normal finish: the file is closed, the final message is shown and the busy flag is
        ' cleared before returning 0.
        FileClose(fFile)

        msgTmp &= vbCrLf & "連結の処理を終わりました。名前をつけて保存してください" & vbCrLf
        fmLOG.Instance.Text1.Text = msgTmp


        ' Moving the caret to the end and scrolling shows the latest log lines.
        fmLOG.Instance.Text1.SelectionStart = fmLOG.Instance.Text1.Text.Length
        fmLOG.Instance.Text1.ScrollToCaret()

        blnThreadRunning = False

        Exit Function


L0:
        ' The error handler restores the default mouse pointer first.
        Call SetMousePtr(gintMOUSE_DEFAULT)

        ' The error number is stored as the result before Err.Clear runs in the branches below, so
        ' the caller still receives it; 1099 is the code raised for marker and version mismatches.
        funJoinIdeFile = Err.Number
        msgTmp &= vbCrLf & "連結処理エラー：" & Str(Err.Number)

        Select Case Err.Number

            ' ファイルが見つからない
            Case 53
                ' Most branches reset gstrDESTPATH to gstrMDataFileName; the 1099 branch leaves it
                ' unchanged.
                gstrDESTPATH = gstrMDataFileName
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　指定されたファイルが見つかりません"
                Err.Clear()

            ' ファイルが使用中か、指定したフォルダが存在しない
            Case 55
                gstrDESTPATH = gstrMDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください"
                Err.Clear()

            ' デバイス I/O エラー
            Case 57
                gstrDESTPATH = gstrMDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　デバイス I/O エラーが起きました。他のディスクを指定して、やり直してください"
                Err.Clear()

            ' ディスクの空き容量が不足している
            Case 61
                gstrDESTPATH = gstrMDataFileName
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　ディスクの空き容量が不足しています"
                Err.Clear()

            Case 62
                gstrDESTPATH = gstrMDataFileName
                MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　時間割データが壊れています。正しく読み込めませんでした"
                Err.Clear()

            ' ディスクがまだ準備されていない
            Case 71, 68
                gstrDESTPATH = gstrMDataFileName
                ' On Retry, Resume runs the failing statement again and the result is set to 0 in
                ' case the join then completes. On Cancel, control falls through to close the
                ' file.
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    msgTmp &= "　ディスクの準備ができていません"
                    funJoinIdeFile = False
                    Err.Clear()
                    Resume
                End If
                Err.Clear()

            Case 70
                gstrDESTPATH = gstrMDataFileName
                ' Same retry behaviour for error 70, with its own message.
                If MsgBox("ディスクが準備されていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    msgTmp &= "　ディスクが準備されていません"
                    funJoinIdeFile = False
                    Err.Clear()
                    Resume
                End If
                Err.Clear()

            ' 名前、ドライブ、またはパスが正しくない
            Case 75, 76

                gstrDESTPATH = gstrMDataFileName
                MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　パスまたはフォルダが無効です"
                Err.Clear()

            Case 1099

                ' Shown when a section marker or the version value does not match.
                MsgBox("指定されたファイルは、データが壊れているか、ミライのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　指定されたファイルは、データが壊れているか、ミライのＡＩ時間割 のファイルではありません。読み込むことができません"
                Err.Clear()

            Case Else

                MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                msgTmp &= "　読み込み中にエラーが起きました。データを正しく読み込めませんでした"
                gstrDESTPATH = gstrMDataFileName
                Err.Clear()
        End Select

        ' Each handled error ends here: the file is closed and the busy flag cleared, while the
        ' result keeps the error number.
        If fFile <> 0 Then FileClose(fFile)
        blnThreadRunning = False

        Exit Function


    End Function

End Module

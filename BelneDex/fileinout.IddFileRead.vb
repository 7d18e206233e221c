Imports BelneDex.MainAndSub
Imports BelneDex.AI2020
Imports BelneDex.Define2
Imports BelneDex.Define
Imports BelneDex.Transition

Partial Module fileinout


    ''' <summary>
    ''' Loads a timetable data file of comma-separated Input fields and appends its classes,
    ''' lessons, teachers, selective groups and scheduled periods to the global tables. Each
    ''' character of sReadFLG switches one section on: position 1 "H" header, 2 "C" classes, 3 "L"
    ''' lessons, 4 "T" teachers, 5 "S" selective groups, 6 "J" periods. Any other character at a
    ''' position still reads that section's records, so the file position stays aligned, but
    ''' discards them. Only the full flag "HCLTSJ" records the file time and applies per-record
    ''' option strings. Returns 0 on success, otherwise the error number.
    ''' </summary>
    Public Function subGetiddFILE(file As String, sReadFLG As String) As Integer
        Dim fileno As Integer
        Dim c1 As Integer
        Dim c2 As Integer
        Dim rc4 As Integer
        Dim m4 As Integer
        Dim getDay As Integer
        Dim getRENGOU As Integer
        Dim getCLASS As Integer
        Dim getROOM As Integer
        Dim getLESSON As Integer
        Dim getTEACH As Integer
        Dim getKAMOK As String
        Dim getKAMOK2 As String
        Dim getKAMOK3 As Integer
        Dim getKAMOK4 As Integer
        Dim getSISETU_n As Integer
        Dim getSISETU_n1 As Integer
        Dim getSISETU_n2 As Integer
        Dim getCLASS_n As Integer
        Dim getROOM_n As Integer
        Dim getLESSON_n As Integer
        Dim getTEACH_n As Integer
        Dim getKAMOK_n As Integer
        Dim getSISETU_n3 As Integer
        Dim getNumClass As Integer
        Dim getNumLesson As Integer
        Dim getNumTeach As Integer
        Dim getNumRoom As Integer
        Dim getNumSentaku As Integer
        Dim getNumJyugyo As Integer
        Dim getNumKoma As Integer
        Dim getSISETU_h As Integer
        Dim getSISETU_h2 As Integer
        Dim getSISETU_h3 As Integer
        Dim getSISETU_k As Integer
        Dim getSISETU_j As Integer
        Dim getHOPT As Integer
        Dim getHJ As Integer
        Dim c3, s1 As Integer
        Dim m1, m2, m3 As Integer
        Dim i As Integer
        Dim kc4 As Integer
        Dim getKAMOK0 As String
        Dim getKAMOK02 As String
        Dim intCLASS_Wari As Integer
        Dim intLESSON_Wari As Integer
        Dim intTEACH_Wari As Integer
        Dim intSJyugyo As Integer
        Dim intKNum_Wari(1000) As Integer
        Dim intHJ(16) As Integer
        Dim k0 As Integer
        Dim g As Integer
        Dim iHiT, iHJ, intHanJyugyo As Integer
        Dim intJNumEND As Integer
        Dim intKNumSUgokZ As Integer
        Dim intKNumSUgokA As Integer
        Dim intJNumSUgokA As Integer
        Dim intHOPTSUgokA As Integer
        Dim intJNumSUgok As Integer
        Dim intJNumSUgokAfter As Integer
        Dim Fciii As Integer
        Dim Lciii As Integer
        Dim Rciii As Integer
        Dim Tciii As Integer
        Dim Ndate As Integer
        Dim Nkam As Integer
        Dim Jcii As Integer

        ' Stays 0 unless ErrRead replaces it with Err.Number.
        subGetiddFILE = 0
        ' A file that is missing or is not an old timetable is refused at ErrRead below.
        On Error GoTo ErrRead
        ' From here on any runtime error goes to ErrRead, including a missing file and a field
        ' that does not convert to its variable's type.
        fileno = FreeFile()
        FileOpen(fileno, file, OpenMode.Input)

        ' The file's modification time is stored as two strings, one formatted "yyyy/MM/dd" and
        ' the other "HH:mm:ss".
        If sReadFLG = "HCLTSJ" Then
            '更新日時をグローバル変数へ保存
            gSavedDate = String.Format("{0:yyyy/MM/dd}", FileDateTime(file))
            gSavedTime = String.Format("{0:HH:mm:ss}", FileDateTime(file))
        End If

        ' These are the counts before loading. Every index read from the file is shifted by them,
        ' so new records land after those already in memory. For example, with 5 classes loaded,
        ' class 2 in the file is referred to as 7.
        c1 = gintClass
        c2 = gintRoom
        rc4 = gintLesson
        m4 = gintTeach
        m1 = gintSJyugyo

        ' The first seven header fields go into scratch variables and are given their roles below.
        Input(fileno, getDay)
        Input(fileno, getRENGOU)
        Input(fileno, getKAMOK3)
        Input(fileno, getKAMOK4)
        Input(fileno, getSISETU_n1)
        Input(fileno, getSISETU_n3)
        Input(fileno, getKAMOK0)

        ' These are the section record counts. For classes, lessons and teachers, the file holds
        ' one defaults row ahead of the counted records, so those sections read count + 1 records.
        Input(fileno, getNumClass)
        Input(fileno, getNumLesson)
        Input(fileno, getNumTeach)
        Input(fileno, getNumRoom)
        Input(fileno, getNumSentaku)
        Input(fileno, getNumJyugyo)
        Input(fileno, getNumKoma)

        Dim getLESSON_n2 As Integer
        Dim intHeadFLG As Integer
        Dim intHeadRENGOU As Integer
        Dim intHeadDay As Integer
        Dim intHeadJyugyo As Integer
        Dim intHeadTEACH As Integer
        ' The third header field becomes the hours per day and the fourth the number of days. The
        ' fifth only decides, further down, whether period records are read.
        intHeadFLG = getDay
        intHeadRENGOU = getRENGOU
        getLESSON_n2 = getKAMOK3
        intHeadDay = getKAMOK4
        intHeadJyugyo = getSISETU_n1
        intHeadTEACH = getSISETU_n3

        ' A header whose first field is not 0, or whose day or hour count is 0, is rejected. The
        ' raised error is not 53, so ErrRead shows the broken-or-not-a-timetable message.
        If (intHeadFLG <> 0 Or intHeadDay = 0 Or getLESSON_n2 = 0) Then
            Err.Raise(vbObjectError + 1050)
        End If
        ' Twenty pairs are read. Column 0 is set to 2 only where both values are positive, and
        ' gintOPTKamMAX ends as the highest such index, not a count. With valid pairs at 1 and 4
        ' only, it is 4. Pairs containing zero leave column 0 as it was.
        If Mid(sReadFLG, 1, 1) = "H" Then
            gintDay = intHeadDay
            gintHour = getLESSON_n2
            gintOPTKamMAX = 0
            For iHIT = 1 To 20
                Input(fileno, gintOPTKam(1, iHIT))
                Input(fileno, gintOPTKam(2, iHIT))
                If gintOPTKam(1, iHIT) > 0 And gintOPTKam(2, iHIT) > 0 Then
                    gintOPTKam(0, iHIT) = 2
                    gintOPTKamMAX = iHIT
                End If
            Next iHIT
        Else
            ' The same twenty pairs are read into scratch variables and dropped, so the next read
            ' starts at the same place as in the "H" branch.
            For iHIT = 1 To 20
                Input(fileno, getDay)
                Input(fileno, getRENGOU)
            Next iHIT
        End If

        ' The file alternates entry k and entry k + 6, so entries 1 to 12 fill in the order 1, 7,
        ' 2, 8 and so on. Entries 0, 13 and 14 are never read and keep the 0 from Dim.
        For iHIT = 1 To 6
            Input(fileno, intHJ(iHIT))
            Input(fileno, intHJ(iHIT + 6))
        Next iHIT

        If Mid(sReadFLG, 1, 1) = "H" Then
            ' An entry value v selects gstrYOUBI(v + 1), and negative values leave the day name
            ' unchanged. The unread entries 0, 13 and 14 hold 0 and so take gstrYOUBI(1).
            For iHIT = 0 To 14
                If intHJ(iHIT) >= 0 Then
                    gstrDay(iHIT) = gstrYOUBI(intHJ(iHIT) + 1)
                End If
            Next iHIT
            ' Hour labels are full-width numerals, so hour 3 becomes "３".
            For iHJ = 1 To gintHour
                gstrHour(iHJ) = StrConv(iHJ, VbStrConv.Wide)
            Next iHJ
        End If

        '---------------クラス-----------------------------

        Input(fileno, getKAMOK0)
        ' The upper bound is made equal to gintClass before appending, so each append below grows
        ' the array by exactly one.
        ReDim Preserve Class_Renamed(gintClass)
        If Mid(sReadFLG, 2, 1) = "C" Then
            If getNumClass > 0 Then
                ' The loop runs getNumClass + 1 times. Its first pass reads the defaults row,
                ' whose option string subiddOptSet parses into gintKihon. That is the template
                ' copied by every later record that has no options of its own.
                intCLASS_Wari = gintClass
                c3 = gintClass + getNumClass
                For i = intCLASS_Wari To c3
                    If i = intCLASS_Wari Then
                        Input(fileno, getKAMOK)
                        Input(fileno, getKAMOK02)

                        Input(fileno, getDay)
                        Input(fileno, getRENGOU)
                        Input(fileno, getKAMOK3)
                        Call subiddOptSet(gintKihon, getKAMOK02, 0)
                    Else
                        ' Each class also creates a Room with the same name and numbers. i moves
                        ' in step with gintClass, but the room goes at gintRoom, which is a
                        ' different index when the two counters differed before the call.
                        gintClass = gintClass + 1
                        ReDim Preserve Class_Renamed(gintClass)
                        gintRoom = gintRoom + 1
                        ReDim Preserve Room(gintRoom)

                        ' A class record has five fields: name, option string, number, room and
                        ' length. Unlike lessons and teachers, the class number is stored as read,
                        ' not shifted by c1.
                        Input(fileno, Class_Renamed(i).strName)
                        Input(fileno, getKAMOK2)
                        Input(fileno, Class_Renamed(i).intNum)
                        Input(fileno, Class_Renamed(i).intRoom)
                        Input(fileno, Class_Renamed(i).intLEN)
                        ' strName1 is the trimmed name, and strName2 is its half-width form.
                        Class_Renamed(i).strName1 = Trim(Class_Renamed(i).strName)
                        Class_Renamed(i).strName2 = StrConv(Trim(Class_Renamed(i).strName1), VbStrConv.Narrow)

                        Class_Renamed(i).optMASK = 0
                        Class_Renamed(i).strZoku1 = ""
                        Class_Renamed(i).strZoku2 = ""
                        Class_Renamed(i).strZoku3 = ""
                        Class_Renamed(i).strZoku4 = ""

                        Room(gintRoom).strName = Class_Renamed(i).strName
                        Room(gintRoom).intNum = Class_Renamed(i).intNum
                        Room(gintRoom).intRoom = Class_Renamed(i).intRoom
                        Room(gintRoom).intLEN = Class_Renamed(i).intLEN
                        Room(gintRoom).strName1 = Trim(Class_Renamed(i).strName)
                        Room(gintRoom).strName2 = StrConv(Trim(Class_Renamed(i).strName1), VbStrConv.Narrow)
                        Room(gintRoom).strZoku1 = ""
                        Room(gintRoom).strZoku2 = ""
                        Room(gintRoom).strZoku3 = ""
                        Room(gintRoom).strZoku4 = ""
                        ' With the full flag, an empty or all-space option string gives a copy of
                        ' the template. Any other string is parsed by subiddOptSet into both the
                        ' class grid and the room grid. With other flags, the template copy is
                        ' always used and the record's string is ignored.
                        If sReadFLG = "HCLTSJ" Then
                            If getKAMOK2 = "" Or getKAMOK2 = "                                                                                                 " Then
                                Class_Renamed(i).strsCHOOL = gstrGakkoFLG
                                ' Clone gives each record its own grid, so editing one record's
                                ' options does not change gintKihon or other records.
                                Class_Renamed(i).iOPT.iNM = gintKihon.iNM.Clone
                                Room(gintRoom).strsCHOOL = gstrGakkoFLG
                                Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone
                            Else
                                Class_Renamed(i).strsCHOOL = gstrGakkoFLG
                                Call subiddOptSet(Class_Renamed(i).iOPT, getKAMOK2, 0)
                                Room(gintRoom).strsCHOOL = gstrGakkoFLG
                                Call subiddOptSet(Room(gintRoom).iOPT, getKAMOK2, 0)
                            End If
                        Else
                            Class_Renamed(i).strsCHOOL = gstrGakkoFLG
                            Class_Renamed(i).iOPT.iNM = gintKihon.iNM.Clone
                            Room(gintRoom).strsCHOOL = gstrGakkoFLG
                            Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone
                        End If
                    End If
                Next i
                ' Both schedule tables grow to c3 + 1. InRoom2020 is sized here from the class
                ' count c3, not from gintRoom.
                ReDim Preserve InClass2020(c3 + 1)
                ReDim Preserve InClass2020(c3 + 1)
                ReDim Preserve InRoom2020(c3 + 1)
                ReDim Preserve InRoom2020(c3 + 1)
            End If
        Else
            ' This branch consumes getNumClass + 1 records of the same five fields, so the
            ' following reads line up as in the reading branch.
            If getNumClass > 0 Then
                For k0 = 0 To getNumClass
                    Input(fileno, getKAMOK)
                    Input(fileno, getKAMOK02)

                    Input(fileno, getDay)
                    Input(fileno, getRENGOU)
                    Input(fileno, getKAMOK3)
                Next k0
            End If
        End If

        ' The code scans forward token by token to the "LDATA:" marker, passing over any fields
        ' the class section did not read. If the marker is absent, the scan stops at end of file.
        Input(fileno, getKAMOK0)
        Do While getKAMOK0 <> "LDATA:" And Not EOF(fileno)
            Input(fileno, getKAMOK0)
        Loop

        '---------------講座-----------------------------
        If Mid(sReadFLG, 3, 1) = "L" Then
            If getNumLesson > 0 Then
                ' As with classes, the first pass reads the defaults row. Later records each
                ' append one lesson.
                intLESSON_Wari = gintLesson
                c3 = gintLesson + getNumLesson
                For i = intLESSON_Wari To c3
                    If i = intLESSON_Wari Then
                        Input(fileno, getKAMOK)
                        Input(fileno, getKAMOK02)

                        Input(fileno, getDay)
                        Input(fileno, getRENGOU)
                        Input(fileno, getKAMOK3)
                    Else
                        gintLesson = gintLesson + 1
                        ReDim Preserve Lesson(gintLesson)
                        Input(fileno, Lesson(i).strName)
                        Input(fileno, getKAMOK2)
                        Input(fileno, Lesson(i).intNum)
                        Input(fileno, Lesson(i).intRoom)
                        Input(fileno, Lesson(i).intLEN)
                        ' Lesson numbers are shifted by rc4, the lesson count before loading.
                        Lesson(i).intNum = Lesson(i).intNum + rc4
                        Lesson(i).strName1 = Trim(Lesson(i).strName)
                        Lesson(i).strName2 = StrConv(Trim(Lesson(i).strName1), VbStrConv.Narrow)
                        Lesson(i).strZoku1 = ""
                        Lesson(i).strZoku2 = ""
                        Lesson(i).strZoku3 = ""
                        ' A lesson's room refers to a room created from a class. It is shifted by
                        ' c2 only when this call also loaded classes, and otherwise set to 0.
                        If Mid(sReadFLG, 2, 1) = "C" Then
                            Lesson(i).intRoom = Lesson(i).intRoom + c2
                        Else
                            Lesson(i).intRoom = 0
                        End If
                        ' The option rule is the same as for classes. Only the full flag uses the
                        ' record's own option string.
                        If sReadFLG = "HCLTSJ" Then
                            If getKAMOK2 = "" Or getKAMOK2 = "                                                                                                 " Then
                                Lesson(i).strsCHOOL = gstrGakkoFLG
                                Lesson(i).iOPT.iNM = gintKihon.iNM.Clone
                            Else
                                Lesson(i).strsCHOOL = gstrGakkoFLG
                                Call subiddOptSet(Lesson(i).iOPT, getKAMOK2, 0)
                            End If
                        Else
                            Lesson(i).strsCHOOL = gstrGakkoFLG
                            Lesson(i).iOPT.iNM = gintKihon.iNM.Clone
                        End If


                    End If
                Next i
                ' The lesson schedule table grows to the new lesson count + 1.
                ReDim Preserve InLesson2020(c3 + 1)
                ReDim Preserve InLesson2020(c3 + 1)
            End If
        Else
            ' This consumes the lesson records without storing them, so the file position stays
            ' aligned.
            If getNumLesson > 0 Then
                For kc4 = 0 To getNumLesson
                    Input(fileno, getKAMOK)
                    Input(fileno, getKAMOK02)

                    Input(fileno, getDay)
                    Input(fileno, getRENGOU)
                    Input(fileno, getKAMOK3)
                Next kc4
            End If
        End If

        ' The scan continues to the "TDATA:" marker before teacher records.
        Input(fileno, getKAMOK0)
        Do While getKAMOK0 <> "TDATA:" And Not EOF(fileno)
            Input(fileno, getKAMOK0)
        Loop

        '---------------先生-----------------------------

        If Mid(sReadFLG, 4, 1) = "T" Then
            If getNumTeach > 0 Then
                ' Teachers follow the same pattern: a defaults row, then one appended teacher per
                ' record, with numbers shifted by m4.
                intTEACH_Wari = gintTeach
                c3 = gintTeach + getNumTeach
                For i = intTEACH_Wari To c3
                    If i = intTEACH_Wari Then
                        Input(fileno, getKAMOK)
                        Input(fileno, getKAMOK02)

                        Input(fileno, getDay)
                        Input(fileno, getRENGOU)
                        Input(fileno, getKAMOK3)
                    Else
                        gintTeach = gintTeach + 1
                        ReDim Preserve Teach(gintTeach)
                        Input(fileno, Teach(i).strName)
                        Input(fileno, getKAMOK2)
                        Input(fileno, Teach(i).intNum)
                        Input(fileno, Teach(i).intRoom)
                        ' The intLEN value read here is replaced by 1 below. The scheduling
                        ' options start fixed: optRENBRK is 1 and optMAX, optMASK, opt1JKN and
                        ' optRENZOK are 0.
                        Input(fileno, Teach(i).intLEN)
                        Teach(i).intNum = Teach(i).intNum + m4
                        Teach(i).strName1 = Trim(Teach(i).strName)
                        Teach(i).strName2 = StrConv(Trim(Teach(i).strName1), VbStrConv.Narrow)
                        Teach(i).strZoku1 = ""
                        Teach(i).strZoku2 = ""
                        Teach(i).strZoku3 = ""
                        Teach(i).strZoku4 = ""
                        Teach(i).strZoku5 = ""
                        Teach(i).strZoku6 = ""
                        Teach(i).intLEN = 1
                        Teach(i).optMAX = 0
                        Teach(i).optMASK = 0
                        Teach(i).optRENBRK = 1
                        Teach(i).opt1JKN = 0
                        Teach(i).optRENZOK = 0

                        ' The option rule is the same as for classes and lessons.
                        If sReadFLG = "HCLTSJ" Then
                            If getKAMOK2 = "" Or getKAMOK2 = "                                                                                                 " Then
                                Teach(i).strsCHOOL = gstrGakkoFLG
                                Teach(i).iOPT.iNM = gintKihon.iNM.Clone
                            Else
                                Teach(i).strsCHOOL = gstrGakkoFLG
                                Call subiddOptSet(Teach(i).iOPT, getKAMOK2, 0)
                            End If
                        Else
                            '2017/03/13 Change 学校で+1は全て0 Start
                            Teach(i).strsCHOOL = gstrGakkoFLG
                            Teach(i).iOPT.iNM = gintKihon.iNM.Clone
                            '2017/03/13 Change 学校で+1は全て0 End
                        End If

                    End If
                Next i
                ' The teacher schedule table grows to the new teacher count + 1.
                ReDim Preserve InTeach2020(c3 + 1)
                ReDim Preserve InTeach2020(c3 + 1)
            End If
        Else
            ' This consumes the teacher records without storing them.
            If getNumTeach > 0 Then
                For kc4 = 0 To getNumTeach
                    Input(fileno, getKAMOK)
                    Input(fileno, getKAMOK02)

                    Input(fileno, getDay)
                    Input(fileno, getRENGOU)
                    Input(fileno, getKAMOK3)
                Next kc4
            End If
        End If

        ' The scan continues to the "SDATA:" marker before selective-group records.
        Input(fileno, getKAMOK0)
        Do While getKAMOK0 <> "SDATA:" And Not EOF(fileno)
            Input(fileno, getKAMOK0)
        Loop

    If Mid(sReadFLG, 5, 1) = "S" Then
            If getNumSentaku > 0 Then
            ' Sentaku grows to c3, and gintSJyugyo is set before any record is read. The loop runs
            ' getNumSentaku + 1 times starting at the old count, so the first record goes into
            ' Sentaku(old count), which is index 0 when none were loaded. This section has no
            ' defaults row.
            intSJyugyo = gintSJyugyo
            c3 = gintSJyugyo + getNumSentaku
            ReDim Preserve Sentaku(c3)
            gintSJyugyo = c3
            For m2 = intSJyugyo To c3

                Input(fileno, getKAMOK)
                ' The section is treated as ended when the start index equals the record count and
                ' the field just read is "KDATA:". The marker is kept in getKAMOK0 so the period
                ' section does not scan past it, and getNumSentaku drops by one. gintSJyugyo keeps
                ' c3.
                If intSJyugyo = getNumSentaku And Trim(getKAMOK) = "KDATA:" Then
                    getKAMOK0 = "KDATA:"
                    getNumSentaku = getNumSentaku - 1
                    Exit For
                End If

                Input(fileno, getKAMOK2)

                ' A record holds a name, an option string, a number, a group size A, a group count
                ' B and the number of class/lesson/teacher triples.
                Input(fileno, Sentaku(m2).intNum)

                Input(fileno, getKAMOK3) 'A
                Input(fileno, getKAMOK4) 'B
                Input(fileno, Sentaku(m2).intCRLTMAX) 'C

                ' A group has numMAX = A * B slots. A is stored in intKNum_Wari under the same
                ' index the period section later computes from its group code. intKNum_Wari holds
                ' indexes 0 to 1000.
                Sentaku(m2).numMAX = getKAMOK3 * getKAMOK4
                intKNum_Wari(m2) = getKAMOK3
                'Initialize
                For m3 = 1 To getKAMOK3 * getKAMOK4
                    ' Slots are grouped in runs of A, and each slot's intJnum points to the first
                    ' slot of its run. With A = 2 and B = 3, slots 1 to 6 get 1, 1, 3, 3, 5, 5. A
                    ' = 1 is tested separately because m3 Mod 1 is always 0. Every slot starts
                    ' with intKnum equal to its own index and intHOPT 30.
                    If m3 Mod getKAMOK3 = 1 Or getKAMOK3 = 1 Then
                        Sentaku(m2).intJnum(m3) = m3
                    Else
                        Sentaku(m2).intJnum(m3) = Sentaku(m2).intJnum(m3 - 1)
                    End If
                    Sentaku(m2).intKnum(m3) = m3
                    Sentaku(m2).intHOPT(m3) = 30
                Next
                ' Group numbers are shifted by m1, the group count before loading.
                Sentaku(m2).intNum = Sentaku(m2).intNum + m1
                ' Unlike the other tables, the option grid here is iOPT itself. With an option
                ' string, the template is copied first and subiddOptSetS then overlays the string.
                If sReadFLG = "HCLTSJ" Then
                    If getKAMOK2 = "" Or getKAMOK2 = "                                                                                                 " Then
                        Sentaku(m2).iOPT = gintKihon.iNM.Clone
                    Else
                        Sentaku(m2).iOPT = gintKihon.iNM.Clone
                        Call subiddOptSetS(Sentaku(m2).iOPT, getKAMOK2, 0)
                    End If
                Else
                    Sentaku(m2).iOPT = gintKihon.iNM.Clone
                End If

                Sentaku(m2).strName = getKAMOK
                Sentaku(m2).strName1 = Trim(Sentaku(m2).strName)
                Sentaku(m2).strName2 = StrConv(Trim(Sentaku(m2).strName1), VbStrConv.Narrow)

                ' Each triple is shifted by c1, rc4 and m4. The room index is set to the
                ' already-shifted class index, so it carries the class offset c1 rather than c2.
                If Sentaku(m2).intCRLTMAX > 0 Then
                    For g = 1 To Sentaku(m2).intCRLTMAX
                        Input(fileno, Sentaku(m2).CRLT(g).intC)
                        Input(fileno, Sentaku(m2).CRLT(g).intL)
                        Input(fileno, Sentaku(m2).CRLT(g).intT)
                        Sentaku(m2).CRLT(g).intC = (Sentaku(m2).CRLT(g).intC + c1)
                        Sentaku(m2).CRLT(g).intR = Sentaku(m2).CRLT(g).intC
                        Sentaku(m2).CRLT(g).intL = (Sentaku(m2).CRLT(g).intL + rc4)
                        Sentaku(m2).CRLT(g).intT = (Sentaku(m2).CRLT(g).intT + m4)

                        ' Names come from the lesson at the shifted index, so that lesson must
                        ' already exist in Lesson when this runs.
                        Sentaku(m2).JName(g) = Trim(Lesson(Sentaku(m2).CRLT(g).intL).strName)
                        Sentaku(m2).JName1(g) = Trim(Lesson(Sentaku(m2).CRLT(g).intL).strName)
                        Sentaku(m2).JName2(g) = Trim(Lesson(Sentaku(m2).CRLT(g).intL).strName)

                        'Initialize
                        For m3 = 1 To 32
                            ' The first numMAX of 32 positions are marked "○" and the rest get a
                            ' full-width space. The Mid statement only replaces existing
                            ' characters, so jFlg must already be at least 32 characters long for
                            ' every position to be set.
                            If m3 <= Sentaku(m2).numMAX Then
                                Mid(Sentaku(m2).CRLT(g).jFlg, m3, 1) = "○"
                            Else
                                Mid(Sentaku(m2).CRLT(g).jFlg, m3, 1) = "　"
                            End If
                        Next
                    Next g
                End If
            Next m2
        End If
    End If

    ' This runs whatever the flags are, and it runs again after the period section.
    Call SentakuPrepareAI()

        If Mid(sReadFLG, 6, 1) = "J" Then
            ' All four schedule tables are sized to their count + 1 before any period is placed in
            ' them.
            ReDim Preserve InClass2020(gintClass + 1)
            ReDim Preserve InRoom2020(gintRoom + 1)
            ReDim Preserve InLesson2020(gintLesson + 1)
            ReDim Preserve InTeach2020(gintTeach + 1)
            ReDim Preserve InClass2020(gintClass + 1)
            ReDim Preserve InRoom2020(gintRoom + 1)
            ReDim Preserve InLesson2020(gintLesson + 1)
            ReDim Preserve InTeach2020(gintTeach + 1)
            ' The tracking values hold the previous record's class (kept twice), lesson and
            ' teacher. A regular record that matches them, with no change of kind, joins the
            ' current lesson group.
            intKNumSUgokA = 0
            intJNumSUgokA = 0
            intHOPTSUgokA = 0
            intJNumEND = 0
            intJNumSUgokAfter = 0
            ' If the selective section stopped on "KDATA:", the marker has already been consumed.
            ' Otherwise the code scans to it.
            If getKAMOK0 <> "KDATA:" Then
                Input(fileno, getKAMOK0)
            End If
            Do While getKAMOK0 <> "KDATA:" And Not EOF(fileno)
                Input(fileno, getKAMOK0)
            Loop
            ' The first 8-field record is read and discarded before the loop. The loop then reads
            ' records until end of file.
            If intHeadJyugyo > 0 Then
                ' The fields are kind, group code, position, room, class, lesson, teacher and
                ' period number. The room used below comes from the class index, not from the room
                ' field.
                Input(fileno, getKAMOK_n)
                Input(fileno, getSISETU_n)
                Input(fileno, getSISETU_n2)
                Input(fileno, getROOM)
                Input(fileno, getCLASS)
                Input(fileno, getLESSON)
                Input(fileno, getTEACH)
                Input(fileno, getHJ)
                s1 = 1
                Do While Not EOF(fileno)
                    Input(fileno, getKAMOK_n)
                    Input(fileno, getSISETU_n)
                    Input(fileno, getSISETU_n2)
                    Input(fileno, getROOM)
                    Input(fileno, getCLASS)
                    Input(fileno, getLESSON)
                    Input(fileno, getTEACH)
                    Input(fileno, getHJ)
                    ' A kind-1 record with period 0 is handled as kind 0.
                    If getKAMOK_n = 1 And getHJ = 0 Then
                        getKAMOK_n = 0
                    End If
                    ' Class, lesson or teacher indexes above the current counts become 0.
                    If getCLASS > gintClass Then
                        getCLASS = 0
                    End If
                    If getLESSON > gintLesson Then
                        getLESSON = 0
                    End If
                    If getTEACH > gintTeach Then
                        getTEACH = 0
                    End If

                    ' A change of kind resets the tracking values, so the record cannot extend the
                    ' previous group.
                    If intKNumSUgokZ <> getKAMOK_n Then
                        intKNumSUgokA = 0
                        intJNumSUgokA = 0
                        intHOPTSUgokA = 0
                        intJNumEND = 0
                    End If
                    intKNumSUgokZ = getKAMOK_n
                    ' Kinds 0 and 1 go into JUGYO. Every other kind goes into the selective
                    ' groups.
                    If getKAMOK_n = 0 Or getKAMOK_n = 1 Then
                        ' After a reset all tracking values are 0, so a record whose class, lesson
                        ' and teacher are all 0 extends the current JUGYO instead of starting a
                        ' new one.
                        If intKNumSUgokA = getCLASS And intJNumSUgokA = getCLASS And intHOPTSUgokA = getLESSON And intJNumEND = getTEACH Then
                            intHanJyugyo = JUGYO(gintJyugyo).numMAX + 1
                            JUGYO(gintJyugyo).numMAX = intHanJyugyo
                            ' Group code 99 marks block periods. A position higher than the
                            ' previous record's starts a new block at the slot's own index, and
                            ' otherwise the slot shares the previous slot's block start. With code
                            ' 99 and positions 2, 1, 2, 1, intJnum becomes 1, 1, 3, 3. Other codes
                            ' give every slot its own block.
                            If getSISETU_n = 99 And intJNumSUgok < getSISETU_n2 Then
                                JUGYO(gintJyugyo).intJnum(intHanJyugyo) = intHanJyugyo
                            Else
                                If getSISETU_n = 99 Then
                                    JUGYO(gintJyugyo).intJnum(intHanJyugyo) = JUGYO(gintJyugyo).intJnum(intHanJyugyo - 1)
                                Else
                                    JUGYO(gintJyugyo).intJnum(intHanJyugyo) = intHanJyugyo
                                End If
                            End If
                        Else
                            ' A new group gets the entry after the counter. ReDim keeps one spare
                            ' entry beyond it and initializes that spare, so the entry that
                            ' becomes current at the next new group was prepared here.
                            gintJyugyo = gintJyugyo + 1
                            ReDim Preserve JUGYO(gintJyugyo + 1)
                            JUGYO(gintJyugyo + 1).Initialize()
                            JUGYO(gintJyugyo).intNum = gintJyugyo
                            intHanJyugyo = 1
                            JUGYO(gintJyugyo).numMAX = intHanJyugyo
                            JUGYO(gintJyugyo).intJnum(intHanJyugyo) = intHanJyugyo
                            JUGYO(gintJyugyo).iOPT = gintKihon.iNM.Clone

                            ' Indexes are shifted by the counts before loading. The room is the
                            ' class index shifted by c2, matching the one-room-per-class creation
                            ' above.
                            JUGYO(gintJyugyo).CRLT(0).intC = getCLASS + c1
                            JUGYO(gintJyugyo).CRLT(0).intR = getCLASS + c2
                            JUGYO(gintJyugyo).CRLT(0).intL = getLESSON + rc4
                            JUGYO(gintJyugyo).CRLT(0).intT = getTEACH + m4
                            JUGYO(gintJyugyo).strName = Lesson(getLESSON + rc4).strName
                            JUGYO(gintJyugyo).strName1 = Lesson(getLESSON + rc4).strName1
                            JUGYO(gintJyugyo).strName2 = Lesson(getLESSON + rc4).strName2
                            intKNumSUgokA = getCLASS
                            intJNumSUgokA = getCLASS
                            intHOPTSUgokA = getLESSON
                            intJNumEND = getTEACH
                        End If
                        intJNumSUgok = getSISETU_n2
                        ' Periods are numbered with 8 per day. For getHJ = 11, day = Int(10 / 8) +
                        ' 1 = 2 and hour = 10 Mod 8 + 1 = 3. getHJ = 0 gives day 0 and hour 0.
                        JUGYO(gintJyugyo).intDnum(intHanJyugyo) = Int((getHJ - 1) / 8) + 1
                        JUGYO(gintJyugyo).intHnum(intHanJyugyo) = (getHJ - 1) Mod 8 + 1
                        JUGYO(gintJyugyo).intKnum(intHanJyugyo) = intHanJyugyo
                        ' Kind 0 codes are 10 for a plain slot, 11 for a block start, 13 for a
                        ' later block slot at position 1 and 12 for other later slots. Kind 1 uses
                        ' 20 to 23 in the same way.
                        If getKAMOK_n = 0 Then
                            If getSISETU_n = 99 Then
                                If JUGYO(gintJyugyo).intJnum(intHanJyugyo) = JUGYO(gintJyugyo).intKnum(intHanJyugyo) Then
                                    JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 11
                                Else
                                    If getSISETU_n2 = 1 Then
                                        JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 13
                                    Else
                                        JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 12
                                    End If
                                End If
                            Else
                                JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 10
                            End If
                        Else
                            If getSISETU_n = 99 Then
                                If JUGYO(gintJyugyo).intJnum(intHanJyugyo) = JUGYO(gintJyugyo).intKnum(intHanJyugyo) Then
                                    JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 21
                                Else
                                    If getSISETU_n2 = 1 Then
                                        JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 23
                                    Else
                                        JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 22
                                    End If
                                End If
                            Else
                                JUGYO(gintJyugyo).intHOPT(intHanJyugyo) = 20
                            End If
                        End If

                        ' These values are taken from the slot just written and are used for all
                        ' four cross-reference tables below.
                        getSISETU_h = JUGYO(gintJyugyo).intDnum(intHanJyugyo)
                        getSISETU_h2 = JUGYO(gintJyugyo).intHnum(intHanJyugyo)
                        getSISETU_h3 = JUGYO(gintJyugyo).intNum
                        getSISETU_k = JUGYO(gintJyugyo).intKnum(intHanJyugyo)
                        getSISETU_j = JUGYO(gintJyugyo).intJnum(intHanJyugyo)
                        getHOPT = JUGYO(gintJyugyo).intHOPT(intHanJyugyo)

                        Fciii = JUGYO(gintJyugyo).CRLT(0).intC
                        Rciii = JUGYO(gintJyugyo).CRLT(0).intR
                        Lciii = JUGYO(gintJyugyo).CRLT(0).intL
                        Tciii = JUGYO(gintJyugyo).CRLT(0).intT

                        ' The slot's code is also marked in the group's grid at its day and hour.
                        JUGYO(gintJyugyo).iOPT(getSISETU_h, getSISETU_h2) = getHOPT
                        ' Each cell keeps up to 10 entries. intNum(0) is the count, and entries
                        ' sit at 1 to 10. An eleventh entry keeps the count at 10 and overwrites
                        ' entry 10.
                        getCLASS_n = InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getCLASS_n < 11 Then
                            InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getCLASS_n
                        Else
                            InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 10
                            getCLASS_n = 10
                        End If
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getCLASS_n) = getSISETU_h3
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getCLASS_n) = getSISETU_k
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getCLASS_n) = getSISETU_j
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getCLASS_n) = getHOPT

                        ' For rooms, overflow sets the count to 0 while entry 10 is overwritten,
                        ' so the next entry lands at slot 1.
                        getROOM_n = InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getROOM_n < 11 Then
                            InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getROOM_n
                        Else
                            InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 0
                            getROOM_n = 10
                        End If
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getROOM_n) = getSISETU_h3
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getROOM_n) = getSISETU_k
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getROOM_n) = getSISETU_j
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getROOM_n) = getHOPT

                        ' For lessons, overflow behaves as for rooms: the count goes to 0.
                        getLESSON_n = InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getLESSON_n < 11 Then
                            InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getLESSON_n
                        Else
                            InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 0
                            getLESSON_n = 10
                        End If
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getLESSON_n) = getSISETU_h3
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getLESSON_n) = getSISETU_k
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getLESSON_n) = getSISETU_j
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getLESSON_n) = getHOPT

                        ' For teachers, overflow behaves as for classes: the count stays at 10.
                        getTEACH_n = InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getTEACH_n < 11 Then
                            InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getTEACH_n
                        Else
                            InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 10
                            getTEACH_n = 10
                        End If
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getTEACH_n) = getSISETU_h3
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getTEACH_n) = getSISETU_k
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getTEACH_n) = getSISETU_j
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getTEACH_n) = getHOPT

                    Else

                        ' The group code is the selective number × 100 + the group number. With
                        ' code 305 and m1 = 2, the record goes to Sentaku(5), group 5.
                        Jcii = CInt(Int(getSISETU_n / 100) + m1)
                        Ndate = CInt(Int(intJNumSUgokAfter / 100) + m1)
                        Nkam = getSISETU_n Mod 100

                        ' A group number outside 1 to 32 becomes 1.
                        If Nkam > 32 Or Nkam = 0 Then
                            Nkam = 1
                        End If
                        ' The group number becomes the group's first slot. With A = 2, group 3
                        ' becomes slot 5. When intKNum_Wari(Jcii) is 0, because that entry was not
                        ' loaded by this call, the result is always 1.
                        Nkam = 1 + (Nkam - 1) * intKNum_Wari(Jcii)
                        ' A record with the same code and position as the previous one, for a
                        ' group past slot 1, leaves intJnum untouched.
                        If getSISETU_n = intJNumSUgokAfter And getSISETU_n2 = intJNumSUgok And Nkam > 1 Then

                        Else
                            ' The slot is Nkam + A - position, so the position counts down: A for
                            ' the first slot and 1 for the last. With A = 3 and Nkam = 4,
                            ' positions 3, 2 and 1 give slots 4, 5 and 6. The first slot starts
                            ' the block, and later slots copy the previous slot's start.
                            If intKNum_Wari(Jcii) = 1 Then
                                Sentaku(Jcii).intJnum(Nkam) = Nkam
                            Else
                                If getSISETU_n2 Mod intKNum_Wari(Jcii) = 0 Then
                                    Sentaku(Jcii).intJnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Nkam
                                Else
                                    Sentaku(Jcii).intJnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Sentaku(Jcii).intJnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2 - 1)

                                End If
                            End If
                        End If

                        ' Tracking is updated before the cross-reference step below, which reads
                        ' its indexes from these values.
                        intKNumSUgokA = getCLASS
                        intJNumSUgokA = getCLASS
                        intHOPTSUgokA = getLESSON
                        intJNumEND = getTEACH

                        ' These are kept for the repeat test on the next record.
                        intJNumSUgokAfter = getSISETU_n
                        intJNumSUgok = getSISETU_n2

                        ' The period decodes with the same 8-per-day rule as regular lessons.
                        Sentaku(Jcii).intDnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Int((getHJ - 1) / 8) + 1

                        Sentaku(Jcii).intHnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = (getHJ - 1) Mod 8 + 1
                        Sentaku(Jcii).intKnum(Nkam) = Nkam

                        ' Kind 2 codes are 31 for a group start, 33 for the last slot, 32 for
                        ' slots between and 30 when A is 1. Later slots also copy the previous
                        ' slot's intKnum. Other kinds use 40 to 43 in the same pattern.
                        If getKAMOK_n = 2 Then

                            If intKNum_Wari(Jcii) > 1 Then
                                If intKNum_Wari(Jcii) = getSISETU_n2 Then
                                    Sentaku(Jcii).intHOPT(Nkam) = 31
                                Else
                                    If getSISETU_n2 = 1 Then
                                        Sentaku(Jcii).intHOPT(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = 33
                                        Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2 - 1)


                                    Else
                                        Sentaku(Jcii).intHOPT(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = 32
                                        Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2 - 1)

                                    End If
                                End If
                            Else
                                Sentaku(Jcii).intHOPT(Nkam) = 30
                            End If
                        Else
                            If intKNum_Wari(Jcii) > 1 Then
                                If intKNum_Wari(Jcii) = getSISETU_n2 Then
                                    Sentaku(Jcii).intHOPT(Nkam) = 41
                                Else
                                    If getSISETU_n2 = 1 Then
                                        Sentaku(Jcii).intHOPT(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = 43
                                        Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2 - 1)

                                    Else
                                        Sentaku(Jcii).intHOPT(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = 42
                                        Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2) = Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2 - 1)

                                    End If
                                End If
                            Else
                                Sentaku(Jcii).intHOPT(Nkam) = 40
                            End If

                        End If
                        ' These values are read back from the slot just written.
                        getSISETU_h = Sentaku(Jcii).intDnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2)
                        getSISETU_h2 = Sentaku(Jcii).intHnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2)

                        getSISETU_h3 = Sentaku(Jcii).intNum

                        getSISETU_k = Sentaku(Jcii).intKnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2)
                        getSISETU_j = Sentaku(Jcii).intJnum(Nkam + intKNum_Wari(Jcii) - getSISETU_n2)
                        getHOPT = Sentaku(Jcii).intHOPT(Nkam + intKNum_Wari(Jcii) - getSISETU_n2)

                        ' The slot's code is marked in the selective group's grid at its day and
                        ' hour.
                        Sentaku(Jcii).iOPT(getSISETU_h, getSISETU_h2) = getHOPT

                        ' Cross-reference indexes come from the tracking values plus the offsets.
                        ' The room is again the class index shifted by c2.
                        Fciii = intKNumSUgokA + c1
                        Rciii = intKNumSUgokA + c2
                        Lciii = intHOPTSUgokA + rc4
                        Tciii = intJNumEND + m4
                        ' Here all four lists keep the count at 10 on overflow, rooms and lessons
                        ' included.
                        getCLASS_n = InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getCLASS_n < 11 Then
                            InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getCLASS_n
                        Else
                            InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 10
                            getCLASS_n = 10
                        End If
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getCLASS_n) = getSISETU_h3
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getCLASS_n) = getSISETU_k
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getCLASS_n) = getSISETU_j
                        InClass2020(Fciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getCLASS_n) = getHOPT

                        getROOM_n = InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getROOM_n < 11 Then
                            InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getROOM_n
                        Else
                            InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 10
                            getROOM_n = 10
                        End If
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getROOM_n) = getSISETU_h3
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getROOM_n) = getSISETU_k
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getROOM_n) = getSISETU_j
                        InRoom2020(Rciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getROOM_n) = getHOPT

                        getLESSON_n = InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getLESSON_n < 11 Then
                            InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getLESSON_n
                        Else
                            InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 10
                            getLESSON_n = 10
                        End If
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getLESSON_n) = getSISETU_h3
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getLESSON_n) = getSISETU_k
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getLESSON_n) = getSISETU_j
                        InLesson2020(Lciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getLESSON_n) = getHOPT

                        getTEACH_n = InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) + 1
                        If getTEACH_n < 11 Then
                            InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = getTEACH_n
                        Else
                            InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(0) = 10
                            getTEACH_n = 10
                        End If
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intNum(getTEACH_n) = getSISETU_h3
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intKnum(getTEACH_n) = getSISETU_k
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intJnum(getTEACH_n) = getSISETU_j
                        InTeach2020(Tciii).DDHH(getSISETU_h)(getSISETU_h2).intHOPT(getTEACH_n) = getHOPT
                    End If

                Loop
            End If
        End If

    ' This is the second run, after period records have filled the selective slots.
    Call SentakuPrepareAI()

    FileClose(fileno)
    Exit Function
ErrRead:
    ' The error number is returned. 53 is the file-not-found error, and every other error,
    ' including the header check, gets the broken-file message. No counter is restored here, so
    ' records appended before the error stay loaded.
    subGetiddFILE = Err.Number
    FileClose(fileno)
    If subGetiddFILE = 53 Then
        MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
    Else
        MsgBox("指定されたファイルは、データが壊れているか、以前の時間割データのファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
    End If
    End Function

End Module

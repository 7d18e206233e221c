' Builds a working copy of the timetable in which days are renumbered or dropped, and can write
' that copy back to the shared data. sbunGM copies school settings and each class, room, subject,
' teacher, elective and lesson from the global arrays into the M-prefixed arrays, moving every
' day's settings and placements through the map Bflg, then calls MsJSSETALL. MsJSSETALL rebuilds
' each lesson's and elective's availability grid and the counters MintKOMA and MintNOKORI, and
' passes each placement group to MsJSetKakutei, MsJSetTujyo or their elective counterparts.
' MsJSetKakutei records a fixed run in the MIn*2020 occupancy tables. sbunMGcopy reads the M
' arrays back into the globals, so it needs sbunGM to have run first.
Partial Module ketugou
    Public gintOPTMAdd As Short
    Public gintOPTMSAdd As Short
    Public gintOPTMdbl As Short
    Public gintOPTDbl As Short

    Public gintOPTMC As Short
    Public gintOPTMR As Short
    Public gintOPTML As Short
    Public gintOPTMT As Short

    Public NOKORIMsgFlg As Byte
    'Info2021開発
    Private DicMerClass As Dictionary(Of Integer, Integer)
    Private DicMerRoom As Dictionary(Of Integer, Integer)
    Private DicMerLesson As Dictionary(Of Integer, Integer)
    Private DicMerTeach As Dictionary(Of Integer, Integer)
    Private jc, jd, je, jg, jh, blnThreadRunning As Boolean

    Public gstrReport As String
    Public gstrMDataFileName As String
    Public gstrMDataPathName As String
    Public iMODE As Short
    Public Const MODE_NOMAL As Short = 0
    ''' <summary>
    ''' Working copies of the global class, subject, room, teacher, lesson and elective arrays.
    ''' sbunGM fills them from index 0 up to the matching Mint count, and sbunMGcopy copies the same
    ''' ranges back.
    ''' </summary>
    Public MClass() As tblClass
    Public MLesson() As tblLesson
    Public MRoom() As tblClass
    Public MTeach() As tblTeach
    Public MJUGYO() As TblAllJYUGYO
    Public MSentaku() As TblAllJYUGYO
    Public MintClass As Short
    Public MintLesson As Short
    Public MintRoom As Short
    Public MintTeach As Short
    Public MintSJyugyo As Short
    Public MintJyugyo As Short
    ''' <summary>
    ''' MintKOMA counts placement groups and MintNOKORI counts groups that have neither day nor
    ''' hour. MsJSSETALL resets both and counts them again on every run.
    ''' </summary>
    Public MintKOMA As Integer
    Public MintNOKORI As Integer
    Public MintNOKORISJ As Integer
    Public MmNOKORI() As tblNOKORI

    ''' <summary>
    ''' Occupancy tables indexed by entry, then day, then hour. In each cell intNum(0) holds the
    ''' record count and slots 1 to 10 hold the records, which MsJSetKakutei fills.
    ''' </summary>
    Public MInClass2020() As TblIN2020
    Public MInLesson2020() As TblIN2020
    Public MInRoom2020() As TblIN2020
    Public MInTeach2020() As TblIN2020


    Public BunDayFLG(14) As Short
    Public BunGDay(14) As Short
    Public BunMDay(14) As Short

    Private MintGakko(6) As Short

    Private MstrGName As String
    Private MintHiruyasumi As Short
    Private MstrJName As String

    Private MstrDay(14) As String
    Private MintDay As Short
    Private MstrHour(16) As String
    Private MintHour As Short
    Private MintKihon As tbl1416
    ''' <summary>
    ''' Copy of gintOPTKam, taken by sbunGM and not written back by sbunMGcopy.
    ''' </summary>
    Private MintOPTKam(3, 100) As Short
    Private MintOPTKamMAX As Short
    Public gintSelDD As Short '設定台帳、閲覧の日付選択
    Public gintSelHH As Short '設定台帳、閲覧の時限選択
    Public gintObiStart As Short '設定台帳、閲覧の表示開始位置
    Public gintObiDay As Short
    Public gintObiHour As Short

    Public gintObiFD(6) As Short
    Public gintObiFH(6) As Short
    Public gstrObiFL(6) As String
    Public gintObiGD(6) As Short
    Public gstrObiGL(6) As String

    ''' <summary>
    ''' Bflg maps each original day to its new day number, and 0 means the day is dropped. Bflg(0)
    ''' becomes the new day count. When NokoFLG is above 0, lessons with no day and hour are kept;
    ''' at 0 they are discarded. Example: Bflg(1)=1, Bflg(2)=0, Bflg(3)=2 keeps day 1, drops day 2
    ''' and moves day 3's settings and placements to day 2.
    ''' </summary>
    Public Sub sbunGM(ByRef Bflg() As Short, ByRef NokoFLG As Short)
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Call subInitTBLM()
        MintKihon.Initialize()
        MintDay = Bflg(0) '「０」が「０」のときは、掲載しない日
        '曜日配列設定
        For i = 1 To 14
            MstrDay(i) = ""
            ' Each day name moves to the slot its day maps to. A dropped day, whose Bflg is 0,
            ' puts its name in slot 0.
            MstrDay(Bflg(i)) = gstrDay(i)
        Next
        MintHour = gintHour
        For i = 0 To 16
            MstrHour(i) = gstrHour(i)
        Next
        ' The school, timetable name, lunch break and subject kinds go unchanged to the split file.
        For i = 1 To 6
            MintGakko(i) = gintGakko(i)
        Next
        MstrGName = gstrGName : MstrJName = gstrJName : MintHiruyasumi = gintHiruyasumi
        MintOPTKamMAX = gintOPTKamMAX
        For i = 0 To 3
            For j = 0 To 100
                MintOPTKam(i, j) = gintOPTKam(i, j)
            Next
        Next
        '基本設定と配列値更新
        For i = 1 To 12
            ' Only days 1 to 12 are remapped, here and in the entity loops below, although Bflg
            ' and the day names cover 14. A row whose day maps to 0 stays zeroed.
            For j = 0 To 16
                MintKihon.iNM(i, j) = 0
                If Bflg(i) > 0 Then MintKihon.iNM(Bflg(i), j) = gintKihon.iNM(i, j)
            Next
        Next
        MintClass = gintClass
        MintRoom = gintRoom
        MintLesson = gintLesson
        MintTeach = gintTeach
        MintJyugyo = gintJyugyo
        MintSJyugyo = gintSJyugyo
        ' Runs once the Mint counts are copied and before any M array element is assigned.
        Call MinitWork()

        'クラス情報
        For i = 0 To MintClass
            ' Each entry is cloned and then its grid is rebuilt one day at a time through Bflg.
            ' Unlike the base grid, hour 0 of these grids keeps its cloned values.
            MClass(i) = Class_Renamed(i).Clones
            For j = 1 To 12
                For k = 1 To 16
                    MClass(i).iOPT.iNM(j, k) = 0
                    If Bflg(j) > 0 Then MClass(i).iOPT.iNM(Bflg(j), k) = Class_Renamed(i).iOPT.iNM(j, k)
                Next k
            Next j
        Next

        '教室情報
        For i = 0 To MintRoom
            MRoom(i) = Room(i).Clones
            For j = 1 To 12
                For k = 1 To 16
                    MRoom(i).iOPT.iNM(j, k) = 0
                    If Bflg(j) > 0 Then MRoom(i).iOPT.iNM(Bflg(j), k) = Room(i).iOPT.iNM(j, k)
                Next k
            Next j
        Next

        '科目情報
        For i = 0 To MintLesson
            MLesson(i) = Lesson(i).Clones
            For j = 1 To 12
                For k = 1 To 16
                    MLesson(i).iOPT.iNM(j, k) = 0
                    If Bflg(j) > 0 Then MLesson(i).iOPT.iNM(Bflg(j), k) = Lesson(i).iOPT.iNM(j, k)
                Next k
            Next j
        Next

        '教師情報
        For i = 0 To MintTeach
            MTeach(i) = Teach(i).Clones
            For j = 1 To 12
                For k = 1 To 16
                    MTeach(i).iOPT.iNM(j, k) = 0
                    If Bflg(j) > 0 Then MTeach(i).iOPT.iNM(Bflg(j), k) = Teach(i).iOPT.iNM(j, k)
                Next k
            Next j
        Next

        '選択科目情報
        For i = 0 To MintSJyugyo
            ' Electives are remapped the same way, except that iOPT is a plain two-dimensional
            ' array and every combination in CRLT carries its own jFlg string.
            MSentaku(i) = Sentaku(i).Clones
            For j = 1 To 12
                For k = 1 To 16
                    MSentaku(i).iOPT(j, k) = 0
                    If Bflg(j) > 0 Then MSentaku(i).iOPT(Bflg(j), k) = Sentaku(i).iOPT(j, k)
                Next k
            Next j
            Dim intWork As Short
            intWork = 0
            ' Compacts the placement slots. Kept slots move down to positions 1 to intWork, slots
            ' on dropped days disappear, and numMAX shrinks to match. Example: slots on days 1, 2
            ' and 3 with Bflg(2)=0 leave two slots, and the day-3 slot becomes slot 2 on day 2.
            For j = 1 To Sentaku(i).numMAX
                For k = 1 To MSentaku(i).intCRLTMAX
                    ' Position j is blanked first. A kept slot then writes its character at
                    ' position intWork, which is never past j, so every position after the final
                    ' count ends up blank.
                    Mid(MSentaku(i).CRLT(k).jFlg, j, 1) = "　"
                Next
                ' A slot with day and hour both 0 is unplaced. It is kept only when NokoFLG is
                ' above 0.
                If Sentaku(i).intDnum(j) = 0 And Sentaku(i).intHnum(j) = 0 And NokoFLG > 0 Then
                    intWork = intWork + 1
                    MSentaku(i).intDnum(intWork) = 0
                    MSentaku(i).intHnum(intWork) = 0
                    MSentaku(i).intHOPT(intWork) = Sentaku(i).intHOPT(j)
                    ' Codes 30, 31, 40 and 41 start a new group whose id is the slot's new index.
                    ' Any other code joins the group of the slot before it, so a whole run shares
                    ' one intJnum.
                    Select Case Sentaku(i).intHOPT(j)
                        Case 30, 31, 40, 41
                            MSentaku(i).intJnum(intWork) = intWork
                        Case Else
                            MSentaku(i).intJnum(intWork) = MSentaku(i).intJnum(intWork - 1)
                    End Select
                    MSentaku(i).intKnum(intWork) = intWork
                    For k = 1 To MSentaku(i).intCRLTMAX
                        Mid(MSentaku(i).CRLT(k).jFlg, intWork, 1) = Mid(Sentaku(i).CRLT(k).jFlg, j, 1)
                    Next
                ElseIf (Bflg(Sentaku(i).intDnum(j)) > 0) And Sentaku(i).intDnum(j) <> 0 And Sentaku(i).intHnum(j) <> 0 Then
                    intWork = intWork + 1
                    MSentaku(i).intDnum(intWork) = Bflg(Sentaku(i).intDnum(j))
                    MSentaku(i).intHnum(intWork) = Sentaku(i).intHnum(j)
                    MSentaku(i).intHOPT(intWork) = Sentaku(i).intHOPT(j)
                    Select Case Sentaku(i).intHOPT(j)
                        Case 30, 31, 40, 41
                            MSentaku(i).intJnum(intWork) = intWork
                        Case Else
                            MSentaku(i).intJnum(intWork) = MSentaku(i).intJnum(intWork - 1)
                    End Select
                    MSentaku(i).intKnum(intWork) = intWork
                    For k = 1 To MSentaku(i).intCRLTMAX
                        Mid(MSentaku(i).CRLT(k).jFlg, intWork, 1) = Mid(Sentaku(i).CRLT(k).jFlg, j, 1)
                    Next
                End If
                ' Updated on each pass, so after the loop it equals the number of kept slots.
                MSentaku(i).numMAX = intWork
            Next
        Next

        '授業情報
        For i = 0 To MintJyugyo
            MJUGYO(i) = JUGYO(i).Clones
            For j = 1 To 12
                For k = 1 To 16
                    MJUGYO(i).iOPT(j, k) = 0
                    If Bflg(j) > 0 Then MJUGYO(i).iOPT(Bflg(j), k) = JUGYO(i).iOPT(j, k)
                Next k
            Next j
            Dim intWork As Short
            intWork = 0
            For j = 1 To JUGYO(i).numMAX
                ' Lessons use only combination 0, so only that jFlg string is compacted.
                Mid(MJUGYO(i).CRLT(0).jFlg, j, 1) = "　"
                If JUGYO(i).intDnum(j) = 0 And JUGYO(i).intHnum(j) = 0 And NokoFLG > 0 Then
                    intWork = intWork + 1
                    MJUGYO(i).intDnum(intWork) = 0
                    MJUGYO(i).intHnum(intWork) = 0
                    MJUGYO(i).intHOPT(intWork) = JUGYO(i).intHOPT(j)
                    ' For lessons, codes 10, 11, 20 and 21 start a group. The grouping otherwise
                    ' works as for electives.
                    Select Case JUGYO(i).intHOPT(j)
                        Case 10, 11, 20, 21
                            MJUGYO(i).intJnum(intWork) = intWork
                        Case Else
                            MJUGYO(i).intJnum(intWork) = MJUGYO(i).intJnum(intWork - 1)
                    End Select
                    MJUGYO(i).intKnum(intWork) = intWork
                    Mid(MJUGYO(i).CRLT(0).jFlg, intWork, 1) = Mid(JUGYO(i).CRLT(0).jFlg, j, 1)
                ElseIf (Bflg(JUGYO(i).intDnum(j)) > 0) And JUGYO(i).intDnum(j) <> 0 And JUGYO(i).intHnum(j) <> 0 Then
                    intWork = intWork + 1
                    MJUGYO(i).intDnum(intWork) = Bflg(JUGYO(i).intDnum(j))
                    MJUGYO(i).intHnum(intWork) = JUGYO(i).intHnum(j)
                    MJUGYO(i).intHOPT(intWork) = JUGYO(i).intHOPT(j)
                    Select Case JUGYO(i).intHOPT(j)
                        Case 10, 11, 20, 21
                            MJUGYO(i).intJnum(intWork) = intWork
                        Case Else
                            MJUGYO(i).intJnum(intWork) = MJUGYO(i).intJnum(intWork - 1)
                    End Select
                    MJUGYO(i).intKnum(intWork) = intWork
                    Mid(MJUGYO(i).CRLT(0).jFlg, intWork, 1) = Mid(JUGYO(i).CRLT(0).jFlg, j, 1)
                End If
                MJUGYO(i).numMAX = intWork
            Next
        Next

        ' Rebuilds grids, counters and occupancy tables for the remapped data.
        Call MsJSSETALL()


    End Sub

    ''' <summary>
    ''' Writes the day names, hours, base grid and every class, room, subject, teacher, elective and
    ''' lesson back into the globals, cloning each entry, and then calls sJSSETALL(False). The
    ''' school name, timetable name, lunch break and MintOPTKam are not written back.
    ''' </summary>
    Public Sub sbunMGcopy()
        Dim i As Short
        gintDay = MintDay
        For i = 1 To 14
            gstrDay(i) = MstrDay(i)
        Next
        gintHour = MintHour
        For i = 0 To 16
            gstrHour(i) = MstrHour(i)
        Next
        gintKihon.iNM = MintKihon.iNM.Clone
        gintClass = MintClass
        For i = 0 To MintClass
            Class_Renamed(i) = MClass(i).Clones
        Next
        gintRoom = MintRoom
        For i = 0 To MintRoom
            Room(i) = MRoom(i).Clones
        Next
        gintLesson = MintLesson
        For i = 0 To MintLesson
            Lesson(i) = MLesson(i).Clones
        Next
        gintTeach = MintTeach
        For i = 0 To MintTeach
            Teach(i) = MTeach(i).Clones
        Next
        gintSJyugyo = MintSJyugyo
        For i = 0 To MintSJyugyo
            Sentaku(i) = MSentaku(i).Clones
        Next
        gintJyugyo = MintJyugyo
        For i = 0 To MintJyugyo
            JUGYO(i) = MJUGYO(i).Clones
        Next
        Call sJSSETALL(False)
    End Sub
    ''' <summary>
    ''' For each lesson and elective from index 1, rebuilds the availability grid as the base grid
    ''' plus the entry's own placements, and registers each placement group once.
    ''' </summary>
    Public Sub MsJSSETALL()
        Dim i As Short
        Dim j As Short
        Dim k As Short

        ' With On Error Resume Next, a statement that fails is skipped and the rebuild carries on.
        On Error Resume Next

        Call MinitWork2()

        MintKOMA = 0
        MintNOKORI = 0

        '授業配置ＴＢＬ反映指示
        If MintJyugyo > 0 Then
            Dim jCR As Short
            For i = 1 To MintJyugyo
                ' Starting from a clone of the base grid removes codes left by an earlier run
                ' before this entry's placements are written.
                MJUGYO(i).iOPT = MintKihon.iNM.Clone
                '授業基本実施指示
                If MJUGYO(i).CRLT(0).intC = 0 Or MJUGYO(i).CRLT(0).intR = 0 Or MJUGYO(i).CRLT(0).intL = 0 Or MJUGYO(i).CRLT(0).intT = 0 Then GoTo gtnext

                ' A lesson with a zero class, room, subject or teacher, or with no slots, is
                ' skipped and adds nothing to the counters.
                If MJUGYO(i).numMAX <= 0 Then GoTo gtnext
                'data基本指示
                jCR = 0
                ' jCR holds the group id handled last. Only the first slot of each run of equal
                ' intJnum triggers a MsJSet call, so the code depends on a group's slots being
                ' contiguous.
                For j = 1 To MJUGYO(i).numMAX
                    If MJUGYO(i).intDnum(j) > 0 And MJUGYO(i).intHnum(j) > 0 Then
                        MJUGYO(i).iOPT(MJUGYO(i).intDnum(j), MJUGYO(i).intHnum(j)) = MJUGYO(i).intHOPT(j)
                    End If
                    ' Codes 20 and above mark fixed placements, which MsJSetKakutei handles. Lower
                    ' codes go to MsJSetTujyo along with the slot's intKnum.
                    If MJUGYO(i).intHOPT(j) > 19 Then
                        Dim iD As Short
                        Dim iH As Short
                        Dim iW As Short
                        iD = MJUGYO(i).intDnum(j)
                        iH = MJUGYO(i).intHnum(j)
                        iW = 0
                        For k = 1 To MJUGYO(i).numMAX
                            If MJUGYO(i).intJnum(j) = MJUGYO(i).intJnum(k) Then iW = iW + 1
                        Next k
                        ' Passing jLen as 0 makes MsJSetKakutei count the run length itself.
                        If jCR <> MJUGYO(i).intJnum(j) Then MsJSetKakutei(i, j, 0, iD, iH)
                        jCR = MJUGYO(i).intJnum(j)
                        ' A group is counted once, at the slot whose intKnum equals its intJnum,
                        ' which sbunGM makes the group's first slot. Example: slots 1 to 3 with
                        ' intJnum 1, 1, 1 and intKnum 1, 2, 3 add one to MintKOMA.
                        If MJUGYO(i).intKnum(j) = MJUGYO(i).intJnum(j) Then
                            MintKOMA = MintKOMA + 1
                        End If
                    Else
                        If jCR <> MJUGYO(i).intJnum(j) Then
                            '通常指示
                            MsJSetTujyo(i, j, 0, MJUGYO(i).intDnum(j), MJUGYO(i).intHnum(j), MJUGYO(i).intKnum(j))
                        End If
                        jCR = MJUGYO(i).intJnum(j)
                        If MJUGYO(i).intKnum(j) = MJUGYO(i).intJnum(j) Then
                            MintKOMA = MintKOMA + 1
                            ' Only non-fixed group heads that have neither day nor hour count
                            ' toward MintNOKORI.
                            If MJUGYO(i).intDnum(j) = 0 And MJUGYO(i).intHnum(j) = 0 Then
                                MintNOKORI = MintNOKORI + 1
                            End If
                        End If
                    End If
                Next j
gtnext:     Next
        End If

        ' Electives follow the lesson logic, with error counting added and the fixed-code
        ' threshold at 40 instead of 20.
        If MintSJyugyo > 0 Then
            Dim errflg As Byte
            Dim jCR As Short
            For i = 1 To MintSJyugyo
                MSentaku(i).iOPT = MintKihon.iNM.Clone
                '選択科目実行可否指示
                errflg = 0
                If MSentaku(i).intCRLTMAX > 0 Then

                    For j = 1 To MSentaku(i).intCRLTMAX
                        ' Every combination with a zero element adds one to AIgogo.errSJUGYO, so
                        ' one elective can add several errors. Any such error skips the whole
                        ' elective.
                        If MSentaku(i).CRLT(j).intC = 0 Or MSentaku(i).CRLT(j).intR = 0 Or MSentaku(i).CRLT(j).intL = 0 Or MSentaku(i).CRLT(j).intT = 0 Then
                            'error
                            AIgogo.errSJUGYO = AIgogo.errSJUGYO + 1
                            errflg = 1
                        End If
                    Next

                    If errflg = 0 Then
                        ' An elective that has valid combinations but no slots counts as a single
                        ' error.
                        If MSentaku(i).numMAX = 0 Then
                            'error
                            AIgogo.errSJUGYO = AIgogo.errSJUGYO + 1

                        Else


                            'data基本指示
                            jCR = 0
                            For j = 1 To MSentaku(i).numMAX
                                If MSentaku(i).intDnum(j) > 0 And MSentaku(i).intHnum(j) > 0 Then
                                    MSentaku(i).iOPT(MSentaku(i).intDnum(j), MSentaku(i).intHnum(j)) = MSentaku(i).intHOPT(j)
                                End If
                                '連続授業確認
                                If MSentaku(i).intHOPT(j) > 39 Then
                                    '複数コマ連続処理
                                    Dim iD As Short
                                    Dim iH As Short
                                    Dim iW As Short
                                    iD = MSentaku(i).intDnum(j)
                                    iH = MSentaku(i).intHnum(j)
                                    iW = 0
                                    For k = 1 To MSentaku(i).numMAX
                                        If MSentaku(i).intJnum(j) = MSentaku(i).intJnum(k) Then iW = iW + 1
                                    Next k
                                    ' Codes 40 and above go to MsJSetKakutei2 and lower codes go
                                    ' to MsJSetTujyo2. The counting matches the lesson loop.
                                    If jCR <> MSentaku(i).intJnum(j) Then MsJSetKakutei2(i, j, 0, iD, iH)
                                    jCR = MSentaku(i).intJnum(j)
                                    If MSentaku(i).intKnum(j) = MSentaku(i).intJnum(j) Then
                                        MintKOMA = MintKOMA + 1
                                    End If
                                Else
                                    If jCR <> MSentaku(i).intJnum(j) Then
                                        '単一コマ時制約
                                        MsJSetTujyo2(i, j, 0, MSentaku(i).intDnum(j), MSentaku(i).intHnum(j))
                                    End If
                                    jCR = MSentaku(i).intJnum(j)
                                    If MSentaku(i).intKnum(j) = MSentaku(i).intJnum(j) Then
                                        MintKOMA = MintKOMA + 1
                                        If MSentaku(i).intDnum(j) = 0 And MSentaku(i).intHnum(j) = 0 Then
                                            MintNOKORI = MintNOKORI + 1
                                        End If
                                    End If
                                End If
                            Next j
                        End If
                    End If
                End If
            Next
        End If
        ' DoEvents lets pending window messages run before control returns.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Records one fixed run of a lesson. Jnum is the index of the run's first slot, iD and iH are
    ''' its day and starting hour, and jLen is its length, or 0 to count it from the slots that
    ''' share that slot's intJnum.
    ''' </summary>
    Public Sub MsJSetKakutei(ByVal JyUGYO As Short, ByVal Jnum As Short, jLen As Short, iD As Short, iH As Short)
        Dim j As Short
        Dim k As Short
        Dim iC As Short
        Dim iR As Short
        Dim iL As Short
        Dim iT As Short
        iC = MJUGYO(JyUGYO).CRLT(0).intC
        iR = MJUGYO(JyUGYO).CRLT(0).intR
        ' A room number above the room count is clamped to MintRoom and written back to the
        ' lesson.
        If iR > MintRoom Then
            MJUGYO(JyUGYO).CRLT(0).intR = MintRoom
            iR = MintRoom
        End If
        iL = MJUGYO(JyUGYO).CRLT(0).intL
        iT = MJUGYO(JyUGYO).CRLT(0).intT
        Dim j1 As Short
        Dim wCNT As Short
        If jLen = 0 Then
            wCNT = MJUGYO(JyUGYO).intJnum(Jnum)
            For j1 = 1 To MJUGYO(JyUGYO).numMAX
                If wCNT = MJUGYO(JyUGYO).intJnum(j1) Then jLen = jLen + 1
            Next
        End If
        ' Each hour of the run gets code 20 when the run is one hour long. Otherwise the first
        ' hour gets 21, middle hours get 22 and the last hour gets 23. Example: jLen 3 from hour 2
        ' gives hours 2, 3 and 4 the codes 21, 22 and 23 on slots Jnum to Jnum+2.
        For k = 1 To jLen
            Dim zhour As Short
            Dim jIdx As Short
            zhour = iH + k - 1
            jIdx = Jnum + k - 1
            If jLen = 1 Then
                MJUGYO(JyUGYO).intHOPT(jIdx) = 20
            ElseIf k = 1 Then
                MJUGYO(JyUGYO).intHOPT(jIdx) = 21
            ElseIf k = jLen Then
                MJUGYO(JyUGYO).intHOPT(jIdx) = 23
            Else
                MJUGYO(JyUGYO).intHOPT(jIdx) = 22
            End If
            MJUGYO(JyUGYO).iOPT(iD, zhour) = MJUGYO(JyUGYO).intHOPT(jIdx)
            ' intNum(0) is the cell's record count, and the record goes in the next slot. Once ten
            ' are stored, the count stays at 10 and slot 10 is overwritten each time.
            j = MInClass2020(iC).DDHH(iD)(zhour).intNum(0) + 1
            If j > 10 Then j = 10 Else MInClass2020(iC).DDHH(iD)(zhour).intNum(0) = j
            MInClass2020(iC).DDHH(iD)(zhour).intNum(j) = JyUGYO
            MInClass2020(iC).DDHH(iD)(zhour).intKnum(j) = MJUGYO(JyUGYO).intKnum(jIdx)
            ' Stores the run's starting slot index Jnum, not the group id.
            MInClass2020(iC).DDHH(iD)(zhour).intJnum(j) = Jnum
            MInClass2020(iC).DDHH(iD)(zhour).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, zhour)

            '教室配置数
            j = MInRoom2020(iR).DDHH(iD)(zhour).intNum(0) + 1
            If j > 10 Then j = 10 Else MInRoom2020(iR).DDHH(iD)(zhour).intNum(0) = j
            MInRoom2020(iR).DDHH(iD)(zhour).intNum(j) = JyUGYO
            MInRoom2020(iR).DDHH(iD)(zhour).intKnum(j) = MJUGYO(JyUGYO).intKnum(jIdx)
            MInRoom2020(iR).DDHH(iD)(zhour).intJnum(j) = Jnum
            MInRoom2020(iR).DDHH(iD)(zhour).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, zhour)

            '教科配置数
            j = MInLesson2020(iL).DDHH(iD)(zhour).intNum(0) + 1
            If j > 10 Then j = 10 Else MInLesson2020(iL).DDHH(iD)(zhour).intNum(0) = j
            MInLesson2020(iL).DDHH(iD)(zhour).intNum(j) = JyUGYO
            MInLesson2020(iL).DDHH(iD)(zhour).intKnum(j) = MJUGYO(JyUGYO).intKnum(jIdx)
            MInLesson2020(iL).DDHH(iD)(zhour).intJnum(j) = Jnum
            MInLesson2020(iL).DDHH(iD)(zhour).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, zhour)

            '教師配置数
            j = MInTeach2020(iT).DDHH(iD)(zhour).intNum(0) + 1
            If j > 10 Then j = 10 Else MInTeach2020(iT).DDHH(iD)(zhour).intNum(0) = j
            MInTeach2020(iT).DDHH(iD)(zhour).intNum(j) = JyUGYO
            MInTeach2020(iT).DDHH(iD)(zhour).intKnum(j) = MJUGYO(JyUGYO).intKnum(jIdx)
            MInTeach2020(iT).DDHH(iD)(zhour).intJnum(j) = Jnum
            MInTeach2020(iT).DDHH(iD)(zhour).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, zhour)
        Next k
    End Sub
End Module

' Screens every candidate starting period on one day for a run of jLen consecutive periods of an
' entry of the elective group Define.Sentaku(SS), and writes the verdicts into the caller's INM
' grid instead of returning them. A start is rejected by setting RType to -1 on its INMSet; some
' conflicts instead set Canremove, Bol21 or Bol63 on it. For each start, the method first checks
' each covered period against the base timetable and against the class, teacher and room occupancy
' tables in Define2. It then applies neighbour rules, same-day repetition rules and teacher load
' rules, all driven by global and per-teacher settings in Define and Define2. Several day-wide
' rules are evaluated at most once per call; when one fails, it rejects every period of the day
' and leaves the method at once.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows

Partial Module AI2020

    ''' <summary>
    ''' Starts whose RType is already -1 on entry are skipped, so the caller can block periods in
    ''' advance. wkJCC, wkJLL and wkJTT are read as the classes, lessons and teachers of the entry
    ''' at jnum. The per-period lists come from the Sentaku K dictionaries, keyed by jnum + k - 1.
    ''' knum shifts the period treated as "after the block", and in the wrapped run count it is
    ''' compared with teachers' intKnum.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Friend Sub FCSTHR2020AutoNext(ByVal TenaTeian As TENAOSI.tblTEIAN, ByVal iDD As Integer, ByVal jLen As Integer, ByRef INM As INMSet()(), ByVal SS As Integer, ByVal jnum As Integer, ByVal knum As Integer, ByVal wkJCC() As Integer, ByVal wkJRR() As Integer, ByVal wkJLL() As Integer, ByVal wkJTT() As Integer)
        Dim iLL As Integer, jS As Integer
        '2020ADD-------------------------
        Dim ObiJumpFlag As Boolean = True
        '2020ADD-------------------------
        Dim iHour As Integer, k As Integer, jHour As Integer, jHourN As Integer
        Dim iSS As Integer, jjnum As Short
        Dim ABClist As HashSet(Of Integer) = Nothing
        Dim i As Integer, j As Integer, jj As Integer, x As Integer, y As Integer
        Dim LLid As Integer, cnt As Integer, kk As Integer, iii As Integer
        Dim flag1 As Integer                    '1日の最大授業時間
        Dim ii As Integer, iNum As Integer, intREN As Integer, intRENBRK As Integer
        ' These flags, together with cntABC, make the day-wide checks run at most once per call.
        ' Each check is made at the first start that reaches it, and its answer is then reused for
        ' all later starts.
        Dim boolLLDays As Boolean = False
        Dim boolNoAfter As Boolean = False
        Dim boolONAJI As Boolean = False
        Dim wkKCC() As Integer, wkKRR() As Integer, wkKLL() As Integer, wkKTT() As Integer
        ' INMDD is the same inner array object as INM(iDD), so each mark written through it
        ' changes the caller's grid. The wrapped run check writes INM(iDD)(iHour), which is the
        ' same element.
        Dim INMDD As INMSet() = INM(iDD)
        Dim cntABC As Integer = 0

        Dim OptRenOnOff As Integer
        ' Each per-day value defaults to -1 when per-day switching is off or the day has no entry.
        ' The max and run limits are later multiplied by minus this value: -1 keeps a limit as it
        ' is, 0 turns it off, and a positive value makes it negative, which also turns it off. The
        ' free period rule runs only when its value is exactly -1.
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPTREN_ONOFF.TryGetValue(iDD, OptRenOnOff) Then OptRenOnOff = -1
        Dim OptMaxOnOff As Integer
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPTMAX_ONOFF.TryGetValue(iDD, OptMaxOnOff) Then OptMaxOnOff = -1
        Dim Opt1JknOnOff As Integer
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPT1JKN_ONOFF.TryGetValue(iDD, Opt1JknOnOff) Then Opt1JknOnOff = -1

        For iHour = 1 To Define.gintHour
            If INMDD(iHour).RType = -1 Then
                '授業できない場所ならｽｷｯﾌﾟ
                Continue For
            End If
            ' jHourN is the period right after the block when jnum equals knum. For example, iHour
            ' 3, jLen 2, jnum 2 and knum 2 give 5. Each unit by which jnum exceeds knum moves it
            ' one period later.
            jHourN = iHour + jLen + jnum - knum
            For k = 1 To jLen
                ' The test jnum + k - 2 > -1 requires the key jnum + k - 1 to be at least 1. A
                ' covered period whose key is missing from any of the four K dictionaries gets
                ' none of the slot checks below, although it still belongs to the block.
                If jnum + k - 2 > -1 AndAlso Define.Sentaku(SS).KCCdict.ContainsKey(CShort(jnum + k - 1)) AndAlso Define.Sentaku(SS).KRRdict.ContainsKey(CShort(jnum + k - 1)) AndAlso Define.Sentaku(SS).KLLdict.ContainsKey(CShort(jnum + k - 1)) AndAlso Define.Sentaku(SS).KTTdict.ContainsKey(CShort(jnum + k - 1)) Then
                    If Define.Sentaku(SS).KCCdict.ContainsKey(CShort(jnum + k - 1)) Then
                        wkKCC = Define.Sentaku(SS).KCCdict(CShort(jnum + k - 1))
                    Else
                        wkKCC = Define.Sentaku(SS).JCCdict(CShort(jnum))
                    End If
                    If Define.Sentaku(SS).KRRdict.ContainsKey(CShort(jnum + k - 1)) Then
                        wkKRR = Define.Sentaku(SS).KRRdict(CShort(jnum + k - 1))
                    Else
                        wkKRR = Define.Sentaku(SS).JRRdict(CShort(jnum))
                    End If
                    If Define.Sentaku(SS).KLLdict.ContainsKey(CShort(jnum + k - 1)) Then
                        wkKLL = Define.Sentaku(SS).KLLdict(CShort(jnum + k - 1))
                    Else
                        wkKLL = Define.Sentaku(SS).JLLdict(CShort(jnum))
                    End If
                    If Define.Sentaku(SS).KTTdict.ContainsKey(CShort(jnum + k - 1)) Then
                        wkKTT = Define.Sentaku(SS).KTTdict(CShort(jnum + k - 1))
                    Else
                        wkKTT = Define.Sentaku(SS).JTTdict(CShort(jnum))
                    End If

                    ' jHour is the real period covered by offset k. A block that would run past
                    ' gintHour rejects its start.
                    jHour = iHour + k - 1
                    If jHour > Define.gintHour Then
                        INMDD(iHour).RType = -1
                        GoTo NextHour
                    End If
                    ' The start is rejected when the base timetable marks the slot as sBLK_,
                    ' sKYUJITU_ or sTOKU_Sys_.
                    If Not (Define.gintKihon.iNM(iDD, jHour) <> AIgogo.sBLK_ AndAlso Define.gintKihon.iNM(iDD, jHour) <> AIgogo.sKYUJITU_) OrElse Define.gintKihon.iNM(iDD, jHour) = AIgogo.sTOKU_Sys_ Then
                        INMDD(iHour).RType = -1
                        GoTo NextHour
                    End If
                    If jHour > Define.gintHour Then
                        INMDD(iHour).RType = -1
                        GoTo NextHour
                    End If
                    ' Every lesson of this period must allow the slot, meaning its iOPT is
                    ' nonzero. An empty wkKLL passes, because TrueForAll returns True for an empty
                    ' array.
                    If Not Array.TrueForAll(wkKLL, Function(lx) Define.Lesson(lx).iOPT.iNM(iDD, jHour) <> 0) Then
                        INMDD(iHour).RType = -1
                        GoTo NextHour
                    End If

                    '-------------------------------
                    '学級チェック
                    '-------------------------------
                    For Each cls As Integer In wkKCC
                        ' A class whose iOPT is zero for the slot rejects the start before its
                        ' occupancy is looked at.
                        If Define.Class_Renamed(cls).iOPT.iNM(iDD, jHour) = 0 Then
                            INMDD(iHour).RType = -1
                            GoTo NextHour
                        End If
                        ' intNum(0) is the number of entries in a slot, and intNum(1) onward are
                        ' the entries themselves, with matching kind codes in intHOPT. Only the
                        ' first entry is examined here.
                        If Not (Define2.InClass2020(cls).DDHH(iDD)(jHour).intNum(0) < 1) Then
                            ' When fTeachMASKCheck returns 0, the kind code decides. Codes 20-23
                            ' and 40-43 reject the start. Codes 10-13 and 30-33 only set
                            ' Canremove, and only when the start carries neither Bol62 nor Bol63.
                            ' Any nonzero result rejects the start.
                            If AIgogo.fTeachMASKCheck(Define2.InClass2020(cls).DDHH(iDD)(jHour).intNum(1), Define2.InClass2020(cls).DDHH(iDD)(jHour).intHOPT(1), 0) = 0 Then
                                Select Case Define2.InClass2020(cls).DDHH(iDD)(jHour).intHOPT(1)
                                    Case 20 To 23, 40 To 43
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    Case 30 To 33
                                        If Not INMDD(iHour).Bol62 AndAlso Not INMDD(iHour).Bol63 Then INMDD(iHour).Canremove = 1
                                    Case 10 To 13
                                        If Not INMDD(iHour).Bol62 AndAlso Not INMDD(iHour).Bol63 Then INMDD(iHour).Canremove = 1
                                End Select
                            Else
                                INMDD(iHour).RType = -1
                                GoTo NextHour
                            End If
                        End If
                    Next

                    '-------------------------------
                    '教師チェック
                    '-------------------------------
                    For Each tt As Integer In wkKTT
                        If tt > 0 Then
                            If Not (Define2.InTeach2020(tt).DDHH(iDD)(jHour).intNum(0) < 1) Then
                                ' A busy teacher goes through the kind code switch when the slot
                                ' does not already hold group SS, or when its first entry has a
                                ' code of 29 or below. Unlike the class check, Canremove is set
                                ' here without looking at Bol62 or Bol63.
                                If Not Define2.InTeach2020(tt).DDHH(iDD)(jHour).INumFind(CShort(SS)) OrElse Not (Define2.InTeach2020(tt).DDHH(iDD)(jHour).intHOPT(1) > 29) Then
                                    Select Case Define2.InTeach2020(tt).DDHH(iDD)(jHour).intHOPT(1)
                                        Case 20 To 23, 40 To 43
                                            INMDD(iHour).RType = -1
                                            GoTo NextHour
                                        Case 30 To 33
                                            INMDD(iHour).Canremove = 1
                                        Case 10 To 13
                                            INMDD(iHour).Canremove = 1
                                    End Select
                                ElseIf Define2.InTeach2020(tt).DDHH(iDD)(jHour).intHOPT(1) > 29 AndAlso Not INMDD(jHour).Bol62 Then
                                    INMDD(iHour).RType = -1
                                    INMDD(iHour).Bol63 = True
                                    GoTo NextHour
                                End If
                            End If
                            ' A teacher option value above 89 for this slot rejects the start,
                            ' whether or not the teacher is busy.
                            If Define.Teach(tt).iOPT.iNM(iDD, jHour) > 89 Then
                                INMDD(iHour).RType = -1
                                GoTo NextHour
                            End If
                        End If
                    Next

                    '-------------------------------
                    '場所があればチェック
                    '-------------------------------
                    For Each rr As Integer In wkKRR
                        If rr > 0 Then
                            ' iNum is the amount this room entry of the group adds at key jnum + k
                            ' - 1. It is added to the room's current entry count and compared with
                            ' the capacity intLEN.
                            iNum = Define.Sentaku(SS).DiciRR_Renamed(rr)(jnum + k - 1)
                            If Define2.InRoom2020(rr).DDHH(iDD)(jHour).intNum(0) <> 0 Then
                                If Array.TrueForAll(wkKCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(jHour).intNum(1) <> Define2.InRoom2020(rr).DDHH(iDD)(jHour).intNum(1)) Then
                                    ' The room counts as full only when its first entry matches
                                    ' none of this entry's classes. For example, with intLEN 2 and
                                    ' iNum 1, a count of 1 gives 2 > 2 False and 1 < 2 True, so
                                    ' Bol21 is not set; a count of 2 sets Bol21.
                                    If Define2.InRoom2020(rr).DDHH(iDD)(jHour).intNum(0) + iNum > Define.Room(rr).intLEN OrElse Not (Define2.InRoom2020(rr).DDHH(iDD)(jHour).intNum(0) < Define.Room(rr).intLEN) Then
                                        INMDD(iHour).Bol21 = True
                                    End If
                                End If
                            End If
                            ' Bol21 is cleared only by the branch below. A flag left from an
                            ' earlier room or period of this start, or present on entry, therefore
                            ' also leads into this test when gintOSIDASIRoom is 1.
                            If INMDD(iHour).Bol21 AndAlso Define.gintOSIDASIRoom = 1 Then
                                Dim boolSafe As Boolean = Define2.InRoom2020(rr).DDHH(iDD)(jHour).HOPTsafeRoom(Define.Room(rr).intLEN, iNum)
                                If Not boolSafe Then
                                    INMDD(iHour).RType = -1
                                    GoTo NextHour
                                ElseIf boolSafe = ObiJumpFlag Then
                                    INMDD(iHour).Bol21 = False
                                    INMDD(iHour).Canremove = 1
                                End If
                            End If
                            ' A room whose option value is zero for the slot rejects the start,
                            ' whatever its occupancy.
                            If Define.Room(rr).iOPT.iNM(iDD, jHour) = 0 Then
                                INMDD(iHour).RType = -1
                                GoTo NextHour
                            End If
                        End If
                    Next
                End If
            Next k

            ' Neighbour rule for teachers. When either TCLSRen setting (global or per teacher) or
            ' the teacher's optGakunen is positive, the teacher must not have the same classes in
            ' the period just before or just after the block.
            For Each tt As Integer In wkJTT
                If Not (Define.gintTCLSRen <= 0 AndAlso Define.Teach(tt).optTCLSRen <= 0) OrElse Define.Teach(tt).optGakunen > 0 Then
                    ' The period before is not checked when it equals gintHiruyasumi, so adjacency
                    ' never crosses that boundary. Neighbour entries flagged Bol62 are ignored
                    ' unless TenaLEVEL is above 1.
                    If iHour > 1 AndAlso Not (iHour - 1 = Define.gintHiruyasumi) Then
                        If Define2.InTeach2020(tt).DDHH(iDD)(iHour - 1).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INM(iDD)(iHour - 1).Bol62) Then
                            Select Case Define2.InTeach2020(tt).DDHH(iDD)(iHour - 1).intHOPT(1)
                                Case 10 To 13, 20 To 23
                                    ' For a single lesson, "same classes" means that some class in
                                    ' wkJCC has the same first entry in that period as the
                                    ' teacher.
                                    If (Define.gintTCLSRen > 0 OrElse Define.Teach(tt).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(iHour - 1).intNum(1) = Define2.InTeach2020(tt).DDHH(iDD)(iHour - 1).intNum(1)) Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                    If Define.Teach(tt).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(iHour - 1).intNum(1) = Define2.InTeach2020(tt).DDHH(iDD)(iHour - 1).intNum(1)) Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                Case 30 To 33, 40 To 43
                                    iSS = Define2.InTeach2020(tt).DDHH(iDD)(iHour - 1).intNum(1)
                                    jjnum = Define2.InTeach2020(tt).DDHH(iDD)(iHour - 1).intJnum(1)
                                    ' A neighbouring group entry counts only if the group is not
                                    ' CannotIn and its teacher list at jjnum contains tt. Then
                                    ' sharing any class with wkJCC rejects the start, under either
                                    ' setting.
                                    If Not Define.Sentaku(iSS).CannotIn AndAlso Define.Sentaku(iSS).JTTdict.ContainsKey(jjnum) AndAlso Array.Exists(Define.Sentaku(iSS).JTTdict(jjnum), Function(tx) tx = tt) Then
                                        If (Define.gintTCLSRen > 0 OrElse Define.Teach(tt).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(iSS).JCCdict(jjnum).Contains(cx)) Then
                                            INMDD(iHour).RType = -1
                                            GoTo NextHour
                                        End If
                                        If Define.Teach(tt).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(iSS).JCCdict(jjnum).Contains(cx)) Then
                                            INMDD(iHour).RType = -1
                                            GoTo NextHour
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                    ' The same tests are applied after the block at jHourN. They are skipped when
                    ' jHourN lies beyond the day or is the first period after gintHiruyasumi.
                    If jHourN <= Define.gintHour AndAlso Not (jHourN = Define.gintHiruyasumi + 1) Then
                        If Define2.InTeach2020(tt).DDHH(iDD)(jHourN).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INMDD(jHourN).Bol62) Then
                            Select Case Define2.InTeach2020(tt).DDHH(iDD)(jHourN).intHOPT(1)
                                Case 10 To 13, 20 To 23
                                    If (Define.gintTCLSRen > 0 OrElse Define.Teach(tt).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(jHourN).intNum(1) = Define2.InTeach2020(tt).DDHH(iDD)(jHourN).intNum(1)) Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                    If Define.Teach(tt).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(jHourN).intNum(1) = Define2.InTeach2020(tt).DDHH(iDD)(jHourN).intNum(1)) Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                Case 30 To 33, 40 To 43
                                    iSS = Define2.InTeach2020(tt).DDHH(iDD)(jHourN).intNum(1)
                                    jjnum = Define2.InTeach2020(tt).DDHH(iDD)(jHourN).intJnum(1)
                                    If Not Define.Sentaku(iSS).CannotIn AndAlso Define.Sentaku(iSS).JTTdict.ContainsKey(jjnum) AndAlso Array.Exists(Define.Sentaku(iSS).JTTdict(jjnum), Function(tx) tx = tt) Then
                                        If (Define.gintTCLSRen > 0 OrElse Define.Teach(tt).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(iSS).JCCdict(jjnum).Contains(cx)) Then
                                            INMDD(iHour).RType = -1
                                            GoTo NextHour
                                        End If
                                        If Define.Teach(tt).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(iSS).JCCdict(jjnum).Contains(cx)) Then
                                            INMDD(iHour).RType = -1
                                            GoTo NextHour
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If
            Next

            ' With gintNoTndm on, each class of this entry is checked in the periods just before
            ' and after the block. The start is rejected when the class there has a single lesson
            ' sharing a nonempty strZoku2 with any lesson of this entry, or a group slot sharing a
            ' lesson id.
            If Define.gintNoTndm > 0 Then
                For Each cls As Integer In wkJCC
                    If iHour > 1 AndAlso Not (iHour - 1 = Define.gintHiruyasumi) Then
                        If Define2.InClass2020(cls).DDHH(iDD)(iHour - 1).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INMDD(iHour - 1).Bol62) Then
                            Select Case Define2.InClass2020(cls).DDHH(iDD)(iHour - 1).intHOPT(1)
                                Case 10 To 13, 20 To 23
                                    ' The neighbour's lesson id is CRLT(0).intL of its JUGYO
                                    ' entry. An empty strZoku2 never matches, even when this
                                    ' entry's lessons also have an empty one.
                                    If Define.Lesson(Define.JUGYO(Define2.InClass2020(cls).DDHH(iDD)(iHour - 1).intNum(1)).CRLT(0).intL).strZoku2 <> "" AndAlso Array.Exists(wkJLL, Function(lx) Define.Lesson(lx).strZoku2 = Define.Lesson(Define.JUGYO(Define2.InClass2020(cls).DDHH(iDD)(iHour - 1).intNum(1)).CRLT(0).intL).strZoku2) AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INMDD(iHour - 1).Bol62) Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                Case 30 To 33, 40 To 43
                                    iSS = Define2.InClass2020(cls).DDHH(iDD)(iHour - 1).intNum(1)
                                    jjnum = Define2.InClass2020(cls).DDHH(iDD)(iHour - 1).intJnum(1)
                                    If Define.Sentaku(iSS).JCCdict.ContainsKey(jjnum) AndAlso Array.Exists(Define.Sentaku(iSS).JCCdict(jjnum), Function(cx) cx = cls) Then
                                        ' Only group slots whose number is at most that group's
                                        ' numMAX are compared. The class itself must be listed in
                                        ' the group's classes at that slot.
                                        If Not (jjnum > Define.Sentaku(iSS).numMAX) Then
                                            If Define.Sentaku(iSS).JLLdict.ContainsKey(jjnum) AndAlso Array.Exists(Define.Sentaku(iSS).JLLdict(jjnum), Function(lx) wkJLL.Contains(lx)) Then
                                                INMDD(iHour).RType = -1
                                                GoTo NextHour
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                    ' This is the mirror check after the block at jHourN, with the same boundary
                    ' rule as the teacher check.
                    If jHourN <= Define.gintHour AndAlso Not (jHourN = Define.gintHiruyasumi + 1) Then
                        If Define2.InClass2020(cls).DDHH(iDD)(jHourN).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INMDD(jHourN).Bol62) Then
                            Select Case Define2.InClass2020(cls).DDHH(iDD)(jHourN).intHOPT(1)
                                Case 10 To 13, 20 To 23
                                    If Define.Lesson(Define.JUGYO(Define2.InClass2020(cls).DDHH(iDD)(jHourN).intNum(1)).CRLT(0).intL).strZoku2 <> "" AndAlso Array.Exists(wkJLL, Function(lx) Define.Lesson(lx).strZoku2 = Define.Lesson(Define.JUGYO(Define2.InClass2020(cls).DDHH(iDD)(jHourN).intNum(1)).CRLT(0).intL).strZoku2) AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INMDD(jHourN).Bol62) Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                Case 30 To 33, 40 To 43
                                    iSS = Define2.InClass2020(cls).DDHH(iDD)(jHourN).intNum(1)
                                    jjnum = Define2.InClass2020(cls).DDHH(iDD)(jHourN).intJnum(1)
                                    If Define.Sentaku(iSS).JCCdict.ContainsKey(jjnum) AndAlso Array.Exists(Define.Sentaku(iSS).JCCdict(jjnum), Function(cx) cx = cls) Then
                                        If Not (jjnum > Define.Sentaku(iSS).numMAX) Then
                                            If Define.Sentaku(iSS).JLLdict.ContainsKey(jjnum) AndAlso Array.Exists(Define.Sentaku(iSS).JLLdict(jjnum), Function(lx) wkJLL.Contains(lx)) Then
                                                INMDD(iHour).RType = -1
                                                GoTo NextHour
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next
            End If

            ' This runs only for groups with numMAX 2, once per call. None of its arguments depend
            ' on iHour. A result of 37 rejects every period and ends the call; 0 or any other
            ' value leaves the starts open.
            If Define.Sentaku(SS).numMAX = 2 AndAlso Not boolLLDays Then
                boolLLDays = True
                Select Case AIgogo.fLLDaysRunAR(wkJLL, wkJCC, iDD, jnum, TenaTeian.intNum, TenaTeian.intSJ)
                    Case 0
                    Case 37
                        For kk = 1 To Define.gintHour
                            INMDD(kk).RType = -1
                        Next
                        Exit Sub
                End Select
            End If

            ' This is asked once, at the first start after gintHiruyasumi that reaches this point,
            ' and only when jLen differs from numMAX 2. A result of 40 rejects this start and all
            ' later ones; the iHour loop then skips them by their RType.
            If Define.Sentaku(SS).numMAX = 2 AndAlso iHour > Define.gintHiruyasumi AndAlso Not boolNoAfter AndAlso Not (Define.Sentaku(SS).numMAX = jLen) Then
                boolNoAfter = True
                Select Case AIgogo.fLL2NoAfterNoonS(SS, wkJLL, jnum)
                    Case 0
                    Case 40
                        For kk = iHour To Define.gintHour
                            INMDD(kk).RType = -1
                        Next
                        GoTo NextHour
                End Select
            End If

            ' Same-day repetition rule, evaluated once at the first start that gets here. Any
            ' failure rejects the whole day and exits, so boolONAJI is set only after all lessons
            ' of this entry pass.
            If Not boolONAJI Then
                If Define.gintONAJI > 0 Then
                    For Each LL As Integer In wkJLL
                        ' Lessons with int2PerDay 1 are judged by fLLPerDaysS for each class.
                        ' Results 30 and 36 reject the day, while 0 and 23 pass. Because the
                        ' result is computed once, only the iHour passed on that first evaluation
                        ' is used.
                        If Define.Lesson(LL).int2PerDay = 1 Then
                            For Each cls As Integer In wkJCC
                                Dim PerDayRet As Integer = 0
                                Select Case AIgogo.fLLPerDaysS(SS, LL, cls, iDD, iHour, jnum, PerDayRet)
                                    Case 0
                                    Case 23
                                    Case 30, 36
                                        For kk = 1 To Define.gintHour
                                            INMDD(kk).RType = -1
                                        Next
                                        Exit Sub
                                End Select
                            Next
                        Else
                            ' Other lessons scan every period of the day for each class of this
                            ' entry, looking for the same lesson already placed.
                            For k = 1 To Define.gintHour
                                For Each cls As Integer In wkJCC
                                    ' iSS is reset for each class and period, so that consecutive
                                    ' entries of the same group in one slot are examined only
                                    ' once.
                                    iSS = 0
                                    If Define2.InClass2020(cls).DDHH(iDD)(k).intNum(0) > 0 Then
                                        For jj = 1 To Define2.InClass2020(cls).DDHH(iDD)(k).intNum(0)
                                            ' Codes below 29 are single lessons, whose lesson id
                                            ' is CRLT(0).intL of the JUGYO entry. Higher codes
                                            ' name a Sentaku group index, with intJnum giving the
                                            ' slot number within that group.
                                            If Define2.InClass2020(cls).DDHH(iDD)(k).intHOPT(jj) < 29 Then
                                                If Define.gintONAJIJS = 0 Then
                                                    If Define.JUGYO(Define2.InClass2020(cls).DDHH(iDD)(k).intNum(jj)).CRLT(0).intL = LL Then
                                                        For kk = 1 To Define.gintHour
                                                            INMDD(kk).RType = -1
                                                        Next
                                                        Exit Sub
                                                    End If
                                                End If
                                            Else
                                                If Not (iSS = Define2.InClass2020(cls).DDHH(iDD)(k).intNum(jj)) Then
                                                    iSS = Define2.InClass2020(cls).DDHH(iDD)(k).intNum(jj)
                                                    ' A group slot matches when its lessons include LL,
                                                    ' unless it is the very slot being placed (same
                                                    ' group SS and same jnum).
                                                    If Array.Exists(Define.Sentaku(iSS).JLLdict(Define2.InClass2020(cls).DDHH(iDD)(k).intJnum(jj)), Function(lx) lx = LL) AndAlso (iSS <> SS OrElse Not (Define2.InClass2020(cls).DDHH(iDD)(k).intJnum(jj) = jnum)) Then
                                                        ' With gintONAJIJSEN set to 1, only another slot of
                                                        ' group SS rejects the day. Otherwise any group
                                                        ' holding LL does.
                                                        If Define.gintONAJIJSEN = 1 Then
                                                            If iSS = SS Then
                                                                For kk = 1 To Define.gintHour
                                                                    INMDD(kk).RType = -1
                                                                Next
                                                                Exit Sub
                                                            End If
                                                        Else
                                                            For kk = 1 To Define.gintHour
                                                                INMDD(kk).RType = -1
                                                            Next
                                                            Exit Sub
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            Next
                        End If
                    Next
                    boolONAJI = True
                End If
            End If

            ' Exclusion-list rule. For each key jnum + kABC - 1 present in KABCdictLL, the start
            ' is rejected if any lesson in the list already appears anywhere in a class's day, as
            ' a single lesson or within a group slot.
            If Define.gintABC = 1 AndAlso cntABC < jLen AndAlso Define.Sentaku(SS).KABCdictLL.Count > 0 Then
                For kABC As Short = 1 To CShort(jLen)
                    ' After one full pass, cntABC has reached jLen, so the scan happens only once
                    ' per call. When the feature is off or the dictionary is empty, the Else
                    ' branch sets cntABC to jLen with the same effect.
                    cntABC += 1
                    For Each i In wkJCC
                        ' TryGetValue fills ABClist. Keys without a list skip the scan for that
                        ' period of the block.
                        If Define.Sentaku(SS).KABCdictLL.TryGetValue(CShort(jnum + kABC - 1), ABClist) And Define.Sentaku(SS).KABCdictLL.ContainsKey(CShort(jnum + kABC - 1)) Then
                            For kH As Integer = 1 To Define.gintHour
                                If Define2.InClass2020(i).DDHH(iDD)(kH).intNum(0) > 0 Then
                                    For jj = 1 To Define2.InClass2020(i).DDHH(iDD)(kH).intNum(0)
                                        iii = Define2.InClass2020(i).DDHH(iDD)(kH).intNum(jj)
                                        Select Case Define2.InClass2020(i).DDHH(iDD)(kH).intHOPT(jj)
                                            Case 10 To 13, 20 To 23
                                                LLid = Define.JUGYO(iii).CRLT(0).intL
                                                If ABClist.Contains(LLid) Then
                                                    For kk2 As Integer = 1 To Define.gintHour
                                                        INMDD(kk2).RType = -1
                                                    Next
                                                    Exit Sub
                                                End If
                                            Case 30 To 33, 40 To 43
                                                If Array.Exists(Define.Sentaku(iii).JLLdict(Define2.InClass2020(i).DDHH(iDD)(kH).intJnum(jj)), Function(lx) ABClist.Contains(lx)) Then
                                                    For kk3 As Integer = 1 To Define.gintHour
                                                        INMDD(kk3).RType = -1
                                                    Next
                                                    Exit Sub
                                                End If
                                        End Select
                                    Next
                                End If
                            Next
                        End If
                    Next
                Next
            Else
                cntABC = jLen
            End If

            ' Teacher load rules. They run once for each lesson in DicTTandLL(tt). Each rule also
            ' requires LLt to be counted, that is, intNOCount 0; the free period check does not.
            For Each tt As Integer In wkJTT
                For Each LLt As Integer In Define.Sentaku(SS).DicTTandLL(tt)
                    If tt > 0 Then
                        flag1 = Define.Teach(tt).optMAX
                        If Not (flag1 > 0) Then flag1 = Define.gintOPTMAX
                        ' flag1 is the teacher's optMAX, or gintOPTMAX when optMAX is not
                        ' positive, then multiplied by minus the per-day value. For example,
                        ' optMAX 0, gintOPTMAX 5 and a default of -1 give 5.
                        flag1 = flag1 * -OptMaxOnOff
                        ' Teachers whose strZoku5 is 非常勤 are exempt, as is any lesson not counted.
                        If Define.Teach(tt).strZoku5 <> "非常勤" AndAlso flag1 > 0 AndAlso Define.Lesson(LLt).intNOCount = 0 Then
                            cnt = 0
                            For k = 1 To Define.gintHour
                                ' This counts the teacher's busy periods outside the block whose
                                ' lesson is counted. A group entry's lesson is the CRLT row of
                                ' that group whose teacher is tt.
                                If Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(0) > 0 AndAlso (k < iHour OrElse k > iHour + jLen - 1) Then
                                    If Define2.InTeach2020(tt).DDHH(iDD)(k).intHOPT(1) < 29 Then
                                        iLL = Define.JUGYO(Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)).CRLT(0).intL
                                    Else
                                        iSS = Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)
                                        For j = 1 To Define.Sentaku(iSS).intCRLTMAX
                                            If Define.Sentaku(iSS).CRLT(j).intT = tt Then
                                                iLL = Define.Sentaku(iSS).CRLT(j).intL
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If Define.Lesson(iLL).intNOCount = 0 Then cnt += 1
                                End If
                            Next
                            ' For example, with flag1 5, four counted lessons elsewhere and jLen
                            ' 2, 4 + 2 > 5 rejects the start.
                            If cnt + jLen > flag1 Then
                                INMDD(iHour).RType = -1
                                GoTo NextHour
                            End If
                        End If
                    End If
                    If tt > 0 Then
                        If Define.Teach(tt).optRENs > 0 Then
                            intREN = Define.Teach(tt).optRENs
                        Else
                            intREN = Define.gintOPTREN
                        End If
                        ' intRENBRK is nonzero only when both the global and the teacher break
                        ' setting are nonzero. While it is zero, runs stop at the gintHiruyasumi
                        ' boundary.
                        intRENBRK = Define.gintOPTRENBRK * Define.Teach(tt).optRENBRK
                        intREN = intREN * -OptRenOnOff
                        If Define.Teach(tt).optRENZOK = 0 AndAlso intREN > 0 AndAlso Define.Lesson(LLt).intNOCount = 0 Then
                            ' Without gintOBIFLG, runs are counted within the day only. With it,
                            ' the wrapped branch counts across day ends.
                            If Not (prin.gintOBIFLG > 0) Then
                                cnt = 0
                                x = iHour
                                y = iHour + jLen - 1
                                If iHour > 0 Then
                                    ' Walks backward from the start. The start itself adds jLen;
                                    ' each earlier busy period with a counted lesson adds 1; a
                                    ' free period or an uncounted lesson ends the walk.
                                    For k = iHour To 1 Step -1
                                        If Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(0) > 0 OrElse k = iHour Then
                                            If Define2.InTeach2020(tt).DDHH(iDD)(k).intHOPT(1) < 29 Then
                                                iLL = Define.JUGYO(Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)).CRLT(0).intL
                                            Else
                                                iSS = Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)
                                                For j = 1 To Define.Sentaku(iSS).intCRLTMAX
                                                    If Define.Sentaku(iSS).CRLT(j).intT = tt Then
                                                        iLL = Define.Sentaku(iSS).CRLT(j).intL
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If k = iHour Then
                                                cnt += jLen
                                            Else
                                                If Define.Lesson(iLL).intNOCount = 0 Then
                                                    cnt += 1
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            Exit For
                                        End If
                                        x = k
                                        ' The walk also ends after counting period gintHiruyasumi
                                        ' + 1 while intRENBRK is zero, so it never enters the
                                        ' earlier half.
                                        If k = Define.gintHiruyasumi + 1 AndAlso intRENBRK = 0 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' A block that straddles the boundary is first judged on the
                                ' backward run. For example, with gintHiruyasumi 4, iHour 3 and
                                ' jLen 3, a busy counted period 2 gives cnt 4; with intREN 3 this
                                ' rejects the start.
                                If intRENBRK = 0 AndAlso iHour <= Define.gintHiruyasumi AndAlso iHour + jLen > Define.gintHiruyasumi + 1 Then
                                    If cnt > intREN AndAlso intREN > 0 Then
                                        INMDD(iHour).RType = -1
                                        GoTo NextHour
                                    End If
                                    ' Otherwise the count restarts with only the part of the block
                                    ' after the boundary. In the example above, 3 + 3 - 4 - 1 = 1,
                                    ' which is period 5 alone.
                                    If iHour + jLen > Define.gintHiruyasumi + 1 Then cnt = iHour + jLen - Define.gintHiruyasumi - 1
                                End If
                                ' The forward walk starts at the period after the block. It is
                                ' skipped for a block ending at the last morning period,
                                ' unless intRENBRK is nonzero.
                                If iHour + jLen <= Define.gintHour AndAlso (Not (iHour + jLen = Define.gintHiruyasumi + 1) OrElse intRENBRK <> 0) Then
                                    ' The forward walk counts busy periods with counted lessons
                                    ' until a gap or an uncounted lesson.
                                    For k = iHour + jLen To Define.gintHour
                                        If Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(0) > 0 Then
                                            If Define2.InTeach2020(tt).DDHH(iDD)(k).intHOPT(1) < 29 Then
                                                iLL = Define.JUGYO(Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)).CRLT(0).intL
                                            Else
                                                iSS = Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)
                                                For j = 1 To Define.Sentaku(iSS).intCRLTMAX
                                                    If Define.Sentaku(iSS).CRLT(j).intT = tt Then
                                                        iLL = Define.Sentaku(iSS).CRLT(j).intL
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If Define.Lesson(iLL).intNOCount = 0 Then
                                                cnt += 1
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                        y = k
                                        ' Period gintHiruyasumi ends the forward walk while
                                        ' intRENBRK is zero.
                                        If k = Define.gintHiruyasumi AndAlso intRENBRK = 0 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' Worked example: intREN 4, gintHiruyasumi 4, block 2-3, counted
                                ' lessons at 1, 4 and 5. The backward walk gives 3, and the
                                ' forward walk adds 4 then stops, so cnt is 4, which is not above
                                ' 4, and the start passes.
                                If cnt > intREN AndAlso intREN > 0 Then
                                    INMDD(iHour).RType = -1
                                    GoTo NextHour
                                End If
                            Else
                                ' Wrapped count. cnt starts at jLen and runs on through the
                                ' forward and then the backward walk, so the two sides are added
                                ' together.
                                cnt = jLen
                                x = iHour + jLen - 1
                                y = iDD
                                ' Each side takes at most intREN - jLen + 1 steps, enough to
                                ' exceed the limit. For example, intREN 3 and jLen 2 give two
                                ' steps, and counted lessons on both sides make cnt 4, above 3.
                                For k = 1 To intREN - jLen + 1
                                    x = x + 1
                                    If x > Define.gintHour Then
                                        x = 1
                                        y = y + 1
                                        If y > Define.gintDay Then y = 1
                                    End If
                                    ' Slots marked sBLK_, sKYUJITU_ or sTOKU_Sys_ in the base
                                    ' timetable are stepped over without counting. Past gintHour
                                    ' the walk moves to period 1 of the next day, and after
                                    ' gintDay it goes back to day 1.
                                    Do While Not (Define.gintKihon.iNM(y, x) <> AIgogo.sBLK_ AndAlso Define.gintKihon.iNM(y, x) <> AIgogo.sKYUJITU_) OrElse Define.gintKihon.iNM(y, x) = AIgogo.sTOKU_Sys_
                                        x = x + 1
                                        If x > Define.gintHour Then
                                            x = 1
                                            y = y + 1
                                            If y > Define.gintDay Then y = 1
                                        End If
                                    Loop
                                    If Define2.InTeach2020(tt).DDHH(y)(x).intNum(0) > 0 OrElse x = iHour AndAlso y = iDD Then
                                        If Define2.InTeach2020(tt).DDHH(y)(x).intHOPT(1) < 29 Then
                                            iLL = Define.JUGYO(Define2.InTeach2020(tt).DDHH(y)(x).intNum(1)).CRLT(0).intL
                                        Else
                                            iSS = Define2.InTeach2020(tt).DDHH(y)(x).intNum(1)
                                            For j = 1 To Define.Sentaku(iSS).intCRLTMAX
                                                If Define.Sentaku(iSS).CRLT(j).intT = tt Then
                                                    iLL = Define.Sentaku(iSS).CRLT(j).intL
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If Define.Lesson(iLL).intNOCount = 0 Then
                                            ' A counted lesson in a Bol62 slot adds 1 when
                                            ' TenaLEVEL is above 1 or the teacher's intKnum(1)
                                            ' differs from knum. Otherwise the walk ends there.
                                            If INM(y)(x).Bol62 Then
                                                If TENAOSI.TenaLEVEL > 1 Then
                                                    cnt += 1
                                                ElseIf Not (Define2.InTeach2020(tt).DDHH(y)(x).intKnum(1) = knum) Then
                                                    cnt += 1
                                                Else
                                                    Exit For
                                                End If
                                            ElseIf x = iHour AndAlso y = iDD Then
                                                cnt += jLen
                                            ElseIf Not INM(y)(x).Bol62 OrElse Not Define2.InTeach2020(tt).DDHH(y)(x).INumFind(CShort(jS)) Then
                                                cnt += 1
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Next
                                ' The backward side mirrors the forward one from the block's
                                ' start. Past period 1 it moves to gintHour of the previous day,
                                ' and before day 1 it goes to gintDay.
                                x = iHour
                                y = iDD
                                For k = 1 To intREN - jLen + 1
                                    x = x - 1
                                    If x < 1 Then
                                        x = Define.gintHour
                                        y = y - 1
                                        If y < 1 Then y = Define.gintDay
                                    End If
                                    Do While Not (Define.gintKihon.iNM(y, x) <> AIgogo.sBLK_ AndAlso Define.gintKihon.iNM(y, x) <> AIgogo.sKYUJITU_) OrElse Define.gintKihon.iNM(y, x) = AIgogo.sTOKU_Sys_
                                        x = x - 1
                                        If x < 1 Then
                                            x = Define.gintHour
                                            y = y - 1
                                            If y < 1 Then y = Define.gintDay
                                        End If
                                    Loop
                                    If Define2.InTeach2020(tt).DDHH(y)(x).intNum(0) > 0 OrElse x = iHour AndAlso y = iDD Then
                                        If Define2.InTeach2020(tt).DDHH(y)(x).intHOPT(1) < 29 Then
                                            iLL = Define.JUGYO(Define2.InTeach2020(tt).DDHH(y)(x).intNum(1)).CRLT(0).intL
                                        Else
                                            iSS = Define2.InTeach2020(tt).DDHH(y)(x).intNum(1)
                                            For j = 1 To Define.Sentaku(iSS).intCRLTMAX
                                                If Define.Sentaku(iSS).CRLT(j).intT = tt Then
                                                    iLL = Define.Sentaku(iSS).CRLT(j).intL
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If Define.Lesson(iLL).intNOCount = 0 Then
                                            If INM(y)(x).Bol62 Then
                                                If TENAOSI.TenaLEVEL > 1 Then
                                                    cnt += 1
                                                ElseIf Not (Define2.InTeach2020(tt).DDHH(y)(x).intKnum(1) = knum) Then
                                                    cnt += 1
                                                Else
                                                    Exit For
                                                End If
                                            ElseIf x = iHour AndAlso y = iDD Then
                                                cnt += jLen
                                            ElseIf Not INM(y)(x).Bol62 OrElse Not Define2.InTeach2020(tt).DDHH(y)(x).INumFind(CShort(jS)) Then
                                                cnt += 1
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Next
                                ' The total of both sides is compared with the same intREN limit
                                ' as in the within-day branch.
                                If cnt > intREN AndAlso intREN > 0 Then
                                    INM(iDD)(iHour).RType = -1
                                    GoTo NextHour
                                End If
                            End If
                        End If
                        ' Free period rule. It applies when the global gintOPT1JKN is on for a
                        ' teacher with opt1JKN 0, or when the teacher has optNJKN. It also
                        ' requires the per-day value to be exactly -1.
                        If (Define.gintOPT1JKN > 0 AndAlso Define.Teach(tt).opt1JKN = 0 OrElse Define.Teach(tt).optNJKN > 0) AndAlso Define.Lesson(LLt).intNOCount = 0 AndAlso Opt1JknOnOff = -1 Then
                            cnt = 0
                            ii = 0
                            For k = 1 To Define.gintHour
                                ' Periods inside the block and periods flagged Bol62 are left out
                                ' of the count.
                                If k <> iHour AndAlso (k < iHour OrElse k > iHour + jLen - 1) AndAlso Not INMDD(k).Bol62 Then
                                    If Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(0) = 0 AndAlso Define.Teach(tt).iOPT.iNM(iDD, k) > 0 Then
                                        ' A free period counts when the teacher's option value is
                                        ' positive, unless it is at least 89 while gintOPT1JKI is
                                        ' not 1; opt1JKin 1 overrides that. For example, 95 is
                                        ' left out and 50 counts.
                                        If Not (Define.Teach(tt).iOPT.iNM(iDD, k) >= 89 AndAlso Define.gintOPT1JKI <> 1) OrElse Define.Teach(tt).opt1JKin = 1 Then
                                            cnt += 1
                                            ' ii counts the qualifying periods up to
                                            ' gintHiruyasumi. When gintHiruyasumi is not positive,
                                            ' it counts those up to period 4.
                                            If k <= Define.gintHiruyasumi OrElse k <= 4 AndAlso Not (Define.gintHiruyasumi > 0) Then ii += 1
                                        End If
                                    Else
                                        If Define2.InTeach2020(tt).DDHH(iDD)(k).intHOPT(1) < 29 Then
                                            iLL = Define.JUGYO(Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)).CRLT(0).intL
                                        Else
                                            iSS = Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)
                                            For j = 1 To Define.Sentaku(iSS).intCRLTMAX
                                                If Define.Sentaku(iSS).CRLT(j).intT = tt Then
                                                    iLL = Define.Sentaku(iSS).CRLT(j).intL
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        ' A busy period whose lesson is not counted, with
                                        ' intNOCount 1, counts as free.
                                        If Define.Lesson(iLL).intNOCount = 1 Then
                                            cnt += 1
                                            If k <= Define.gintHiruyasumi OrElse k <= 4 AndAlso Not (Define.gintHiruyasumi > 0) Then ii += 1
                                        End If
                                    End If
                                End If
                            Next
                            ' The global rule needs cnt of at least gintOPT1JKN; for example, 1
                            ' means at least one free period elsewhere. A positive optNJKN
                            ' replaces it with the teacher's own minimum.
                            If Define.gintOPT1JKN > 0 AndAlso Define.Teach(tt).opt1JKN = 0 AndAlso Not (Define.Teach(tt).optNJKN > 0) Then
                                If Not (cnt > Define.gintOPT1JKN - 1) Then
                                    INMDD(iHour).RType = -1
                                    GoTo NextHour
                                End If
                            ElseIf Define.Teach(tt).optNJKN > 0 Then
                                If Not (cnt > Define.Teach(tt).optNJKN - 1) Then
                                    INMDD(iHour).RType = -1
                                    GoTo NextHour
                                End If
                            End If
                            ' When a GOZEN setting is on and either free period requirement
                            ' applies to this teacher, at least one counted free period must fall
                            ' in the range that ii covers.
                            If Define.gintOPTGOZEN > 0 OrElse Define.Teach(tt).optGOZEN > 0 Then
                                If ii = 0 AndAlso (Not (Define.gintOPT1JKN <= 0 OrElse Define.Teach(tt).opt1JKN > 0) OrElse Define.Teach(tt).optNJKN > 0) Then
                                    INMDD(iHour).RType = -1
                                    GoTo NextHour
                                End If
                            End If
                        End If
                        ' With optONAJ, the teacher may not meet any class of this entry in
                        ' another period of the day. This scan covers every period, including the
                        ' block, and skips Bol62 slots unless TenaLEVEL is above 1.
                        If Define.Teach(tt).optONAJ = 1 AndAlso Define.Lesson(LLt).intNOCount = 0 Then
                            For k = 1 To Define.gintHour
                                If Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not INMDD(k).Bol62) Then
                                    If Define2.InTeach2020(tt).DDHH(iDD)(k).intHOPT(1) < 29 Then
                                        ' A single lesson clashes when some class of this entry
                                        ' has the same first entry in that period and its lesson
                                        ' is counted.
                                        If Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(k).intNum(1) = Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)) AndAlso Not (Define.Lesson(Define.JUGYO(Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)).CRLT(0).intL).intNOCount = 1) Then
                                            INMDD(iHour).RType = -1
                                            GoTo NextHour
                                        End If
                                    Else
                                        iSS = Define2.InTeach2020(tt).DDHH(iDD)(k).intNum(1)
                                        jjnum = Define2.InTeach2020(tt).DDHH(iDD)(k).intJnum(1)
                                        ' A group slot clashes when its JOPT_NoCountOrnot value is
                                        ' not 1, it shares a class with wkJCC, and its teachers
                                        ' include tt. Slots missing from any of the three
                                        ' dictionaries are ignored.
                                        If Define.Sentaku(iSS).JCCdict.ContainsKey(jjnum) AndAlso Define.Sentaku(iSS).JTTdict.ContainsKey(jjnum) AndAlso Define.Sentaku(iSS).JOPT_NoCountOrnot.ContainsKey(jjnum) AndAlso Not (Define.Sentaku(iSS).JOPT_NoCountOrnot(jjnum) = 1) Then
                                            If Array.Exists(Define.Sentaku(iSS).JCCdict(jjnum), Function(cx) wkJCC.Contains(cx)) AndAlso Array.Exists(Define.Sentaku(iSS).JTTdict(jjnum), Function(tx) tx = tt) Then
                                                INMDD(iHour).RType = -1
                                                GoTo NextHour
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Next
' Each GoTo to this label ends the checks for the current start only. Day-wide rejections use Exit
' Sub instead.
NextHour:
        Next iHour

    End Sub

End Module

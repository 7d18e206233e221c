' Judges every possible start hour on day iDD for placing a block of jLen consecutive elements of
' selection SS, and records the outcome in the caller's INM row for that day. In that row, RType
' -1 marks a rejected start hour, BolAR(code) records the reason, and Canremove 1 marks a conflict
' that removing existing entries could clear. For each start hour sHH, a first pass checks every
' element of the block at its target hour against base-timetable, lesson, class, teacher and room
' availability and occupancy. A second pass, run only for start hours that survived, applies
' adjacency, elective-day, same-lesson, ABC-order, daily-maximum, consecutive-period, free-period
' and one-lesson-per-class rules. GoTo DoneLoop abandons the current start hour, while some rules
' flag every hour of the day and leave the Sub at once.
Option Strict Off
Option Explicit On
Partial Module AI2020
    ''' <summary>
    ''' Asks the JIT to inline calls to this Sub; it does not change results.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Friend Sub FCSTHR2020Next(ByVal TenaTeian As TENAOSI.tblTEIAN, ByVal iDD As Integer, _
                           ByVal jLen As Integer, ByRef INM As INMSet()(), ByVal SS As Integer, _
                           ByVal jnum As Short, ByVal knum As Short, ByVal wkJCC() As Integer, ByVal wkJRR() As Integer, ByVal wkJLL() As Integer, ByVal wkJTT() As Integer)

        Dim intTL As Integer
        Dim intFindSS As Integer
        ' Never reassigned, so the comparison with the HOPTsafeRoom result in the room check
        ' succeeds whenever that result is True.
        Dim bolForce As Boolean = True
        Dim sHH As Integer
        Dim iHH As Integer
        Dim tHH As Integer
        Dim t As Integer
        Dim r As Integer
        Dim seir As Integer
        Dim seir2 As Integer
        Dim seir3 As Integer
        Dim seir4 As Integer
        Dim exchg As Integer
        Dim exchg2 As Integer
        Dim iLL As Integer
        Dim tmpKABCList As HashSet(Of Integer)
        Dim iLL2 As Integer
        Dim n As Integer
        Dim x As Integer, y As Integer
        Dim intKoma As Integer
        Dim intzenki As Integer
        Dim tmptHH As Integer
        Dim intHH As Integer
        Dim iiii As Short
        Dim lngLLKK As Integer
        Dim lngHRENsu As Integer
        Dim intKomaKK As Integer
        Dim intRoomKK As Integer
        Dim bolRoomSafeCheck As Boolean
        Dim JCC() As Integer
        Dim JRR() As Integer
        Dim JLL() As Integer
        Dim JTT() As Integer
        ' INMDay refers to the same array as INM(iDD), so every flag written through it lands in
        ' the caller's INM; the multi-day run walk further down reads other days through INM
        ' directly.
        Dim INMDay() As INMSet = INM(iDD)
        ' Counts the ABC-order elements already handled in this call; it keeps the ABC block from
        ' running again once it reaches jLen.
        Dim intABCAdd As Integer = 0

        Dim intRENOnOff As Integer
        ' Each day switch stays -1 unless day options are on (Gint_OPT_DAYS_ONOFF nonzero) and the
        ' day has an entry in the matching dictionary. The MAX and REN limits are later multiplied
        ' by the switch's negation: -1 keeps a limit as configured, 0 turns it into 0, and a
        ' positive entry makes it negative, so the later "> 0" tests skip the rule. Example:
        ' optMAX 5 with -1 stays 5, and with an entry of 1 becomes -5.
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPTREN_ONOFF.TryGetValue(iDD, intRENOnOff) Then intRENOnOff = -1
        Dim intMAXOnOff As Integer
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPTMAX_ONOFF.TryGetValue(iDD, intMAXOnOff) Then intMAXOnOff = -1
        Dim int1JKNOnOff As Integer
        ' Unlike the other two switches, this one is only compared with -1: the free-period rule
        ' runs only when day options are off or the day has no entry here.
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPT1JKN_ONOFF.TryGetValue(iDD, int1JKNOnOff) Then int1JKNOnOff = -1

        ' Each start hour is judged on its own, and every flag written in this iteration goes to
        ' INMDay(sHH), even when the conflict lies at a later target hour of the block.
        For sHH = 1 To Define.gintHour

            ' First pass: element jnum + iHH - 1 would sit at hour sHH + iHH - 1. Example: jnum 4,
            ' jLen 3 and sHH 2 put elements 4, 5 and 6 at hours 2, 3 and 4.
            For iHH = 1 To jLen
                ' Per-element lists in the K dictionaries take precedence. An element without an
                ' entry falls back to the block's lists keyed by jnum, so elements without their
                ' own data share the lists of the first element.
                If Define.Sentaku(SS).KCCdict.ContainsKey(jnum + iHH - 1) Then
                    JCC = Define.Sentaku(SS).KCCdict.Item(jnum + iHH - 1)
                Else
                    JCC = Define.Sentaku(SS).JCCdict.Item(jnum)
                End If
                If Define.Sentaku(SS).KRRdict.ContainsKey(jnum + iHH - 1) Then
                    JRR = Define.Sentaku(SS).KRRdict.Item(jnum + iHH - 1)
                Else
                    JRR = Define.Sentaku(SS).JRRdict.Item(jnum)
                End If
                If Define.Sentaku(SS).KLLdict.ContainsKey(jnum + iHH - 1) Then
                    JLL = Define.Sentaku(SS).KLLdict.Item(jnum + iHH - 1)
                Else
                    JLL = Define.Sentaku(SS).JLLdict.Item(jnum)
                End If
                If Define.Sentaku(SS).KTTdict.ContainsKey(jnum + iHH - 1) Then
                    JTT = Define.Sentaku(SS).KTTdict.Item(jnum + iHH - 1)
                Else
                    JTT = Define.Sentaku(SS).JTTdict.Item(jnum)
                End If
                ' Checks run only when the element index jnum + iHH - 1 is at least 1.
                If jnum + iHH - 2 > -1 Then
                    ' tHH is the period that this element would occupy.
                    tHH = sHH + iHH - 1
                    ' A block running past the last period cannot start here. Example: gintHour 6,
                    ' sHH 5 and jLen 3 give tHH 7 at iHH 3, so start 5 is rejected with code 99.
                    If tHH > Define.gintHour Then
                        INMDay(sHH).RType = -1
                        INMDay(sHH).BolAR(99) = True

                        GoTo DoneLoop
                    End If
                    '禁止情報
                    If Not (Define.gintKihon.iNM(iDD, tHH) <> 0 AndAlso Define.gintKihon.iNM(iDD, tHH) <> 17) OrElse Define.gintKihon.iNM(iDD, tHH) = 57 Then
                        ' Reached when the base timetable value for this day and target hour is 0
                        ' or 17, or equals 57; no element may sit there, so the start is rejected
                        ' outright.
                        INMDay(sHH).RType = -1
                        INMDay(sHH).BolAR(99) = True

                        GoTo DoneLoop
                    End If
                    If tHH > Define.gintHour Then
                        INMDay(sHH).RType = -1
                        INMDay(sHH).BolAR(99) = True

                        GoTo DoneLoop
                    End If
                    'クラス
                    If Not Array.TrueForAll(JLL, Function(lx) Define.Lesson(lx).iOPT.iNM(iDD, tHH) <> 0) Then
                        ' Some lesson of the element has option value 0 at this period. This
                        ' rejects with code 11 but does not jump to DoneLoop, so later checks
                        ' still run and may add further reasons.
                        INMDay(sHH).RType = -1
                        INMDay(sHH).BolAR(11) = True
                    End If

                    ' A class with option value 0 at the target hour is a hard rejection (code
                    ' 99); otherwise the class's existing occupancy at that hour is classified
                    ' below.
                    For Each cls As Integer In JCC
                        If Define.Class_Renamed(cls).iOPT.iNM(iDD, tHH) = 0 Then
                            INMDay(sHH).RType = -1
                            INMDay(sHH).BolAR(99) = True

                            GoTo DoneLoop
                        End If
                        With Define2.InClass2020(cls).DDHH(iDD)(tHH)
                            ' intNum(0) is the number of entries already in the slot; only the
                            ' first entry, intNum(1), and its kind code, intHOPT(1), are examined.
                            If .intNum(0) > 0 Then
                                ' When fTeachMASKCheck returns 0, the conflict is judged by the
                                ' kind of the existing entry; any other result rejects outright
                                ' with code 52.
                                If AIgogo.fTeachMASKCheck(.intNum(1), .intHOPT(1), 0) = 0 Then
                                    ' Kinds 20-23 and 40-43 count as fixed (hard rejection, code
                                    ' 25). Kinds 30-33 and 10-13 only mark the start as placeable
                                    ' after removal (Canremove 1, codes 27 and 20). Other kind
                                    ' codes leave the start untouched.
                                    Select Case .intHOPT(1)
                                        Case 20, 21, 22, 23, 40, 41, 42, 43
                                            INMDay(sHH).RType = -1
                                            INMDay(sHH).BolAR(25) = True
                                        Case 30, 31, 32, 33
                                            ' The removable marks are withheld when the start hour
                                            ' already carries Bol62 or Bol63.
                                            If Not INMDay(sHH).Bol62 AndAlso Not INMDay(sHH).Bol63 Then
                                                INMDay(sHH).Canremove = 1
                                                INMDay(sHH).BolAR(27) = True
                                            End If
                                        Case 10, 11, 12, 13
                                            If Not INMDay(sHH).Bol62 AndAlso Not INMDay(sHH).Bol63 Then
                                                INMDay(sHH).Canremove = 1
                                                INMDay(sHH).BolAR(20) = True
                                            End If
                                    End Select
                                Else
                                    INMDay(sHH).RType = -1
                                    INMDay(sHH).BolAR(52) = True

                                    GoTo DoneLoop
                                End If
                            End If
                        End With
                    Next

                    'Teach
                    For Each t In JTT
                        ' Teacher numbers of 0 or less are skipped, both for occupancy and for the
                        ' option test below.
                        If t > 0 Then
                            With Define2.InTeach2020(t).DDHH(iDD)(tHH)
                                If .intNum(0) > 0 Then
                                    ' A slot where INumFind(SS) is False, or whose kind is 29 or
                                    ' below, is judged by kind as in the class check, using code
                                    ' 22 for kinds 10-13. Here Bol62 and Bol63 do not suppress the
                                    ' removable marks.
                                    If Not .INumFind(SS) OrElse Not .intHOPT(1) > 29 Then
                                        Select Case .intHOPT(1)
                                            Case 20, 21, 22, 23, 40, 41, 42, 43
                                                INMDay(sHH).RType = -1
                                                INMDay(sHH).BolAR(25) = True
                                            Case 30, 31, 32, 33
                                                INMDay(sHH).Canremove = 1
                                                INMDay(sHH).BolAR(27) = True
                                            Case 10, 11, 12, 13
                                                INMDay(sHH).Canremove = 1
                                                INMDay(sHH).BolAR(22) = True
                                        End Select
                                    ' The teacher already holds selection SS here with a kind
                                    ' above 29. Unless the target hour tHH (not sHH) carries
                                    ' Bol62, the start is rejected with Bol63 set in place of a
                                    ' BolAR code.
                                    ElseIf .intHOPT(1) > 29 AndAlso Not INMDay(tHH).Bol62 Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).Bol63 = True
                                    End If
                                End If
                            End With
                            ' A teacher option value above 89 at the target hour is a hard
                            ' rejection (code 10).
                            If Define.Teach(t).iOPT.iNM(iDD, tHH) > 89 Then
                                INMDay(sHH).RType = -1
                                INMDay(sHH).BolAR(10) = True

                                GoTo DoneLoop
                            End If
                        End If
                    Next

                    'Room
                    For Each r In JRR
                        If r > 0 Then
                            ' intRoomKK is the amount this element adds to room r, looked up by
                            ' element index; it is compared with the room capacity intLEN below.
                            intRoomKK = Define.Sentaku(SS).DiciRR_Renamed(r)(jnum + iHH - 1)
                            With Define2.InRoom2020(r).DDHH(iDD)(tHH)
                                If .intNum(0) <> 0 Then
                                    ' The capacity test runs only when no class of the element has
                                    ' the same first entry at this hour as the room; if one does,
                                    ' Bol21 is left as it is.
                                    If Array.TrueForAll(JCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(tHH).intNum(1) <> Define2.InRoom2020(r).DDHH(iDD)(tHH).intNum(1)) Then
                                        ' Bol21 is set when the current use plus this element's
                                        ' need exceeds intLEN, or when the room is already at or
                                        ' above intLEN. Example: intLEN 3, intNum(0) 2 and
                                        ' intRoomKK 2 give 4 > 3.
                                        If .intNum(0) + intRoomKK > Define.Room(r).intLEN OrElse Not .intNum(0) < Define.Room(r).intLEN Then
                                            INMDay(sHH).Bol21 = True
                                        End If
                                    End If
                                End If
                                ' Bol21 is read as it stands on INMDay(sHH), so a value set for an
                                ' earlier element or room of this start also leads here. With
                                ' gintOSIDASIRoom 1, HOPTsafeRoom decides the outcome from the
                                ' capacity and this element's need.
                                If INMDay(sHH).Bol21 AndAlso Define.gintOSIDASIRoom = 1 Then
                                    bolRoomSafeCheck = .HOPTsafeRoom(Define.Room(r).intLEN, intRoomKK)

                                    ' A False result turns the overflow into a hard rejection with
                                    ' code 25.
                                    If Not bolRoomSafeCheck Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(25) = True
                                    ElseIf bolRoomSafeCheck = bolForce Then
                                        INMDay(sHH).Bol21 = False
                                        INMDay(sHH).Canremove = 1
                                        INMDay(sHH).BolAR(24) = True
                                    End If
                                End If
                            End With
                            ' A room option value of 0 at the target hour rejects outright (code
                            ' 99).
                            If Define.Room(r).iOPT.iNM(iDD, tHH) = 0 Then
                                INMDay(sHH).RType = -1
                                INMDay(sHH).BolAR(99) = True

                                GoTo DoneLoop
                            End If
                        End If
                    Next
                End If
            Next

            ' Second pass, only for start hours whose RType is not -1 by now. From here on the
            ' block-wide lists wkJTT, wkJCC and wkJLL from the caller are used, not the
            ' per-element lists.
            If INMDay(sHH).RType <> -1 Then

                ' Teacher adjacency rule: a lesson of the same teacher with one of the block's
                ' classes directly before or after the block rejects the start. Code 38 applies
                ' under the global or teacher TCLSRen option, and code 43 under the teacher's
                ' optGakunen.
                For Each t In wkJTT
                    If Define.gintTCLSRen > 0 OrElse Define.Teach(t).optTCLSRen > 0 OrElse Define.Teach(t).optGakunen > 0 Then
                        ' The period before the block is examined only when it exists and is not
                        ' gintHiruyasumi, so that boundary breaks adjacency. Example:
                        ' gintHiruyasumi 4 with sHH 5 skips the look-back to period 4.
                        If sHH > 1 AndAlso sHH - 1 <> Define.gintHiruyasumi Then
                            'From→前に
                            If Define2.InTeach2020(t).DDHH(iDD)(sHH - 1).intNum(0) > 0 Then
                                ' Neighbouring periods marked Bol62 are ignored unless
                                ' TENAOSI.TenaLEVEL is above 1.
                                If TENAOSI.TenaLEVEL > 1 OrElse INMDay(sHH - 1).Bol62 = False Then
                                    Select Case Define2.InTeach2020(t).DDHH(iDD)(sHH - 1).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            ' A regular entry is shared with the block when some
                                            ' class in wkJCC has the same first entry at that hour
                                            ' as the teacher.
                                            If (Define.gintTCLSRen > 0 OrElse Define.Teach(t).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(sHH - 1).intNum(1) = Define2.InTeach2020(t).DDHH(iDD)(sHH - 1).intNum(1)) Then
                                                INMDay(sHH).RType = -1
                                                INMDay(sHH).BolAR(38) = True

                                                GoTo DoneLoop
                                            End If
                                            If Define.Teach(t).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(sHH - 1).intNum(1) = Define2.InTeach2020(t).DDHH(iDD)(sHH - 1).intNum(1)) Then
                                                INMDay(sHH).RType = -1
                                                INMDay(sHH).BolAR(43) = True

                                                GoTo DoneLoop
                                            End If
                                        ' Selection kinds are matched through the selection's own
                                        ' class and teacher lists, not through the class slots.
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            ' For a selection entry, intNum(1) is the selection
                                            ' number and intJnum(1) is its element index.
                                            seir = Define2.InTeach2020(t).DDHH(iDD)(sHH - 1).intNum(1)
                                            seir2 = Define2.InTeach2020(t).DDHH(iDD)(sHH - 1).intJnum(1)

                                            ' A neighbouring selection only triggers the rule when
                                            ' it is not CannotIn and its teacher list for that
                                            ' element lists teacher t.
                                            If Not Define.Sentaku(seir).CannotIn AndAlso Define.Sentaku(seir).JTTdict.ContainsKey(seir2) _
                                       AndAlso Array.Exists(Define.Sentaku(seir).JTTdict.Item(seir2), Function(tx) tx = t) _
                                       Then
                                                ' Any overlap between the block's classes and that
                                                ' element's class list triggers the rule.
                                                If (Define.gintTCLSRen > 0 OrElse Define.Teach(t).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(seir).JCCdict(seir2).Contains(cx)) Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(38) = True

                                                    GoTo DoneLoop
                                                End If
                                                If Define.Teach(t).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(seir).JCCdict(seir2).Contains(cx)) Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(43) = True

                                                    GoTo DoneLoop
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                        ' The period after the block is sHH + jLen + jnum - knum; when knum equals
                        ' jnum this is sHH + jLen, the first period after the block. Example: sHH
                        ' 3, jLen 2 and jnum = knum give period 5. It is skipped when it lies past
                        ' the day or is the first period after gintHiruyasumi.
                        If sHH + jLen + jnum - knum <= Define.gintHour AndAlso sHH + jLen + jnum - knum <> Define.gintHiruyasumi + 1 Then
                            'From→後ろに
                            If Define2.InTeach2020(t).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(0) > 0 Then
                                If TENAOSI.TenaLEVEL > 1 OrElse INMDay(sHH + jLen + jnum - knum).Bol62 = False Then
                                    Select Case Define2.InTeach2020(t).DDHH(iDD)(sHH + jLen + jnum - knum).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            ' Same regular-entry test as the look-back, applied to
                                            ' the period after the block.
                                            If (Define.gintTCLSRen > 0 OrElse Define.Teach(t).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1) = Define2.InTeach2020(t).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1)) Then
                                                INMDay(sHH).RType = -1
                                                INMDay(sHH).BolAR(38) = True

                                                GoTo DoneLoop
                                            End If
                                            If Define.Teach(t).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1) = Define2.InTeach2020(t).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1)) Then
                                                INMDay(sHH).RType = -1
                                                INMDay(sHH).BolAR(43) = True

                                                GoTo DoneLoop
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            seir = Define2.InTeach2020(t).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1)
                                            seir2 = Define2.InTeach2020(t).DDHH(iDD)(sHH + jLen + jnum - knum).intJnum(1)
                                            ' Same selection test as the look-back, applied to the
                                            ' period after the block.
                                            If (Not Define.Sentaku(seir).CannotIn) AndAlso Define.Sentaku(seir).JTTdict.ContainsKey(seir2) AndAlso Array.Exists(Define.Sentaku(seir).JTTdict.Item(seir2), Function(tx) tx = t) Then
                                                If (Define.gintTCLSRen > 0 OrElse Define.Teach(t).optTCLSRen > 0) AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(seir).JCCdict(seir2).Contains(cx)) Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(38) = True

                                                    GoTo DoneLoop
                                                End If
                                                If Define.Teach(t).optGakunen > 0 AndAlso Array.Exists(wkJCC, Function(cx) Define.Sentaku(seir).JCCdict(seir2).Contains(cx)) Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(43) = True

                                                    GoTo DoneLoop
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                    End If
                Next
                ' Class adjacency rule (gintNoTndm): for each class of the block, the periods
                ' directly before and after the block must not hold a related lesson; a match
                ' rejects the start with code 42. The boundary and Bol62 handling is the same as
                ' in the teacher rule.
                If Define.gintNoTndm > 0 Then
                    For Each exchg In wkJCC
                        If sHH > 1 AndAlso sHH - 1 <> Define.gintHiruyasumi Then
                            'From→前に
                            If Define2.InClass2020(exchg).DDHH(iDD)(sHH - 1).intNum(0) > 0 Then
                                If TENAOSI.TenaLEVEL > 1 OrElse INMDay(sHH - 1).Bol62 = False Then
                                    Select Case Define2.InClass2020(exchg).DDHH(iDD)(sHH - 1).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            ' For a regular entry, the lesson is
                                            ' JUGYO(intNum(1)).CRLT(0).intL. It matches when its
                                            ' strZoku2 is not empty and equals the strZoku2 of
                                            ' some lesson in wkJLL.
                                            If Define.Lesson(Define.JUGYO(Define2.InClass2020(exchg).DDHH(iDD)(sHH - 1).intNum(1)).CRLT(0).intL).strZoku2 <> "" AndAlso Array.Exists(wkJLL, Function(lx) Define.Lesson(lx).strZoku2 = Define.Lesson(Define.JUGYO(Define2.InClass2020(exchg).DDHH(iDD)(sHH - 1).intNum(1)).CRLT(0).intL).strZoku2) Then
                                                If TENAOSI.TenaLEVEL > 1 OrElse Not INMDay(sHH - 1).Bol62 Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(42) = True

                                                    GoTo DoneLoop
                                                End If
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            seir = Define2.InClass2020(exchg).DDHH(iDD)(sHH - 1).intNum(1)
                                            seir2 = Define2.InClass2020(exchg).DDHH(iDD)(sHH - 1).intJnum(1)

                                            ' A neighbouring selection element counts only if its
                                            ' class list holds this class, its element index is at
                                            ' most the selection's numMAX, and its lesson list
                                            ' shares a lesson with wkJLL.
                                            If Define.Sentaku(seir).JCCdict.ContainsKey(seir2) AndAlso
                                            Array.Exists(Define.Sentaku(seir).JCCdict.Item(seir2), Function(cx) cx = exchg) Then
                                                If seir2 <= Define.Sentaku(seir).numMAX Then
                                                    If Define.Sentaku(seir).JLLdict.ContainsKey(seir2) AndAlso Array.Exists(Define.Sentaku(seir).JLLdict.Item(seir2), Function(lx) wkJLL.Contains(lx)) Then
                                                        INMDay(sHH).RType = -1
                                                        INMDay(sHH).BolAR(42) = True

                                                        GoTo DoneLoop
                                                    End If
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                        If sHH + jLen + jnum - knum <= Define.gintHour AndAlso sHH + jLen + jnum - knum <> Define.gintHiruyasumi + 1 Then
                            'From→後ろに
                            If Define2.InClass2020(exchg).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(0) > 0 Then
                                If TENAOSI.TenaLEVEL > 1 OrElse INMDay(sHH + jLen + jnum - knum).Bol62 = False Then
                                    Select Case Define2.InClass2020(exchg).DDHH(iDD)(sHH + jLen + jnum - knum).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            ' Same strZoku2 test, applied to the period after the
                                            ' block.
                                            If Define.Lesson(Define.JUGYO(Define2.InClass2020(exchg).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1)).CRLT(0).intL).strZoku2 <> "" AndAlso Array.Exists(wkJLL, Function(lx) Define.Lesson(lx).strZoku2 = Define.Lesson(Define.JUGYO(Define2.InClass2020(exchg).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1)).CRLT(0).intL).strZoku2) Then
                                                If TENAOSI.TenaLEVEL > 1 OrElse Not INMDay(sHH + jLen + jnum - knum).Bol62 Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(42) = True

                                                    GoTo DoneLoop
                                                End If
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            seir = Define2.InClass2020(exchg).DDHH(iDD)(sHH + jLen + jnum - knum).intNum(1)
                                            seir2 = Define2.InClass2020(exchg).DDHH(iDD)(sHH + jLen + jnum - knum).intJnum(1)

                                            ' Same selection-element test, applied to the period
                                            ' after the block.
                                            If Define.Sentaku(seir).JCCdict.ContainsKey(seir2) AndAlso Array.Exists(Define.Sentaku(seir).JCCdict.Item(seir2), Function(cx) cx = exchg) Then
                                                If seir2 <= Define.Sentaku(seir).numMAX Then
                                                    If Define.Sentaku(seir).JLLdict.ContainsKey(seir2) AndAlso Array.Exists(Define.Sentaku(seir).JLLdict.Item(seir2), Function(lx) wkJLL.Contains(lx)) Then
                                                        INMDay(sHH).RType = -1
                                                        INMDay(sHH).BolAR(42) = True

                                                        GoTo DoneLoop
                                                    End If
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                    Next
                End If

                ' For selections whose numMAX is 2, fLLDaysRunAR checks the whole day using the
                ' plan's intNum and intSJ. A result of 37 rejects every hour with code 37 and ends
                ' the Sub, so no later start hour is examined; any other result continues.
                If Define.Sentaku(SS).numMAX = 2 Then
                    Select Case AIgogo.fLLDaysRunAR(wkJLL, wkJCC, iDD, jnum, TenaTeian.intNum, TenaTeian.intSJ)
                        Case 0
                        Case 37
                            For tmptHH = 1 To Define.gintHour
                                INMDay(tmptHH).RType = -1
                                INMDay(tmptHH).BolAR(37) = True
                            Next
                            Exit Sub
                    End Select
                End If

                ' Runs only for a start after gintHiruyasumi when the block does not cover numMAX
                ' elements. A result of 40 from fLL2NoAfterNoonS rejects this start. Example:
                ' numMAX 3, jLen 2, gintHiruyasumi 4 and sHH 5 run the check; jLen 3 would not.
                If Define.Sentaku(SS).numMAX >= 2 AndAlso sHH > Define.gintHiruyasumi AndAlso Not Define.Sentaku(SS).numMAX = jLen Then
                    Select Case AIgogo.fLL2NoAfterNoonS(SS, wkJLL, jnum)
                        Case 0
                        Case 40
                            INMDay(sHH).RType = -1
                            INMDay(sHH).BolAR(40) = True

                            GoTo DoneLoop
                    End Select
                End If

                ' Same-lesson rules (gintONAJI): each lesson of the block is compared with what
                ' the block's classes already hold on this day.
                If Define.gintONAJI > 0 Then
                    For Each iLL In wkJLL
                        ' Lessons with int2PerDay 1 are left to fLLPerDaysS per class. Results 30
                        ' and 36 reject only this start hour (code 36); 0, 23 and other values
                        ' pass.
                        If Define.Lesson(iLL).int2PerDay = 1 Then
                            For Each exchg In wkJCC
                                Select Case AIgogo.fLLPerDaysS(SS, iLL, exchg, iDD, sHH, jnum, 0)
                                    Case 0
                                    Case 23
                                    Case 30, 36
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(36) = True

                                        GoTo DoneLoop
                                End Select
                            Next
                        Else
                            ' Otherwise every entry of every period of the day is scanned for each
                            ' class. A hit rejects all hours with code 30 and ends the Sub, since
                            ' the clash does not depend on the start hour.
                            For Each exchg In wkJCC
                                For iHH = 1 To Define.gintHour
                                    ' seir remembers the last selection seen in this period, so
                                    ' consecutive entries of the same selection are examined once;
                                    ' it is reset for each period.
                                    seir = 0
                                    If Define2.InClass2020(exchg).DDHH(iDD)(iHH).intNum(0) > 0 Then
                                        For n = 1 To Define2.InClass2020(exchg).DDHH(iDD)(iHH).intNum(0)
                                            ' Regular entries (kind below 29) count only when
                                            ' gintONAJIJS is 0, and they match when their lesson
                                            ' equals iLL.
                                            If Define2.InClass2020(exchg).DDHH(iDD)(iHH).intHOPT(n) < 29 Then
                                                If Define.gintONAJIJS = 0 Then
                                                    If Define.JUGYO(Define2.InClass2020(exchg).DDHH(iDD)(iHH).intNum(n)).CRLT(0).intL = iLL Then
                                                        For tmptHH = 1 To Define.gintHour
                                                            INMDay(tmptHH).RType = -1
                                                            INMDay(tmptHH).BolAR(30) = True
                                                        Next
                                                        Exit Sub
                                                    End If
                                                End If
                                            Else
                                                If seir <> Define2.InClass2020(exchg).DDHH(iDD)(iHH).intNum(n) Then
                                                    seir = Define2.InClass2020(exchg).DDHH(iDD)(iHH).intNum(n)
                                                    ' A selection entry counts when its element's lesson
                                                    ' list contains iLL and it is not the very element
                                                    ' being placed (selection SS, element jnum). With
                                                    ' gintONAJIJSEN 1, only entries of SS itself reject;
                                                    ' otherwise any selection rejects.
                                                    If Array.Exists(Define.Sentaku(seir).JLLdict.Item(Define2.InClass2020(exchg).DDHH(iDD)(iHH).intJnum(n)), Function(lx) lx = iLL) _
                                                            AndAlso (seir <> SS OrElse Define2.InClass2020(exchg).DDHH(iDD)(iHH).intJnum(n) <> jnum) Then
                                                        If Define.gintONAJIJSEN = 1 Then
                                                            If seir = SS Then
                                                                For tmptHH = 1 To Define.gintHour
                                                                    INMDay(tmptHH).RType = -1
                                                                    INMDay(tmptHH).BolAR(30) = True
                                                                Next

                                                                Exit Sub
                                                            End If
                                                        Else
                                                            '同じ科目が混在
                                                            For tmptHH = 1 To Define.gintHour
                                                                INMDay(tmptHH).RType = -1
                                                                INMDay(tmptHH).BolAR(30) = True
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
                End If

                'ＡＢＣ年順開講
                If Define.gintABC = 1 AndAlso intABCAdd < jLen AndAlso Define.Sentaku(SS).KABCdictLL.Count > 0 Then
                    ' ABC order (gintABC 1) runs at most once per call, because intABCAdd rises
                    ' from 0 to jLen here and the guard then fails. Example: jLen 2 runs it only
                    ' for the first start hour that gets this far; its rejections cover the whole
                    ' day anyway.
                    For iiii = 1 To jLen
                        intABCAdd = intABCAdd + 1
                        For Each exchg2 In wkJCC
                            ' Only elements with an entry in KABCdictLL have a lesson set, and
                            ' that set is loaded into tmpKABCList.
                            If Define.Sentaku(SS).KABCdictLL.ContainsKey(jnum + iiii - 1) _
                            AndAlso Define.Sentaku(SS).KABCdictLL.TryGetValue(jnum + iiii - 1, tmpKABCList) Then
                                ' Every occupied, non-Bol62 period of the class on this day is
                                ' inspected entry by entry.
                                For intHH = 1 To Define.gintHour
                                    If Define2.InClass2020(exchg2).DDHH(iDD)(intHH).intNum(0) > 0 Then
                                        If INMDay(intHH).Bol62 = False Then
                                            For n = 1 To Define2.InClass2020(exchg2).DDHH(iDD)(intHH).intNum(0)
                                                seir4 = Define2.InClass2020(exchg2).DDHH(iDD)(intHH).intNum(n)
                                                Select Case Define2.InClass2020(exchg2).DDHH(iDD)(intHH).intHOPT(n)
                                                    Case 10, 11, 12, 13, 20, 21, 22, 23

                                                        ' A regular entry's lesson found in the set rejects
                                                        ' all hours with code 31 and ends the Sub.
                                                        seir3 = Define.JUGYO(seir4).CRLT(0).intL
                                                        If tmpKABCList.Contains(seir3) Then
                                                            For tmptHH = 1 To Define.gintHour
                                                                INMDay(tmptHH).RType = -1
                                                                INMDay(tmptHH).BolAR(31) = True
                                                            Next
                                                            Exit Sub
                                                        End If
                                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                                        ' A selection entry whose element lists any lesson
                                                        ' of the set rejects all hours with code 31 and ends
                                                        ' the Sub.
                                                        If Array.Exists(Define.Sentaku(seir4).JLLdict.Item(Define2.InClass2020(exchg2).DDHH(iDD)(intHH).intJnum(n)), Function(lx) tmpKABCList.Contains(lx)) Then
                                                            For tmptHH = 1 To Define.gintHour
                                                                INMDay(tmptHH).RType = -1
                                                                INMDay(tmptHH).BolAR(31) = True
                                                            Next
                                                            Exit Sub
                                                        End If
                                                End Select
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    Next
                End If

                'teach
                For Each t In wkJTT
                    ' Teacher load rules run for each teacher of the block and for each lesson
                    ' that DicTTandLL(t) gives for this selection.
                    For Each iLL In Define.Sentaku(SS).DicTTandLL(t)
                        ' The daily maximum is the teacher's optMAX, or gintOPTMAX when optMAX is
                        ' 0 or less, scaled by the day switch.
                        lngLLKK = Define.Teach(t).optMAX
                        If lngLLKK <= 0 Then
                            lngLLKK = Define.gintOPTMAX
                        End If
                        lngLLKK = lngLLKK * (-intMAXOnOff)

                        If t > 0 Then
                            ' Skipped for teachers whose strZoku5 is 非常勤, when the limit is not
                            ' positive, and for lessons whose intNOCount is not 0.
                            If Define.Teach(t).strZoku5 <> "非常勤" AndAlso lngLLKK > 0 AndAlso Define.Lesson(iLL).intNOCount = 0 Then
                                intKoma = 0
                                ' Counts the teacher's occupied periods outside the block that
                                ' hold a counted lesson (intNOCount 0) and are not Bol62.
                                For iHH = 1 To Define.gintHour

                                    With Define2.InTeach2020(t).DDHH(iDD)(iHH)

                                        If .intNum(0) > 0 AndAlso (iHH < sHH OrElse iHH > sHH + jLen - 1) Then
                                            ' Finding an entry's lesson: regular kinds (below 29)
                                            ' take JUGYO(intNum(1)).CRLT(0).intL, and selection
                                            ' kinds search CRLT rows 1 to intCRLTMAX for teacher
                                            ' t. If no row matches, intTL keeps its earlier value.
                                            If .intHOPT(1) < 29 Then
                                                intTL = Define.JUGYO(.intNum(1)).CRLT(0).intL
                                            Else
                                                seir = .intNum(1)

                                                For iLL2 = 1 To Define.Sentaku(seir).intCRLTMAX
                                                    If Define.Sentaku(seir).CRLT(iLL2).intT = t Then
                                                        intTL = Define.Sentaku(seir).CRLT(iLL2).intL
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If Define.Lesson(intTL).intNOCount = 0 Then
                                                If Not INMDay(iHH).Bol62 Then
                                                    intKoma = intKoma + 1
                                                End If
                                            End If
                                        End If
                                    End With
                                Next

                                ' Example: limit 5, four other counted periods and jLen 2 give 6 >
                                ' 5, so the start is rejected with code 32.
                                If intKoma + jLen > lngLLKK Then
                                    INMDay(sHH).RType = -1
                                    INMDay(sHH).BolAR(32) = True

                                    GoTo DoneLoop
                                End If
                            End If
                        End If
                        If t > 0 Then
                            ' The consecutive-period limit is optRENs when positive, otherwise
                            ' gintOPTREN, scaled by the day switch.
                            If Define.Teach(t).optRENs > 0 Then
                                lngHRENsu = Define.Teach(t).optRENs
                            Else
                                lngHRENsu = Define.gintOPTREN
                            End If
                            ' intKomaKK is nonzero only when both gintOPTRENBRK and the teacher's
                            ' optRENBRK are nonzero. While it is 0, runs are cut at the
                            ' gintHiruyasumi boundary.
                            intKomaKK = Define.gintOPTRENBRK * Define.Teach(t).optRENBRK

                            lngHRENsu = lngHRENsu * (-intRENOnOff)

                            ' Skipped when optRENZOK is nonzero, when the limit is not positive,
                            ' or for lessons that are not counted.
                            If Define.Teach(t).optRENZOK = 0 AndAlso lngHRENsu > 0 AndAlso Define.Lesson(iLL).intNOCount = 0 Then

                                ' With prin.gintOBIFLG 0 or less, the run is measured within this
                                ' day; otherwise the Else branch follows it across day ends.
                                If Not prin.gintOBIFLG > 0 Then

                                    intKoma = 0
                                    x = sHH
                                    y = sHH + jLen - 1
                                    ' A block that starts right after a cutting boundary needs no
                                    ' backward walk, because the run begins with the block itself.
                                    If Define.gintHiruyasumi > 0 AndAlso sHH = Define.gintHiruyasumi + 1 AndAlso intKomaKK = 0 Then
                                        intKoma = jLen
                                    ElseIf sHH > 0 Then
                                        'From→前に
                                        For iHH = sHH To 1 Step -1
                                            ' Backward walk from sHH: sHH adds jLen, and each
                                            ' earlier occupied period with a counted lesson adds
                                            ' 1. A Bol62 period neither adds nor stops the walk,
                                            ' while an empty period or an uncounted lesson ends
                                            ' it.
                                            With Define2.InTeach2020(t).DDHH(iDD)(iHH)
                                                If .intNum(0) > 0 OrElse iHH = sHH Then
                                                    If .intHOPT(1) < 29 Then
                                                        intTL = Define.JUGYO(.intNum(1)).CRLT(0).intL
                                                    Else
                                                        seir = .intNum(1)

                                                        For iLL2 = 1 To Define.Sentaku(seir).intCRLTMAX
                                                            If Define.Sentaku(seir).CRLT(iLL2).intT = t Then
                                                                intTL = Define.Sentaku(seir).CRLT(iLL2).intL
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                    If iHH = sHH OrElse Define.Lesson(intTL).intNOCount = 0 Then
                                                        If iHH = sHH Then
                                                            intKoma = intKoma + jLen
                                                        ElseIf Not INMDay(iHH).Bol62 Then
                                                            intKoma = intKoma + 1
                                                        End If
                                                    Else
                                                        Exit For
                                                    End If
                                                Else
                                                    Exit For
                                                End If

                                                x = iHH
                                                ' When the boundary cuts runs, the walk stops after
                                                ' period gintHiruyasumi + 1.
                                                If iHH = Define.gintHiruyasumi + 1 AndAlso (intKomaKK = 0 OrElse Define.Teach(t).optRENBRK = 0) Then
                                                    Exit For
                                                End If
                                            End With
                                        Next
                                    End If

                                    ' For a block straddling a cutting boundary, the run counted
                                    ' so far is tested now (code 33, without leaving this start).
                                    ' intKoma then restarts with the block's periods after the
                                    ' boundary. Example: gintHiruyasumi 4, sHH 3 and jLen 4 cover
                                    ' periods 3 to 6, and intKoma becomes 3 + 4 - 4 - 1 = 2.
                                    If intKomaKK = 0 AndAlso sHH <= Define.gintHiruyasumi AndAlso sHH + jLen - 1 > Define.gintHiruyasumi + 1 Then
                                        If intKoma > lngHRENsu AndAlso lngHRENsu > 0 Then
                                            INMDay(sHH).BolAR(33) = True
                                            INMDay(sHH).RType = -1
                                        End If
                                        If sHH <= Define.gintHiruyasumi AndAlso sHH - Define.gintHiruyasumi + jLen > 1 Then
                                            intKoma = sHH + jLen - Define.gintHiruyasumi - 1
                                        End If
                                    End If
                                    ' A block ending exactly at a cutting boundary needs no
                                    ' forward walk; otherwise the walk runs only when the block
                                    ' ends within the day.
                                    If Define.gintHiruyasumi > 0 AndAlso sHH <= Define.gintHiruyasumi AndAlso sHH + jLen = Define.gintHiruyasumi + 1 AndAlso intKomaKK = 0 Then

                                    ElseIf Not sHH + jLen > Define.gintHour Then
                                        'To→後ろに
                                        For iHH = sHH + jLen To Define.gintHour
                                            ' Forward walk from the period after the block: each
                                            ' occupied period with a counted lesson and no Bol62
                                            ' adds 1. An empty period, an uncounted lesson or a
                                            ' Bol62 period ends it.
                                            If Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(0) > 0 Then
                                                If Define2.InTeach2020(t).DDHH(iDD)(iHH).intHOPT(1) < 29 Then
                                                    intTL = Define.JUGYO(Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)).CRLT(0).intL
                                                Else
                                                    seir = Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)

                                                    For iLL2 = 1 To Define.Sentaku(seir).intCRLTMAX
                                                        If Define.Sentaku(seir).CRLT(iLL2).intT = t Then
                                                            intTL = Define.Sentaku(seir).CRLT(iLL2).intL
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                ' The walk also ends at the teacher re-placement
                                                ' source slot when TeachTeNaMode is 2 and gintSIKO
                                                ' is 1.
                                                If TENAOSI.TeachTeNaMode = 2 AndAlso Define.gintSIKO = 1 _
                                        AndAlso TENAOSI.TEACHTeNA.intSDD = iDD AndAlso TENAOSI.TEACHTeNA.intSHH = iHH Then
                                                    Exit For
                                                End If
                                                If Define.Lesson(intTL).intNOCount = 0 Then
                                                    If INMDay(iHH).Bol62 = False Then
                                                        intKoma = intKoma + 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Else
                                                    Exit For
                                                End If

                                            Else
                                                Exit For
                                            End If
                                            y = iHH
                                            ' When the boundary cuts runs, the walk stops after
                                            ' period gintHiruyasumi.
                                            If iHH = Define.gintHiruyasumi AndAlso (intKomaKK = 0 OrElse Define.Teach(t).optRENBRK = 0) Then
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    ' If the block's own start is that source slot, jLen is taken
                                    ' back off the run.
                                    If TENAOSI.TeachTeNaMode = 2 AndAlso Define.gintSIKO = 1 _
            AndAlso TENAOSI.TEACHTeNA.intSDD = iDD AndAlso TENAOSI.TEACHTeNA.intSHH = sHH Then
                                        intKoma = intKoma - jLen
                                    End If

                                    ' Example: limit 4, two counted periods before, jLen 2 and one
                                    ' after give 5 > 4, so the start is rejected with code 33.
                                    If intKoma > lngHRENsu AndAlso lngHRENsu > 0 Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(33) = True

                                        GoTo DoneLoop
                                    End If
                                Else

                                    ' Multi-day walk: the block counts jLen, then at most
                                    ' lngHRENsu - jLen + 1 periods are visited each way, just
                                    ' enough to exceed the limit. Example: lngHRENsu 4 and jLen 2
                                    ' visit up to three periods forward and three backward.
                                    intKoma = jLen
                                    x = sHH + jLen - 1
                                    y = iDD
                                    'ステップアップ１
                                    For iHH = 1 To lngHRENsu - jLen + 1
                                        ' Periods wrap: past gintHour to period 1 of the next day,
                                        ' and past gintDay back to day 1.
                                        x = x + 1
                                        If x > Define.gintHour Then
                                            x = 1
                                            y = y + 1
                                            If y > Define.gintDay Then y = 1
                                        End If

                                        ' Periods closed in the base timetable (the same 0, 17 and
                                        ' 57 test as the first pass) are stepped over without
                                        ' ending the run.
                                        Do While Not (Define.gintKihon.iNM(y, x) <> 0 AndAlso Define.gintKihon.iNM(y, x) <> 17) _
                                OrElse Define.gintKihon.iNM(y, x) = 57
                                            x = x + 1
                                            If x > Define.gintHour Then
                                                x = 1
                                                y = y + 1
                                                If y > Define.gintDay Then y = 1
                                            End If
                                        Loop

                                        ' An empty period ends the walk, but the block's own start
                                        ' slot is accepted even when empty.
                                        If Define2.InTeach2020(t).DDHH(y)(x).intNum(0) > 0 OrElse (x = sHH AndAlso y = iDD) Then
                                            If Define2.InTeach2020(t).DDHH(y)(x).intHOPT(1) < 29 Then
                                                intTL = Define.JUGYO(Define2.InTeach2020(t).DDHH(y)(x).intNum(1)).CRLT(0).intL
                                            Else
                                                seir = Define2.InTeach2020(t).DDHH(y)(x).intNum(1)
                                                For iLL2 = 1 To Define.Sentaku(seir).intCRLTMAX
                                                    If Define.Sentaku(seir).CRLT(iLL2).intT = t Then
                                                        intTL = Define.Sentaku(seir).CRLT(iLL2).intL
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If Define.Lesson(intTL).intNOCount = 0 Then
                                                ' At a Bol62 period, a counted lesson still adds 1
                                                ' when TenaLEVEL is above 1 or the entry's
                                                ' intKnum(1) differs from knum; an entry with the
                                                ' same knum ends the walk.
                                                If INM(y)(x).Bol62 Then
                                                    If TENAOSI.TenaLEVEL > 1 Then
                                                        intKoma = intKoma + 1
                                                    ElseIf Define2.InTeach2020(t).DDHH(y)(x).intKnum(1) <> knum Then
                                                        intKoma = intKoma + 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Else
                                                    ' Outside Bol62 periods, reaching the block's own
                                                    ' start (only after a full wrap) adds jLen, and any
                                                    ' other counted period adds 1.
                                                    If x = sHH AndAlso y = iDD Then
                                                        intKoma = intKoma + jLen
                                                    Else
                                                        If Not INM(y)(x).Bol62 OrElse Not Define2.InTeach2020(t).DDHH(y)(x).INumFind(intFindSS) Then
                                                            intKoma = intKoma + 1
                                                        Else
                                                            Exit For
                                                        End If
                                                    End If
                                                End If

                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    Next

                                    ' Backward walk, the mirror of the forward one, starting from
                                    ' the period before sHH.
                                    x = sHH
                                    y = iDD
                                    For iHH = 1 To lngHRENsu - jLen + 1

                                        x = x - 1
                                        If x < 1 Then

                                            x = Define.gintHour
                                            y = y - 1
                                            If y < 1 Then y = Define.gintDay
                                        End If
                                        Do While Not (Define.gintKihon.iNM(y, x) <> 0 AndAlso Define.gintKihon.iNM(y, x) <> 17) _
                                OrElse Define.gintKihon.iNM(y, x) = 57
                                            x = x - 1
                                            If x < 1 Then
                                                x = Define.gintHour
                                                y = y - 1
                                                If y < 1 Then y = Define.gintDay
                                            End If
                                        Loop

                                        If Define2.InTeach2020(t).DDHH(y)(x).intNum(0) > 0 OrElse (x = sHH AndAlso y = iDD) Then
                                            If Define2.InTeach2020(t).DDHH(y)(x).intHOPT(1) < 29 Then
                                                intTL = Define.JUGYO(Define2.InTeach2020(t).DDHH(y)(x).intNum(1)).CRLT(0).intL
                                            Else
                                                seir = Define2.InTeach2020(t).DDHH(y)(x).intNum(1)

                                                For iLL2 = 1 To Define.Sentaku(seir).intCRLTMAX
                                                    If Define.Sentaku(seir).CRLT(iLL2).intT = t Then
                                                        intTL = Define.Sentaku(seir).CRLT(iLL2).intL
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If Define.Lesson(intTL).intNOCount = 0 Then
                                                If INM(y)(x).Bol62 Then
                                                    If TENAOSI.TenaLEVEL > 1 Then
                                                        intKoma = intKoma + 1
                                                    ElseIf Define2.InTeach2020(t).DDHH(y)(x).intKnum(1) <> knum Then
                                                        intKoma = intKoma + 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Else
                                                    If x = sHH AndAlso y = iDD Then
                                                        intKoma = intKoma + jLen
                                                    Else
                                                        If Not INM(y)(x).Bol62 OrElse Not Define2.InTeach2020(t).DDHH(y)(x).INumFind(intFindSS) Then
                                                            intKoma = intKoma + 1
                                                        Else
                                                            Exit For
                                                        End If
                                                    End If
                                                End If

                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    Next
                                    ' The combined run is tested against the limit, with code 33.
                                    If intKoma > lngHRENsu AndAlso lngHRENsu > 0 Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(33) = True

                                        GoTo DoneLoop
                                    End If

                                End If
                            End If
                        End If
                        If t > 0 Then
                            ' Free-period minimum: applies under the global gintOPT1JKN when the
                            ' teacher's opt1JKN is 0, or under the teacher's own optNJKN, for
                            ' counted lessons and only when the day switch is -1. AndAlso binds
                            ' tighter than OrElse in the first test.
                            If (Define.gintOPT1JKN > 0 AndAlso Define.Teach(t).opt1JKN = 0 OrElse Define.Teach(t).optNJKN > 0) _
                                AndAlso Define.Lesson(iLL).intNOCount = 0 AndAlso int1JKNOnOff = -1 Then
                                intKoma = 0
                                intzenki = 0
                                ' Counts the periods outside the block that leave the teacher
                                ' free; intzenki counts those up to gintHiruyasumi, or up to
                                ' period 4 when gintHiruyasumi is not positive.
                                For iHH = 1 To Define.gintHour
                                    If iHH <> sHH AndAlso (iHH < sHH OrElse iHH > sHH + jLen - 1) AndAlso Not INMDay(iHH).Bol62 Then
                                        ' An empty period counts when the teacher option there is
                                        ' above 0. A value of 89 or more counts only when
                                        ' gintOPT1JKI is 1 or the teacher's opt1JKin is 1.
                                        If Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso Define.Teach(t).iOPT.iNM(iDD, iHH) > 0 Then
                                            If Not (Define.Teach(t).iOPT.iNM(iDD, iHH) >= 89 AndAlso Define.gintOPT1JKI <> 1) OrElse Define.Teach(t).opt1JKin = 1 Then

                                                intKoma = intKoma + 1
                                                If iHH <= Define.gintHiruyasumi OrElse (iHH <= 4 AndAlso Not Define.gintHiruyasumi > 0) Then
                                                    intzenki = intzenki + 1
                                                End If
                                            End If
                                        Else
                                            ' An occupied period also counts as free when its
                                            ' lesson has intNOCount 1.
                                            If Define2.InTeach2020(t).DDHH(iDD)(iHH).intHOPT(1) < 29 Then
                                                intTL = Define.JUGYO(Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)).CRLT(0).intL
                                            Else
                                                seir = Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)
                                                For iLL2 = 1 To Define.Sentaku(seir).intCRLTMAX
                                                    If Define.Sentaku(seir).CRLT(iLL2).intT = t Then
                                                        intTL = Define.Sentaku(seir).CRLT(iLL2).intL
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If Define.Lesson(intTL).intNOCount = 1 Then
                                                intKoma = intKoma + 1
                                                If iHH <= Define.gintHiruyasumi OrElse (iHH <= 4 AndAlso Not Define.gintHiruyasumi > 0) Then
                                                    intzenki = intzenki + 1
                                                End If
                                            End If
                                        End If
                                    ElseIf Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso INMDay(iHH).Bol62 AndAlso iHH >= sHH + jLen Then
                                        ' A Bol62 period after the block counts as free when the
                                        ' teacher slot is empty.
                                        intKoma = intKoma + 1
                                        If iHH <= Define.gintHiruyasumi OrElse (iHH <= 4 AndAlso Not Define.gintHiruyasumi > 0) Then
                                            intzenki = intzenki + 1
                                        End If
                                    ElseIf TENAOSI.TeachTeNaMode = 2 AndAlso INMDay(iHH).Bol62 AndAlso iHH >= sHH + jLen Then
                                        ' Under TeachTeNaMode 2, a Bol62 period after the block
                                        ' counts as free whatever it holds.
                                        intKoma = intKoma + 1
                                        If iHH <= Define.gintHiruyasumi OrElse (iHH <= 4 AndAlso Not Define.gintHiruyasumi > 0) Then
                                            intzenki = intzenki + 1
                                        End If
                                    End If
                                Next
                                ' Rejects when fewer free periods remain than required. Example:
                                ' gintOPT1JKN 2 with intKoma 1 gives 1 <= 1, so the start is
                                ' rejected with code 35.
                                If Define.gintOPT1JKN > 0 AndAlso Define.Teach(t).opt1JKN = 0 AndAlso Not Define.Teach(t).optNJKN > 0 Then
                                    If intKoma <= Define.gintOPT1JKN - 1 Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(35) = True

                                        GoTo DoneLoop
                                    End If
                                ElseIf Define.Teach(t).optNJKN > 0 Then
                                    If intKoma <= Define.Teach(t).optNJKN - 1 Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(35) = True

                                        GoTo DoneLoop
                                    End If
                                End If

                                ' With the global or teacher morning option, a day left with no
                                ' free morning period is also rejected with code 35. This applies
                                ' only when the rule comes from gintOPT1JKN with opt1JKN not
                                ' positive, or from optNJKN.
                                If Define.gintOPTGOZEN > 0 OrElse Define.Teach(t).optGOZEN > 0 Then
                                    If intzenki = 0 AndAlso (Not (Define.gintOPT1JKN <= 0 OrElse Define.Teach(t).opt1JKN > 0) OrElse Define.Teach(t).optNJKN > 0) Then
                                        INMDay(sHH).RType = -1
                                        INMDay(sHH).BolAR(35) = True
                                        GoTo DoneLoop
                                    End If
                                End If
                            End If

                            ' With optONAJ = 1, the teacher may not take another counted lesson on
                            ' this day with one of the block's classes (flag 39). Bol62 periods
                            ' are ignored unless TenaLEVEL is above 1.
                            If Define.Teach(t).optONAJ = 1 AndAlso Define.Lesson(iLL).intNOCount = 0 Then
                                For iHH = 1 To Define.gintHour
                                    If iHH <> sHH AndAlso Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(0) > 0 AndAlso _
                                    (INMDay(iHH).Bol62 = False OrElse TENAOSI.TenaLEVEL > 1) Then
                                        ' Regular entry: rejected when one of the block's classes
                                        ' has the same first entry at that hour and the entry's
                                        ' lesson is counted.
                                        If Define2.InTeach2020(t).DDHH(iDD)(iHH).intHOPT(1) < 29 Then
                                            If Array.Exists(wkJCC, Function(cx) Define2.InClass2020(cx).DDHH(iDD)(iHH).intNum(1) = Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)) Then
                                                If Define.Lesson(Define.JUGYO(Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(39) = True

                                                    GoTo DoneLoop
                                                End If
                                            End If
                                        Else

                                            seir = Define2.InTeach2020(t).DDHH(iDD)(iHH).intNum(1)
                                            seir2 = Define2.InTeach2020(t).DDHH(iDD)(iHH).intJnum(1)
                                            ' A selection entry only counts when its element has
                                            ' class, teacher and count entries and is not marked
                                            ' non-counted, and it shares a class with the block
                                            ' and lists teacher t.
                                            If Define.Sentaku(seir).JCCdict.ContainsKey(seir2) AndAlso Define.Sentaku(seir).JTTdict.ContainsKey(seir2) AndAlso Define.Sentaku(seir).JOPT_NoCountOrnot.ContainsKey(seir2) AndAlso Define.Sentaku(seir).JOPT_NoCountOrnot.Item(seir2) <> 1 Then
                                                If Array.Exists(Define.Sentaku(seir).JCCdict.Item(seir2), Function(cx) wkJCC.Contains(cx)) AndAlso _
                                                Array.Exists(Define.Sentaku(seir).JTTdict.Item(seir2), Function(tx) tx = t) Then
                                                    INMDay(sHH).RType = -1
                                                    INMDay(sHH).BolAR(39) = True

                                                    GoTo DoneLoop
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                Next
            End If

' Target of every GoTo DoneLoop: the remaining checks for this start hour are skipped, the flags
' already written stay, and the next sHH is examined.
DoneLoop:
        Next

    End Sub

End Module

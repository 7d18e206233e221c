' Scores one proposed placement of an elective group (a Sentaku entry and its run starting at
' intSJnum) at a given day and starting hour. It checks the placement against the shared class,
' teacher and room timetables (InClass2020, InTeach2020, InRoom2020), the base grid gintKihon and
' many global and per-teacher option switches. fWatchS runs the checks in a fixed order. A hard
' violation sets the result to 7, combines 7 into Hyouka.StatFLG through fHyoukaADD and jumps to
' EndFunction; softer findings use 4, raise a Hyouka flag and let the remaining checks run. The
' helper objects teach_renzoku, teach_followerror and class_followerror receive the working record
' wTE plus the current teacher or class, and their member predicates are passed to Array.Exists
' and Array.TrueForAll.
Option Explicit On
Option Strict On

Partial Module AIgogo

    ''' <summary>
    ''' Returns 0 on the two early exits, where Hyouka is not touched. Otherwise it returns 99 when
    ''' nothing below writes to the result, 7 on a hard violation, and 11 when a lesson of the run
    ''' fails Cfunction unless a later check replaces it. In other cases it returns 4 or a value
    ''' combined through fHyoukaADD. Hyouka is ByRef, so the flags set here reach the caller.
    ''' </summary>
    Public Function fWatchS(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef Hyouka As tblHYOUKA) As Integer
        ' wTE is the working record for the whole function. Its intHH, intJnum and intTnum fields
        ' double as loop counters and scratch values across the sections below, and it is handed
        ' to each helper object as pObject, pObject4 or Pobject7.
        Dim wTE As New watch_teian()
        ' wLastL starts at 0 and remembers the last lesson handled while the ABC pairs are built,
        ' so a lesson repeated back to back is processed once.
        Dim xx, wLastL As Integer
        Dim j, o, s, n, yy, cn As Integer
        ' GD1, GD2, GD5 and GD6 are scratch counters and lesson numbers reused by several
        ' sections; each section sets or resets the ones it uses before reading them.
        Dim wT, i_GD1, wHour, GD1, GD2, GD5, GD6, wTnum, wTMax, wLenT, wHH, wDD As Integer
        ' _intRMAX is the consecutive-hours limit for the current teacher, and _opt1JKN decides
        ' whether the lunch break ends a consecutive count.
        Dim _intRMAX, _opt1JKN As Integer
        ' myRR and myTT receive the group's room and teacher arrays; kCC, kRR, kLL and kTT hold
        ' the lists of the period currently being walked.
        Dim myRR(), myTT() As Integer
        Dim kCC(), kRR(), kLL(), kTT() As Integer

        ' A group number of zero or less has nothing to score, and the function leaves before
        ' fWatchS is assigned, so it returns 0.
        If TenaTEIAN.intNum <= 0 Then
            Exit Function
        End If

        ' intKAM1 and intKAM2 hold lesson pairs that the ABC check later looks for elsewhere on
        ' the same day. Index 0 is unused, and i_GD1 stops at 100 to match the upper bound of both
        ' arrays.
        Dim intKAM1(100), intKAM2(100) As Integer

        ' strZoku1 is cleared here and is later filled from a neighbouring lesson's class before
        ' the optGakunen predicates run.
        wTE.strZoku1 = ""
        wT = TenaTEIAN.intNum
        wTE.intSJnum = TenaTEIAN.intJnum
        wTE.intSKnum = TenaTEIAN.intKnum
        ' The run length copied here is overwritten further down by a recount over the group's
        ' slots.
        wTE.intLEN = TenaTEIAN.intLEN

        ' A disabled run jumps to EndFunction before the defaults below are set. The result is
        ' then 0, and Hyouka keeps the values it came in with.
        If Sentaku(wT).DisabledJnums.Contains(CShort(wTE.intSJnum)) Then
            GoTo EndFunction
        End If

        ' Loads the class, room, lesson and teacher lists for the run's starting number. When the
        ' group has no entry, these stay Nothing and n keeps the main block from running.
        If Sentaku(wT).JCCdict.ContainsKey(CShort(wTE.intSJnum)) Then
            wTE.myCC = Sentaku(wT).JCCdict(CShort(wTE.intSJnum))
            myRR = Sentaku(wT).JRRdict(CShort(wTE.intSJnum))
            wTE.myLL = Sentaku(wT).JLLdict(CShort(wTE.intSJnum))
            myTT = Sentaku(wT).JTTdict(CShort(wTE.intSJnum))
        End If

        ' 99 is the baseline result and survives only if no check writes to fWatchS. The flags are
        ' cleared so that Hyouka reflects this placement alone.
        fWatchS = 99
        Hyouka.StatFLG = 0
        Hyouka.i1JIKANFLG = 0
        Hyouka.iABCFLG = 0
        Hyouka.iAKIFLG = 0
        Hyouka.iDMAXFLG = 0
        Hyouka.iOBIFLG = 0
        Hyouka.iOnajiFLG = 0
        Hyouka.iRMAXFLG = 0
        Hyouka.iYOKOFLG = 0

        ' The belt check runs before everything else and may write its own findings into Hyouka.
        ' The same gintOBIFLG switch later selects the day-wrapping form of the consecutive-hours
        ' count.
        If gintOBIFLG > 0 Then
            fWatchObi(TenaTEIAN, Hyouka)
        End If

        ' Recounts the run length as the number of slots 1..numMAX whose intJnum equals the
        ' starting number. Example: intJnum values 1, 1, 2 give intLEN 2 for intSJnum 1, and 1 for
        ' intSJnum 2.
        wTE.intLEN = 0
        For wTE.intHH = 1 To Sentaku(wT).numMAX
            If wTE.intSJnum = Sentaku(wT).intJnum(wTE.intHH) Then
                wTE.intLEN += 1
            End If
        Next

        n = 0
        wLenT = 0

        ' n gates the main block of timetable checks. It is 1 only when the run is enabled and has
        ' a class list.
        If Not Sentaku(wT).DisabledJnums.Contains(CShort(wTE.intSJnum)) AndAlso Sentaku(wT).JCCdict.ContainsKey(CShort(wTE.intSJnum)) Then
            n = 1
        End If

        If n = 1 Then
            i_GD1 = 0
            ' Builds the ABC pairs from gintOPTKam, whose first index 1 to 3 lists up to three
            ' lessons per option row. For each lesson of the run, every row containing it
            ' contributes the other non-zero lessons as a pair. Example: row (5, 8, 9) with lesson
            ' 9 gives intKAM1 5 and intKAM2 8, and row (5, 8, 0) with lesson 5 gives 8 and 0.
            If gintABC = 1 Then
                For Each wW3 As Integer In Sentaku(wT).JLLdict(CShort(wTE.intSJnum))
                    If wLastL <> wW3 Then
                        wLastL = wW3
                        For wTE.intJnum = 1 To gintOPTKamMAX
                            ' A row whose first lesson is zero is skipped entirely, so only rows
                            ' with a first lesson take part.
                            If gintOPTKam(1, wTE.intJnum) > 0 Then
                                If gintOPTKam(1, wTE.intJnum) = wW3 Then
                                    If gintOPTKam(2, wTE.intJnum) > 0 Then
                                        i_GD1 += 1
                                        intKAM1(i_GD1) = gintOPTKam(2, wTE.intJnum)
                                        If gintOPTKam(3, wTE.intJnum) > 0 Then
                                            intKAM2(i_GD1) = gintOPTKam(3, wTE.intJnum)
                                        Else
                                            intKAM2(i_GD1) = 0
                                        End If
                                    Else
                                        If gintOPTKam(3, wTE.intJnum) > 0 Then
                                            i_GD1 += 1
                                            intKAM1(i_GD1) = gintOPTKam(3, wTE.intJnum)
                                            intKAM2(i_GD1) = 0
                                        End If
                                    End If
                                Else
                                    If gintOPTKam(2, wTE.intJnum) = wW3 Then
                                        If gintOPTKam(1, wTE.intJnum) > 0 Then
                                            i_GD1 += 1
                                            intKAM1(i_GD1) = gintOPTKam(1, wTE.intJnum)
                                            If gintOPTKam(3, wTE.intJnum) > 0 Then
                                                intKAM2(i_GD1) = gintOPTKam(3, wTE.intJnum)
                                            Else
                                                intKAM2(i_GD1) = 0
                                            End If
                                        Else
                                            If gintOPTKam(2, wTE.intJnum) > 0 Then
                                                i_GD1 += 1
                                                intKAM1(i_GD1) = gintOPTKam(2, wTE.intJnum)
                                                intKAM2(i_GD1) = 0
                                            End If
                                        End If
                                    Else
                                        If gintOPTKam(3, wTE.intJnum) = wW3 Then
                                            If gintOPTKam(1, wTE.intJnum) > 0 Then
                                                i_GD1 += 1
                                                intKAM1(i_GD1) = gintOPTKam(1, wTE.intJnum)
                                                If gintOPTKam(2, wTE.intJnum) > 0 Then
                                                    intKAM2(i_GD1) = gintOPTKam(2, wTE.intJnum)
                                                Else
                                                    intKAM2(i_GD1) = 0
                                                End If
                                            Else
                                                If gintOPTKam(2, wTE.intJnum) > 0 Then
                                                    i_GD1 += 1
                                                    intKAM1(i_GD1) = gintOPTKam(2, wTE.intJnum)
                                                    intKAM2(i_GD1) = 0
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Stops at 100 pairs because the arrays end at index 100. The
                                ' outer loop repeats the test so that both loops are left.
                                If i_GD1 = 100 Then Exit For
                            End If
                        Next
                        If i_GD1 = 100 Then Exit For
                    End If
                Next wW3
            End If

            ' The day and starting hour come from the proposal; none of the shown code changes
            ' them afterwards.
            wTE.intDDD = TenaTEIAN.intDDD
            wTE.intDHH = TenaTEIAN.intDHH

            Dim _Rmax, _Pmax, _1JKNmax As Integer

            ' These are per-day overrides. -1 means day options are off or the day has no entry,
            ' and the matching violation is then a hard 7; any other value turns it into a soft 4.
            ' _Rmax governs the consecutive-hours limit, _Pmax the daily maximum, and _1JKNmax the
            ' free-period and morning rules.
            If ((Gint_OPT_DAYS_ONOFF = 0) OrElse Not CLOPT_DAYS_ONOFF.DIC_OPT_OPTREN_ONOFF.TryGetValue(wTE.intDDD, _Rmax)) Then _Rmax = -1

            If ((Gint_OPT_DAYS_ONOFF = 0) OrElse Not CLOPT_DAYS_ONOFF.DIC_OPT_OPTMAX_ONOFF.TryGetValue(wTE.intDDD, _Pmax)) Then _Pmax = -1

            If ((Gint_OPT_DAYS_ONOFF = 0) OrElse Not CLOPT_DAYS_ONOFF.DIC_OPT_OPT1JKN_ONOFF.TryGetValue(wTE.intDDD, _1JKNmax)) Then _1JKNmax = -1


            With Sentaku(wT)
                ' Walks each period of the run. The per-period K dictionaries are keyed by the
                ' period's own number (intSJnum plus offset), and a period with no entry falls
                ' back to the group-level J list.
                For wTE.intHH = 1 To wTE.intLEN
                    If .KCCdict.ContainsKey(CShort(wTE.intSJnum + wTE.intHH - 1)) Then
                        kCC = .KCCdict(CShort(wTE.intSJnum + wTE.intHH - 1))
                    Else
                        kCC = .JCCdict(CShort(wTE.intSJnum))
                    End If

                    If .KRRdict.ContainsKey(CShort(wTE.intSJnum + wTE.intHH - 1)) Then
                        kRR = .KRRdict(CShort(wTE.intSJnum + wTE.intHH - 1))
                    Else
                        kRR = .JRRdict(CShort(wTE.intSJnum))
                    End If

                    If .KLLdict.ContainsKey(CShort(wTE.intSJnum + wTE.intHH - 1)) Then
                        kLL = .KLLdict(CShort(wTE.intSJnum + wTE.intHH - 1))
                    Else
                        kLL = .JLLdict(CShort(wTE.intSJnum))
                    End If

                    If .KTTdict.ContainsKey(CShort(wTE.intSJnum + wTE.intHH - 1)) Then
                        kTT = .KTTdict(CShort(wTE.intSJnum + wTE.intHH - 1))
                    Else
                        kTT = .JTTdict(CShort(wTE.intSJnum))
                    End If

                    ' Example: a run starting at hour 3 with intLEN 2 checks hours 3 and 4. An
                    ' hour past gintHour ends the walk without a penalty.
                    wHour = wTE.intDHH + wTE.intHH - 1
                    If wHour > gintHour Then Exit For

                    ' The condition reduces to the base grid cell being sBLK_, sKYUJITU_ or
                    ' sTOKU_Sys_. Such a cell ends the walk without a penalty.
                    If Not (gintKihon.iNM(wTE.intDDD, wHour) <> sBLK_ AndAlso gintKihon.iNM(wTE.intDDD, wHour) <> sKYUJITU_) OrElse gintKihon.iNM(wTE.intDDD, wHour) = sTOKU_Sys_ Then
                        Exit For
                    End If

                    ' Every lesson of the period must pass wTE.Cfunction; otherwise the result
                    ' becomes 11 and the walk stops. There is no jump to EndFunction, so later
                    ' checks still run and may overwrite the 11 or combine with it.
                    If Not Array.TrueForAll(kLL, AddressOf wTE.Cfunction) Then
                        fWatchS = 11
                        Exit For
                    End If
                Next
            End With

            ' Same-lesson-per-day check. It applies only when gintONAJI is on and looks at each
            ' lesson of the run in turn.
            If gintONAJI > 0 Then
                For Each wLLL As Integer In wTE.myLL
                    ' Lessons with int2PerDay 1 are delegated to fLLPerDaysS for each class of the
                    ' run. Its codes 30 and 36 both reject, and any other code lets the loop
                    ' continue.
                    If Lesson(wLLL).int2PerDay = 1 Then
                        For Each xCLS As Integer In wTE.myCC
                            Select Case fLLPerDaysS(wT, wLLL, xCLS, wTE.intDDD, wTE.intDHH, wTE.intSJnum, 1)
                                Case 30 'ダメ
                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                    fWatchS = 7
                                    GoTo EndFunction
                                Case 36 'ダメ
                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                    fWatchS = 7
                                    GoTo EndFunction
                            End Select
                        Next xCLS
                    Else
                        ' Other lessons are searched for directly across each class's whole day,
                        ' including the run's own hours.
                        For Each xCLS As Integer In wTE.myCC
                            For wTE.intHH = 1 To gintHour
                                ' Entry 0 of a slot holds the number of entries, and entries
                                ' 1..count describe what is placed there. An intHOPT below 29
                                ' marks a regular lesson read from JUGYO; 29 or more marks an
                                ' elective group read from Sentaku.
                                If InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(0) > 0 Then
                                    For o = 1 To InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(0)
                                        If InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intHOPT(o) < 29 Then
                                            ' Regular lessons are compared only when gintONAJIJS
                                            ' is 0. Because the enclosing test already requires
                                            ' gintONAJI above 0, a match here rejects the
                                            ' placement.
                                            If gintONAJIJS = 0 Then
                                                If JUGYO(InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o)).CRLT(0).intL = wLLL Then
                                                    Hyouka.iOnajiFLG = 1
                                                    If gintONAJI > 0 Then
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                        fWatchS = 7
                                                        GoTo EndFunction
                                                    ElseIf gintOBIFLG <= 0 Then
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                                        fWatchS = fHyoukaADD(fWatchS, 4)
                                                    End If
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            For s = 1 To Sentaku(InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o)).intCRLTMAX
                                                ' Mid counts from 1, so position intKnum k reads
                                                ' jFlg(k - 1). Only CRLT rows with ○ at that
                                                ' position are compared.
                                                If Mid(New String(Sentaku(InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o)).CRLT(s).jFlg), InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intKnum(o), 1) = "○" Then
                                                    ' A match from the same group and the same starting
                                                    ' number as the proposal is ignored, so the
                                                    ' placement does not clash with itself.
                                                    If Sentaku(InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o)).CRLT(s).intL = wLLL AndAlso
                                                       (InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o) <> wT OrElse InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intJnum(o) <> wTE.intSJnum) Then
                                                        Hyouka.iOnajiFLG = 1
                                                        If gintONAJI > 0 Then
                                                            ' With gintONAJIJSEN set, a clash rejects only when
                                                            ' the slot belongs to group wT or its intHOPT is
                                                            ' exactly 29, since this branch already has intHOPT
                                                            ' of 29 or more.
                                                            If gintONAJIJSEN > 0 Then
                                                                If InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o) = wT OrElse InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intHOPT(o) <= 29 Then
                                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                                    fWatchS = 7
                                                                    GoTo EndFunction
                                                                End If
                                                            Else
                                                                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                                fWatchS = 7
                                                                GoTo EndFunction
                                                            End If
                                                        Else
                                                            If gintOBIFLG <= 0 Then
                                                                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                                                fWatchS = fHyoukaADD(fWatchS, 4)
                                                            End If
                                                        End If
                                                        Exit For
                                                    End If
                                                End If
                                            Next s
                                        End If
                                    Next o
                                End If
                            Next
                        Next xCLS
                    End If
                Next wLLL
            End If

            ' ABC check. For each class of the run, a lesson from any pair found in an hour
            ' outside the run rejects the placement. Example: with intDHH 2 and intLEN 2, hours 2
            ' and 3 are skipped and every other hour of the day is searched.
            If gintABC = 1 Then
                If i_GD1 > 0 Then
                    For Each xCLS As Integer In wTE.myCC
                        For wTE.intHH = 1 To gintHour
                            For j = 1 To i_GD1
                                If InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(0) > 0 AndAlso (wTE.intHH < wTE.intDHH OrElse wTE.intHH > wTE.intDHH + wTE.intLEN - 1) Then
                                    For o = 1 To InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(0)
                                        wTnum = InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intNum(o)
                                        wTE.intJnum = InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intJnum(o)
                                        ' Codes 10-13 and 20-23 are regular lessons read from
                                        ' JUGYO. Codes 30-33 and 40-43 are elective groups whose
                                        ' CRLT rows are tested with jFlg at the slot's intJnum -
                                        ' 1, counting from 0.
                                        Select Case InClass2020(xCLS).DDHH(wTE.intDDD)(wTE.intHH).intHOPT(o)
                                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                                GD1 = JUGYO(wTnum).CRLT(0).intL
                                                If GD1 = intKAM1(j) OrElse GD1 = intKAM2(j) Then
                                                    Hyouka.iABCFLG = 1
                                                    If gintABC = 1 Then
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                        fWatchS = 7
                                                        GoTo EndFunction
                                                    Else
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                                        fWatchS = fHyoukaADD(fWatchS, 4)
                                                        Exit For
                                                    End If
                                                End If
                                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                                For cn = 1 To Sentaku(wTnum).intCRLTMAX
                                                    GD1 = Sentaku(wTnum).CRLT(cn).intL
                                                    If (GD1 = intKAM1(j) OrElse GD1 = intKAM2(j)) AndAlso Sentaku(wTnum).CRLT(cn).jFlg(wTE.intJnum - 1) = "○"c Then
                                                        Hyouka.iABCFLG = 1
                                                        If gintABC = 1 Then
                                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                            fWatchS = 7
                                                            GoTo EndFunction
                                                        Else
                                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                                            fWatchS = fHyoukaADD(fWatchS, 4)
                                                            Exit For
                                                        End If
                                                    End If
                                                Next cn
                                            Case Else
                                                ' Continue For here moves the o loop to the next
                                                ' entry of the slot.
                                                Continue For
                                        End Select
                                    Next o
                                End If
                            Next j
                        Next
                    Next xCLS
                End If
            End If

            ' Teacher checks. Each teacher of the run gets a teach_renzoku holder that receives
            ' wTE as pObject and the teacher as intteach; its Function1, Lfunction2 and Tfunction
            ' predicates are passed to Array.Exists below.
            For Each GD11 As Integer In myTT
                With New teach_renzoku()
                    .pObject = wTE
                    .intteach = GD11

                    ' wLenT counts the periods of the run whose per-period teacher list has an
                    ' element satisfying Function1. Periods without a KTTdict entry add nothing,
                    ' and the count restarts for each teacher.
                    wLenT = 0

                    For sss As Integer = 1 To .pObject.intLEN
                        If Sentaku(wT).KTTdict.ContainsKey(CShort(sss + .pObject.intSJnum - 1)) Then
                            If Array.Exists(Sentaku(wT).KTTdict(CShort(sss + .pObject.intSJnum - 1)), AddressOf .Function1) Then wLenT += 1
                        End If
                    Next

                    ' Every check below is repeated for each lesson this teacher has in the group,
                    ' as listed by DicTTandLL.
                    For Each wLesson As Integer In Sentaku(wT).DicTTandLL(GD11)

                        ' Daily maximum. The teacher's own optMAX wins when it is positive;
                        ' otherwise gintOPTMAX applies, and a value of 0 switches the check off.
                        wTMax = Teach(GD11).optMAX
                        If Not wTMax > 0 Then wTMax = gintOPTMAX

                        ' Teachers whose strZoku5 equals the literal tested here, and lessons
                        ' whose intNOCount is not 0, are left out of the daily count.
                        If Teach(GD11).strZoku5 <> "非常勤" AndAlso wTMax > 0 AndAlso Lesson(wLesson).intNOCount = 0 Then
                            GD2 = 0
                            With .pObject
                                For .intHH = 1 To gintHour
                                    ' Counts the teacher's occupied hours that day that hold a
                                    ' counted lesson. Only hours strictly between intDHH and
                                    ' intDHH + wLenT - 1 are passed over, which means none when
                                    ' wLenT is 2 or less.
                                    If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(0) > 0 AndAlso (.intHH <= .intDHH OrElse Not .intHH < .intDHH + wLenT - 1) Then
                                        If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intHOPT(1) < 29 Then
                                            ' A regular lesson takes its number from JUGYO, and an
                                            ' elective takes it from the CRLT row taught by this
                                            ' teacher. If no row matches, xx keeps its previous
                                            ' value.
                                            xx = JUGYO(InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)).CRLT(0).intL
                                        Else
                                            .intTnum = InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)
                                            For yy = 1 To Sentaku(.intTnum).intCRLTMAX
                                                If Sentaku(.intTnum).CRLT(yy).intT = GD11 Then
                                                    xx = Sentaku(.intTnum).CRLT(yy).intL
                                                    Exit For
                                                End If
                                            Next yy
                                        End If
                                        If Lesson(xx).intNOCount = 0 Then
                                            ' The empty Then branch leaves out the proposal's own
                                            ' group and starting number (code above 29), so those
                                            ' hours are not added on top of wLenT.
                                            If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intHOPT(1) > 29 AndAlso InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1) = wT AndAlso InTeach2020(GD11).DDHH(.intDDD)(.intHH).intJnum(1) = .intSJnum Then

                                            Else
                                                GD2 += 1
                                            End If
                                        End If
                                    End If
                                Next
                            End With

                            ' Example: wTMax 5, four counted hours already and wLenT 2 give 6 > 5,
                            ' so iDMAXFLG is set and _Pmax chooses 7 or 4. The soft path assigns 4
                            ' outright and replaces any earlier soft result.
                            If GD2 + wLenT > wTMax Then
                                Hyouka.iDMAXFLG = 1
                                If _Pmax = -1 Then
                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                    fWatchS = 7
                                    GoTo EndFunction
                                Else
                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                    fWatchS = 4
                                End If
                            End If
                        End If

                        ' Consecutive-hours limit. The teacher's optRENs wins when positive, else
                        ' gintOPTREN applies.
                        If Teach(GD11).optRENs > 0 Then
                            _intRMAX = Teach(GD11).optRENs
                        Else
                            _intRMAX = gintOPTREN
                        End If

                        ' _opt1JKN is 0 when either the global or the teacher's break option is 0.
                        ' In that case the lunch break ends each count; counting runs through
                        ' lunch only when both options are set.
                        _opt1JKN = gintOPTRENBRK * Teach(GD11).optRENBRK

                        ' Teachers with optRENZOK other than 0, or a limit of 0, skip the
                        ' consecutive check.
                        If Teach(GD11).optRENZOK = 0 AndAlso _intRMAX > 0 Then

                            With .pObject
                                ' Without the belt option the count stays within the proposal's
                                ' day. It walks backward from intDHH, then forward from intDHH +
                                ' 1, over occupied hours with counted lessons. It stops at an
                                ' empty hour, an uncounted lesson, the lunch break, or once the
                                ' limit is passed.
                                If gintOBIFLG <= 0 Then
                                    GD2 = 0
                                    wHH = .intDHH
                                    wDD = .intDHH + .intLEN - 1

                                    '前の分を数える
                                    If .intDHH > 0 Then
                                        ' Hour intDHH itself is read first. The lunch test comes
                                        ' after counting, so the hour just after lunch is counted
                                        ' and the walk stops before lunch. Example: _intRMAX 3,
                                        ' busy hours 1-4 and intDHH 3 give 3, 2, 1 for a count of
                                        ' 3, and hour 4 on the forward walk makes 4 > 3.
                                        For .intHH = .intDHH To 1 Step -1
                                            If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(0) > 0 Then
                                                If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intHOPT(1) < 29 Then
                                                    xx = JUGYO(InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)).CRLT(0).intL
                                                Else
                                                    .intTnum = InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)
                                                    For yy = 1 To Sentaku(.intTnum).intCRLTMAX
                                                        If Sentaku(.intTnum).CRLT(yy).intT = GD11 Then
                                                            xx = Sentaku(.intTnum).CRLT(yy).intL
                                                            Exit For
                                                        End If
                                                    Next yy
                                                End If
                                                ' An uncounted lesson (intNOCount not 0) ends the
                                                ' run just as an empty hour does.
                                                If Lesson(xx).intNOCount = 0 Then
                                                    GD2 += 1
                                                    ' The walk stops as soon as the limit is passed,
                                                    ' because one extra hour already proves the
                                                    ' violation.
                                                    If GD2 > _intRMAX Then Exit For
                                                Else
                                                    Exit For
                                                End If
                                            Else
                                                Exit For
                                            End If
                                            If .intHH - 1 = gintHiruyasumi AndAlso _opt1JKN = 0 Then Exit For
                                        Next
                                        ' The forward walk tests lunch before counting, so it
                                        ' never counts the hour after lunch. Example: lunch at 2,
                                        ' intDHH 3 and busy hours 1-4 give 1 from the backward
                                        ' walk and 1 from hour 4, for a total of 2.
                                        For .intHH = .intDHH + 1 To gintHour
                                            If .intHH - 1 = gintHiruyasumi AndAlso _opt1JKN = 0 Then Exit For
                                            If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(0) > 0 Then
                                                If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intHOPT(1) < 29 Then
                                                    xx = JUGYO(InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)).CRLT(0).intL
                                                Else
                                                    .intTnum = InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)
                                                    For yy = 1 To Sentaku(.intTnum).intCRLTMAX
                                                        If Sentaku(.intTnum).CRLT(yy).intT = GD11 Then
                                                            xx = Sentaku(.intTnum).CRLT(yy).intL
                                                            Exit For
                                                        End If
                                                    Next yy
                                                End If
                                                If Lesson(xx).intNOCount = 0 Then
                                                    GD2 += 1
                                                    If GD2 > _intRMAX Then Exit For
                                                Else
                                                    Exit For
                                                End If
                                            Else
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' The result uses _Rmax in the same way the daily maximum uses
                                    ' _Pmax.
                                    If GD2 > _intRMAX AndAlso _intRMAX > 0 Then
                                        Hyouka.iRMAXFLG = 1
                                        If _Rmax = -1 Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        Else
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                            fWatchS = 4
                                        End If
                                    End If

                                Else

                                    ' With the belt option the count crosses day boundaries. wHH
                                    ' and wDD step through the week, wrapping from gintHour to
                                    ' hour 1 of the next day and from gintDay back to day 1. wHH
                                    ' starts one before intDHH, so the first step lands on the
                                    ' proposal's own slot.
                                    GD2 = 0
                                    wHH = .intDHH - 1
                                    wDD = .intDDD

                                    ' The forward walk covers up to _intRMAX + 1 usable slots. The
                                    ' proposal's own slot passes the occupancy test even when the
                                    ' teacher's cell is empty.
                                    For .intHH = 1 To _intRMAX + 1

                                        wHH += 1

                                        If wHH > gintHour Then

                                            wHH = 1

                                            wDD += 1

                                            If wDD > gintDay Then wDD = 1

                                        End If

                                        ' Cells that are sBLK_, sKYUJITU_ or sTOKU_Sys_ in the
                                        ' base grid are stepped over; they neither count nor end
                                        ' the run.
                                        While Not (gintKihon.iNM(wDD, wHH) <> sBLK_ AndAlso gintKihon.iNM(wDD, wHH) <> sKYUJITU_) OrElse gintKihon.iNM(wDD, wHH) = sTOKU_Sys_

                                            wHH += 1

                                            If wHH > gintHour Then

                                                wHH = 1

                                                wDD += 1

                                                If wDD > gintDay Then wDD = 1

                                            End If
                                        End While

                                        If InTeach2020(GD11).DDHH(wDD)(wHH).intNum(0) > 0 OrElse (wHH = .intDHH AndAlso wDD = .intDDD) Then

                                            If InTeach2020(GD11).DDHH(wDD)(wHH).intHOPT(1) < 29 Then

                                                xx = JUGYO(InTeach2020(GD11).DDHH(wDD)(wHH).intNum(1)).CRLT(0).intL

                                            Else

                                                .intTnum = InTeach2020(GD11).DDHH(wDD)(wHH).intNum(1)

                                                For yy = 1 To Sentaku(.intTnum).intCRLTMAX

                                                    If Sentaku(.intTnum).CRLT(yy).intT = GD11 Then

                                                        xx = Sentaku(.intTnum).CRLT(yy).intL

                                                        Exit For

                                                    End If

                                                Next yy

                                            End If

                                            ' An uncounted lesson ends the walk, and so does an
                                            ' empty cell through the outer Else.
                                            If Lesson(xx).intNOCount = 0 Then

                                                GD2 += 1

                                            Else

                                                Exit For

                                            End If

                                        Else

                                            Exit For

                                        End If

                                    Next

                                    ' The backward walk covers up to _intRMAX usable slots before
                                    ' intDHH, wrapping hour 1 back to gintHour of the previous day
                                    ' and day 1 back to gintDay. GD2 is not reset, so both walks
                                    ' add to one total. Example: _intRMAX 2, counted lessons at
                                    ' hours 1-2 and at the previous day's last hour give 2 + 1 = 3
                                    ' > 2.
                                    wHH = .intDHH
                                    wDD = .intDDD
                                    For .intHH = 1 To _intRMAX
                                        wHH -= 1
                                        If wHH < 1 Then
                                            wHH = gintHour
                                            wDD -= 1
                                            If wDD < 1 Then wDD = gintDay
                                        End If

                                        While Not (gintKihon.iNM(wDD, wHH) <> sBLK_ AndAlso gintKihon.iNM(wDD, wHH) <> sKYUJITU_) OrElse gintKihon.iNM(wDD, wHH) = sTOKU_Sys_
                                            wHH -= 1
                                            If wHH < 1 Then
                                                wHH = gintHour
                                                wDD -= 1
                                                If wDD < 1 Then wDD = gintDay
                                            End If
                                        End While

                                        If InTeach2020(GD11).DDHH(wDD)(wHH).intNum(0) > 0 OrElse (wHH = .intDHH AndAlso wDD = .intDDD) Then
                                            If InTeach2020(GD11).DDHH(wDD)(wHH).intHOPT(1) < 29 Then
                                                xx = JUGYO(InTeach2020(GD11).DDHH(wDD)(wHH).intNum(1)).CRLT(0).intL
                                            Else
                                                .intTnum = InTeach2020(GD11).DDHH(wDD)(wHH).intNum(1)
                                                For yy = 1 To Sentaku(.intTnum).intCRLTMAX
                                                    If Sentaku(.intTnum).CRLT(yy).intT = GD11 Then
                                                        xx = Sentaku(.intTnum).CRLT(yy).intL
                                                        Exit For
                                                    End If
                                                Next yy
                                            End If
                                            If Lesson(xx).intNOCount = 0 Then
                                                GD2 += 1
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    Next

                                    If GD2 > _intRMAX AndAlso _intRMAX > 0 Then
                                        Hyouka.iRMAXFLG = 1
                                        If _Rmax = -1 Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        Else
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                            fWatchS = 4
                                        End If
                                    End If

                                End If
                            End With

                        End If

                        ' Free-period check. AndAlso binds tighter than OrElse, so the check runs
                        ' when gintOPT1JKN is on for a teacher with opt1JKN 0, or when the teacher
                        ' has a positive optNJKN.
                        If gintOPT1JKN > 0 AndAlso Teach(GD11).opt1JKN = 0 OrElse Teach(GD11).optNJKN > 0 Then
                            GD2 = 0
                            GD6 = 0
                            With .pObject
                                ' GD2 counts the day's usable periods: free hours whose iOPT cell
                                ' is positive, plus hours holding a lesson with intNOCount 1.
                                ' Cells of 89 or more count only when gintOPT1JKI or opt1JKin is
                                ' 1. GD6 counts those at or before gintHiruyasumi, or within hours
                                ' 1-4 when gintHiruyasumi is 0 or less.
                                For .intHH = 1 To gintHour
                                    If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(0) = 0 AndAlso Teach(GD11).iOPT.iNM(.intDDD, .intHH) > 0 Then
                                        If Teach(GD11).iOPT.iNM(.intDDD, .intHH) < 89 OrElse gintOPT1JKI = 1 OrElse Teach(GD11).opt1JKin = 1 Then
                                            GD2 += 1
                                            If .intHH <= gintHiruyasumi OrElse .intHH <= 4 AndAlso gintHiruyasumi <= 0 Then GD6 += 1
                                        End If
                                    Else
                                        If InTeach2020(GD11).DDHH(.intDDD)(.intHH).intHOPT(1) < 29 Then
                                            xx = JUGYO(InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)).CRLT(0).intL
                                        Else
                                            .intTnum = InTeach2020(GD11).DDHH(.intDDD)(.intHH).intNum(1)
                                            For yy = 1 To Sentaku(.intTnum).intCRLTMAX
                                                If Sentaku(.intTnum).CRLT(yy).intT = GD11 Then
                                                    xx = Sentaku(.intTnum).CRLT(yy).intL
                                                    Exit For
                                                End If
                                            Next yy
                                        End If
                                        ' An hour holding a lesson with intNOCount 1 counts as
                                        ' usable in the same way a free hour does.
                                        If Lesson(xx).intNOCount = 1 Then
                                            GD2 += 1
                                            If .intHH <= gintHiruyasumi OrElse .intHH <= 4 AndAlso gintHiruyasumi <= 0 Then GD6 += 1
                                        End If
                                    End If
                                Next

                                '1時限不足チェック　指定内
                                If GD2 <= gintOPT1JKN - 1 Then
                                    ' GD2 <= gintOPT1JKN - 1 means fewer usable periods than the
                                    ' global minimum, for example 1 against 2. The flag is raised
                                    ' even when no penalty follows. The global rule penalizes only
                                    ' teachers with no optNJKN of their own, and those teachers
                                    ' are handled by the next test.
                                    Hyouka.i1JIKANFLG = 1
                                    If gintOPT1JKN > 0 AndAlso Teach(GD11).opt1JKN = 0 AndAlso Teach(GD11).optNJKN <= 0 Then
                                        If _1JKNmax = -1 Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        Else
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                            fWatchS = 4
                                        End If
                                    End If
                                End If

                                '1時限不足チェック　授業毎
                                If GD2 <= Teach(GD11).optNJKN - 1 Then
                                    ' Teacher minimum: optNJKN 2 with GD2 1 gives 1 <= 1 and
                                    ' triggers the rule. With optNJKN 0 the test reads GD2 <= -1,
                                    ' so it never fires.
                                    Hyouka.i1JIKANFLG = 1
                                    If Teach(GD11).optNJKN > 0 Then
                                        If _1JKNmax = -1 Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        Else
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                            fWatchS = 4
                                        End If
                                    End If
                                End If

                                '午前中指定
                                If gintOPTGOZEN > 0 OrElse Teach(GD11).optGOZEN > 0 Then
                                    ' Morning rule. When it is enabled globally or for the
                                    ' teacher, having no usable morning period (GD6 = 0) is
                                    ' penalized under the global or teacher free-period options.
                                    If GD6 = 0 AndAlso (gintOPT1JKN > 0 AndAlso Teach(GD11).opt1JKN <= 0 OrElse Teach(GD11).optNJKN > 0) Then
                                        If _1JKNmax = -1 Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        Else
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                            fWatchS = 4
                                        End If
                                    End If
                                End If

                            End With

                        End If

                        ' Same-group rule for teachers with optONAJ 1 and a counted lesson. Every
                        ' other occupied hour of the day is compared with the teacher's entry at
                        ' intDHH, and an hour holding a different placement is tested further.
                        If Teach(GD11).optONAJ = 1 AndAlso Lesson(wLesson).intNOCount = 0 Then
                            For .pObject.intHH = 1 To gintHour
                                If .pObject.intHH <> .pObject.intDHH AndAlso InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intNum(0) > 0 Then
                                    ' The codes are compared in tens, and CShort rounds to the
                                    ' nearest whole number. Codes 10-13 therefore give 1, 20-23
                                    ' give 2, 30-33 give 3 and 40-43 give 4.
                                    If InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intNum(1) <> InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intDHH).intNum(1) OrElse
                                       InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intJnum(1) <> InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intDHH).intJnum(1) OrElse
                                       CShort(InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intHOPT(1) / 10) <> CShort(InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intDHH).intHOPT(1) / 10) Then

                                        If InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intHOPT(1) < 29 Then
                                            ' A regular lesson rejects when some class of the run
                                            ' satisfies Lfunction2 and that lesson's intNOCount is
                                            ' not 1.
                                            If Array.Exists(.pObject.myCC, AddressOf .Lfunction2) AndAlso Lesson(JUGYO(InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then
                                                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                fWatchS = 7
                                                GoTo EndFunction
                                            End If
                                        Else
                                            ' intTnum and intJnum are stored in pObject before the
                                            ' tests, and the proposal's own group and starting
                                            ' number are excluded. Another elective rejects only
                                            ' when its run has class and teacher lists and a
                                            ' NoCount entry other than 1. One of its classes must
                                            ' also satisfy CLSfunction, and one of its teachers
                                            ' Tfunction.
                                            .pObject.intTnum = InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intNum(1)
                                            .pObject.intJnum = InTeach2020(GD11).DDHH(.pObject.intDDD)(.pObject.intHH).intJnum(1)
                                            If .pObject.intTnum <> wT OrElse .pObject.intSJnum <> .pObject.intJnum Then
                                                If Sentaku(.pObject.intTnum).JCCdict.ContainsKey(CShort(.pObject.intJnum)) AndAlso
                                                    Sentaku(.pObject.intTnum).JTTdict.ContainsKey(CShort(.pObject.intJnum)) AndAlso
                                                    Sentaku(.pObject.intTnum).JOPT_NoCountOrnot.ContainsKey(CShort(.pObject.intJnum)) AndAlso
                                                    Sentaku(.pObject.intTnum).JOPT_NoCountOrnot(CShort(.pObject.intJnum)) <> 1 AndAlso
                                                    Array.Exists(Sentaku(.pObject.intTnum).JCCdict(CShort(.pObject.intJnum)), AddressOf .pObject.CLSfunction) AndAlso
                                                    Array.Exists(Sentaku(.pObject.intTnum).JTTdict(CShort(.pObject.intJnum)), AddressOf .Tfunction) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                        End If

                                    End If

                                End If

                            Next

                        End If

                    Next wLesson

                End With

            Next GD11

            'フォロースルー'スタッフ

            For Each GD11 As Integer In myTT

                ' Each teacher gets a teach_followerror holder that receives wTE as pObject4 and
                ' the teacher as intteach; its predicates feed Array.Exists below.
                With New teach_followerror()
                    .pObject4 = wTE
                    .intteach = GD11
                    ' Runs only when gintTCLSRen, the teacher's optTCLSRen or optGakunen is set.
                    ' The first two guard the lfunction and LREN tests, and optGakunen guards the
                    ' tests made after strZoku1 is loaded.
                    If gintTCLSRen > 0 OrElse Teach(GD11).optTCLSRen > 0 OrElse Teach(GD11).optGakunen > 0 Then

                        ' The preceding slot is intDHH - 1 + intSJnum - intSKnum. For example,
                        ' intDHH 3, intSJnum 2 and intSKnum 1 give hour 3. The slot is skipped on
                        ' the first hour or when it equals gintHiruyasumi.
                        If .pObject4.intDHH > 1 AndAlso .pObject4.intDHH - 1 + .pObject4.intSJnum - .pObject4.intSKnum <> gintHiruyasumi Then
                            '前
                            If InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH - 1 + .pObject4.intSJnum - .pObject4.intSKnum).intNum(0) > 0 Then
                                ' For a regular lesson, lfunction1_1 runs under the TCLSRen
                                ' switches. strZoku1 is then loaded from that lesson's class
                                ' before lfunction2_1 runs for optGakunen.
                                Select Case InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH - 1 + .pObject4.intSJnum - .pObject4.intSKnum).intHOPT(1)
                                    Case 10, 11, 12, 13, 20, 21, 22, 23
                                        If (gintTCLSRen > 0 OrElse Teach(GD11).optTCLSRen > 0) AndAlso Array.Exists(.pObject4.myCC, AddressOf .lfunction1_1) Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        End If
                                        .pObject4.strZoku1 = Class_Renamed(JUGYO(InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH - 1 + .pObject4.intSJnum - .pObject4.intSKnum).intNum(1)).CRLT(0).intC).strZoku1
                                        If Teach(GD11).optGakunen > 0 AndAlso Array.Exists(.pObject4.myCC, AddressOf .pObject4.lfunction2_1) Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        End If
                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                        ' For an elective, intTnum and intJnum are stored first.
                                        ' The group must not be CannotIn and must have a teacher
                                        ' satisfying Tfunction1_3 before the class predicates for
                                        ' each switch are tried.
                                        .pObject4.intTnum = InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH - 1 + .pObject4.intSJnum - .pObject4.intSKnum).intNum(1)
                                        .pObject4.intJnum = InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH - 1 + .pObject4.intSJnum - .pObject4.intSKnum).intJnum(1)
                                        If Sentaku(.pObject4.intTnum).CannotIn = False AndAlso Sentaku(.pObject4.intTnum).JTTdict.ContainsKey(CShort(.pObject4.intJnum)) AndAlso Array.Exists(Sentaku(.pObject4.intTnum).JTTdict(CShort(.pObject4.intJnum)), AddressOf .Tfunction1_3) Then
                                            If gintTCLSRen > 0 OrElse Teach(GD11).optTCLSRen > 0 Then
                                                If Array.Exists(.pObject4.myCC, AddressOf .pObject4.lfunction1_3) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                            If Teach(GD11).optGakunen > 0 Then
                                                If Array.Exists(.pObject4.myCC, AddressOf .pObject4.lfunction2_3) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                        End If
                                End Select
                            End If
                        End If

                        ' The following slot is intDHH + intLEN + intSJnum - intSKnum, so intDHH
                        ' 3, intLEN 2 and equal start numbers give hour 5. It must be within
                        ' gintHour and must not be the first hour after lunch.
                        If .pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum <= gintHour AndAlso .pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum <> gintHiruyasumi + 1 Then
                            '後（１時限の後）
                            If InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum).intNum(0) > 0 Then
                                ' Uses the same two cases as the preceding slot. Regular lessons
                                ' use LRENfunction and RENRENfunction; electives use Tfunction2_3,
                                ' LRENRENfunction and RENRENRENfunction.
                                Select Case InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum).intHOPT(1)
                                    Case 10, 11, 12, 13, 20, 21, 22, 23
                                        If (gintTCLSRen > 0 OrElse Teach(GD11).optTCLSRen > 0) AndAlso Array.Exists(.pObject4.myCC, AddressOf .LRENfunction) Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        End If
                                        .pObject4.strZoku1 = Class_Renamed(JUGYO(InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum).intNum(1)).CRLT(0).intC).strZoku1
                                        If Teach(GD11).optGakunen > 0 AndAlso Array.Exists(.pObject4.myCC, AddressOf .pObject4.RENRENfunction) Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            fWatchS = 7
                                            GoTo EndFunction
                                        End If
                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                        .pObject4.intTnum = InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum).intNum(1)
                                        .pObject4.intJnum = InTeach2020(GD11).DDHH(.pObject4.intDDD)(.pObject4.intDHH + .pObject4.intLEN + .pObject4.intSJnum - .pObject4.intSKnum).intJnum(1)
                                        If Sentaku(.pObject4.intTnum).CannotIn = False AndAlso Sentaku(.pObject4.intTnum).JTTdict.ContainsKey(CShort(.pObject4.intJnum)) AndAlso Array.Exists(Sentaku(.pObject4.intTnum).JTTdict(CShort(.pObject4.intJnum)), AddressOf .Tfunction2_3) Then
                                            If gintTCLSRen > 0 OrElse Teach(GD11).optTCLSRen > 0 Then
                                                If Array.Exists(.pObject4.myCC, AddressOf .pObject4.LRENRENfunction) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                            If Teach(GD11).optGakunen > 0 Then
                                                If Array.Exists(.pObject4.myCC, AddressOf .pObject4.RENRENRENfunction) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    End If

                End With

            Next GD11

            '副担任 担任重複
            For Each xCLS As Integer In wTE.myCC

                ' Class neighbour checks for each class of the run. They are enabled by gintNoTndm
                ' and use the same preceding and following slot arithmetic as the teacher checks,
                ' but on the class timetable.
                With New class_followerror()
                    .Pobject7 = wTE
                    .intCls = xCLS
                    If gintNoTndm > 0 Then
                        ' The preceding slot is skipped on the first hour or when it falls on
                        ' gintHiruyasumi.
                        If .Pobject7.intDHH > 1 AndAlso .Pobject7.intDHH - 1 + .Pobject7.intSJnum - .Pobject7.intSKnum <> gintHiruyasumi Then '前

                            If InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH - 1 + .Pobject7.intSJnum - .Pobject7.intSKnum).intNum(0) > 0 Then '前

                                ' Before the run, only codes 10, 13, 20 and 23 count as regular
                                ' and 30, 33, 40 and 43 as elective. The following slot accepts
                                ' the full 10-13, 20-23, 30-33 and 40-43 ranges.
                                Select Case InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH - 1 + .Pobject7.intSJnum - .Pobject7.intSKnum).intHOPT(1) '前

                                    Case 10, 13, 20, 23

                                        ' A regular neighbour is considered only when its lesson's
                                        ' strZoku2 is non-empty. It then rejects if some lesson of
                                        ' the run satisfies RLfunction1.
                                        If Lesson(JUGYO(InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH - 1 + .Pobject7.intSJnum - .Pobject7.intSKnum).intNum(1)).CRLT(0).intL).strZoku2 <> "" Then
                                            If Array.Exists(.Pobject7.myLL, AddressOf .RLfunction1) Then
                                                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                fWatchS = 7
                                                GoTo EndFunction
                                            End If
                                        End If

                                    Case 30, 33, 40, 43

                                        .Pobject7.intTnum = InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH - 1 + .Pobject7.intSJnum - .Pobject7.intSKnum).intNum(1)
                                        .Pobject7.intJnum = InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH - 1 + .Pobject7.intSJnum - .Pobject7.intSKnum).intJnum(1)
                                        ' An elective neighbour rejects when its class list has a
                                        ' class satisfying RLfunction2, its run number is within
                                        ' numMAX, and its lesson list has an entry satisfying
                                        ' Pobject7.RLfunction2_1.
                                        If Sentaku(.Pobject7.intTnum).JCCdict.ContainsKey(CShort(.Pobject7.intJnum)) AndAlso Array.Exists(Sentaku(.Pobject7.intTnum).JCCdict(CShort(.Pobject7.intJnum)), AddressOf .RLfunction2) Then
                                            If .Pobject7.intJnum <= Sentaku(.Pobject7.intTnum).numMAX Then
                                                If Sentaku(.Pobject7.intTnum).JLLdict.ContainsKey(CShort(.Pobject7.intJnum)) AndAlso Array.Exists(Sentaku(.Pobject7.intTnum).JLLdict(CShort(.Pobject7.intJnum)), AddressOf .Pobject7.RLfunction2_1) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                        End If
                                End Select
                            End If
                        End If

                        If .Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum <= gintHour AndAlso .Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum <> gintHiruyasumi + 1 Then '後（１時限の後）

                            If InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum).intNum(0) > 0 Then

                                Select Case InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum).intHOPT(1)

                                    Case 10, 11, 12, 13, 20, 21, 22, 23

                                        If Lesson(JUGYO(InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum).intNum(1)).CRLT(0).intL).strZoku2 <> "" Then
                                            If Array.Exists(.Pobject7.myLL, AddressOf .RLfunction3) Then
                                                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                fWatchS = 7
                                                GoTo EndFunction
                                            End If
                                        End If

                                    Case 30, 31, 32, 33, 40, 41, 42, 43

                                        .Pobject7.intTnum = InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum).intNum(1) '相手先
                                        .Pobject7.intJnum = InClass2020(.intCls).DDHH(.Pobject7.intDDD)(.Pobject7.intDHH + .Pobject7.intLEN + .Pobject7.intSJnum - .Pobject7.intSKnum).intJnum(1)
                                        ' Mirrors the preceding-slot test with RLfunction4 and
                                        ' RLfunction4_3.
                                        If Sentaku(.Pobject7.intTnum).JCCdict.ContainsKey(CShort(.Pobject7.intJnum)) AndAlso Array.Exists(Sentaku(.Pobject7.intTnum).JCCdict(CShort(.Pobject7.intJnum)), AddressOf .RLfunction4) Then
                                            If .Pobject7.intJnum <= Sentaku(.Pobject7.intTnum).numMAX Then
                                                If Sentaku(.Pobject7.intTnum).JLLdict.ContainsKey(CShort(.Pobject7.intJnum)) AndAlso Array.Exists(Sentaku(.Pobject7.intTnum).JLLdict(CShort(.Pobject7.intJnum)), AddressOf .Pobject7.RLfunction4_3) Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    fWatchS = 7
                                                    GoTo EndFunction
                                                End If
                                            End If
                                        End If

                                End Select
                            End If
                        End If
                    End If
                End With

            Next xCLS

            '基本型ラン
            For Each xRRR As Integer In myRR

                ' Room check at the proposal's first hour only. It applies to rooms with intLEN
                ' above 1 whose cell at intDHH holds more entries than intLEN.
                If Room(xRRR).intLEN > 1 AndAlso Room(xRRR).intLEN < InRoom2020(xRRR).DDHH(wTE.intDDD)(wTE.intDHH).intNum(0) Then
                    GD2 = 0
                    GD5 = 0
                    ' Counts changes of intNum across the entries, starting from 0. Example:
                    ' entries 4, 4, 7 give 2 and reject, while 4, 4, 4 give 1 and pass.
                    For j = 1 To InRoom2020(xRRR).DDHH(wTE.intDDD)(wTE.intDHH).intNum(0)
                        If Not InRoom2020(xRRR).DDHH(wTE.intDDD)(wTE.intDHH).intNum(j) = GD5 Then
                            GD2 += 1
                            GD5 = InRoom2020(xRRR).DDHH(wTE.intDDD)(wTE.intDHH).intNum(j)
                        End If
                    Next

                    If GD2 > 1 Then
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        fWatchS = 7
                        GoTo EndFunction
                    End If
                End If
            Next xRRR
        End If

        ' These checks sit outside the n block. For groups with exactly two runs, fLLDaysRunAR
        ' judges the run's lessons and classes on this day, and its code 37 rejects.
        If Sentaku(wT).numMAX = 2 Then
            Select Case fLLDaysRunAR(wTE.myLL, wTE.myCC, wTE.intDDD, wTE.intSJnum, TenaTEIAN.intNum, TenaTEIAN.intSJ)
                Case 37  'ダメ
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                    fWatchS = 7
                    GoTo EndFunction
            End Select
        End If


        ' Applies to two-run groups that start after lunch (intDHH above gintHiruyasumi) and whose
        ' recounted length is not 2. fLL2NoAfterNoonS code 40 rejects.
        If Sentaku(wT).numMAX = 2 AndAlso wTE.intDHH > gintHiruyasumi AndAlso Not Sentaku(wT).numMAX = wTE.intLEN Then
            Select Case fLL2NoAfterNoonS(wT, wTE.myLL, wTE.intSJnum)
                Case 40 'ダメ
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                    fWatchS = 7
                    GoTo EndFunction
            End Select
        End If

        If Sentaku(wT).numMAX = 2 Then
            ' Soft finding when the two intDnum values differ by exactly one, for example 2 and 3.
            ' This check and the next combine 4 into fWatchS through fHyoukaADD instead of
            ' assigning it.
            If System.Math.Abs(CShort(Sentaku(wT).intDnum(1) - Sentaku(wT).intDnum(2))) = 1 Then
                Hyouka.iAKIFLG = 1
                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                fWatchS = fHyoukaADD(fWatchS, 4)
            End If
        End If

        ' Counts how many of the group's runs have intHnum equal to the proposal's starting hour,
        ' reusing wTE.intHH as the counter.
        GD2 = 0
        For wTE.intHH = 1 To Sentaku(wT).numMAX
            If Sentaku(wT).intHnum(wTE.intHH) = wTE.intDHH Then
                GD2 += 1
            End If
        Next

        ' Soft finding when more than one run, and more than half of them, share that hour.
        ' Example: numMAX 3 with 2 matches gives 4 > 3 and flags, while numMAX 4 with 2 matches
        ' gives 4 > 4 and does not.
        If GD2 > 1 Then
            If GD2 * 2 > Sentaku(wT).numMAX Then
                Hyouka.iYOKOFLG = 1
                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                fWatchS = fHyoukaADD(fWatchS, 4)
            End If
        End If
' Every hard rejection and the disabled-run exit jump here, and the function returns whatever
' fWatchS holds at that point.
EndFunction:

    End Function
End Module

' Evaluates one proposed placement of a JUGYO block on day DDD starting at period DHH, checking it
' against the InClass2020, InTeach2020 and InRoom2020 grids and the Lesson, Teach, Class_Renamed,
' Sentaku and Room settings. fWatchJ first clears the Hyouka flags and then runs its checks in a
' fixed order. A hard violation passes 7 through fHyoukaADD into StatFLG, sets the result to 7 and
' jumps straight to Err1, so the later checks are skipped. A soft finding sets a Hyouka flag,
' passes 4 through fHyoukaADD, sets or combines the result with 4, and evaluation goes on. The
' per-day values read from CLOPT_DAYS_ONOFF for DDD decide whether the run-length, daily-maximum
' and OPT1JKN findings are hard or soft.
Option Strict Off
Option Explicit On

Imports BelneDex.TENAOSI
Imports BelneDex.TblDefine
Imports BelneDex.Define
Imports BelneDex.Define2
Imports BelneDex.AI2020

Partial Module AIgogo
    ''' <summary>
    ''' Evaluates the candidate TenaTEIAN for JUGYO(TenaTEIAN.intNum) and fills Hyouka. The result
    ''' is 99 when no check assigns it, 10 or 11 from the period option scan, 4 or a fHyoukaADD
    ''' combination for soft findings, and 7 for the first hard violation. Both parameters are
    ''' ByRef, so the Hyouka fields written here are what the caller sees.
    ''' </summary>
    Public Function fWatchJ(ByRef TenaTEIAN As tblTEIAN, ByRef Hyouka As tblHYOUKA) As Integer
        Dim i As Integer
        Dim c As Integer, r As Integer
        Dim j As Integer, m As Integer
        Dim act As String = ""
        Dim tCrlt As String = ""
        Dim y As Integer, o As Integer, hs As Integer, ob As Integer
        Dim [tO] As Integer, tS As Integer, oLL As Integer
        Dim cls1 As Integer, cls As Integer, nff As Integer
        Dim LEN As Integer, jCls As Integer
        Dim DDD As Integer, DHH As Integer
        Dim hT As Integer, hR As Integer
        Dim hLL As Integer
        Dim aCH As Integer, aCH2 As Short
        Dim c1 As Integer, curH As Integer, curD As Integer


        ' These are the per-day override values for DDD from CLOPT_DAYS_ONOFF. A value of -1 means
        ' there is no override, and then the run-length, daily-maximum and OPT1JKN checks below
        ' fail hard (7) instead of soft (4).
        Dim dic_tenaOpt_OPTREN_ONOFF As Integer
        Dim dic_tenaOpt_OPTMAX_ONOFF As Integer
        Dim dic_tenaOpt_OPT1JKN_ONOFF As Integer

        ' cls1 indexes JUGYO and jCls selects which block of that record is being placed. nff is
        ' subtracted together with jCls when the neighbouring periods are located. The intLEN read
        ' here is replaced by a recount below.
        cls1 = TenaTEIAN.intNum
        jCls = TenaTEIAN.intJnum
        nff = TenaTEIAN.intKnum
        LEN = TenaTEIAN.intLEN

        ' The class, room and Teach indices used by the later checks all come from the first CRLT
        ' entry of the JUGYO record.
        cls = JUGYO(cls1).CRLT(0).intC
        r = JUGYO(cls1).CRLT(0).intR
        tS = JUGYO(cls1).CRLT(0).intT


        ' iXLL, the lesson index of CRLT(0), keys both the Lesson table and the OPTABCdictLL
        ' lookup.
        Dim iXLL As Integer = JUGYO(cls1).CRLT(0).intL
        Dim lst_allOpt_LL As HashSet(Of Integer) = Nothing
        Dim OFF_OPTABC As Boolean = False

        ' AndAlso binds tighter than OrElse, so OFF_OPTABC becomes True whenever no set was
        ' obtained: when the dictionary is Nothing, when the key is absent, or when the stored
        ' entry is Nothing. The later scan that reads lst_allOpt_LL is gated on Not OFF_OPTABC, so
        ' it only runs with a non-null set.
        If OPTABCdictLL IsNot Nothing AndAlso Not OPTABCdictLL.TryGetValue(iXLL, lst_allOpt_LL) OrElse lst_allOpt_LL Is Nothing Then
            OFF_OPTABC = True
        End If


        ' 99 is the result returned when no check below assigns i.
        i = 99
        ' Hyouka is ByRef and may still hold values from an earlier evaluation, so StatFLG and the
        ' eight flags are zeroed before any check runs.
        Hyouka.StatFLG = 0
        Hyouka.i1JIKANFLG = 0
        Hyouka.iABCFLG = 0
        Hyouka.iAKIFLG = 0
        Hyouka.iDMAXFLG = 0
        Hyouka.iOBIFLG = 0
        Hyouka.iOnajiFLG = 0
        Hyouka.iRMAXFLG = 0
        Hyouka.iYOKOFLG = 0

        ' This call comes after the reset, so any Hyouka fields fWatchObi sets are not cleared
        ' afterwards.
        If prin.gintOBIFLG > 0 Then
            fWatchObi(TenaTEIAN, Hyouka)
        End If

        ' LEN is recounted as the number of JUGYO(cls1) entries whose intJnum equals jCls. For
        ' example, numMAX=4 with intJnum values 1,1,2,2 and jCls=2 gives LEN=2. The candidate then
        ' covers periods DHH through DHH+LEN-1.
        LEN = 0
        For o = 1 To JUGYO(cls1).numMAX
            If jCls = JUGYO(cls1).intJnum(o) Then
                LEN = LEN + 1
            End If
        Next

        DDD = TenaTEIAN.intDDD
        DHH = TenaTEIAN.intDHH '追加

        ' When the day option switch is off, or DDD has no entry, the value is forced to -1.
        If Gint_OPT_DAYS_ONOFF = 0 OrElse Not CLOPT_DAYS_ONOFF.DIC_OPT_OPTREN_ONOFF.TryGetValue(DDD, dic_tenaOpt_OPTREN_ONOFF) Then
            dic_tenaOpt_OPTREN_ONOFF = -1
        End If
        If Gint_OPT_DAYS_ONOFF = 0 OrElse Not CLOPT_DAYS_ONOFF.DIC_OPT_OPTMAX_ONOFF.TryGetValue(DDD, dic_tenaOpt_OPTMAX_ONOFF) Then
            dic_tenaOpt_OPTMAX_ONOFF = -1
        End If
        If Gint_OPT_DAYS_ONOFF = 0 OrElse Not CLOPT_DAYS_ONOFF.DIC_OPT_OPT1JKN_ONOFF.TryGetValue(DDD, dic_tenaOpt_OPT1JKN_ONOFF) Then
            dic_tenaOpt_OPT1JKN_ONOFF = -1
        End If

        ' Walks the candidate periods; for example, DHH=3 and LEN=2 checks y=3 and y=4. The loop
        ' stops without a result at a period outside 0..gintHour, at a gintKihon code of 0, 17 or
        ' 57, or at a class option of 0. A Lesson option above 89 yields 11 and takes precedence
        ' over a Teach option above 89 at the same y, which yields 10. Neither jumps to Err1, so
        ' later checks can still overwrite i.
        For o = 1 To LEN
            y = DHH + o - 1
            If y > gintHour OrElse y < 0 Then
                Exit For
            End If
            If gintKihon.iNM(DDD, y) = 0 OrElse gintKihon.iNM(DDD, y) = 17 OrElse gintKihon.iNM(DDD, y) = 57 OrElse Class_Renamed(cls).iOPT.iNM(DDD, y) = 0 Then
                Exit For
            End If
            ' The lesson and teacher options are both read at each period y.
            If Lesson(iXLL).iOPT.iNM(DDD, y) > 89 Then
                i = 11
                Exit For
            End If
            If Teach(tS).iOPT.iNM(DDD, y) > 89 Then
                i = 10
                Exit For
            End If
        Next


        ' Only two-entry JUGYO records are checked with fLLDaysRun. A return of 37 fails hard;
        ' every other value, including 0, passes.
        If JUGYO(cls1).numMAX = 2 Then

            Select Case fLLDaysRun(iXLL, cls, DDD, jCls, TenaTEIAN.intNum, TenaTEIAN.intSJ)
                Case 0
                Case 37
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                    i = 7
                    GoTo Err1
                Case Else

            End Select

        End If

        ' Applies when numMAX is at least 2, the block starts after gintHiruyasumi, Lesson
        ' intCareAFTN is 1, and the block does not cover all numMAX entries. Only a return of 40
        ' from fLL2NoAfterNoonJ fails. When LEN equals numMAX the call is skipped.
        If JUGYO(cls1).numMAX >= 2 AndAlso DHH > gintHiruyasumi AndAlso Lesson(iXLL).intCareAFTN = 1 Then
            If JUGYO(cls1).numMAX <> LEN Then
                Select Case fLL2NoAfterNoonJ(cls1, iXLL, jCls)
                    Case 0
                    Case 40
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        i = 7
                        GoTo Err1
                    Case Else
                End Select
            End If
        End If


        ' Checks whether lesson iXLL already appears for class cls on day DDD. Lessons with
        ' int2PerDay=1 are delegated to fLLPerDaysJ, where 30 and 36 fail hard while 0, 23 and any
        ' other value pass.
        If gintONAJI > 0 Then


            If Lesson(iXLL).int2PerDay = 1 Then

                Select Case fLLPerDaysJ(cls1, iXLL, cls, DDD, DHH, jCls, 1)
                    Case 0
                    Case 23
                    Case 30, 36
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        i = 7
                        GoTo Err1
                    Case Else
                End Select

            Else

                ' Scans every period of DDD in the class grid, including the candidate's own
                ' periods. An entry with intHOPT below 29 is a JUGYO index and matches when its
                ' CRLT(0) lesson is iXLL. The block itself is excluded by requiring a different
                ' JUGYO index or a different intJnum.
                For o = 1 To gintHour
                    If InClass2020(cls).DDHH(DDD)(o).intNum(0) > 0 Then
                        If Hyouka.iOnajiFLG = 0 Then

                            For m = 1 To InClass2020(cls).DDHH(DDD)(o).intNum(0)
                                If InClass2020(cls).DDHH(DDD)(o).intHOPT(m) < 29 Then
                                    If JUGYO(InClass2020(cls).DDHH(DDD)(o).intNum(m)).CRLT(0).intL = iXLL AndAlso (InClass2020(cls).DDHH(DDD)(o).intNum(m) <> cls1 OrElse InClass2020(cls).DDHH(DDD)(o).intJnum(m) <> jCls) Then


                                        ' iOnajiFLG is set before the jump, so it is still visible
                                        ' in Hyouka after the return.
                                        Hyouka.iOnajiFLG = 1
                                        If gintONAJI > 0 Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            i = 7
                                            GoTo Err1
                                        Else
                                            If prin.gintOBIFLG > 0 Then
                                            Else
                                                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                                i = fHyoukaADD(i, 4)
                                            End If
                                        End If
                                        Exit For
                                    End If
                                Else '仙拓
                                    ' Sentaku entries are checked only when gintONAJIJS is 0. A
                                    ' CRLT row matches when its lesson is iXLL and its jFlg at
                                    ' position aCH2-1 holds the ○ mark, where aCH2 is the entry's
                                    ' intJnum. The aCH2 > 0 test keeps that index from going below
                                    ' zero.
                                    If gintONAJIJS = 0 Then
                                        aCH2 = InClass2020(cls).DDHH(DDD)(o).intJnum(m)
                                        For c = 1 To Sentaku(InClass2020(cls).DDHH(DDD)(o).intNum(m)).intCRLTMAX

                                            If aCH2 > 0 AndAlso Sentaku(InClass2020(cls).DDHH(DDD)(o).intNum(m)).CRLT(c).intL = iXLL AndAlso Sentaku(InClass2020(cls).DDHH(DDD)(o).intNum(m)).CRLT(c).jFlg(aCH2 - 1) = "○"c Then
                                                Hyouka.iOnajiFLG = 1
                                                If gintONAJI > 0 Then
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    i = 7
                                                    GoTo Err1
                                                Else
                                                    If prin.gintOBIFLG > 0 Then

                                                    Else
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                                        i = fHyoukaADD(i, 4)
                                                    End If
                                                End If

                                                Exit For
                                            End If

                                        Next
                                    End If
                                End If
                            Next

                        End If


                    End If

                Next


            End If

        End If


        ' Scans DDD in the class grid for periods outside the candidate range; with DHH=2 and
        ' LEN=2, periods 2 and 3 are skipped. It looks for any lesson that appears in
        ' lst_allOpt_LL for iXLL. With gintABC=1 the first hit fails hard. Otherwise a hit sets
        ' iABCFLG and adds 4, and the iABCFLG test then skips all later periods.
        For o = 1 To gintHour
            If Hyouka.iABCFLG = 0 AndAlso Not OFF_OPTABC Then
                If InClass2020(cls).DDHH(DDD)(o).intNum(0) > 0 _
                AndAlso (o < DHH OrElse o > DHH + LEN - 1) Then
                    For m = 1 To InClass2020(cls).DDHH(DDD)(o).intNum(0)
                        [tO] = InClass2020(cls).DDHH(DDD)(o).intNum(m)
                        ' Codes 10–13 and 20–23 hold a JUGYO index whose CRLT(0) lesson is tested.
                        ' Codes 30–33 and 40–43 hold a Sentaku index, and its JLLdict list for the
                        ' entry's intJnum is searched. All other codes are ignored.
                        Select Case InClass2020(cls).DDHH(DDD)(o).intHOPT(m)
                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                oLL = JUGYO([tO]).CRLT(0).intL

                                If lst_allOpt_LL.Contains(oLL) Then
                                    Hyouka.iABCFLG = 1
                                    If gintABC = 1 Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    Else
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                        i = fHyoukaADD(i, 4)
                                    End If
                                    ' Exit For leaves only the entry loop for this period; the
                                    ' outer period loop is then stopped by the iABCFLG test.
                                    Exit For
                                End If

                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                If Array.Exists(Sentaku([tO]).JLLdict(InClass2020(cls).DDHH(DDD)(o).intJnum(m)), Function(lNo) lst_allOpt_LL.Contains(lNo)) Then '2022/02/19
                                    Hyouka.iABCFLG = 1
                                    If gintABC = 1 Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    Else
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                                        i = fHyoukaADD(i, 4)
                                    End If
                                End If
                            Case Else

                        End Select

                    Next
                End If
            End If
        Next

        ' A Teach optMAX of zero or less falls back to gintOPTMAX, so the global limit applies
        ' unless a positive per-Teach value is set.
        hT = Teach(tS).optMAX
        If hT <= 0 Then
            hT = gintOPTMAX
        End If

        ' AndAlso binds tighter than OrElse. The neighbour checks therefore run when either run
        ' setting is on (gintTCLSRen positive or optTCLSRen nonzero), or when optGakunen is
        ' positive and class cls has a nonblank strZoku1.
        If Not (gintTCLSRen <= 0 AndAlso Teach(tS).optTCLSRen = 0) OrElse Teach(tS).optGakunen > 0 AndAlso Class_Renamed(cls).strZoku1 <> "" Then

            ' The preceding period is DHH-1+jCls-nff; with DHH=3 and jCls equal to nff it is
            ' period 2. It is skipped when it equals gintHiruyasumi. Only the first entry (index
            ' 1) of that Teach slot is examined.
            If DHH > 1 Then
                If DHH - 1 + jCls - nff <> gintHiruyasumi Then
                    If InTeach2020(tS).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(0) > 0 Then
                        Select Case InTeach2020(tS).DDHH(DDD)(DHH - 1 + jCls - nff).intHOPT(1)
                            Case 10, 11, 12, 13, 20, 21, 22, 23

                                If gintTCLSRen > 0 OrElse Teach(tS).optTCLSRen <> 0 Then
                                    ' With a run setting on, the same Teach teaching class cls in
                                    ' the adjacent period fails hard.
                                    If JUGYO(InTeach2020(tS).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(1)).CRLT(0).intC = cls Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    End If
                                End If

                                ' With optGakunen positive, an adjacent JUGYO class whose strZoku1
                                ' is nonblank and differs from that of cls fails hard. A blank
                                ' strZoku1 on the adjacent class passes.
                                act = Class_Renamed(JUGYO(InTeach2020(tS).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(1)).CRLT(0).intC).strZoku1
                                If Teach(tS).optGakunen > 0 Then
                                    If act <> "" Then
                                        If Class_Renamed(cls).strZoku1 <> act Then


                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            i = 7
                                            GoTo Err1
                                        End If
                                    End If
                                End If

                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                aCH = InTeach2020(tS).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(1)
                                aCH2 = InTeach2020(tS).DDHH(DDD)(DHH - 1 + jCls - nff).intJnum(1)

                                ' Sentaku entries marked CannotIn are ignored. The checks apply
                                ' only when JTTdict for the slot's intJnum lists tS. Under a run
                                ' setting, JCCdict is then searched for cls; under optGakunen, it
                                ' is searched for any class with a nonblank strZoku1 that differs
                                ' from that of cls.
                                If Not Sentaku(aCH).CannotIn Then
                                    If Sentaku(aCH).JTTdict.ContainsKey(aCH2) Then
                                        If Array.Exists(Sentaku(aCH).JTTdict(aCH2), Function(tNo) tNo = tS) Then '2022/02/19

                                            If gintTCLSRen > 0 OrElse Teach(tS).optTCLSRen <> 0 Then
                                                If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) cNo = cls) Then '2022/02/19
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    i = 7
                                                    GoTo Err1
                                                End If
                                            End If

                                            If Teach(tS).optGakunen > 0 Then
                                                If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) Class_Renamed(cNo).strZoku1 <> "" AndAlso Class_Renamed(cNo).strZoku1 <> Class_Renamed(cls).strZoku1) Then '2022/02/19
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    i = 7
                                                    GoTo Err1

                                                End If

                                            End If


                                        End If
                                    End If
                                End If

                        End Select

                    End If
                End If

            End If


            ' The following period is DHH+LEN+jCls-nff and is checked only when the block ends
            ' before gintHour; with DHH=3, LEN=2 and jCls equal to nff it is period 5. It is
            ' skipped when it equals gintHiruyasumi+1, so neighbours across that boundary are not
            ' compared. The same JUGYO and Sentaku tests as for the preceding period apply.
            If DHH + LEN - 1 < gintHour Then

                If Not (DHH + LEN + jCls - nff = gintHiruyasumi + 1) Then
                    If InTeach2020(tS).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(0) > 0 Then
                        Select Case InTeach2020(tS).DDHH(DDD)(DHH + LEN + jCls - nff).intHOPT(1)
                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                If gintTCLSRen > 0 OrElse Teach(tS).optTCLSRen <> 0 Then
                                    If JUGYO(InTeach2020(tS).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(1)).CRLT(0).intC = cls Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    End If
                                End If

                                act = Class_Renamed(JUGYO(InTeach2020(tS).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(1)).CRLT(0).intC).strZoku1
                                If Teach(tS).optGakunen > 0 Then
                                    If act <> "" Then
                                        If Class_Renamed(cls).strZoku1 <> act Then
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            i = 7
                                            GoTo Err1
                                        End If
                                    End If
                                End If

                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                aCH = InTeach2020(tS).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(1)
                                aCH2 = InTeach2020(tS).DDHH(DDD)(DHH + LEN + jCls - nff).intJnum(1)


                                If Not Sentaku(aCH).CannotIn Then
                                    If Sentaku(aCH).JTTdict.ContainsKey(aCH2) Then
                                        If Array.Exists(Sentaku(aCH).JTTdict(aCH2), Function(tNo) tNo = tS) Then '2022/02/19

                                            If gintTCLSRen > 0 OrElse Teach(tS).optTCLSRen <> 0 Then
                                                If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) cNo = cls) Then '2022/02/19

                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    i = 7
                                                    GoTo Err1
                                                End If
                                            End If

                                            If Teach(tS).optGakunen > 0 Then
                                                If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) Class_Renamed(cNo).strZoku1 <> "" AndAlso Class_Renamed(cNo).strZoku1 <> Class_Renamed(cls).strZoku1) Then '2022/02/19
                                                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                    i = 7
                                                    GoTo Err1

                                                End If


                                            End If


                                        End If
                                    End If
                                End If
                        End Select


                    End If
                End If
            End If

        End If


        ' Runs when gintNoTndm is on and the Lesson strZoku2 is nonblank after Trim. The
        ' class-grid periods just before and after the block must not hold a lesson with the same
        ' strZoku2. Period positions and gintHiruyasumi skips match the Teach neighbour checks
        ' above.
        If gintNoTndm > 0 Then
            If Trim(Lesson(iXLL).strZoku2) <> "" Then
                If DHH > 1 Then
                    If DHH - 1 + jCls - nff <> gintHiruyasumi Then
                        If InClass2020(cls).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(0) > 0 Then
                            ' Before the block, only codes 10, 13, 20, 23 and 30, 33, 40, 43 are
                            ' compared. The period after the block compares the full 10–13, 20–23,
                            ' 30–33 and 40–43 sets.
                            Select Case InClass2020(cls).DDHH(DDD)(DHH - 1 + jCls - nff).intHOPT(1)
                                Case 10, 13, 20, 23
                                    If Lesson(JUGYO(InClass2020(cls).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(iXLL).strZoku2 Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    End If
                                Case 30, 33, 40, 43
                                    aCH = InClass2020(cls).DDHH(DDD)(DHH - 1 + jCls - nff).intNum(1)
                                    aCH2 = InClass2020(cls).DDHH(DDD)(DHH - 1 + jCls - nff).intJnum(1)
                                    ' A Sentaku neighbour counts only when its JCCdict for the
                                    ' intJnum lists cls, that intJnum is no greater than numMAX,
                                    ' and its JLLdict holds a lesson with the same strZoku2. That
                                    ' comparison is not trimmed, unlike the guard above.
                                    If Sentaku(aCH).JCCdict.ContainsKey(aCH2) Then
                                        If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) cNo = cls) Then '2022/02/19
                                            If aCH2 <= Sentaku(aCH).numMAX Then
                                                If Sentaku(aCH).JLLdict.ContainsKey(aCH2) Then
                                                    If Array.Exists(Sentaku(aCH).JLLdict(aCH2), Function(lNo) Lesson(lNo).strZoku2 = Lesson(iXLL).strZoku2) Then '2022/02/19
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                        i = 7
                                                        GoTo Err1
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If

                            End Select

                        End If
                    End If
                End If

                If DHH + LEN - 1 < gintHour Then

                    If Not (DHH + LEN + jCls - nff = gintHiruyasumi + 1) Then
                        If InClass2020(cls).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(0) > 0 Then
                            Select Case InClass2020(cls).DDHH(DDD)(DHH + LEN + jCls - nff).intHOPT(1)
                                Case 10, 11, 12, 13, 20, 21, 22, 23
                                    If Lesson(JUGYO(InClass2020(cls).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(iXLL).strZoku2 Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    End If
                                Case 30, 31, 32, 33, 40, 41, 42, 43
                                    aCH = InClass2020(cls).DDHH(DDD)(DHH + LEN + jCls - nff).intNum(1)
                                    aCH2 = InClass2020(cls).DDHH(DDD)(DHH + LEN + jCls - nff).intJnum(1)
                                    If Sentaku(aCH).JCCdict.ContainsKey(aCH2) Then
                                        If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) cNo = cls) Then '2022/02/19
                                            If aCH2 <= Sentaku(aCH).numMAX Then
                                                If Sentaku(aCH).JLLdict.ContainsKey(aCH2) Then
                                                    If Array.Exists(Sentaku(aCH).JLLdict(aCH2), Function(lNo) Lesson(lNo).strZoku2 = Lesson(iXLL).strZoku2) Then
                                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                                        i = 7
                                                        GoTo Err1
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                            End Select

                        End If
                    End If
                End If
            End If

        End If

        ' Checks the daily maximum for Teach tS on DDD. It is skipped when strZoku5 equals the
        ' string literal, when hT is not positive, or when Lesson iXLL has a nonzero intNOCount.
        If Teach(tS).strZoku5 <> "非常勤" AndAlso hT > 0 AndAlso Lesson(iXLL).intNOCount = 0 Then

            c = 0

            ' Counts occupied Teach periods whose lesson has intNOCount 0. It leaves out periods
            ' strictly inside the block and entries belonging to this same block (cls1, jCls); the
            ' block's LEN periods are then added once. For Sentaku slots the lesson comes from the
            ' first CRLT row taught by tS, and when no row matches, ob keeps its previous value.
            For o = 1 To gintHour

                If InTeach2020(tS).DDHH(DDD)(o).intNum(0) > 0 AndAlso Not (o > DHH AndAlso o < DHH + LEN - 1) Then
                    If InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) < 29 Then
                        ob = JUGYO(InTeach2020(tS).DDHH(DDD)(o).intNum(1)).CRLT(0).intL
                    Else
                        aCH = InTeach2020(tS).DDHH(DDD)(o).intNum(1)
                        hLL = Sentaku(aCH).intCRLTMAX
                        For j = 1 To hLL
                            If Sentaku(aCH).CRLT(j).intT = tS Then
                                ob = Sentaku(aCH).CRLT(j).intL
                                Exit For
                            End If
                        Next
                    End If

                    If Lesson(ob).intNOCount = 0 Then
                        If InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) < 29 AndAlso InTeach2020(tS).DDHH(DDD)(o).intNum(1) = cls1 AndAlso InTeach2020(tS).DDHH(DDD)(o).intJnum(1) = jCls Then
                            c = c
                        Else
                            c = c + 1
                        End If
                    End If
                ElseIf InTeach2020(tS).DDHH(DDD)(o).intNum(0) > 0 AndAlso Not (o < DHH OrElse o > DHH + LEN - 1) Then
                    o = o
                End If


            Next


            ' Example: hT=5, c=4 and LEN=2 give 6 > 5 and set iDMAXFLG. This fails hard when DDD
            ' has no OPTMAX override and otherwise sets i to 4.
            If c + LEN > hT Then
                Hyouka.iDMAXFLG = 1
                If dic_tenaOpt_OPTMAX_ONOFF = -1 Then
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                    i = 7
                    GoTo Err1
                Else
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                    i = 4
                End If
            End If


        End If

        ' The run limit hR is the Teach optRENs when positive, else gintOPTREN. hs is zero when
        ' either break setting is zero, and a zero hs stops run counting at the gintHiruyasumi
        ' boundary.
        If Teach(tS).optRENs > 0 Then
            hR = Teach(tS).optRENs
        Else
            hR = gintOPTREN
        End If

        hs = gintOPTRENBRK * Teach(tS).optRENBRK

        ' Run-length checks apply only when Teach optRENZOK is 0 and hR is positive. Without the
        ' OBI setting, the run is counted within day DDD only.
        If Teach(tS).optRENZOK = 0 AndAlso hR > 0 Then
            If Not (prin.gintOBIFLG > 0) Then
                c = 0
                curH = DHH
                curD = DHH + LEN - 1
                If DHH > 0 Then
                    ' Walks back from DHH. DHH itself counts even when its slot is still empty,
                    ' and each consecutive occupied period whose lesson has intNOCount 0 adds one.
                    ' An empty period or a lesson with nonzero intNOCount ends the run, and the
                    ' walk stops once c exceeds hR. With hs zero, the walk stops after period
                    ' gintHiruyasumi+1, so earlier periods are not joined.
                    For o = DHH To 1 Step -1
                        If InTeach2020(tS).DDHH(DDD)(o).intNum(0) > 0 OrElse o = DHH Then
                            If InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) < 29 Then
                                ob = JUGYO(InTeach2020(tS).DDHH(DDD)(o).intNum(1)).CRLT(0).intL
                            Else
                                aCH = InTeach2020(tS).DDHH(DDD)(o).intNum(1)
                                hLL = Sentaku(aCH).intCRLTMAX
                                For j = 1 To hLL
                                    If Sentaku(aCH).CRLT(j).intT = tS Then
                                        ob = Sentaku(aCH).CRLT(j).intL
                                        Exit For
                                    End If
                                Next
                            End If

                            If Lesson(ob).intNOCount = 0 Then
                                c = c + 1
                                If c > hR Then
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If

                        If o - 1 = gintHiruyasumi AndAlso hs = 0 Then
                            Exit For
                        End If
                    Next
                    ' Continues the same count forward from DHH+1, and with hs zero it stops
                    ' before period gintHiruyasumi+1. Example with hs nonzero: hR=3, counted
                    ' lessons in periods 1 and 2, the candidate at DHH=3, and another counted
                    ' lesson in period 4. The backward walk gives c=3, the forward walk makes c=4,
                    ' and 4 > 3 is flagged.
                    For o = DHH + 1 To gintHour
                        If o - 1 = gintHiruyasumi AndAlso hs = 0 Then
                            Exit For
                        End If
                        If InTeach2020(tS).DDHH(DDD)(o).intNum(0) > 0 OrElse o = DHH Then
                            If InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) < 29 Then
                                ob = JUGYO(InTeach2020(tS).DDHH(DDD)(o).intNum(1)).CRLT(0).intL
                            Else
                                aCH = InTeach2020(tS).DDHH(DDD)(o).intNum(1)
                                hLL = Sentaku(aCH).intCRLTMAX
                                For j = 1 To hLL
                                    If Sentaku(aCH).CRLT(j).intT = tS Then
                                        ob = Sentaku(aCH).CRLT(j).intL
                                        Exit For
                                    End If
                                Next
                            End If
                            If Lesson(ob).intNOCount = 0 Then
                                c = c + 1
                                If c > hR Then
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If

                ' The run violation fails hard when DDD has no OPTREN override; otherwise it is
                ' soft and i is set to 4.
                If c > hR AndAlso hR > 0 Then
                    Hyouka.iRMAXFLG = 1
                    If dic_tenaOpt_OPTREN_ONOFF = -1 Then
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        i = 7
                        GoTo Err1
                    Else
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)

                        i = 4
                    End If
                End If
            Else

                ' With the OBI setting on, the run is counted across days. A forward walk takes
                ' hR+1 steps starting at (DDD, DHH), and a backward walk takes hR steps from the
                ' period before. Both skip gintKihon codes 0, 17 and 57.
                c = 0
                curH = DHH - 1
                curD = DDD
                For o = 1 To hR + 1
                    curH = curH + 1
                    ' Example: with gintHour=6, stepping past period 6 of day 2 moves to period 1
                    ' of day 3, and stepping past gintDay returns to day 1.
                    If curH > gintHour Then
                        curH = 1
                        curD = curD + 1
                        If curD > gintDay Then
                            curD = 1
                        End If
                    End If

                    While gintKihon.iNM(curD, curH) = 0 OrElse gintKihon.iNM(curD, curH) = 17 OrElse gintKihon.iNM(curD, curH) = 57
                        curH = curH + 1
                        If curH > gintHour Then
                            curH = 1
                            curD = curD + 1
                            If curD > gintDay Then
                                curD = 1
                            End If
                        End If
                    End While


                    ' The candidate slot counts even when it is empty. The walk ends at the first
                    ' empty period or the first lesson with nonzero intNOCount. Because the
                    ' forward walk alone can reach hR+1, c > hR can result from the forward walk
                    ' by itself.
                    If InTeach2020(tS).DDHH(curD)(curH).intNum(0) > 0 OrElse (curH = DHH AndAlso curD = DDD) Then
                        If InTeach2020(tS).DDHH(curD)(curH).intHOPT(1) < 29 Then
                            ob = JUGYO(InTeach2020(tS).DDHH(curD)(curH).intNum(1)).CRLT(0).intL
                        Else
                            aCH = InTeach2020(tS).DDHH(curD)(curH).intNum(1)
                            hLL = Sentaku(aCH).intCRLTMAX
                            For j = 1 To hLL
                                If Sentaku(aCH).CRLT(j).intT = tS Then
                                    ob = Sentaku(aCH).CRLT(j).intL
                                    Exit For
                                End If
                            Next
                        End If

                        If Lesson(ob).intNOCount = 0 Then
                            c = c + 1
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' The backward walk restarts at the candidate and first steps to the previous
                ' period whose gintKihon code is not 0, 17 or 57, so DHH is not counted twice.
                curH = DHH
                curD = DDD
                For o = 1 To hR
                    curH = curH - 1
                    If curH < 1 Then
                        curH = gintHour
                        curD = curD - 1
                        If curD < 1 Then
                            curD = gintDay
                        End If
                    End If

                    While gintKihon.iNM(curD, curH) = 0 OrElse gintKihon.iNM(curD, curH) = 17 OrElse gintKihon.iNM(curD, curH) = 57
                        curH = curH - 1
                        If curH < 1 Then
                            curH = gintHour
                            curD = curD - 1
                            If curD < 1 Then
                                curD = gintDay
                            End If
                        End If
                    End While

                    If InTeach2020(tS).DDHH(curD)(curH).intNum(0) > 0 OrElse (curH = DHH AndAlso curD = DDD) Then
                        If InTeach2020(tS).DDHH(curD)(curH).intHOPT(1) < 29 Then
                            ob = JUGYO(InTeach2020(tS).DDHH(curD)(curH).intNum(1)).CRLT(0).intL
                        Else
                            aCH = InTeach2020(tS).DDHH(curD)(curH).intNum(1)
                            hLL = Sentaku(aCH).intCRLTMAX
                            For j = 1 To hLL
                                If Sentaku(aCH).CRLT(j).intT = tS Then
                                    ob = Sentaku(aCH).CRLT(j).intL
                                    Exit For
                                End If
                            Next
                        End If

                        If Lesson(ob).intNOCount = 0 Then
                            c = c + 1
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                If c > hR AndAlso hR > 0 Then
                    Hyouka.iRMAXFLG = 1
                    If dic_tenaOpt_OPTREN_ONOFF = -1 Then
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        i = 7
                        GoTo Err1
                    Else
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                        i = 4
                    End If
                End If
            End If
        End If
        '挿入OK
        c = 0
        ' c counts usable Teach periods on DDD. These are free periods with a positive Teach
        ' option that is below 89 (or any positive option when gintOPT1JKI or opt1JKin is 1), plus
        ' other periods whose lesson has intNOCount 1. c1 counts the subset at or before
        ' gintHiruyasumi, or at or before period 4 when gintHiruyasumi is not positive.
        c1 = 0
        For o = 1 To gintHour
            If InTeach2020(tS).DDHH(DDD)(o).intNum(0) = 0 AndAlso Teach(tS).iOPT.iNM(DDD, o) > 0 Then
                If (Teach(tS).iOPT.iNM(DDD, o) < 89 OrElse gintOPT1JKI = 1) OrElse Teach(tS).opt1JKin = 1 Then 'オプションセルに指定時間有りかつ難易度0
                    c = c + 1
                    If o <= gintHiruyasumi OrElse (o <= 4 AndAlso gintHiruyasumi <= 0) Then
                        c1 = c1 + 1
                    End If
                End If
            Else
                ' The lesson lookup matches the daily count: JUGYO via CRLT(0) for codes below 29,
                ' otherwise the first Sentaku CRLT row taught by tS.
                If InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) < 29 Then

                    ob = JUGYO(InTeach2020(tS).DDHH(DDD)(o).intNum(1)).CRLT(0).intL
                Else
                    aCH = InTeach2020(tS).DDHH(DDD)(o).intNum(1)
                    hLL = Sentaku(aCH).intCRLTMAX
                    For j = 1 To hLL
                        If Sentaku(aCH).CRLT(j).intT = tS Then
                            ob = Sentaku(aCH).CRLT(j).intL

                            Exit For
                        End If
                    Next
                End If
                If Lesson(ob).intNOCount = 1 Then
                    c = c + 1
                    If o <= gintHiruyasumi OrElse (o <= 4 AndAlso gintHiruyasumi <= 0) Then
                        c1 = c1 + 1
                    End If
                End If
            End If


        Next

        'ソロ配置OK
        If c <= gintOPT1JKN - 1 Then
            ' Reached when c is below gintOPT1JKN; for example, gintOPT1JKN=2 and c=1 satisfy 1 <=
            ' 1. The flag is set in every such case. A result is recorded only when Teach opt1JKN
            ' is 0 and optNJKN is not positive, so a Teach with a positive optNJKN is judged by
            ' the next check instead.
            Hyouka.i1JIKANFLG = 1
            If gintOPT1JKN > 0 Then
                If Teach(tS).opt1JKN = 0 AndAlso Teach(tS).optNJKN <= 0 Then 'エクセルのOP1JKN行が0の時
                    If dic_tenaOpt_OPT1JKN_ONOFF = -1 Then
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        i = 7
                        GoTo Err1
                    Else
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                        i = 4
                    End If
                End If
            End If
        End If

        ' Per-Teach version of the check above. Having fewer than optNJKN usable periods sets
        ' i1JIKANFLG and fails hard without an OPT1JKN override for DDD, or soft with i set to 4.
        ' When optNJKN is zero or below, c <= optNJKN-1 cannot hold for a nonnegative c.
        If c <= Teach(tS).optNJKN - 1 Then
            Hyouka.i1JIKANFLG = 1
            If Teach(tS).optNJKN > 0 Then
                If dic_tenaOpt_OPT1JKN_ONOFF = -1 Then
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                    i = 7
                    GoTo Err1
                Else
                    Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                    i = 4
                End If
            End If
        End If


        '旧型対応
        If gintOPTGOZEN > 0 OrElse Teach(tS).optGOZEN > 0 Then
            ' Runs only when gintOPTGOZEN or Teach optGOZEN is positive. Because AndAlso binds
            ' first, the condition reads as (gintOPT1JKN positive and Teach opt1JKN not positive)
            ' or Teach optNJKN positive. It fails when no usable period falls in the c1 range.
            If gintOPT1JKN > 0 AndAlso Teach(tS).opt1JKN <= 0 OrElse Teach(tS).optNJKN > 0 Then '旧タイプは　１（3)のとき半自動として扱った
                If c1 = 0 Then
                    If dic_tenaOpt_OPT1JKN_ONOFF = -1 Then
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                        i = 7
                        GoTo Err1
                    Else
                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                        i = 4
                    End If
                End If
            End If
        End If
        ' For two-entry JUGYO records, intDnum values one apart (for example 2 and 3) set iAKIFLG
        ' as a soft finding. Here i is combined through fHyoukaADD rather than replaced.
        If JUGYO(cls1).numMAX = 2 Then
            If Math.Abs(JUGYO(cls1).intDnum(1) - JUGYO(cls1).intDnum(2)) = 1 Then
                Hyouka.iAKIFLG = 1
                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                i = fHyoukaADD(i, 4)
            End If
        End If

        ' Counts the JUGYO(cls1) entries whose intHnum equals DHH. iYOKOFLG is set when there is
        ' more than one match and they exceed half of numMAX. Example: numMAX=3 with c=2 gives 4 >
        ' 3 and is flagged, while numMAX=4 with c=2 gives 4 > 4 and is not.
        c = 0
        For o = 1 To JUGYO(cls1).numMAX
            If JUGYO(cls1).intHnum(o) = DHH Then
                c = c + 1
            End If
        Next

        If c > 1 Then
            If c * 2 > JUGYO(cls1).numMAX Then
                Hyouka.iYOKOFLG = 1
                Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 4)
                i = fHyoukaADD(i, 4)
            End If
        End If

        ' Applies when Teach optONAJ is 1 and the lesson is counted. Any other occupied period of
        ' DDD whose first entry differs from the DHH slot's entry, and that involves class cls
        ' with a counted lesson, fails hard.
        If Teach(tS).optONAJ = 1 Then 'grade1つの授業
            If Lesson(iXLL).intNOCount = 0 Then

                For o = 1 To gintHour
                    If o <> DHH AndAlso InTeach2020(tS).DDHH(DDD)(o).intNum(0) > 0 Then
                        ' Entries differ by intNum, intJnum or intHOPT/10. CShort rounds halves to
                        ' even, so intHOPT 10 to 14 give 1 while 15 to 25 all give 2.
                        If InTeach2020(tS).DDHH(DDD)(o).intNum(1) <> InTeach2020(tS).DDHH(DDD)(DHH).intNum(1) OrElse InTeach2020(tS).DDHH(DDD)(o).intJnum(1) <> InTeach2020(tS).DDHH(DDD)(DHH).intJnum(1) OrElse CShort(InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) / 10) <> CShort(InTeach2020(tS).DDHH(DDD)(DHH).intHOPT(1) / 10) Then
                            If InTeach2020(tS).DDHH(DDD)(o).intHOPT(1) < 29 Then
                                If cls = JUGYO(InTeach2020(tS).DDHH(DDD)(o).intNum(1)).CRLT(0).intC Then
                                    If Lesson(JUGYO(InTeach2020(tS).DDHH(DDD)(o).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then
                                        Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                        i = 7
                                        GoTo Err1
                                    End If
                                End If
                            Else '仙拓
                                ' A Sentaku entry fails only when all three dictionaries hold its
                                ' intJnum, its JOPT_NoCountOrnot value is not 1, its JCCdict lists
                                ' cls, and its JTTdict lists tS.
                                aCH = InTeach2020(tS).DDHH(DDD)(o).intNum(1)
                                aCH2 = InTeach2020(tS).DDHH(DDD)(o).intJnum(1)
                                If Sentaku(aCH).JCCdict.ContainsKey(aCH2) AndAlso Sentaku(aCH).JTTdict.ContainsKey(aCH2) AndAlso Sentaku(aCH).JOPT_NoCountOrnot.ContainsKey(aCH2) Then
                                    If Sentaku(aCH).JOPT_NoCountOrnot(aCH2) <> 1 Then


                                        If Array.Exists(Sentaku(aCH).JCCdict(aCH2), Function(cNo) cNo = cls) AndAlso Array.Exists(Sentaku(aCH).JTTdict(aCH2), Function(tNo) tNo = tS) Then '2022/02/18
                                            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
                                            i = 7
                                            GoTo Err1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
Jump41:

        ' Only period DHH is checked. When Room intLEN is above 1 and InRoom2020 holds more
        ' entries than intLEN at that slot (for example intLEN=2 with 3 entries), the placement
        ' fails hard. An intLEN of 0 or 1 skips the check.
        If Room(r).intLEN > 1 AndAlso Room(r).intLEN < InRoom2020(r).DDHH(DDD)(DHH).intNum(0) Then
            Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
            i = 7
            GoTo Err1
        End If


' Every hard failure arrives here with i=7 and skips the remaining checks; the soft paths fall
' through to this point.
Err1:

        ' The returned code is i, while StatFLG and the flags in Hyouka carry the detail.
        fWatchJ = i
    End Function

End Module

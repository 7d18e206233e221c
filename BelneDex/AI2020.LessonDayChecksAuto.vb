' Screens every start hour of day iDD for a block of jLen consecutive hours and marks each start
' that cannot take it by setting RType to -1 in INM(iDD); Canremove, Bol21 and Bol63 mark slots
' that are occupied but that the code treats as displaceable. Each start hour runs the checks in a
' fixed order: per-hour availability in the base grid and option tables; clashes in the
' InTeach2020, InClass2020 and InRoom2020 slot arrays; rules about the neighbouring hours; per-day
' checks from AIgogo helpers; the daily maximum; run-length limits; minimum open-hour rules; and a
' same-class rule. Most failed checks jump to the end of the hour loop, so later checks only see
' starts that passed the earlier ones. A few checks whose inputs do not include HH reject every
' hour of the day and leave the Sub at once. All limits and switches are read from shared state in
' Define, Define2, TENAOSI, prin and OPTABCdictLL.
Option Strict Off
Option Explicit On
Imports System.Runtime.CompilerServices

Partial Module AI2020

    ''' <summary>
    ''' Returns nothing. Its result is the state left in INM(iDD): RType -1 for each start hour HH
    ''' that cannot take the block, plus the Canremove, Bol21 and Bol63 flags. TenaTeian is read
    ''' only for intNum and intSJ, which go to AIgogo helpers. jnum and knum feed TLN and the
    ''' comparisons with the intJnum and intKnum of existing entries.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Friend Sub FCJTHR2020Auto(ByVal TenaTeian As TENAOSI.tblTEIAN, ByVal iDD As Integer, ByVal jLen As Integer, ByRef INM()() As INMSet, ByVal JJ As Integer, ByVal CC As Integer, ByVal RR As Integer, ByVal LL As Integer, ByVal TT As Integer, ByVal jnum As Integer, ByVal knum As Integer)

        Dim HH, JL, JC, VC, TL, TLN, KK, FL, m_a, m_b, m_c As Integer
        Dim m_e As Short
        ' FLG is declared Integer but is assigned True and False. With Option Strict Off these
        ' convert to -1 and 0, and If FLG treats any nonzero value as true.
        Dim HRL, FLG, KJPT, OJKN As Integer
        Dim DDZK(), DDZT() As Define2.tblINDH2020
        Dim RRNG As Integer
        Dim ONJI As Boolean
        Dim bolRENbrk As Integer
        Dim DDHH1() As Define2.tblINDH2020
        Dim FLa, Y As Integer
        Dim bolLL As HashSet(Of Integer)
        ' x1 is never reassigned, so comparing a result with it is simply a test for True.
        Dim x1 As Boolean = True
        Dim inm2() As INMSet
        ' ONJI limits the OPTABCdictLL scan further down to at most one run per call, because
        ' every branch of that block sets ONJI to True.
        ONJI = False

        ' Each array holds the hour slots of day iDD, indexed from 1. In a slot, intNum(0) is the
        ' number of entries, and intNum, intHOPT, intJnum and intKnum from index 1 describe each
        ' entry.
        DDHH1 = Define2.InClass2020(CC).DDHH(iDD)
        DDZK = Define2.InRoom2020(RR).DDHH(iDD)
        DDZT = Define2.InTeach2020(TT).DDHH(iDD)
        ' inm2 is the same array object as INM(iDD), since arrays are reference types. Every flag
        ' written through inm2 therefore lands in the caller's INM, and the cross-day run check
        ' writes INM(iDD)(HH), which is the same element.
        inm2 = INM(iDD)

        Dim BOLOPTREN, BOLOPTMAX, XOPT1JKN As Integer

        ' The three per-day switches come from dictionaries keyed by day, and each is -1 when day
        ' options are globally off or the day has no entry. BOLOPTREN and BOLOPTMAX are later
        ' multiplied in as -value: -1 keeps a limit, 0 zeroes it, and a positive value makes it
        ' negative, while both later checks need the limit above zero. XOPT1JKN must stay -1 for
        ' the minimum open-hour rule to run.
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPTREN_ONOFF.TryGetValue(iDD, BOLOPTREN) Then
            BOLOPTREN = -1
        End If
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPTMAX_ONOFF.TryGetValue(iDD, BOLOPTMAX) Then
            BOLOPTMAX = -1
        End If
        If Define2.Gint_OPT_DAYS_ONOFF = 0 OrElse Not Define2.CLOPT_DAYS_ONOFF.DIC_OPT_OPT1JKN_ONOFF.TryGetValue(iDD, XOPT1JKN) Then
            XOPT1JKN = -1
        End If

        ' The NxtJJ and NxtHH labels both sit just before Next HH, so every GoTo in the body drops
        ' the remaining checks for this start hour and moves on to the next one.
        For HH = 1 To Define.gintHour
            ' A start hour already rejected, by the caller or by an earlier pass, is not
            ' rechecked.
            If inm2(HH).RType = -1 Then GoTo NxtHH
            ' TLN is the hour just after the block, shifted by jnum - knum. For example, HH = 3,
            ' jLen = 2 and jnum = knum give TLN = 5. The following-neighbour checks read slot TLN.
            TLN = HH + jLen + jnum - knum

            '教師の必須チェック
            For JL = 1 To jLen
                ' Every hour HRL from HH to HH + jLen - 1 must pass the slot checks. A block that
                ' runs past gintHour is rejected; for example, gintHour = 6, HH = 6 and jLen = 2
                ' reach HRL = 7.
                HRL = HH + JL - 1
                If HRL > Define.gintHour Then
                    inm2(HH).RType = -1 : GoTo NxtHH
                End If
                ' An hour marked sBLK_, sKYUJITU_ or sTOKU_Sys_ in the base grid, or set to 0 in
                ' the iOPT grid of Class_Renamed(CC), rejects the start.
                If Define.gintKihon.iNM(iDD, HRL) = AIgogo.sBLK_ OrElse Define.gintKihon.iNM(iDD, HRL) = AIgogo.sKYUJITU_ OrElse Define.gintKihon.iNM(iDD, HRL) = AIgogo.sTOKU_Sys_ OrElse Define.Class_Renamed(CC).iOPT.iNM(iDD, HRL) = 0 Then
                    inm2(HH).RType = -1 : GoTo NxtHH
                Else
                    If HRL > Define.gintHour Then
                        inm2(HH).RType = -1 : GoTo NxtHH
                    End If
                End If

                '教師の１時間目は授業可能か？
                If Define.Lesson(LL).iOPT.iNM(iDD, HRL) > 89 Then
                    ' A Lesson option above 89 rejects the start but does not jump, unlike the
                    ' Teach option check. The remaining checks for this block hour and the later
                    ' block hours still run and may set other flags on the same element.
                    inm2(HH).RType = -1
                ElseIf Define.Teach(TT).iOPT.iNM(iDD, HRL) > 89 Then
                    inm2(HH).RType = -1 : GoTo NxtHH
                End If


                ' For an occupied InTeach2020 slot, only the first entry's code intHOPT(1) is
                ' examined. When JJ is not among the slot's entries, or that code is 29 or more,
                ' codes 20-23 and 40-43 reject the start, codes 10-13 and 30-33 only mark it
                ' Canremove, and any other code changes nothing.
                If TT > 0 Then
                    If DDZT(HRL).intNum(0) >= 1 Then
                        If Not DDZT(HRL).INumFind(JJ) OrElse DDZT(HRL).intHOPT(1) >= 29 Then
                            Select Case DDZT(HRL).intHOPT(1)
                                Case 20, 21, 22, 23, 40, 41, 42, 43
                                    inm2(HH).RType = -1 : GoTo NxtHH
                                Case 30, 31, 32, 33
                                    inm2(HH).Canremove = 1
                                Case 10, 11, 12, 13
                                    inm2(HH).Canremove = 1
                            End Select
                        Else
                            ' When JJ is already in the slot with a code below 29, the start is
                            ' tagged Bol63 unless Bol62 is set. The class-slot check that follows
                            ' reads Bol63.
                            If DDZT(HRL).intHOPT(1) < 29 Then
                                If Not inm2(HH).Bol62 Then inm2(HH).Bol63 = True
                            End If
                        End If
                    End If
                End If

                If DDHH1(HRL).intNum(0) >= 1 Then
                    ' fTeachMASKCheck receives the first class entry and its code, and any result
                    ' other than 0 rejects the start. On 0, the code split matches the one above,
                    ' except that codes 10-13 mark Canremove only when neither Bol62 nor Bol63 is
                    ' set, so a start just tagged Bol63 gets no Canremove from this branch.
                    Select Case AIgogo.fTeachMASKCheck(DDHH1(HRL).intNum(1), DDHH1(HRL).intHOPT(1), 0)
                        Case 0
                            Select Case DDHH1(HRL).intHOPT(1)
                                Case 20, 21, 22, 23, 40, 41, 42, 43
                                    inm2(HH).RType = -1 : GoTo NxtHH
                                Case 30, 31, 32, 33
                                    inm2(HH).Canremove = 1
                                Case 10, 11, 12, 13
                                    If Not inm2(HH).Bol62 AndAlso Not inm2(HH).Bol63 Then inm2(HH).Canremove = 1
                            End Select
                        Case Else '教師のマスクがマッチしないのを見つけた！
                            inm2(HH).RType = -1 : GoTo NxtHH
                    End Select
                End If

                '教室チェック
                If RR > 0 Then

                    ' FLG becomes true only when the InRoom2020 slot does not already hold the
                    ' class slot's first entry with a matching code, and its entry count is
                    ' nonzero and at least Room(RR).intLEN. For example, intLEN = 1 with one
                    ' unrelated entry present sets FLG.
                    If DDZK(HRL).INumFind(DDHH1(HRL).intNum(1)) AndAlso DDZK(HRL).HOPTFind(DDHH1(HRL).intHOPT(1), 0) Then
                        FLG = False
                    Else
                        If DDZK(HRL).intNum(0) <> 0 AndAlso DDZK(HRL).intNum(0) >= Define.Room(RR).intLEN Then
                            FLG = True
                        Else
                            FLG = False
                        End If
                    End If

                    If FLG Then
                        ' In this method, Bol21 is cleared only by the displacement check below.
                        ' It can therefore still be set from an earlier block hour or an earlier
                        ' call.
                        If DDZK(HRL).intNum(0) >= Define.Room(RR).intLEN Then inm2(HH).Bol21 = True
                    End If

                    ' With gintOSIDASIRoom = 1, HOPTsafeRoom settles a Bol21 start. False rejects
                    ' it; True clears Bol21 and marks the start Canremove instead.
                    If inm2(HH).Bol21 AndAlso Define.gintOSIDASIRoom = 1 Then
                        Dim x2 As Boolean = DDZK(HRL).HOPTsafeRoom(Define.Room(RR).intLEN, 1)
                        If Not x2 Then
                            inm2(HH).RType = -1 : GoTo NxtHH
                        ElseIf x2 = x1 Then
                            inm2(HH).Bol21 = False : inm2(HH).Canremove = 1
                        End If
                    End If

                    ' A room option of 0 at this hour rejects the start, whatever FLG was.
                    If Define.Room(RR).iOPT.iNM(iDD, HRL) = 0 Then inm2(HH).RType = -1 : GoTo NxtHH

                End If

            Next JL

            ' The neighbour rules run when a consecutive-class limit (gintTCLSRen or optTCLSRen)
            ' is on, or when optGakunen is on and CC has a non-empty strZoku1. They inspect the
            ' InTeach2020 slot just before the block and slot TLN after it. A neighbour across the
            ' gintHiruyasumi boundary is skipped, and so is a Bol62 neighbour unless TenaLEVEL >
            ' 1.
            If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) OrElse (Define.Teach(TT).optGakunen > 0 AndAlso Define.Class_Renamed(CC).strZoku1 <> "") Then
                If HH > 1 AndAlso HH - 1 <> Define.gintHiruyasumi AndAlso DDZT(HH - 1).intNum(0) > 0 AndAlso (Not inm2(HH - 1).Bol62 OrElse TENAOSI.TenaLEVEL > 1) Then
                    ' When the neighbour holds a single lesson (codes 10-13 or 20-23), the start
                    ' is rejected if the consecutive limit is on and that lesson's CRLT(0).intC is
                    ' CC. Failing that, it is rejected if optGakunen is on and the lesson's class
                    ' has a different strZoku1 from CC.
                    Select Case DDZT(HH - 1).intHOPT(1) '連続授業
                        Case 10, 11, 12, 13, 20, 21, 22, 23
                            If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) AndAlso Define.JUGYO(DDZT(HH - 1).intNum(1)).CRLT(0).intC = CC Then
                                inm2(HH).RType = -1 : GoTo NxtJJ
                            ElseIf Define.Teach(TT).optGakunen > 0 AndAlso Define.Class_Renamed(CC).strZoku1 <> Define.Class_Renamed(Define.JUGYO(DDZT(HH - 1).intNum(1)).CRLT(0).intC).strZoku1 Then
                                inm2(HH).RType = -1 : GoTo NxtJJ
                            End If
                        Case 30, 31, 32, 33, 40, 41, 42, 43 '選択授業 
                            ' For codes 30-33 and 40-43, the neighbour is Sentaku group m_b at row
                            ' m_e. It matters only when the group is not CannotIn and its JTTdict
                            ' row lists TT; the start is then rejected if the JCCdict row lists
                            ' CC. Both inner tests check the same list, so either option alone is
                            ' enough to reject.
                            m_b = DDZT(HH - 1).intNum(1) : m_e = DDZT(HH - 1).intJnum(1)
                            If Not Define.Sentaku(m_b).CannotIn AndAlso Define.Sentaku(m_b).JTTdict.ContainsKey(m_e) AndAlso Array.Exists(Define.Sentaku(m_b).JTTdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                                                              Return WHO = TT
                                                                                                                                          End Function) Then
                                If Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0 Then
                                    If Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                          Return WHO = CC
                                                                                      End Function) Then
                                        inm2(HH).RType = -1 : GoTo NxtJJ
                                    End If
                                End If
                                If Define.Teach(TT).optGakunen > 0 Then
                                    If Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                          Return WHO = CC
                                                                                      End Function) Then
                                        inm2(HH).RType = -1 : GoTo NxtJJ
                                    End If
                                End If
                            End If
                    End Select
                End If

                ' The following-neighbour check needs the block to end before the last hour and
                ' TLN not to be the first hour after gintHiruyasumi. For example, gintHiruyasumi =
                ' 4, HH = 3 and jLen = 2 give TLN = 5, so the check is skipped.
                If HH + jLen - 1 < Define.gintHour AndAlso TLN <> Define.gintHiruyasumi + 1 Then
                    If DDZT(TLN).intNum(0) > 0 AndAlso (Not inm2(TLN).Bol62 OrElse TENAOSI.TenaLEVEL > 1) Then
                        ' Same rules as for the preceding neighbour, applied to slot TLN.
                        Select Case DDZT(TLN).intHOPT(1) '連続授業
                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) AndAlso Define.JUGYO(DDZT(TLN).intNum(1)).CRLT(0).intC = CC Then
                                    inm2(HH).RType = -1 : GoTo NxtJJ
                                ElseIf Define.Teach(TT).optGakunen > 0 AndAlso Define.Class_Renamed(CC).strZoku1 <> Define.Class_Renamed(Define.JUGYO(DDZT(TLN).intNum(1)).CRLT(0).intC).strZoku1 Then
                                    inm2(HH).RType = -1 : GoTo NxtJJ
                                End If
                            Case 30, 31, 32, 33, 40, 41, 42, 43 '選択授業 
                                m_b = DDZT(TLN).intNum(1) : m_e = DDZT(TLN).intJnum(1)
                                If Not Define.Sentaku(m_b).CannotIn AndAlso Define.Sentaku(m_b).JTTdict.ContainsKey(m_e) AndAlso Array.Exists(Define.Sentaku(m_b).JTTdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                                                                  Return WHO = TT
                                                                                                                                              End Function) Then
                                    If Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0 Then
                                        If Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                              Return WHO = CC
                                                                                          End Function) Then
                                            inm2(HH).RType = -1 : GoTo NxtJJ
                                        End If
                                    End If
                                    If Define.Teach(TT).optGakunen > 0 Then
                                        If Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                              Return WHO = CC
                                                                                          End Function) Then
                                            inm2(HH).RType = -1 : GoTo NxtJJ
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                End If

            End If
            ' With gintNoTndm on and a non-blank strZoku2 on Lesson(LL), the class slots just
            ' before and after the block are checked for a lesson sharing that strZoku2. A
            ' whitespace-only strZoku2 counts as blank because of the Trim test.
            If Define.gintNoTndm > 0 AndAlso Define.Lesson(LL).strZoku2 <> "" AndAlso Define.Lesson(LL).strZoku2.Trim() <> "" Then
                If HH > 1 AndAlso HH - 1 <> Define.gintHiruyasumi AndAlso DDHH1(HH - 1).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not inm2(HH - 1).Bol62) Then
                    Select Case DDHH1(HH - 1).intHOPT(1) '連続授業
                        Case 10, 11, 12, 13, 20, 21, 22, 23
                            ' A single lesson in the neighbour slot with the same strZoku2 rejects
                            ' the start, but only when the start hour itself is not Bol62.
                            If Define.Lesson(Define.JUGYO(DDHH1(HH - 1).intNum(1)).CRLT(0).intL).strZoku2 = Define.Lesson(LL).strZoku2 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not inm2(HH - 1).Bol62) Then
                                If Not inm2(HH).Bol62 Then inm2(HH).RType = -1 : GoTo NxtJJ
                            End If

                        Case 30, 31, 32, 33, 40, 41, 42, 43 '選択授業 

                            ' For a Sentaku neighbour, the start is rejected when the group's row
                            ' m_e lists CC in JCCdict and LL in JLLdict, and m_e does not exceed
                            ' the group's numMAX.
                            m_b = DDHH1(HH - 1).intNum(1) : m_e = DDHH1(HH - 1).intJnum(1)
                            If Define.Sentaku(m_b).JCCdict.ContainsKey(m_e) AndAlso Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                     Return WHO = CC
                                                                                                 End Function) AndAlso m_e <= Define.Sentaku(m_b).numMAX Then
                                If Define.Sentaku(m_b).JLLdict.ContainsKey(m_e) AndAlso Array.Exists(Define.Sentaku(m_b).JLLdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                         Return WHO = LL
                                                                                                     End Function) Then
                                    inm2(HH).RType = -1 : GoTo NxtJJ
                                End If
                            End If
                    End Select
                End If
                ' Mirror of the preceding-hour rule for slot TLN, with the same boundary
                ' conditions as the neighbour check on the InTeach2020 slots.
                If HH + jLen - 1 < Define.gintHour AndAlso TLN <> Define.gintHiruyasumi + 1 Then
                    If DDHH1(TLN).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not inm2(TLN).Bol62) Then
                        Select Case DDHH1(TLN).intHOPT(1) '連続授業
                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                If Define.Lesson(Define.JUGYO(DDHH1(TLN).intNum(1)).CRLT(0).intL).strZoku2 = Define.Lesson(LL).strZoku2 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse Not inm2(TLN).Bol62) Then
                                    If Not inm2(HH).Bol62 Then inm2(HH).RType = -1 : GoTo NxtJJ
                                End If

                            Case 30, 31, 32, 33, 40, 41, 42, 43 '選択授業 
                                m_b = DDHH1(TLN).intNum(1) : m_e = DDHH1(TLN).intJnum(1)
                                If Define.Sentaku(m_b).JCCdict.ContainsKey(m_e) AndAlso Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                         Return WHO = CC
                                                                                                     End Function) AndAlso m_e <= Define.Sentaku(m_b).numMAX Then
                                    If Define.Sentaku(m_b).JLLdict.ContainsKey(m_e) AndAlso Array.Exists(Define.Sentaku(m_b).JLLdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                             Return WHO = LL
                                                                                                         End Function) Then
                                        inm2(HH).RType = -1 : GoTo NxtJJ
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If

            '7/17
            If Define.JUGYO(JJ).numMAX = 2 Then
                ' For a lesson with numMAX = 2, a result of 37 from fLLDaysRun rejects every hour
                ' of this day and leaves the Sub; any other result is ignored. HH is not among the
                ' arguments.
                Select Case AIgogo.fLLDaysRun(LL, CC, iDD, jnum, TenaTeian.intNum, TenaTeian.intSJ)
                    Case 0
                    Case 37
                        For HH2 As Integer = 1 To Define.gintHour
                            inm2(HH2).RType = -1
                        Next
                        Exit Sub
                End Select
            End If
            ' After gintHiruyasumi, a lesson with numMAX >= 2 and intCareAFTN = 1, placed as a
            ' block shorter or longer than numMAX, is rejected at this hour when fLL2NoAfterNoonJ
            ' returns 40.
            If Define.JUGYO(JJ).numMAX >= 2 Then
                If HH > Define.gintHiruyasumi Then
                    If Define.Lesson(LL).intCareAFTN = 1 Then
                        If Define.JUGYO(JJ).numMAX <> jLen Then
                            Select Case AIgogo.fLL2NoAfterNoonJ(TenaTeian.intNum, LL, jnum)
                                Case 0
                                Case 40
                                    inm2(HH).RType = -1
                                    GoTo NxtJJ
                            End Select
                        End If
                    End If
                End If
            End If

            '同時開講AI
            If Define.gintONAJI > 0 Then
                ' With int2PerDay = 1, fLLPerDaysJ decides for this start hour: 30 or 36 reject
                ' it, while 0, 23 and any other result leave it open.
                If Define.Lesson(LL).int2PerDay = 1 Then
                    '一日に二度同じ授業をやる場合
                    Select Case AIgogo.fLLPerDaysJ(JJ, LL, CC, iDD, HH, jnum, 0)
                        Case 0
                            ' かならず２こまじゃまい，3こまのときは、すでに設定授業のとき
                        Case 23
                        Case 30, 36
                            inm2(HH).RType = -1 '  "郡内同時開講中にLL２コマ目の設定がきた" '２級
                            GoTo NxtJJ
                    End Select
                Else
                    'そうでないなら
                    For HH2 As Integer = 1 To Define.gintHour
                        ' Otherwise the whole day of class slots is scanned, whatever HH is. An
                        ' ordinary entry of lesson LL that is not this JJ with this jnum rejects
                        ' every hour of the day and ends the Sub. So does a Sentaku entry whose
                        ' JLLdict row lists LL, but only when gintONAJIJS = 0.
                        If DDHH1(HH2).intNum(0) > 0 Then
                            For JL = 1 To DDHH1(HH2).intNum(0)
                                If DDHH1(HH2).intHOPT(JL) < 29 Then
                                    If Define.JUGYO(DDHH1(HH2).intNum(JL)).CRLT(0).intL = LL AndAlso (DDHH1(HH2).intNum(JL) <> JJ OrElse DDHH1(HH2).intJnum(JL) <> jnum) Then
                                        For JL2 As Integer = 1 To Define.gintHour
                                            inm2(JL2).RType = -1
                                        Next
                                        Exit Sub
                                    End If
                                Else
                                    ' Define2.InClass2020(CC).DDHH(iDD)(HH2) is the same slot as
                                    ' DDHH1(HH2), so the JLLdict row used is that entry's own
                                    ' intJnum.
                                    If Define.gintONAJIJS = 0 AndAlso Array.Exists(Define.Sentaku(DDHH1(HH2).intNum(JL)).JLLdict(Define2.InClass2020(CC).DDHH(iDD)(HH2).intJnum(JL)), Function(WHO As Integer) As Boolean
                                                                                                                                                                                      Return WHO = LL
                                                                                                                                                                                  End Function) Then
                                        For JL2 As Integer = 1 To Define.gintHour
                                            inm2(JL2).RType = -1
                                        Next
                                        Exit Sub
                                    End If
                                End If
                            Next JL
                        End If
                    Next


                End If
            End If

            ' This check runs at most once per call, guarded by ONJI. When OPTABCdictLL holds a
            ' set bolLL for LL, a class entry this day whose lesson is in that set rejects every
            ' hour and ends the Sub. The lesson is taken directly for codes 10-13 and 20-23, and
            ' through the Sentaku JLLdict row for codes 30-33 and 40-43. ONJI is set before the
            ' scan, so a scan that finds nothing is not repeated at later hours.
            If Define.gintABC = 1 AndAlso Not ONJI AndAlso OPTABCdictLL.Count > 0 Then
                If OPTABCdictLL.TryGetValue(LL, bolLL) Then
                    ONJI = True
                    For HHa As Integer = 1 To Define.gintHour
                        If Define2.InClass2020(CC).DDHH(iDD)(HHa).intNum(0) > 0 Then
                            For JLa As Integer = 1 To Define2.InClass2020(CC).DDHH(iDD)(HHa).intNum(0)
                                FLa = Define2.InClass2020(CC).DDHH(iDD)(HHa).intNum(JLa)
                                Select Case Define2.InClass2020(CC).DDHH(iDD)(HHa).intHOPT(JLa)
                                    Case 10, 11, 12, 13, 20, 21, 22, 23
                                        Y = Define.JUGYO(FLa).CRLT(0).intL
                                        If bolLL.Contains(Y) Then
                                            For JL = 1 To Define.gintHour
                                                inm2(JL).RType = -1
                                            Next
                                            Exit Sub
                                        End If
                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                        If Array.Exists(Define.Sentaku(FLa).JLLdict(Define2.InClass2020(CC).DDHH(iDD)(HHa).intJnum(JLa)), Function(WHO As Integer) As Boolean
                                                                                                                                                Return bolLL.Contains(WHO)
                                                                                                                                            End Function) Then
                                            For JL = 1 To Define.gintHour
                                                inm2(JL).RType = -1
                                            Next
                                            Exit Sub
                                        End If
                                End Select
                            Next
                        End If
                    Next
                Else
                    ONJI = True
                End If
            Else
                ONJI = True
            End If

            ' KJPT is the daily maximum: Teach(TT).optMAX, or gintOPTMAX when optMAX is not
            ' positive, multiplied by -BOLOPTMAX. For example, optMAX = 0, gintOPTMAX = 5 and no
            ' day entry (BOLOPTMAX = -1) give KJPT = 5, while a day entry of 0 gives 0 and
            ' switches the limit off.
            KJPT = Define.Teach(TT).optMAX
            If KJPT <= 0 Then KJPT = Define.gintOPTMAX
            KJPT *= (-BOLOPTMAX)

            ' 教師の１日最大コマ数が指定されている時
            If TT > 0 Then
                ' The maximum applies only when strZoku5 is not the literal "非常勤", KJPT is
                ' positive and the lesson itself is counted (intNOCount = 0).
                If Define.Teach(TT).strZoku5 <> "非常勤" Then
                    If KJPT > 0 Then
                        If Define.Lesson(LL).intNOCount = 0 Then
                            KK = 0
                            ' KK counts the occupied InTeach2020 hours outside the block whose
                            ' lesson has intNOCount = 0. For a Sentaku slot, the lesson is taken
                            ' from the CRLT row whose intT is TT. A slot holding this same JJ and
                            ' jnum as an ordinary entry is not counted, so a block being placed
                            ' again is not counted twice.
                            For JC = 1 To Define.gintHour
                                If DDZT(JC).intNum(0) > 0 AndAlso (JC < HH OrElse JC > HH + jLen - 1) Then
                                    If DDZT(JC).intHOPT(1) < 29 Then
                                        TL = Define.JUGYO(DDZT(JC).intNum(1)).CRLT(0).intL
                                    Else
                                        FL = DDZT(JC).intNum(1)
                                        For VC = 1 To Define.Sentaku(FL).intCRLTMAX
                                            If Define.Sentaku(FL).CRLT(VC).intT = TT Then
                                                TL = Define.Sentaku(FL).CRLT(VC).intL
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If Define.Lesson(TL).intNOCount = 0 Then
                                        If DDZT(JC).intHOPT(1) < 29 AndAlso DDZT(JC).intNum(1) = JJ AndAlso DDZT(JC).intJnum(1) = jnum Then
                                            KK = KK
                                        Else
                                            KK = KK + 1
                                        End If
                                    End If

                                ElseIf DDZT(JC).intNum(0) > 0 AndAlso (JC >= HH AndAlso JC <= HH + jLen - 1) Then
                                    JC = JC
                                End If
                            Next JC
                            ' For example, KJPT = 5, KK = 4 and jLen = 2 give 6 > 5, which rejects
                            ' the start; with KK = 3 it passes.
                            If KK + jLen > KJPT Then
                                inm2(HH).RType = -1
                                GoTo NxtJJ
                            End If
                        End If
                    End If
                End If
            End If
            '「連続禁止」は
            If TT > 0 Then
                ' RRNG is the longest allowed run of consecutive counted hours: optRENs, or
                ' gintOPTREN when optRENs is not positive, multiplied by -BOLOPTREN under the same
                ' sign rule as KJPT. bolRENbrk is nonzero only when both gintOPTRENBRK and
                ' optRENBRK are nonzero. When it is zero, a run is cut at gintHiruyasumi.
                If Define.Teach(TT).optRENs > 0 Then
                    RRNG = Define.Teach(TT).optRENs
                Else
                    RRNG = Define.gintOPTREN
                End If
                bolRENbrk = Define.gintOPTRENBRK * Define.Teach(TT).optRENBRK
                RRNG *= -BOLOPTREN
                If Define.Teach(TT).optRENZOK = 0 AndAlso RRNG > 0 Then
                    If Define.Lesson(LL).intNOCount = 0 Then
                        ' When gintOBIFLG is not positive, the run is counted within this day
                        ' only. The backward walk adds jLen at HH, whether or not that slot is
                        ' occupied, and then 1 for each earlier occupied hour with a counted
                        ' lesson. It stops at the first empty or uncounted hour, or at the
                        ' TEACHTeNA hour when TeachTeNaMode = 2 and gintSIKO = 1.
                        If prin.gintOBIFLG <= 0 Then
                            KK = 0
                            m_a = HH : m_b = HH + jLen - 1
                            If HH > 0 Then
                                For JC = HH To 1 Step -1
                                    If DDZT(JC).intNum(0) > 0 OrElse JC = HH Then
                                        If DDZT(JC).intHOPT(1) < 29 Then
                                            TL = Define.JUGYO(DDZT(JC).intNum(1)).CRLT(0).intL
                                        Else
                                            FL = DDZT(JC).intNum(1)
                                            For VC = 1 To Define.Sentaku(FL).intCRLTMAX
                                                If Define.Sentaku(FL).CRLT(VC).intT = TT Then
                                                    TL = Define.Sentaku(FL).CRLT(VC).intL
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        If TENAOSI.TeachTeNaMode = 2 AndAlso Define.gintSIKO = 1 AndAlso TENAOSI.TEACHTeNA.intSDD = iDD AndAlso TENAOSI.TEACHTeNA.intSHH = JC Then Exit For

                                        If JC = HH OrElse Define.Lesson(TL).intNOCount = 0 Then
                                            If JC = HH Then
                                                KK = KK + jLen
                                            Else
                                                KK = KK + 1
                                            End If
                                        Else
                                            Exit For
                                        End If

                                    Else
                                        Exit For
                                    End If
                                    m_a = JC
                                Next
                            End If
                            If bolRENbrk = 0 Then
                                ' When runs are cut at the break and the block starts right after
                                ' gintHiruyasumi, only the block itself counts as the run so far.
                                If HH > Define.gintHiruyasumi AndAlso HH - 1 = Define.gintHiruyasumi Then KK = jLen
                            End If
                            ' A block that itself spans gintHiruyasumi is first tested on the run
                            ' counted so far, rejecting without a jump, and KK then restarts as
                            ' the block hours after the break. For example, gintHiruyasumi = 4, HH
                            ' = 4 and jLen = 2 give KK = 4 + 2 - 4 - 1 = 1.
                            If bolRENbrk = 0 AndAlso HH <= Define.gintHiruyasumi AndAlso HH + jLen > Define.gintHiruyasumi + 1 Then
                                If KK > RRNG AndAlso RRNG > 0 Then inm2(HH).RType = -1
                                If HH <= Define.gintHiruyasumi AndAlso (HH - Define.gintHiruyasumi + jLen) > 1 Then
                                    KK = HH + jLen - Define.gintHiruyasumi - 1
                                End If
                            End If
                            ' The forward walk adds 1 for each later occupied counted hour. It
                            ' stops at an empty or uncounted hour, at the TEACHTeNA hour, or at
                            ' gintHiruyasumi when runs are cut there, and it is skipped when the
                            ' block ends right at the break. For example, RRNG = 3, HH = 3, jLen =
                            ' 1, hours 1, 2 and 4 taken and gintHiruyasumi = 4: the backward walk
                            ' gives 3, hour 4 adds 1, and 4 > 3 rejects.
                            If HH + jLen <= Define.gintHour AndAlso (HH + jLen <> Define.gintHiruyasumi + 1 OrElse bolRENbrk <> 0) Then
                                For JC = HH + jLen To Define.gintHour
                                    If DDZT(JC).intNum(0) > 0 Then
                                        If DDZT(JC).intHOPT(1) < 29 Then
                                            TL = Define.JUGYO(DDZT(JC).intNum(1)).CRLT(0).intL
                                        Else
                                            FL = DDZT(JC).intNum(1)
                                            For VC = 1 To Define.Sentaku(FL).intCRLTMAX
                                                If Define.Sentaku(FL).CRLT(VC).intT = TT Then
                                                    TL = Define.Sentaku(FL).CRLT(VC).intL : Exit For
                                                End If
                                            Next
                                        End If
                                        If TENAOSI.TeachTeNaMode = 2 AndAlso Define.gintSIKO = 1 AndAlso TENAOSI.TEACHTeNA.intSDD = iDD AndAlso TENAOSI.TEACHTeNA.intSHH = JC Then Exit For
                                        If Define.Lesson(TL).intNOCount = 0 Then
                                            KK = KK + 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If
                                    m_b = JC
                                    If bolRENbrk = 0 AndAlso HH <= Define.gintHiruyasumi AndAlso JC = Define.gintHiruyasumi Then Exit For
                                Next
                            End If
                            If KK > RRNG AndAlso RRNG > 0 Then inm2(HH).RType = -1 : GoTo NxtJJ

                        Else
                            ' When gintOBIFLG is positive, the run is counted across days. KK
                            ' starts at jLen and the walk moves forward from the end of the block
                            ' for up to RRNG - jLen + 1 slots. It wraps from gintHour to hour 1 of
                            ' the next day, and from gintDay back to day 1.
                            KK = jLen
                            m_b = HH + jLen - 1
                            m_c = iDD
                            For JC = 1 To RRNG - jLen + 1
                                m_b = m_b + 1
                                If m_b > Define.gintHour Then
                                    m_b = 1
                                    m_c = m_c + 1
                                    If m_c > Define.gintDay Then m_c = 1
                                End If
                                ' Slots marked sBLK_, sKYUJITU_ or sTOKU_Sys_ are stepped over;
                                ' they neither count toward the run nor end it.
                                Do While Not (Define.gintKihon.iNM(m_c, m_b) <> AIgogo.sBLK_ AndAlso Define.gintKihon.iNM(m_c, m_b) <> AIgogo.sKYUJITU_) OrElse Define.gintKihon.iNM(m_c, m_b) = AIgogo.sTOKU_Sys_

                                    m_b = m_b + 1
                                    If m_b > Define.gintHour Then
                                        m_b = 1
                                        m_c = m_c + 1
                                        If m_c > Define.gintDay Then m_c = 1
                                    End If
                                Loop
                                If Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(0) > 0 OrElse (m_b = HH AndAlso m_c = iDD) Then
                                    If Define2.InTeach2020(TT).DDHH(m_c)(m_b).intHOPT(1) < 29 Then
                                        TL = Define.JUGYO(Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(1)).CRLT(0).intL
                                    Else
                                        FL = Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(1)
                                        For VC = 1 To Define.Sentaku(FL).intCRLTMAX
                                            If Define.Sentaku(FL).CRLT(VC).intT = TT Then
                                                TL = Define.Sentaku(FL).CRLT(VC).intL
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If Define.Lesson(TL).intNOCount = 0 Then
                                        ' A Bol62 slot counts when TenaLEVEL > 1 or its entry's
                                        ' intKnum differs from knum, and otherwise ends the run.
                                        ' The start slot itself, reachable here only after
                                        ' wrapping, adds jLen. Any other slot that is not Bol62
                                        ' adds 1.
                                        If INM(m_c)(m_b).Bol62 Then
                                            If TENAOSI.TenaLEVEL > 1 Then
                                                KK = KK + 1
                                            ElseIf Define2.InTeach2020(TT).DDHH(m_c)(m_b).intKnum(1) <> knum Then
                                                KK = KK + 1
                                            Else
                                                Exit For
                                            End If
                                        ElseIf m_b = HH AndAlso m_c = iDD Then
                                            KK = KK + jLen
                                        ElseIf Not INM(m_c)(m_b).Bol62 Then
                                            KK = KK + 1
                                        ElseIf Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(1) <> JJ Then
                                            KK = KK + 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If
                            Next JC
                            ' The backward walk restarts from HH under the same rules and adds to
                            ' the same KK, so the total covers the run on both sides of the block.
                            m_b = HH : m_c = iDD
                            For JC = 1 To RRNG - jLen + 1
                                m_b = m_b - 1
                                If m_b < 1 Then
                                    m_b = Define.gintHour
                                    m_c = m_c - 1
                                    If m_c < 1 Then m_c = Define.gintDay
                                End If
                                Do While Not (Define.gintKihon.iNM(m_c, m_b) <> AIgogo.sBLK_ AndAlso Define.gintKihon.iNM(m_c, m_b) <> AIgogo.sKYUJITU_) OrElse Define.gintKihon.iNM(m_c, m_b) = AIgogo.sTOKU_Sys_
                                    m_b = m_b - 1
                                    If m_b < 1 Then
                                        m_b = Define.gintHour
                                        m_c = m_c - 1
                                        If m_c < 1 Then m_c = Define.gintDay
                                    End If
                                Loop
                                If Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(0) > 0 OrElse (m_b = HH AndAlso m_c = iDD) Then
                                    If Define2.InTeach2020(TT).DDHH(m_c)(m_b).intHOPT(1) < 29 Then
                                        TL = Define.JUGYO(Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(1)).CRLT(0).intL
                                    Else
                                        FL = Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(1)
                                        For VC = 1 To Define.Sentaku(FL).intCRLTMAX
                                            If Define.Sentaku(FL).CRLT(VC).intT = TT Then
                                                TL = Define.Sentaku(FL).CRLT(VC).intL : Exit For
                                            End If
                                        Next
                                    End If
                                    If Define.Lesson(TL).intNOCount = 0 Then
                                        If INM(m_c)(m_b).Bol62 Then
                                            If TENAOSI.TenaLEVEL > 1 Then
                                                KK = KK + 1
                                            ElseIf Define2.InTeach2020(TT).DDHH(m_c)(m_b).intKnum(1) <> knum Then
                                                KK = KK + 1
                                            Else
                                                Exit For
                                            End If
                                        ElseIf m_b = HH AndAlso m_c = iDD Then
                                            KK = KK + jLen
                                        ElseIf Not INM(m_c)(m_b).Bol62 Then
                                            KK = KK + 1
                                        ElseIf Define2.InTeach2020(TT).DDHH(m_c)(m_b).intNum(1) <> JJ Then
                                            KK = KK + 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If
                            Next JC
                            ' For example, RRNG = 4 and jLen = 2, with two counted hours before
                            ' the block and one after, give KK = 5 and reject the start.
                            If KK > RRNG AndAlso RRNG > 0 Then INM(iDD)(HH).RType = -1 : GoTo NxtJJ

                        End If
                    End If
                End If

                ' 最大１時限か１０時限以上のとき
                If ((Define.gintOPT1JKN > 0 AndAlso Define.Teach(TT).opt1JKN = 0) OrElse Define.Teach(TT).optNJKN > 0) AndAlso Define.Lesson(LL).intNOCount = 0 AndAlso XOPT1JKN = -1 Then
                    ' KK counts the hours outside the block that the code treats as open. These
                    ' are empty hours with a positive Teach(TT).iOPT value, hours holding an
                    ' uncounted lesson, and Bol62 hours that are empty or, under TeachTeNaMode =
                    ' 2, taken. OJKN counts those that lie at or before gintHiruyasumi, or in
                    ' hours 1 to 4 when gintHiruyasumi is not positive.
                    KK = 0
                    OJKN = 0
                    For JC = 1 To Define.gintHour
                        ' For jLen of 2 or 3, every block hour is left out of the count; for any
                        ' other length, only HH is left out.
                        If JC <> HH AndAlso (JC <> HH + 1 OrElse jLen <> 2) AndAlso (JC <> HH + 1 OrElse jLen <> 3) AndAlso (JC <> HH + 2 OrElse jLen <> 3) Then
                            If JC <> HH AndAlso Not inm2(JC).Bol62 Then
                                If DDZT(JC).intNum(0) = 0 AndAlso Define.Teach(TT).iOPT.iNM(iDD, JC) > 0 Then
                                    ' An empty hour with an iOPT value of 89 or more counts only
                                    ' when gintOPT1JKI = 1 or opt1JKin = 1.
                                    If Not (Define.Teach(TT).iOPT.iNM(iDD, JC) >= 89 AndAlso Define.gintOPT1JKI <> 1) OrElse (Define.Teach(TT).opt1JKin = 1) Then
                                        KK = KK + 1
                                        If JC <= Define.gintHiruyasumi OrElse (JC <= 4 AndAlso Define.gintHiruyasumi <= 0) Then OJKN = OJKN + 1
                                    End If
                                ElseIf DDZT(JC).intHOPT(1) < 29 Then
                                    TL = Define.JUGYO(DDZT(JC).intNum(1)).CRLT(0).intL
                                    If Define.Lesson(TL).intNOCount = 1 Then
                                        KK = KK + 1
                                        If JC <= Define.gintHiruyasumi OrElse (JC <= 4 AndAlso Define.gintHiruyasumi <= 0) Then OJKN = OJKN + 1
                                    End If
                                Else
                                    FL = DDZT(JC).intNum(1)
                                    For VC = 1 To Define.Sentaku(FL).intCRLTMAX
                                        If Define.Sentaku(FL).CRLT(VC).intT = TT Then TL = Define.Sentaku(FL).CRLT(VC).intL : Exit For
                                    Next
                                    If Define.Lesson(TL).intNOCount = 1 Then
                                        KK = KK + 1 : If JC <= Define.gintHiruyasumi OrElse (JC <= 4 AndAlso Define.gintHiruyasumi <= 0) Then OJKN = OJKN + 1
                                    End If
                                End If
                            ElseIf DDZT(JC).intNum(0) = 0 AndAlso inm2(JC).Bol62 Then
                                KK = KK + 1 : If JC <= Define.gintHiruyasumi OrElse (JC <= 4 AndAlso Define.gintHiruyasumi <= 0) Then OJKN = OJKN + 1
                            ElseIf TENAOSI.TeachTeNaMode = 2 AndAlso inm2(JC).Bol62 Then
                                KK = KK + 1 : If JC <= Define.gintHiruyasumi OrElse (JC <= 4 AndAlso Define.gintHiruyasumi <= 0) Then OJKN = OJKN + 1
                            End If
                        End If
                    Next JC
                    ' The start is rejected when fewer open hours remain than required. The
                    ' requirement is gintOPT1JKN when Teach(TT) has opt1JKN = 0 and no positive
                    ' optNJKN, and optNJKN otherwise. For example, gintOPT1JKN = 2 with KK = 1
                    ' rejects, since 1 <= 2 - 1.
                    If (Define.gintOPT1JKN > 0 AndAlso Define.Teach(TT).opt1JKN = 0 AndAlso Define.Teach(TT).optNJKN <= 0) Then
                        If KK <= Define.gintOPT1JKN - 1 Then
                            inm2(HH).RType = -1 : GoTo NxtJJ
                        End If
                    ElseIf Define.Teach(TT).optNJKN > 0 Then
                        If KK <= Define.Teach(TT).optNJKN - 1 Then
                            inm2(HH).RType = -1 : GoTo NxtJJ
                        End If
                    End If
                    ' With gintOPTGOZEN or optGOZEN on, at least one counted open hour must lie in
                    ' the OJKN range, otherwise the start is rejected.
                    If Define.gintOPTGOZEN > 0 OrElse Define.Teach(TT).optGOZEN > 0 Then
                        If OJKN = 0 Then
                            If (Define.gintOPT1JKN > 0 AndAlso Define.Teach(TT).opt1JKN <= 0) OrElse Define.Teach(TT).optNJKN > 0 Then
                                inm2(HH).RType = -1 : GoTo NxtJJ
                            End If
                        End If
                    End If
                End If
            End If
            '同時開始AI
            If Define.Teach(TT).optONAJ = 1 AndAlso Define.Lesson(LL).intNOCount = 0 Then
                ' With optONAJ = 1 and a counted lesson, the start is rejected when another hour's
                ' InTeach2020 slot already holds a counted lesson of CC. That lesson may be an
                ' ordinary entry, or a Sentaku row that lists both CC and TT and has
                ' JOPT_NoCountOrnot not equal to 1. Exit For leaves only this scan, after which
                ' the loop moves to the next start hour.
                For JC = 1 To Define.gintHour
                    If JC <> HH AndAlso DDZT(JC).intNum(0) > 0 AndAlso (Not inm2(JC).Bol62 OrElse TENAOSI.TenaLEVEL > 1) Then
                        If DDZT(JC).intHOPT(1) < 29 Then
                            If CC = Define.JUGYO(DDZT(JC).intNum(1)).CRLT(0).intC AndAlso Define.Lesson(Define.JUGYO(DDZT(JC).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then
                                inm2(HH).RType = -1 : Exit For
                            End If
                        Else
                            m_b = DDZT(JC).intNum(1) : m_e = DDZT(JC).intJnum(1)
                            If Define.Sentaku(m_b).JCCdict.ContainsKey(m_e) AndAlso Define.Sentaku(m_b).JTTdict.ContainsKey(m_e) AndAlso Define.Sentaku(m_b).JOPT_NoCountOrnot.ContainsKey(m_e) AndAlso Define.Sentaku(m_b).JOPT_NoCountOrnot(m_e) <> 1 Then
                                If Array.Exists(Define.Sentaku(m_b).JCCdict(m_e), Function(WHO As Integer) As Boolean
                                                                                      Return WHO = CC
                                                                                  End Function) AndAlso Array.Exists(Define.Sentaku(m_b).JTTdict(m_e), Function(WHO As Integer) As Boolean
                                                                                                                           Return WHO = TT
                                                                                                                       End Function) Then
                                    inm2(HH).RType = -1 : Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If


' NxtJJ and NxtHH mark the same point and can be used interchangeably as jump targets.
NxtJJ:
NxtHH:
        Next HH

    End Sub

End Module

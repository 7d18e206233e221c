' Explores, by depth-first recursion, chains of moves that put the proposal held in a tblTEIAN
' into a slot (j, k), and where that slot is blocked in the InClass2020, InTeach2020 or InRoom2020
' grid, displace the blocking entry and try to move it in turn. Each call runs one fChk check to
' get ANN and the aAri code grid, stops at once when depth or counter limits are passed, and then
' visits every slot, picking a branch by the aAri.iNM code. A step is recorded through sTeianINC
' before the nested call and withdrawn afterwards unless the nested call recorded more, and the
' grid changes made for a step are reversed once the nested call returns. When one move displaces
' several entries, the extra ones are pushed onto the TENAOSINEXT stack, and nested calls pop them
' one per level in the free-slot branch. TenaLEVEL is raised before and lowered after every nested
' call, so each call sees it one higher than its caller, and the depth limits and TELVL repeat
' checks rely on that.
Partial Module TENAOSI

    ''' <summary>
    ''' Tteian is the proposal to move and receives aTeian back on a normal finish; anAri receives
    ''' the aAri.iNM grid; ANN receives the fChk result, or 0 when the call stops early; WithOutDD
    ''' is a j value to skip, and nested calls pass 0, which matches no j because j starts at 1.
    ''' Every Exit Sub returns before the write-back at the end, so in those cases Tteian and anAri
    ''' keep the values the caller passed in.
    ''' </summary>
    Friend Sub sTeianGO2(ByRef Tteian As tblTEIAN, ByRef anAri As tbl1416, ByRef ANN As Integer, ByVal WithOutDD As Integer)
        ' bTeian holds the entry that would move next: the stack top or aTeian itself in the
        ' free-slot branch, or the occupant found at the slot in the swap branches. It is declared
        ' once per call, so the swap branches overwrite its fields for each candidate rather than
        ' starting from a new object.
        Dim bTeian As New tblTEIAN
        ' cTeian2 to cTeian8 hold the extra occupants displaced by the multi-entry swap under L2:
        ' cTeian2 for the second group's class c1, cTeian3 and cTeian4 for classes c2 and c3, and
        ' cTeian5 to cTeian8 for teachers T, t1, t2 and t3. Each is pushed onto TENAOSINEXT
        ' through Clones and later set back into the grid from the same variable.
        Dim cTeian2 As New tblTEIAN
        Dim cTeian3 As New tblTEIAN
        Dim cTeian4 As New tblTEIAN
        Dim cTeian5 As New tblTEIAN
        Dim cTeian6 As New tblTEIAN
        Dim cTeian7 As New tblTEIAN
        Dim cTeian8 As New tblTEIAN
        Dim TenaRET As Integer
        ' c, T and R index the class, teacher and room grids; sw is the swap temporary; TKNUM
        ' holds the occupant number read from a grid cell. TeianSEL and TeianSEL2 keep TeNAMAX and
        ' TeAnnEDA as they were right after a step was recorded, so the code can tell afterwards
        ' whether the nested call recorded anything more.
        Dim j, k, c, T, R, sw, iHH, TKNUM, TeianSEL, TeianSEL2 As Integer
        ' aAri is handed to the fChk call and its iNM codes choose the branch for each slot; cAri
        ' is passed to every nested call instead, so a nested call's write-back never replaces
        ' this call's aAri while the slot loops still read it.
        Dim aAri As New tbl1416(True)
        Dim cAri As New tbl1416(True)
        ' aTeian is the working proposal taken from Tteian through Clones; the branches read it
        ' and pass it to sTeiIN and sTeiOUT, and it goes back to Tteian only at the end.
        Dim aTeian As tblTEIAN = Tteian.Clones

        '2020-09-06 テスト追加
        If TenaLEVEL = 2 AndAlso TeachTeNaMode <> 2 Then
            ' Applies only at depth 2 and outside TeachTeNaMode 2, and tunes the depth limit
            ' gintSIKO from gintLIMIT and gintNOKORI. The first rule caps the limit when gintLIMIT
            ' is below both twice gintNOKORI and 120 while more than 20 remain: gintLIMIT 50 with
            ' gintNOKORI 30 qualifies, since 50 < 60 and 50 < 120. It needs gintSIKO of 6 or more,
            ' so it never raises the limit.
            If gintLIMIT < gintNOKORI * 2 AndAlso gintLIMIT < 120 AndAlso gintSIKO >= 6 AndAlso gintNOKORI > 20 Then
                ' A True comparison converts to -1. Since gintSIKO is at least 6 here, only the
                ' last comparison can be True, so 6 becomes 6 - 1 = 5, and any larger value, such
                ' as 9, becomes 6 + 0 = 6.
                gintSIKO = 6 + (gintSIKO <= 3) + (gintSIKO <= 4) + (gintSIKO <= 5) + (gintSIKO <= 6)
            ElseIf gintNOKORI < 10 AndAlso gintNOKORI > 3 Then
                ' With 4 to 9 of gintNOKORI left the limit goes back to giSikoBAK. Cases matching
                ' no rule, such as gintNOKORI of 10 to 20 or of 0, leave gintSIKO as it is.
                gintSIKO = giSikoBAK
            ElseIf gintNOKORI < 4 AndAlso gintNOKORI > 0 Then
                ' With 1 to 3 left the search may go two levels deeper than the saved limit, e.g.
                ' giSikoBAK 5 gives 7.
                gintSIKO = giSikoBAK + 2
            End If
        End If

        ' intSJ 1 selects the fChkJ pair and any other value the fChkS pair; with more than two
        ' cores in gintCores the variants ending in 2 are used. The result in ANN is what the
        ' caller receives if no later check zeroes it, and aAri, passed to the same call, is the
        ' grid whose codes the slot loops read.
        If aTeian.intSJ = 1 Then
            If gintCores > 2 Then
                ANN = fChkJ2(aTeian, aAri)
            Else
                ANN = fChkJ(aTeian, aAri)
            End If
        Else
            If gintCores > 2 Then
                ANN = fChkS2(aTeian, aAri)
            Else
                ANN = fChkS(aTeian, aAri)
            End If
        End If
        ' Stops when the depth passes gintSIKO, when gintCHUDAN is 1, or when it passes a lower
        ' limit built from counters. Each True term is -1, subtracting 3 or 2; gintTeianCNT
        ' subtracts 4 per unit, and when iTeianCNT is under 3 also gintTeianCNT / 4, a Double.
        ' Example: gintSIKO 8, iTeianCNT 4, gintOPTCHO 0, gintTeianCNT 0, gintDD not negative
        ' gives 8 - 3 = 5, so TenaLEVEL 6 stops. With iTeianCNT 12 and gintTEIAN 0 the limit is 8
        ' - 9 = -1.
        If TenaLEVEL > gintSIKO Or (gintCHUDAN = 1) Or (TenaLEVEL > gintSIKO + (iTeianCNT > 3 AndAlso gintOPTCHO <= 0) * 3 + (iTeianCNT > 5) * 3 + (iTeianCNT > 10 AndAlso gintTEIAN = 0) * 3 + (iTeianCNT > 20 AndAlso gintTEIAN = 0) * 3 + (iTeianCNT > 30) * 2 + (iTeianCNT > 40) * 2 - gintTeianCNT * 4 + gintTeianCNT / 4 * (iTeianCNT < 3) + (gintTeianCNT > gintDD) * 3) Then
            ANN = 0
            Exit Sub
        End If
        ' Lets pending window messages run on every call, which keeps the application responsive
        ' during a long search; anything they run sees the grids with the ancestors' tentative
        ' moves still applied.
        Application.DoEvents()
        ' A positive fTeianCHK result rejects this proposal outright, with ANN 0.
        If fTeianCHK(aTeian) > 0 Then
            ANN = 0
            Exit Sub
        ElseIf gintTeianCNT >= gintSIKO / 16 + 1 AndAlso (gintOPTCHO < 1) Then
            ANN = 0
            Exit Sub
        ElseIf gintTeianCNT2 > 10 + gintSIKO - (gintOPTCHO = 1) * 30 Then
            ANN = 0
            Exit Sub
        End If

        ' tnsCNT is set to 1 for every slot and is the entry position read from the room cell in
        ' the L3 branch.
        Dim tnsCNT As Short = 0
        ' Visits every j from 1 to gintDay except WithOutDD, and every k from 1 to gintHour; each
        ' slot is either tried as a move target or passed over, and some early exits end the whole
        ' call from inside the loops.
        For j = 1 To gintDay
            If j = WithOutDD Then Continue For
            Dim skflg As Integer = 0
            For k = 1 To gintHour
                ' At depth 2 wkTeianCNT is cleared for each slot, so it counts the chain ends
                ' recorded below since that depth-2 slot began.
                If TenaLEVEL = 2 Then wkTeianCNT = 0
                tnsCNT = 1
                ' Code 0 falls through to the free-slot code after End Select; 20 and 27 go to L2,
                ' which examines the class cell, 24 to L3, which examines the room cell, and 22 to
                ' L4, which examines the teacher cell.
                Select Case aAri.iNM(j, k)
                    Case 0
                    Case 20, 27
                        GoTo L2
                    Case 22
                        GoTo L4
                    Case 24
                        GoTo L3
                    Case Else
                        '使用不可
                        Continue For
                End Select

                ' In the free-slot branch the next entry to move is the top of the TENAOSINEXT
                ' stack if entries are waiting, otherwise a copy of aTeian itself.
                If TENAOSINEXT.iSTKCNT > 0 Then
                    bTeian = TENAOSINEXT.STKTEIAN(TENAOSINEXT.iSTKCNT).Clones
                Else
                    bTeian = aTeian.Clones
                End If

                ' Entries are waiting and the top one is not aTeian, compared by intNum and intSJ:
                ' aTeian is placed in the free slot and the top entry is popped and searched at
                ' the next depth, so waiting entries are taken one per level.
                If TENAOSINEXT.iSTKCNT > 0 AndAlso Not (aTeian.intNum = bTeian.intNum AndAlso aTeian.intSJ = bTeian.intSJ) Then
                    ' TeAnnEDA is advanced and the step recorded with sTeianINC; TeianSEL and
                    ' TeianSEL2 capture TeNAMAX and TeAnnEDA straight afterwards.
                    TeAnnEDA += 1
                    sTeianINC(aTeian, j, k)
                    TeianSEL = TeNAMAX
                    TeianSEL2 = TeAnnEDA
                    ' iHH shifts k by intJnum - intKnum, e.g. k 5, intJnum 2 and intKnum 3 give 4.
                    ' The same iHH is recomputed before the matching removal below, so the removal
                    ' uses the cells the placement used; intSJ 1 uses sJSetTujyo, which also takes
                    ' intKnum, and other values sJSetTujyo2.
                    iHH = k + aTeian.intJnum - aTeian.intKnum
                    If aTeian.intSJ = 1 Then
                        sJSetTujyo(aTeian.intNum, aTeian.intJnum, aTeian.intLEN, j, iHH, aTeian.intKnum)
                    Else
                        sJSetTujyo2(aTeian.intNum, aTeian.intJnum, aTeian.intLEN, j, iHH)
                    End If

                    ' The top is read before the count is lowered. Lowering iSTKCNT pops the entry
                    ' without clearing its array slot, and without touching STKTEIAN(0).intNum,
                    ' which is why raising the count after the nested call brings the same entry
                    ' back for the next slot.
                    bTeian = TENAOSINEXT.STKTEIAN(TENAOSINEXT.iSTKCNT).Clones
                    TenaLEVEL += 1
                    TENAOSINEXT.iSTKCNT += -1
                    ' bolSikoUp is taken before the raise below, because the raise itself breaks
                    ' the gintSIKO = giSikoBAK test. When this pop empties the stack at or beyond
                    ' the limit while the limit is at its saved value, the limit is lifted by 3,
                    ' since -(True) * 3 is 3: giSikoBAK 5 gives 8, leaving the nested call room
                    ' under the depth tests.
                    Dim bolSikoUp As Boolean = TENAOSINEXT.iSTKCNT = 0 AndAlso TenaLEVEL >= gintSIKO AndAlso gintSIKO = giSikoBAK
                    ' The added term is 0 in every case other than the one bolSikoUp records.
                    If TENAOSINEXT.iSTKCNT = 0 AndAlso TenaLEVEL >= gintSIKO Then
                        gintSIKO += -(gintSIKO = giSikoBAK) * 3
                    End If
                    ' TenaRET receives the nested call's ANN, and WithOutDD 0 lets the nested call
                    ' use every slot.
                    sTeianGO2(bTeian, cAri, TenaRET, 0)
                    If bolSikoUp Then
                        ' (True) * 3 is -3. When the nested call returns after the raise
                        ' above, a gintSIKO above giSikoBAK drops by 3, which takes 8 back to
                        ' 5 when giSikoBAK is 5.
                        gintSIKO += (gintSIKO <> giSikoBAK) * 3
                    End If
                    ' Together with the limit restore just above, brings the stack count and depth
                    ' back to their values before the pop, in the reverse order of the changes.
                    TENAOSINEXT.iSTKCNT += 1
                    TenaLEVEL += -1
                    ' If TeNAMAX still equals its value right after this step was recorded, the
                    ' nested call recorded nothing below it, so TeNAMAX is stepped back and
                    ' TeAnnEDA set to one before TeianSEL2, dropping the step. If the nested call
                    ' added entries, the step stays as part of their chain.
                    If TeNAMAX = TeianSEL Then
                        TeNAMAX += -1
                        TeAnnEDA = TeianSEL2 - 1
                    End If
                    iHH = k + aTeian.intJnum - aTeian.intKnum
                    If aTeian.intSJ = 1 Then
                        sJOutTujyo(aTeian.intNum, aTeian.intJnum, aTeian.intLEN, j, iHH)
                    Else
                        sJOutTujyo2(aTeian.intNum, aTeian.intJnum, aTeian.intLEN, j, iHH)
                    End If
                ElseIf TENAOSINEXT.iSTKCNT = 0 Then
                    ' No entries wait and bTeian is aTeian, so this slot ends a chain. iTeianCNT,
                    ' read by the stop test at the top, grows with every chain end, and the step
                    ' is recorded; no snapshot is taken because no nested call follows, and later
                    ' free slots of the same call are recorded as further chain ends.
                    iTeianCNT += 1
                    wkTeianCNT += 1
                    TeAnnEDA += 1
                    sTeianINC(aTeian, j, k)
                    ' Rejects chains that move the same entry twice: TELVL at the current depth is
                    ' compared by intSJ and intNum with every shallower depth from 1 up; at depth
                    ' 1 there is nothing to compare.
                    Dim FUCK As Integer = 0
                    If TenaLEVEL > 1 Then
                        For TT As Integer = 1 To TenaLEVEL - 1
                            If TELVL(TT).intSJ = TELVL(TenaLEVEL).intSJ AndAlso TELVL(TT).intNum = TELVL(TenaLEVEL).intNum Then
                                FUCK = 1
                                Exit For
                            End If
                        Next
                    End If
                    ' A repeat withdraws the record by stepping TeNAMAX and TeAnnEDA back, while
                    ' iTeianCNT and wkTeianCNT keep their increments, and then ends the whole call
                    ' with ANN 0, skipping the remaining slots.
                    If FUCK <> 0 Then
                        TeNAMAX += -1
                        TeAnnEDA += -1
                        ANN = 0
                        Exit Sub
                    End If
                Else
                    ' Entries wait and the top one is aTeian itself, so the call ends at once with
                    ' ANN 0.
                    ANN = 0
                    Exit Sub
                End If
                ' Ends the free-slot work for this slot; the code under the labels runs only when
                ' the Select Case jumps to it.
                Continue For

L2:
                ' L2: the slot is blocked through the class cell. A step is tried only while
                ' TeNAMAX is under 22000, aTeian has length 1 and the depth is under gintSIKO;
                ' otherwise the slot is passed over with nothing recorded.
                If TeNAMAX < 22000 AndAlso aTeian.intLEN = 1 AndAlso TenaLEVEL < gintSIKO Then
                    ' Records the step and captures TeNAMAX and TeAnnEDA as in the free-slot
                    ' branch. Every path below that does not reach a nested call withdraws this
                    ' record by stepping TeNAMAX back and setting TeAnnEDA to TeianSEL2 - 1.
                    TeAnnEDA += 1
                    sTeianINC(aTeian, j, k)
                    TeianSEL = TeNAMAX
                    TeianSEL2 = TeAnnEDA
                    ' Same repeat test as at a chain end, but a repeat here only withdraws the
                    ' record and moves to the next slot instead of ending the call.
                    Dim FUCK As Integer = 0
                    If TenaLEVEL > 1 Then
                        For TT As Integer = 1 To TenaLEVEL - 1
                            If TELVL(TT).intSJ = TELVL(TenaLEVEL).intSJ AndAlso TELVL(TT).intNum = TELVL(TenaLEVEL).intNum Then
                                FUCK = 1
                                Exit For
                            End If
                        Next
                    End If
                    If FUCK = 0 Then
                        If aTeian.intSJ = 1 Then
                            ' For intSJ 1 the class and teacher come from CRLT(0) of the JUGYO
                            ' entry.
                            c = JUGYO(aTeian.intNum).CRLT(0).intC
                            T = JUGYO(aTeian.intNum).CRLT(0).intT
                            ' Class c holds one entry whose intHOPT(1) is under 20 and teacher T
                            ' is free at (j, k); that entry is the one to displace.
                            If InClass2020(c).DDHH(j)(k).intNum(0) = 1 AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso InClass2020(c).DDHH(j)(k).intHOPT(1) < 20 Then
                                TKNUM = InClass2020(c).DDHH(j)(k).intNum(1)
                                ' The occupant must differ from aTeian and its intKnum must equal
                                ' its intJnum; otherwise the step is withdrawn.
                                If TKNUM <> aTeian.intNum AndAlso InClass2020(c).DDHH(j)(k).intKnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) Then
                                    ' bTeian is built from the occupant: intSJ from fSJHantei of
                                    ' its intHOPT(1), its number, intKnum and intJnum, a length
                                    ' from sTeiLenSet, source (j, k) and a zero destination.
                                    bTeian.intSJ = fSJHantei(InClass2020(c).DDHH(j)(k).intHOPT(1))
                                    bTeian.intNum = InClass2020(c).DDHH(j)(k).intNum(1)
                                    bTeian.intKnum = InClass2020(c).DDHH(j)(k).intKnum(1)
                                    bTeian.intJnum = InClass2020(c).DDHH(j)(k).intJnum(1)
                                    sTeiLenSet(bTeian)
                                    bTeian.intSDD = j
                                    bTeian.intSHH = k
                                    bTeian.intDDD = 0
                                    bTeian.intDHH = 0
                                    ' sTeiIN before the nested call and sTeiOUT after it take the
                                    ' same arguments; the pair brackets the nested call so the
                                    ' grids are back as they were when the loop moves on.
                                    sTeiIN(aTeian, bTeian, j, k)
                                    TenaLEVEL += 1
                                    sTeianGO2(bTeian, cAri, TenaRET, 0)
                                    TenaLEVEL += -1
                                    ' Drops the step if the nested call recorded nothing, as in
                                    ' the free-slot branch.
                                    If TeNAMAX = TeianSEL Then
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                    sTeiOUT(aTeian, bTeian, j, k)
                                Else
                                    TeNAMAX += -1
                                    TeAnnEDA = TeianSEL2 - 1
                                End If
                            ElseIf InClass2020(c).DDHH(j)(k).intNum(0) = 2 AndAlso InClass2020(c).DDHH(j)(k).intNum(1) = InClass2020(c).DDHH(j)(k).intNum(2) AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso InClass2020(c).DDHH(j)(k).intHOPT(1) < 40 AndAlso InClass2020(c).DDHH(j)(k).intHOPT(1) >= 30 Then
                                TKNUM = InClass2020(c).DDHH(j)(k).intNum(1)
                                If TKNUM <> aTeian.intNum AndAlso InClass2020(c).DDHH(j)(k).intKnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) Then
                                    bTeian.intSJ = fSJHantei(InClass2020(c).DDHH(j)(k).intHOPT(1))
                                    bTeian.intNum = InClass2020(c).DDHH(j)(k).intNum(1)
                                    bTeian.intKnum = InClass2020(c).DDHH(j)(k).intKnum(1)
                                    bTeian.intJnum = InClass2020(c).DDHH(j)(k).intJnum(1)
                                    sTeiLenSet(bTeian)
                                    bTeian.intSDD = j
                                    bTeian.intSHH = k
                                    bTeian.intDDD = 0
                                    bTeian.intDHH = 0
                                    sTeiIN(aTeian, bTeian, j, k)
                                    TenaLEVEL += 1
                                    sTeianGO2(bTeian, cAri, TenaRET, 0)
                                    TenaLEVEL += -1
                                    If TeianSEL = TeNAMAX Then
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                    sTeiOUT(aTeian, bTeian, j, k)
                                Else
                                    TeNAMAX += -1
                                    TeAnnEDA = TeianSEL2 - 1
                                End If
                            Else
                                ' Class c matches neither shape, so the step is withdrawn.
                                TeNAMAX += -1
                                TeAnnEDA = TeianSEL2 - 1
                            End If
                        Else
                            ' For other intSJ values the Sentaku entry lists several groups in
                            ' CRLT. bSJC counts those whose jFlg has "○" at position intKnum, and
                            ' Q1 to Q4 keep the first four such positions; positions not found
                            ' stay 0, so CRLT(0) is read for them.
                            Dim bSJC As Integer = 0
                            Dim Q1 As Integer = 0
                            Dim Q2 As Integer = 0
                            Dim Q3 As Integer = 0
                            Dim Q4 As Integer = 0
                            For CC1 As Integer = 1 To Sentaku(aTeian.intNum).intCRLTMAX
                                ' Example: if entries 2 and 5 are the only ones marked at position
                                ' intKnum, bSJC is 2, Q1 is 2, Q2 is 5, and Q3 and Q4 stay 0.
                                If Mid(Sentaku(aTeian.intNum).CRLT(CC1).jFlg, aTeian.intKnum, 1) = "○" Then
                                    bSJC += 1
                                    If bSJC = 1 Then
                                        Q1 = CC1
                                    ElseIf bSJC = 2 Then
                                        Q2 = CC1
                                    ElseIf bSJC = 3 Then
                                        Q3 = CC1
                                    ElseIf bSJC = 4 Then
                                        Q4 = CC1
                                    End If
                                End If
                            Next
                            ' Up to two marked groups are always tried; three or four only when
                            ' iSTKCNT and STKTEIAN(0).intNum are both 0. Pops lower only iSTKCNT,
                            ' so calls nested under a multi-entry swap never pass this second
                            ' test. More than four marked groups withdraw the step.
                            If bSJC <= 2 OrElse (bSJC > 2 AndAlso bSJC <= 4 AndAlso TENAOSINEXT.iSTKCNT = TENAOSINEXT.STKTEIAN(0).intNum AndAlso TENAOSINEXT.STKTEIAN(0).intNum = 0) Then
                                ' c and T belong to the first marked group, c1 and t1 to the
                                ' second, c2, t2 and c3, t3 to the third and fourth.
                                c = Sentaku(aTeian.intNum).CRLT(Q1).intC
                                T = Sentaku(aTeian.intNum).CRLT(Q1).intT
                                Dim c1 As Integer = Sentaku(aTeian.intNum).CRLT(Q2).intC
                                Dim t1 As Integer = Sentaku(aTeian.intNum).CRLT(Q2).intT
                                Dim c2 As Integer = Sentaku(aTeian.intNum).CRLT(Q3).intC
                                Dim t2 As Integer = Sentaku(aTeian.intNum).CRLT(Q3).intT
                                Dim c3 As Integer = Sentaku(aTeian.intNum).CRLT(Q4).intC
                                Dim t3 As Integer = Sentaku(aTeian.intNum).CRLT(Q4).intT
                                ' Repeated classes and teachers are zeroed so each is checked
                                ' once: c 4, c1 4, c2 7, c3 4 becomes c 4, c1 0, c2 7, c3 0. A
                                ' zeroed value indexes entry 0 of the grid in the tests below.
                                If c = c1 Then
                                    c1 = 0
                                End If
                                If c = c2 Or c1 = c2 Then
                                    c2 = 0
                                End If
                                If c = c3 Or c1 = c3 Or c2 = c3 Then
                                    c3 = 0
                                End If
                                If T = t1 Then
                                    t1 = 0
                                End If
                                If T = t2 Or t1 = t2 Then
                                    t2 = 0
                                End If
                                If T = t3 Or t1 = t3 Or t2 = t3 Then
                                    t3 = 0
                                End If
                                ' Single swap when class c holds one entry with intHOPT(1) under
                                ' 20 while teacher T, class c1 and teacher t1 are all free; this
                                ' needs no more than two marked groups.
                                If InClass2020(c).DDHH(j)(k).intNum(0) = 1 AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) = 0 AndAlso InClass2020(c1).DDHH(j)(k).intNum(0) = 0 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso InClass2020(c).DDHH(j)(k).intHOPT(1) < 20 AndAlso bSJC <= 2 Then
                                    TKNUM = InClass2020(c).DDHH(j)(k).intNum(1)
                                    If TKNUM <> aTeian.intNum AndAlso InClass2020(c).DDHH(j)(k).intKnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) Then
                                        bTeian.intSJ = fSJHantei(InClass2020(c).DDHH(j)(k).intHOPT(1))
                                        bTeian.intNum = InClass2020(c).DDHH(j)(k).intNum(1)
                                        bTeian.intKnum = InClass2020(c).DDHH(j)(k).intKnum(1)
                                        bTeian.intJnum = InClass2020(c).DDHH(j)(k).intJnum(1)
                                        sTeiLenSet(bTeian)
                                        bTeian.intSDD = j
                                        bTeian.intSHH = k
                                        bTeian.intDDD = 0
                                        bTeian.intDHH = 0
                                        sTeiIN(aTeian, bTeian, j, k)
                                        TenaLEVEL += 1
                                        sTeianGO2(bTeian, cAri, TenaRET, 0)
                                        TenaLEVEL += -1
                                        If TeNAMAX = TeianSEL Then
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                        sTeiOUT(aTeian, bTeian, j, k)
                                    Else
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                Else
                                    ' Otherwise the roles are swapped: the second group's class
                                    ' and teacher are tested as the occupied ones and the first
                                    ' group's as the free ones, here without the intHOPT(1) limit.
                                    c = Sentaku(aTeian.intNum).CRLT(Q2).intC
                                    T = Sentaku(aTeian.intNum).CRLT(Q2).intT
                                    c1 = Sentaku(aTeian.intNum).CRLT(Q1).intC
                                    t1 = Sentaku(aTeian.intNum).CRLT(Q1).intT
                                    If c = c1 Then
                                        c1 = 0
                                    End If
                                    If T = t1 Then
                                        t1 = 0
                                    End If
                                    If InClass2020(c).DDHH(j)(k).intNum(0) = 1 AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) = 0 AndAlso InClass2020(c1).DDHH(j)(k).intNum(0) = 0 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso bSJC <= 2 Then
                                        TKNUM = InClass2020(c).DDHH(j)(k).intNum(1)
                                        If TKNUM <> aTeian.intNum AndAlso InClass2020(c).DDHH(j)(k).intKnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) Then
                                            bTeian.intSJ = fSJHantei(InClass2020(c).DDHH(j)(k).intHOPT(1))
                                            bTeian.intNum = InClass2020(c).DDHH(j)(k).intNum(1)
                                            bTeian.intKnum = InClass2020(c).DDHH(j)(k).intKnum(1)
                                            bTeian.intJnum = InClass2020(c).DDHH(j)(k).intJnum(1)
                                            sTeiLenSet(bTeian)
                                            bTeian.intSDD = j
                                            bTeian.intSHH = k
                                            bTeian.intDDD = 0
                                            bTeian.intDHH = 0
                                            sTeiIN(aTeian, bTeian, j, k)
                                            TenaLEVEL += 1
                                            sTeianGO2(bTeian, cAri, TenaRET, 0)
                                            TenaLEVEL += -1
                                            If TeNAMAX = TeianSEL Then
                                                TeNAMAX += -1
                                                TeAnnEDA = TeianSEL2 - 1
                                            End If
                                            sTeiOUT(aTeian, bTeian, j, k)
                                        Else
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                    Else
                                        ' Swaps the two groups' classes and teachers for the
                                        ' tests that follow. A class zeroed as shared is first
                                        ' set back to the shared class.
                                        If c1 = 0 Then c1 = c
                                        sw = c
                                        c = c1
                                        c1 = sw
                                        sw = T
                                        T = t1
                                        t1 = sw
                                        ' Both groups share one class holding two entries with the
                                        ' same number, both teachers are free, fTKHantei of
                                        ' intHOPT(1) is 2 and exactly two groups are marked: the
                                        ' first entry is displaced alone.
                                        If c = c1 AndAlso InClass2020(c).DDHH(j)(k).intNum(0) = 2 AndAlso InClass2020(c).DDHH(j)(k).intNum(1) = InClass2020(c).DDHH(j)(k).intNum(2) AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) = 0 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso fTKHantei(InClass2020(c).DDHH(j)(k).intHOPT(1)) = 2 AndAlso bSJC = 2 Then
                                            TKNUM = InClass2020(c).DDHH(j)(k).intNum(1)
                                            If TKNUM <> aTeian.intNum AndAlso InClass2020(c).DDHH(j)(k).intKnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) Then
                                                bTeian.intSJ = fSJHantei(InClass2020(c).DDHH(j)(k).intHOPT(1))
                                                bTeian.intNum = InClass2020(c).DDHH(j)(k).intNum(1)
                                                bTeian.intKnum = InClass2020(c).DDHH(j)(k).intKnum(1)
                                                bTeian.intJnum = InClass2020(c).DDHH(j)(k).intJnum(1)
                                                sTeiLenSet(bTeian)
                                                bTeian.intSDD = j
                                                bTeian.intSHH = k
                                                bTeian.intDDD = 0
                                                bTeian.intDHH = 0
                                                sTeiIN(aTeian, bTeian, j, k)
                                                TenaLEVEL += 1
                                                sTeianGO2(bTeian, cAri, TenaRET, 0)
                                                TenaLEVEL += -1
                                                If TeianSEL = TeNAMAX Then
                                                    TeNAMAX += -1
                                                    TeAnnEDA = TeianSEL2 - 1
                                                End If
                                                sTeiOUT(aTeian, bTeian, j, k)
                                            Else
                                                TeNAMAX += -1
                                                TeAnnEDA = TeianSEL2 - 1
                                            End If
                                        ElseIf (InClass2020(c).DDHH(j)(k).intNum(0) = 1 OrElse (InClass2020(c).DDHH(j)(k).intNum(0) = 2 AndAlso InClass2020(c).DDHH(j)(k).intNum(1) = InClass2020(c).DDHH(j)(k).intNum(2))) AndAlso (InClass2020(c1).DDHH(j)(k).intNum(0) = 1 Or (InClass2020(c1).DDHH(j)(k).intNum(0) = 2 AndAlso InClass2020(c1).DDHH(j)(k).intNum(1) = InClass2020(c1).DDHH(j)(k).intNum(2))) AndAlso aTeian.intLEN = 1 AndAlso fTKHantei(InClass2020(c).DDHH(j)(k).intHOPT(1)) <= 2 AndAlso InClass2020(c1).DDHH(j)(k).intHOPT(1) < 20 AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) <= 1 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) <= 1 AndAlso TENAOSINEXT.STKTEIAN(0).intNum = TENAOSINEXT.iSTKCNT AndAlso TENAOSINEXT.STKTEIAN(0).intNum = 0 Then
                                            TKNUM = InClass2020(c).DDHH(j)(k).intNum(1)
                                            ' TKNUM2 is cleared when c1 holds the same occupant as
                                            ' c, matched by number, intJnum and intHOPT(1), so one
                                            ' entry is not moved twice.
                                            Dim TKNUM2 As Integer = InClass2020(c1).DDHH(j)(k).intNum(1)
                                            If TKNUM = TKNUM2 AndAlso InClass2020(c).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InClass2020(c).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                TKNUM2 = 0
                                            End If
                                            ' Each TK value ends as -1 when its cell blocks the
                                            ' move, 0 when it has nothing extra to move (free, or
                                            ' an occupant already counted), or otherwise the
                                            ' occupant's number, which marks it to be pushed.
                                            Dim TKc2 As Integer = 0
                                            Dim TKc3 As Integer = 0
                                            Dim TKt As Integer = 0
                                            Dim TKt1 As Integer = 0
                                            Dim TKt2 As Integer = 0
                                            Dim TKt3 As Integer = 0

                                            ' A class holding one entry or a same-number pair
                                            ' gives its occupant, which blocks when fTKHantei of
                                            ' its intHOPT(1) is above 2, when it is aTeian, or
                                            ' when its intKnum differs from intJnum. A match by
                                            ' number, intJnum and intHOPT(1) with an earlier
                                            ' occupant gives 0, and any other occupied shape
                                            ' blocks.
                                            If InClass2020(c2).DDHH(j)(k).intNum(0) = 1 Or (InClass2020(c2).DDHH(j)(k).intNum(0) = 2 AndAlso InClass2020(c2).DDHH(j)(k).intNum(1) = InClass2020(c2).DDHH(j)(k).intNum(2)) Then
                                                TKc2 = InClass2020(c2).DDHH(j)(k).intNum(1)
                                                If fTKHantei(InClass2020(c2).DDHH(j)(k).intHOPT(1)) > 2 OrElse TKc2 = aTeian.intNum OrElse InClass2020(c2).DDHH(j)(k).intKnum(1) <> InClass2020(c2).DDHH(j)(k).intJnum(1) Then
                                                    TKc2 = -1
                                                End If
                                                If TKc2 = TKNUM AndAlso InClass2020(c2).DDHH(j)(k).intJnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso InClass2020(c2).DDHH(j)(k).intHOPT(1) = InClass2020(c).DDHH(j)(k).intHOPT(1) Then
                                                    TKc2 = 0
                                                ElseIf TKc2 = TKNUM2 AndAlso InClass2020(c2).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InClass2020(c2).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                    TKc2 = 0
                                                End If
                                            ElseIf InClass2020(c2).DDHH(j)(k).intNum(0) > 0 Then
                                                TKc2 = -1
                                            End If

                                            ' Class c3 follows the same rules, also matching
                                            ' against c2's occupant.
                                            If InClass2020(c3).DDHH(j)(k).intNum(0) = 1 Or (InClass2020(c3).DDHH(j)(k).intNum(0) = 2 AndAlso InClass2020(c3).DDHH(j)(k).intNum(1) = InClass2020(c3).DDHH(j)(k).intNum(2)) Then
                                                TKc3 = InClass2020(c3).DDHH(j)(k).intNum(1)
                                                If fTKHantei(InClass2020(c3).DDHH(j)(k).intHOPT(1)) > 2 OrElse TKc3 = aTeian.intNum OrElse InClass2020(c3).DDHH(j)(k).intKnum(1) <> InClass2020(c3).DDHH(j)(k).intJnum(1) Then
                                                    TKc3 = -1
                                                End If
                                                If TKc3 = TKNUM AndAlso InClass2020(c3).DDHH(j)(k).intJnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso InClass2020(c3).DDHH(j)(k).intHOPT(1) = InClass2020(c).DDHH(j)(k).intHOPT(1) Then
                                                    TKc3 = 0
                                                ElseIf TKc3 = TKNUM2 AndAlso InClass2020(c3).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InClass2020(c3).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                    TKc3 = 0
                                                ElseIf TKc3 = TKc2 AndAlso InClass2020(c3).DDHH(j)(k).intJnum(1) = InClass2020(c2).DDHH(j)(k).intJnum(1) AndAlso InClass2020(c3).DDHH(j)(k).intHOPT(1) = InClass2020(c2).DDHH(j)(k).intHOPT(1) Then
                                                    TKc3 = 0
                                                End If
                                            ElseIf InClass2020(c3).DDHH(j)(k).intNum(0) > 0 Then
                                                TKc3 = -1
                                            End If

                                            ' Teacher cells allow only one entry: with one, the
                                            ' same blocking and matching rules apply against all
                                            ' class occupants and earlier teachers; with more than
                                            ' one the cell blocks; a free cell gives 0.
                                            If InTeach2020(T).DDHH(j)(k).intNum(0) = 1 Then
                                                TKt = InTeach2020(T).DDHH(j)(k).intNum(1)
                                                If fTKHantei(InTeach2020(T).DDHH(j)(k).intHOPT(1)) > 2 OrElse TKt = aTeian.intNum OrElse InTeach2020(T).DDHH(j)(k).intKnum(1) <> InTeach2020(T).DDHH(j)(k).intJnum(1) Then
                                                    TKt = -1
                                                End If
                                                If TKt = TKNUM AndAlso InTeach2020(T).DDHH(j)(k).intJnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) = InClass2020(c).DDHH(j)(k).intHOPT(1) Then
                                                    TKt = 0
                                                ElseIf TKt = TKNUM2 AndAlso InTeach2020(T).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                    TKt = 0
                                                ElseIf TKt = TKc2 AndAlso InTeach2020(T).DDHH(j)(k).intJnum(1) = InClass2020(c2).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) = InClass2020(c2).DDHH(j)(k).intHOPT(1) Then
                                                    TKt = 0
                                                ElseIf TKt = TKc3 AndAlso InTeach2020(T).DDHH(j)(k).intJnum(1) = InClass2020(c3).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) = InClass2020(c3).DDHH(j)(k).intHOPT(1) Then
                                                    TKt = 0
                                                End If
                                            ElseIf InTeach2020(T).DDHH(j)(k).intNum(0) > 1 Then
                                                TKt = -1
                                            End If

                                            If InTeach2020(t1).DDHH(j)(k).intNum(0) = 1 Then
                                                TKt1 = InTeach2020(t1).DDHH(j)(k).intNum(1)
                                                If fTKHantei(InTeach2020(t1).DDHH(j)(k).intHOPT(1)) > 2 OrElse TKt1 = aTeian.intNum OrElse InTeach2020(t1).DDHH(j)(k).intKnum(1) <> InTeach2020(t1).DDHH(j)(k).intJnum(1) Then
                                                    TKt1 = -1
                                                End If
                                                If TKt1 = TKNUM AndAlso InTeach2020(t1).DDHH(j)(k).intJnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t1).DDHH(j)(k).intHOPT(1) = InClass2020(c).DDHH(j)(k).intHOPT(1) Then
                                                    TKt1 = 0
                                                ElseIf TKt1 = TKNUM2 AndAlso InTeach2020(t1).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t1).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                    TKt1 = 0
                                                ElseIf TKt1 = TKc2 AndAlso InTeach2020(t1).DDHH(j)(k).intJnum(1) = InClass2020(c2).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t1).DDHH(j)(k).intHOPT(1) = InClass2020(c2).DDHH(j)(k).intHOPT(1) Then
                                                    TKt1 = 0
                                                ElseIf TKt1 = TKc3 AndAlso InTeach2020(t1).DDHH(j)(k).intJnum(1) = InClass2020(c3).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t1).DDHH(j)(k).intHOPT(1) = InClass2020(c3).DDHH(j)(k).intHOPT(1) Then
                                                    TKt1 = 0
                                                ElseIf TKt1 = TKt AndAlso InTeach2020(t1).DDHH(j)(k).intJnum(1) = InTeach2020(T).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t1).DDHH(j)(k).intHOPT(1) = InTeach2020(T).DDHH(j)(k).intHOPT(1) Then
                                                    TKt1 = 0
                                                End If
                                            ElseIf InTeach2020(t1).DDHH(j)(k).intNum(0) > 1 Then
                                                TKt1 = -1
                                            End If

                                            ' t2 and t3 repeat the teacher rule, each matching
                                            ' against every earlier class and teacher occupant.
                                            If InTeach2020(t2).DDHH(j)(k).intNum(0) = 1 Then
                                                TKt2 = InTeach2020(t2).DDHH(j)(k).intNum(1)
                                                If fTKHantei(InTeach2020(t2).DDHH(j)(k).intHOPT(1)) > 2 OrElse TKt2 = aTeian.intNum OrElse InTeach2020(t2).DDHH(j)(k).intKnum(1) <> InTeach2020(t2).DDHH(j)(k).intJnum(1) Then
                                                    TKt2 = -1
                                                End If
                                                If TKt2 = TKNUM AndAlso InTeach2020(t2).DDHH(j)(k).intJnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t2).DDHH(j)(k).intHOPT(1) = InClass2020(c).DDHH(j)(k).intHOPT(1) Then
                                                    TKt2 = 0
                                                ElseIf TKt2 = TKNUM2 AndAlso InTeach2020(t2).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t2).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                    TKt2 = 0
                                                ElseIf TKt2 = TKc2 AndAlso InTeach2020(t2).DDHH(j)(k).intJnum(1) = InClass2020(c2).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t2).DDHH(j)(k).intHOPT(1) = InClass2020(c2).DDHH(j)(k).intHOPT(1) Then
                                                    TKt2 = 0
                                                ElseIf TKt2 = TKc3 AndAlso InTeach2020(t2).DDHH(j)(k).intJnum(1) = InClass2020(c3).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t2).DDHH(j)(k).intHOPT(1) = InClass2020(c3).DDHH(j)(k).intHOPT(1) Then
                                                    TKt2 = 0
                                                ElseIf TKt2 = TKt AndAlso InTeach2020(t2).DDHH(j)(k).intJnum(1) = InTeach2020(T).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t2).DDHH(j)(k).intHOPT(1) = InTeach2020(T).DDHH(j)(k).intHOPT(1) Then
                                                    TKt2 = 0
                                                ElseIf TKt2 = TKt1 AndAlso InTeach2020(t2).DDHH(j)(k).intJnum(1) = InTeach2020(t1).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t2).DDHH(j)(k).intHOPT(1) = InTeach2020(t1).DDHH(j)(k).intHOPT(1) Then
                                                    TKt2 = 0
                                                End If
                                            ElseIf InTeach2020(t2).DDHH(j)(k).intNum(0) > 1 Then
                                                TKt2 = -1
                                            End If

                                            If InTeach2020(t3).DDHH(j)(k).intNum(0) = 1 Then
                                                TKt3 = InTeach2020(t3).DDHH(j)(k).intNum(1)
                                                If fTKHantei(InTeach2020(t3).DDHH(j)(k).intHOPT(1)) > 2 OrElse TKt3 = aTeian.intNum OrElse InTeach2020(t3).DDHH(j)(k).intKnum(1) <> InTeach2020(t3).DDHH(j)(k).intJnum(1) Then
                                                    TKt3 = -1
                                                End If
                                                If TKt3 = TKNUM AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InClass2020(c).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                ElseIf TKt3 = TKNUM2 AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InClass2020(c1).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                ElseIf TKt3 = TKc2 AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InClass2020(c2).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InClass2020(c2).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                ElseIf TKt3 = TKc3 AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InClass2020(c3).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InClass2020(c3).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                ElseIf TKt3 = TKt AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InTeach2020(T).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InTeach2020(T).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                ElseIf TKt3 = TKt1 AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InTeach2020(t1).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InTeach2020(t1).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                ElseIf TKt3 = TKt2 AndAlso InTeach2020(t3).DDHH(j)(k).intJnum(1) = InTeach2020(t2).DDHH(j)(k).intJnum(1) AndAlso InTeach2020(t3).DDHH(j)(k).intHOPT(1) = InTeach2020(t2).DDHH(j)(k).intHOPT(1) Then
                                                    TKt3 = 0
                                                End If
                                            ElseIf InTeach2020(t3).DDHH(j)(k).intNum(0) > 1 Then
                                                TKt3 = -1
                                            End If

                                            ' All six extra cells must be non-blocking, both main
                                            ' occupants must differ from aTeian and have intKnum
                                            ' equal to intJnum, and no push may be in force.
                                            If TKc2 >= 0 AndAlso TKc3 >= 0 AndAlso TKt >= 0 AndAlso TKt1 >= 0 AndAlso TKt2 >= 0 AndAlso TKt3 >= 0 AndAlso TKNUM <> aTeian.intNum AndAlso InClass2020(c).DDHH(j)(k).intKnum(1) = InClass2020(c).DDHH(j)(k).intJnum(1) AndAlso TKNUM2 <> aTeian.intNum AndAlso InClass2020(c1).DDHH(j)(k).intKnum(1) = InClass2020(c1).DDHH(j)(k).intJnum(1) AndAlso TENAOSINEXT.STKTEIAN(0).intNum = TENAOSINEXT.iSTKCNT AndAlso TENAOSINEXT.STKTEIAN(0).intNum = 0 Then
                                                ' bTeian is c's occupant and moves through sTeiIN;
                                                ' the other occupants are taken off the grid and
                                                ' pushed so that nested calls place them.
                                                bTeian.intSJ = fSJHantei(InClass2020(c).DDHH(j)(k).intHOPT(1))
                                                bTeian.intNum = InClass2020(c).DDHH(j)(k).intNum(1)
                                                bTeian.intKnum = InClass2020(c).DDHH(j)(k).intKnum(1)
                                                bTeian.intJnum = InClass2020(c).DDHH(j)(k).intJnum(1)
                                                sTeiLenSet(bTeian)
                                                bTeian.intSDD = j
                                                bTeian.intSHH = k
                                                bTeian.intDDD = 0
                                                bTeian.intDHH = 0
                                                ' TKNUM2 above 0 means c1 holds its own occupant,
                                                ' built like bTeian.
                                                If TKNUM2 > 0 Then
                                                    cTeian2.intSJ = fSJHantei(InClass2020(c1).DDHH(j)(k).intHOPT(1))
                                                    cTeian2.intNum = InClass2020(c1).DDHH(j)(k).intNum(1)
                                                    cTeian2.intKnum = InClass2020(c1).DDHH(j)(k).intKnum(1)
                                                    cTeian2.intJnum = InClass2020(c1).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian2)
                                                    cTeian2.intSDD = j
                                                    cTeian2.intSHH = k
                                                    cTeian2.intDDD = 0
                                                    cTeian2.intDHH = 0
                                                    ' Push: iSTKCNT and STKTEIAN(0).intNum rise together
                                                    ' and the entry is stored at the new
                                                    ' STKTEIAN(0).intNum, so the first push lands in
                                                    ' STKTEIAN(1). The occupant is then removed from its
                                                    ' cells at iHH, computed as for aTeian.
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian2.Clones
                                                    iHH = k + cTeian2.intJnum - cTeian2.intKnum
                                                    If cTeian2.intSJ = 1 Then
                                                        sJOutTujyo(cTeian2.intNum, cTeian2.intJnum, cTeian2.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian2.intNum, cTeian2.intJnum, cTeian2.intLEN, j, iHH)
                                                    End If
                                                Else
                                                    ' Without a separate c1 occupant, cTeian2 is blanked
                                                    ' with length 1, so the length test before the
                                                    ' nested call depends on bTeian only, and TKNUM2 0
                                                    ' skips its restore.
                                                    cTeian2.intSJ = 1
                                                    cTeian2.intNum = 0
                                                    cTeian2.intKnum = 0
                                                    cTeian2.intJnum = 0
                                                    cTeian2.intLEN = 1
                                                    cTeian2.intSDD = 0
                                                    cTeian2.intSHH = 0
                                                    cTeian2.intDDD = 0
                                                    cTeian2.intDHH = 0
                                                    TKNUM2 = 0
                                                End If
                                                ' cTeian3 to cTeian8 follow the same push-and-remove
                                                ' pattern for c2, c3, T, t1, t2 and t3, in that
                                                ' order.
                                                If TKc2 > 0 Then
                                                    cTeian3.intSJ = fSJHantei(InClass2020(c2).DDHH(j)(k).intHOPT(1))
                                                    cTeian3.intNum = InClass2020(c2).DDHH(j)(k).intNum(1)
                                                    cTeian3.intKnum = InClass2020(c2).DDHH(j)(k).intKnum(1)
                                                    cTeian3.intJnum = InClass2020(c2).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian3)
                                                    cTeian3.intSDD = j
                                                    cTeian3.intSHH = k
                                                    cTeian3.intDDD = 0
                                                    cTeian3.intDHH = 0
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian3.Clones
                                                    iHH = k + cTeian3.intJnum - cTeian3.intKnum
                                                    If cTeian3.intSJ = 1 Then
                                                        sJOutTujyo(cTeian3.intNum, cTeian3.intJnum, cTeian3.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian3.intNum, cTeian3.intJnum, cTeian3.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKc3 > 0 Then
                                                    cTeian4.intSJ = fSJHantei(InClass2020(c3).DDHH(j)(k).intHOPT(1))
                                                    cTeian4.intNum = InClass2020(c3).DDHH(j)(k).intNum(1)
                                                    cTeian4.intKnum = InClass2020(c3).DDHH(j)(k).intKnum(1)
                                                    cTeian4.intJnum = InClass2020(c3).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian4)
                                                    cTeian4.intSDD = j
                                                    cTeian4.intSHH = k
                                                    cTeian4.intDDD = 0
                                                    cTeian4.intDHH = 0
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian4.Clones
                                                    iHH = k + cTeian4.intJnum - cTeian4.intKnum
                                                    If cTeian4.intSJ = 1 Then
                                                        sJOutTujyo(cTeian4.intNum, cTeian4.intJnum, cTeian4.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian4.intNum, cTeian4.intJnum, cTeian4.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt > 0 Then
                                                    cTeian5.intSJ = fSJHantei(InTeach2020(T).DDHH(j)(k).intHOPT(1))
                                                    cTeian5.intNum = InTeach2020(T).DDHH(j)(k).intNum(1)
                                                    cTeian5.intKnum = InTeach2020(T).DDHH(j)(k).intKnum(1)
                                                    cTeian5.intJnum = InTeach2020(T).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian5)
                                                    cTeian5.intSDD = j
                                                    cTeian5.intSHH = k
                                                    cTeian5.intDDD = 0
                                                    cTeian5.intDHH = 0
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian5.Clones
                                                    iHH = k + cTeian5.intJnum - cTeian5.intKnum
                                                    If cTeian5.intSJ = 1 Then
                                                        sJOutTujyo(cTeian5.intNum, cTeian5.intJnum, cTeian5.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian5.intNum, cTeian5.intJnum, cTeian5.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt1 > 0 Then
                                                    cTeian6.intSJ = fSJHantei(InTeach2020(t1).DDHH(j)(k).intHOPT(1))
                                                    cTeian6.intNum = InTeach2020(t1).DDHH(j)(k).intNum(1)
                                                    cTeian6.intKnum = InTeach2020(t1).DDHH(j)(k).intKnum(1)
                                                    cTeian6.intJnum = InTeach2020(t1).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian6)
                                                    cTeian6.intSDD = j
                                                    cTeian6.intSHH = k
                                                    cTeian6.intDDD = 0
                                                    cTeian6.intDHH = 0
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian6.Clones
                                                    iHH = k + cTeian6.intJnum - cTeian6.intKnum
                                                    If cTeian6.intSJ = 1 Then
                                                        sJOutTujyo(cTeian6.intNum, cTeian6.intJnum, cTeian6.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian6.intNum, cTeian6.intJnum, cTeian6.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt2 > 0 Then
                                                    cTeian7.intSJ = fSJHantei(InTeach2020(t2).DDHH(j)(k).intHOPT(1))
                                                    cTeian7.intNum = InTeach2020(t2).DDHH(j)(k).intNum(1)
                                                    cTeian7.intKnum = InTeach2020(t2).DDHH(j)(k).intKnum(1)
                                                    cTeian7.intJnum = InTeach2020(t2).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian7)
                                                    cTeian7.intSDD = j
                                                    cTeian7.intSHH = k
                                                    cTeian7.intDDD = 0
                                                    cTeian7.intDHH = 0
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian7.Clones
                                                    iHH = k + cTeian7.intJnum - cTeian7.intKnum
                                                    If cTeian7.intSJ = 1 Then
                                                        sJOutTujyo(cTeian7.intNum, cTeian7.intJnum, cTeian7.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian7.intNum, cTeian7.intJnum, cTeian7.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt3 > 0 Then
                                                    cTeian8.intSJ = fSJHantei(InTeach2020(t3).DDHH(j)(k).intHOPT(1))
                                                    cTeian8.intNum = InTeach2020(t3).DDHH(j)(k).intNum(1)
                                                    cTeian8.intKnum = InTeach2020(t3).DDHH(j)(k).intKnum(1)
                                                    cTeian8.intJnum = InTeach2020(t3).DDHH(j)(k).intJnum(1)
                                                    sTeiLenSet(cTeian8)
                                                    cTeian8.intSDD = j
                                                    cTeian8.intSHH = k
                                                    cTeian8.intDDD = 0
                                                    cTeian8.intDHH = 0
                                                    TENAOSINEXT.iSTKCNT += 1
                                                    TENAOSINEXT.STKTEIAN(0).intNum += 1
                                                    TENAOSINEXT.STKTEIAN(TENAOSINEXT.STKTEIAN(0).intNum) = cTeian8.Clones
                                                    iHH = k + cTeian8.intJnum - cTeian8.intKnum
                                                    If cTeian8.intSJ = 1 Then
                                                        sJOutTujyo(cTeian8.intNum, cTeian8.intJnum, cTeian8.intLEN, j, iHH)
                                                    Else
                                                        sJOutTujyo2(cTeian8.intNum, cTeian8.intJnum, cTeian8.intLEN, j, iHH)
                                                    End If
                                                End If
                                                ' With the extra occupants off the grid, aTeian and
                                                ' bTeian are swapped in and the nested call starts
                                                ' with the pushed entries waiting, which its
                                                ' free-slot branch pops one per level.
                                                sTeiIN(aTeian, bTeian, j, k)
                                                TenaLEVEL += 1
                                                ' The nested call runs only when both cTeian2 and
                                                ' bTeian have length 1; otherwise nothing new is
                                                ' recorded and the check below withdraws the step.
                                                If cTeian2.intLEN = 1 AndAlso bTeian.intLEN = 1 Then
                                                    sTeianGO2(bTeian, cAri, TenaRET, 0)
                                                End If
                                                TenaLEVEL += -1
                                                If TeianSEL = TeNAMAX Then
                                                    TeNAMAX += -1
                                                    TeAnnEDA = TeianSEL2 - 1
                                                End If
                                                sTeiOUT(aTeian, bTeian, j, k)
                                                ' After sTeiOUT the removed occupants are set back
                                                ' in the reverse of the push order, each at the iHH
                                                ' it was removed from.
                                                If TKt3 > 0 Then
                                                    iHH = k + cTeian8.intJnum - cTeian8.intKnum
                                                    If cTeian8.intSJ = 1 Then
                                                        sJSetTujyo(cTeian8.intNum, cTeian8.intJnum, cTeian8.intLEN, j, iHH, cTeian8.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian8.intNum, cTeian8.intJnum, cTeian8.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt2 > 0 Then
                                                    iHH = k + cTeian7.intJnum - cTeian7.intKnum
                                                    If cTeian7.intSJ = 1 Then
                                                        sJSetTujyo(cTeian7.intNum, cTeian7.intJnum, cTeian7.intLEN, j, iHH, cTeian7.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian7.intNum, cTeian7.intJnum, cTeian7.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt1 > 0 Then
                                                    iHH = k + cTeian6.intJnum - cTeian6.intKnum
                                                    If cTeian6.intSJ = 1 Then
                                                        sJSetTujyo(cTeian6.intNum, cTeian6.intJnum, cTeian6.intLEN, j, iHH, cTeian6.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian6.intNum, cTeian6.intJnum, cTeian6.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKt > 0 Then
                                                    iHH = k + cTeian5.intJnum - cTeian5.intKnum
                                                    If cTeian5.intSJ = 1 Then
                                                        sJSetTujyo(cTeian5.intNum, cTeian5.intJnum, cTeian5.intLEN, j, iHH, cTeian5.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian5.intNum, cTeian5.intJnum, cTeian5.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKc3 > 0 Then
                                                    iHH = k + cTeian4.intJnum - cTeian4.intKnum
                                                    If cTeian4.intSJ = 1 Then
                                                        sJSetTujyo(cTeian4.intNum, cTeian4.intJnum, cTeian4.intLEN, j, iHH, cTeian4.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian4.intNum, cTeian4.intJnum, cTeian4.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKc2 > 0 Then
                                                    iHH = k + cTeian3.intJnum - cTeian3.intKnum
                                                    If cTeian3.intSJ = 1 Then
                                                        sJSetTujyo(cTeian3.intNum, cTeian3.intJnum, cTeian3.intLEN, j, iHH, cTeian3.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian3.intNum, cTeian3.intJnum, cTeian3.intLEN, j, iHH)
                                                    End If
                                                End If
                                                If TKNUM2 > 0 Then
                                                    iHH = k + cTeian2.intJnum - cTeian2.intKnum
                                                    If cTeian2.intSJ = 1 Then
                                                        sJSetTujyo(cTeian2.intNum, cTeian2.intJnum, cTeian2.intLEN, j, iHH, cTeian2.intKnum)
                                                    Else
                                                        sJSetTujyo2(cTeian2.intNum, cTeian2.intJnum, cTeian2.intLEN, j, iHH)
                                                    End If
                                                End If
                                                ' Both counters were 0 on entry to this branch.
                                                TENAOSINEXT.iSTKCNT = 0
                                                TENAOSINEXT.STKTEIAN(0).intNum = 0
                                            Else
                                                ' A blocking cell or a failed final test withdraws
                                                ' the step; nothing has been pushed at this point.
                                                TeNAMAX += -1
                                                TeAnnEDA = TeianSEL2 - 1
                                            End If
                                        Else
                                            ' Neither the shared-class pair nor the multi-entry
                                            ' shape fits, so the step is withdrawn.
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                    End If
                                End If
                            Else
                                ' Too many marked groups, or three or four while a push is in
                                ' force: the step is withdrawn.
                                TeNAMAX += -1
                                TeAnnEDA = TeianSEL2 - 1
                            End If
                        End If
                    Else
                        TeNAMAX += -1
                        TeAnnEDA = TeianSEL2 - 1
                    End If
                End If
                Continue For
L3:
                ' L3: the slot is blocked through the room cell. Same guard, record and repeat
                ' test as in L2; only intSJ 1 proposals are tried, and others withdraw the step.
                If TeNAMAX < 22000 AndAlso aTeian.intLEN = 1 AndAlso TenaLEVEL < gintSIKO Then
                    TeAnnEDA += 1
                    sTeianINC(aTeian, j, k)
                    TeianSEL = TeNAMAX
                    TeianSEL2 = TeAnnEDA
                    Dim FUCK As Integer = 0
                    If TenaLEVEL > 1 Then
                        For TT As Integer = 1 To TenaLEVEL - 1
                            If TELVL(TT).intSJ = TELVL(TenaLEVEL).intSJ AndAlso TELVL(TT).intNum = TELVL(TenaLEVEL).intNum Then
                                FUCK = 1
                                Exit For
                            End If
                        Next
                    End If
                    If FUCK = 0 Then
                        If aTeian.intSJ = 1 Then
                            ' Room, class and teacher come from CRLT(0) of the JUGYO entry.
                            R = JUGYO(aTeian.intNum).CRLT(0).intR
                            c = JUGYO(aTeian.intNum).CRLT(0).intC
                            T = JUGYO(aTeian.intNum).CRLT(0).intT
                            ' The room must hold at least one entry, the one at position tnsCNT
                            ' must have intHOPT(1) under 20, and teacher T and class c must both
                            ' be free.
                            If InRoom2020(R).DDHH(j)(k).intNum(0) >= 1 AndAlso aTeian.intLEN = 1 AndAlso InTeach2020(T).DDHH(j)(k).intNum(0) = 0 AndAlso InRoom2020(R).DDHH(j)(k).intHOPT(tnsCNT) < 20 AndAlso InClass2020(c).DDHH(j)(k).intNum(0) = 0 Then
                                TKNUM = InRoom2020(R).DDHH(j)(k).intNum(tnsCNT)
                                If TKNUM <> aTeian.intNum AndAlso InRoom2020(R).DDHH(j)(k).intKnum(tnsCNT) = InRoom2020(R).DDHH(j)(k).intJnum(tnsCNT) Then
                                    bTeian.intSJ = fSJHantei(InRoom2020(R).DDHH(j)(k).intHOPT(tnsCNT))
                                    bTeian.intNum = InRoom2020(R).DDHH(j)(k).intNum(tnsCNT)
                                    bTeian.intKnum = InRoom2020(R).DDHH(j)(k).intKnum(tnsCNT)
                                    bTeian.intJnum = InRoom2020(R).DDHH(j)(k).intJnum(tnsCNT)
                                    sTeiLenSet(bTeian)
                                    bTeian.intSDD = j
                                    bTeian.intSHH = k
                                    bTeian.intDDD = 0
                                    bTeian.intDHH = 0
                                    ' Only an occupant of length 1 is swapped; a longer one
                                    ' withdraws the step.
                                    If bTeian.intLEN = 1 Then
                                        sTeiIN(aTeian, bTeian, j, k)
                                        TenaLEVEL += 1
                                        sTeianGO2(bTeian, cAri, TenaRET, 0)
                                        TenaLEVEL += -1
                                        If TeNAMAX = TeianSEL Then
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                        sTeiOUT(aTeian, bTeian, j, k)
                                    Else
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                Else
                                    TeNAMAX += -1
                                    TeAnnEDA = TeianSEL2 - 1
                                End If
                            Else
                                TeNAMAX += -1
                                TeAnnEDA = TeianSEL2 - 1
                            End If
                        Else
                            TeNAMAX += -1
                            TeAnnEDA = TeianSEL2 - 1
                        End If
                    Else
                        TeNAMAX += -1
                        TeAnnEDA = TeianSEL2 - 1
                    End If
                End If
                Continue For
L4:
                ' L4: the slot is blocked through the teacher cell. Same guard, record and repeat
                ' test as in L2.
                If TeNAMAX < 22000 AndAlso aTeian.intLEN = 1 AndAlso TenaLEVEL < gintSIKO Then
                    TeAnnEDA += 1
                    sTeianINC(aTeian, j, k)
                    TeianSEL = TeNAMAX
                    TeianSEL2 = TeAnnEDA
                    Dim FUCK As Integer = 0
                    If TenaLEVEL > 1 Then
                        For TT As Integer = 1 To TenaLEVEL - 1
                            If TELVL(TT).intSJ = TELVL(TenaLEVEL).intSJ AndAlso TELVL(TT).intNum = TELVL(TenaLEVEL).intNum Then
                                FUCK = 1
                                Exit For
                            End If
                        Next
                    End If
                    If FUCK = 0 Then
                        If aTeian.intSJ = 1 Then
                            c = JUGYO(aTeian.intNum).CRLT(0).intC
                            T = JUGYO(aTeian.intNum).CRLT(0).intT
                            ' AndAlso binds tighter than OrElse, so this holds when teacher T has
                            ' one entry with intHOPT(1) under 20 and class c is free, or when T's
                            ' first entry has the same number as c's first entry, again with
                            ' intHOPT(1) under 20.
                            If InTeach2020(T).DDHH(j)(k).intNum(0) = 1 AndAlso InClass2020(c).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) < 20 OrElse InTeach2020(T).DDHH(j)(k).intNum(1) = InClass2020(c).DDHH(j)(k).intNum(1) AndAlso aTeian.intLEN = 1 AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) < 20 Then
                                TKNUM = InTeach2020(T).DDHH(j)(k).intNum(1)
                                bTeian.intSJ = fSJHantei(InTeach2020(T).DDHH(j)(k).intHOPT(1))
                                bTeian.intNum = InTeach2020(T).DDHH(j)(k).intNum(1)
                                bTeian.intKnum = InTeach2020(T).DDHH(j)(k).intKnum(1)
                                bTeian.intJnum = InTeach2020(T).DDHH(j)(k).intJnum(1)
                                sTeiLenSet(bTeian)
                                bTeian.intSDD = j
                                bTeian.intSHH = k
                                bTeian.intDDD = 0
                                bTeian.intDHH = 0
                                ' For a length-1 occupant the grid is changed directly at (j, k),
                                ' with no intJnum offset: bTeian is taken out and aTeian set in
                                ' before the nested call, and afterwards aTeian is taken out and
                                ' bTeian set back, the reverse order.
                                If bTeian.intLEN = 1 Then
                                    sJOutTujyo(bTeian.intNum, bTeian.intJnum, bTeian.intLEN, j, k)
                                    sJSetTujyo(aTeian.intNum, aTeian.intJnum, aTeian.intLEN, j, k, aTeian.intKnum)
                                    TenaLEVEL += 1
                                    sTeianGO2(bTeian, cAri, TenaRET, 0)
                                    TenaLEVEL += -1
                                    If TeNAMAX = TeianSEL Then
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                    sJOutTujyo(aTeian.intNum, aTeian.intJnum, aTeian.intLEN, j, k)
                                    sJSetTujyo(bTeian.intNum, bTeian.intJnum, bTeian.intLEN, j, k, bTeian.intKnum)
                                Else
                                    TeNAMAX += -1
                                    TeAnnEDA = TeianSEL2 - 1
                                End If
                            Else
                                TeNAMAX += -1
                                TeAnnEDA = TeianSEL2 - 1
                            End If
                        Else
                            ' Q2 is overwritten by each marked position after the first, so it
                            ' ends as the last one; only counts up to 2 go on below.
                            Dim bSJC As Integer = 0
                            Dim Q1 As Integer = 0
                            Dim Q2 As Integer = 0
                            For CC1 As Integer = 1 To Sentaku(aTeian.intNum).intCRLTMAX
                                If Mid(Sentaku(aTeian.intNum).CRLT(CC1).jFlg, aTeian.intKnum, 1) = "○" Then
                                    bSJC += 1
                                    If bSJC = 1 Then
                                        Q1 = CC1
                                    Else
                                        Q2 = CC1
                                    End If
                                End If
                            Next
                            ' More than two marked groups withdraw the step.
                            If bSJC <= 2 Then
                                c = Sentaku(aTeian.intNum).CRLT(Q1).intC
                                T = Sentaku(aTeian.intNum).CRLT(Q1).intT
                                Dim c1 As Integer = Sentaku(aTeian.intNum).CRLT(Q2).intC
                                Dim t1 As Integer = Sentaku(aTeian.intNum).CRLT(Q2).intT
                                If c = c1 Then
                                    c1 = 0
                                End If
                                If T = t1 Then
                                    t1 = 0
                                End If
                                ' Single swap when teacher T holds one entry with intHOPT(1) under
                                ' 20 while class c, teacher t1 and class c1 are all free.
                                If InTeach2020(T).DDHH(j)(k).intNum(0) = 1 AndAlso InClass2020(c).DDHH(j)(k).intNum(0) = 0 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) = 0 AndAlso InClass2020(c1).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) < 20 Then
                                    TKNUM = InTeach2020(T).DDHH(j)(k).intNum(1)
                                    If TKNUM <> aTeian.intNum AndAlso InTeach2020(T).DDHH(j)(k).intKnum(1) = InTeach2020(T).DDHH(j)(k).intJnum(1) Then
                                        bTeian.intSJ = fSJHantei(InTeach2020(T).DDHH(j)(k).intHOPT(1))
                                        bTeian.intNum = InTeach2020(T).DDHH(j)(k).intNum(1)
                                        bTeian.intKnum = InTeach2020(T).DDHH(j)(k).intKnum(1)
                                        bTeian.intJnum = InTeach2020(T).DDHH(j)(k).intJnum(1)
                                        sTeiLenSet(bTeian)
                                        bTeian.intSDD = j
                                        bTeian.intSHH = k
                                        bTeian.intDDD = 0
                                        bTeian.intDHH = 0
                                        sTeiIN(aTeian, bTeian, j, k)
                                        TenaLEVEL += 1
                                        sTeianGO2(bTeian, cAri, TenaRET, 0)
                                        TenaLEVEL += -1
                                        If TeNAMAX = TeianSEL Then
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                        sTeiOUT(aTeian, bTeian, j, k)
                                    Else
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                Else
                                    ' Roles swapped as in L2; the repeat zeroing is not applied
                                    ' here, so c1 and t1 keep the first group's values as read.
                                    c = Sentaku(aTeian.intNum).CRLT(Q2).intC
                                    T = Sentaku(aTeian.intNum).CRLT(Q2).intT
                                    c1 = Sentaku(aTeian.intNum).CRLT(Q1).intC
                                    t1 = Sentaku(aTeian.intNum).CRLT(Q1).intT
                                    If InTeach2020(T).DDHH(j)(k).intNum(0) = 1 AndAlso InClass2020(c).DDHH(j)(k).intNum(0) = 0 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) = 0 AndAlso InClass2020(c1).DDHH(j)(k).intNum(0) = 0 AndAlso aTeian.intLEN = 1 AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) < 20 Then
                                        TKNUM = InTeach2020(T).DDHH(j)(k).intNum(1)
                                        If TKNUM <> aTeian.intNum AndAlso InTeach2020(T).DDHH(j)(k).intKnum(1) = InTeach2020(T).DDHH(j)(k).intJnum(1) Then
                                            bTeian.intSJ = fSJHantei(InTeach2020(T).DDHH(j)(k).intHOPT(1))
                                            bTeian.intNum = InTeach2020(T).DDHH(j)(k).intNum(1)
                                            bTeian.intKnum = InTeach2020(T).DDHH(j)(k).intKnum(1)
                                            bTeian.intJnum = InTeach2020(T).DDHH(j)(k).intJnum(1)
                                            sTeiLenSet(bTeian)
                                            bTeian.intSDD = j
                                            bTeian.intSHH = k
                                            bTeian.intDDD = 0
                                            bTeian.intDHH = 0
                                            sTeiIN(aTeian, bTeian, j, k)
                                            TenaLEVEL += 1
                                            sTeianGO2(bTeian, cAri, TenaRET, 0)
                                            TenaLEVEL += -1
                                            If TeNAMAX = TeianSEL Then
                                                TeNAMAX += -1
                                                TeAnnEDA = TeianSEL2 - 1
                                            End If
                                            sTeiOUT(aTeian, bTeian, j, k)
                                        Else
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                    ElseIf InTeach2020(T).DDHH(j)(k).intNum(0) = 2 AndAlso InTeach2020(T).DDHH(j)(k).intNum(1) = InTeach2020(T).DDHH(j)(k).intNum(2) AndAlso aTeian.intLEN = 1 AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) < 40 AndAlso InTeach2020(T).DDHH(j)(k).intHOPT(1) >= 30 AndAlso InTeach2020(t1).DDHH(j)(k).intNum(0) = 0 AndAlso InClass2020(c).DDHH(j)(k).intNum(0) = 0 AndAlso InClass2020(c1).DDHH(j)(k).intNum(0) = 0 Then
                                        TKNUM = InTeach2020(T).DDHH(j)(k).intNum(1)
                                        If TKNUM <> aTeian.intNum AndAlso InTeach2020(T).DDHH(j)(k).intKnum(1) = InTeach2020(T).DDHH(j)(k).intJnum(1) Then
                                            bTeian.intSJ = fSJHantei(InTeach2020(T).DDHH(j)(k).intHOPT(1))
                                            bTeian.intNum = InTeach2020(T).DDHH(j)(k).intNum(1)
                                            bTeian.intKnum = InTeach2020(T).DDHH(j)(k).intKnum(1)
                                            bTeian.intJnum = InTeach2020(T).DDHH(j)(k).intJnum(1)
                                            sTeiLenSet(bTeian)
                                            bTeian.intSDD = j
                                            bTeian.intSHH = k
                                            bTeian.intDDD = 0
                                            bTeian.intDHH = 0
                                            sTeiIN(aTeian, bTeian, j, k)
                                            TenaLEVEL += 1
                                            sTeianGO2(bTeian, cAri, TenaRET, 0)
                                            TenaLEVEL += -1
                                            If TeianSEL = TeNAMAX Then
                                                TeNAMAX += -1
                                                TeAnnEDA = TeianSEL2 - 1
                                            End If
                                            sTeiOUT(aTeian, bTeian, j, k)
                                        Else
                                            TeNAMAX += -1
                                            TeAnnEDA = TeianSEL2 - 1
                                        End If
                                    Else
                                        TeNAMAX += -1
                                        TeAnnEDA = TeianSEL2 - 1
                                    End If
                                End If
                            Else
                                TeNAMAX += -1
                                TeAnnEDA = TeianSEL2 - 1
                            End If
                        End If
                    Else
                        TeNAMAX += -1
                        TeAnnEDA = TeianSEL2 - 1
                    End If
                End If
            Next
            If skflg = 1 Then
                Exit For
            End If
        Next
        ' Reached only when both slot loops finish without an early exit: Tteian gets the working
        ' proposal through Clones, anAri the iNM grid through Clone, and ANN keeps the fChk
        ' result.
        Tteian = aTeian.Clones
        anAri.iNM = aAri.iNM.Clone
    End Sub

End Module

' Searches for ways to move one entry to a target day and hour in the InClass2020, InTeach2020 and
' InRoom2020 grids, and records each candidate move in the shared TeNA list. When the target cell
' is held by a single other entry, the two are swapped and sTeianGO2 is called to look for a place
' for the displaced entry. sMakeGO resets the shared counters and asks fChkTJ or fChkTS what kind
' of move the target allows. It then pushes candidates with sTeianINC and withdraws them when the
' nested search adds nothing beneath them. TenaLEVEL is the recursion depth, and TELVL holds the
' chain of entries from level 1 to the current one so that a chain cannot revisit an entry.
Option Explicit On

Imports System.Drawing.Bitmap
Imports VB = Microsoft.VisualBasic
Imports System.Deployment.Internal.CodeSigning
Imports System.Security.Permissions

Partial Module TENAOSI

    '==============================================================================================================================
    Friend Sub sMakeGO(ByRef Tteian As tblTEIAN, ByRef ANN As Integer, ByRef ANN2 As Integer,
                       ByRef iD As Integer, ByRef iH As Integer)
        ' Teians is the working copy; the caller's Tteian is overwritten with it only at the end.
        Dim Teians As New tblTEIAN
        ' Teians22 and goGOUDOs hold snapshots of the JUGYO or Sentaku record when TeachTeNaMode
        ' is 1, so the record can be restored exactly after its slots are zeroed below.
        Dim Teians22 As New TblAllJYUGYO(True)
        Dim goGOUDOs As New TblAllJYUGYO(True)
        ' Teians33 describes the entry now occupying the target cell; each swap branch builds it
        ' fresh and passes it to sTeianGO2.
        Dim Teians33 As tblTEIAN
        '------------------------------------------------------------------------------------------------------------------
        Dim bTeian As New tbl1416(True)
        '------------------------------------------------------------------------------------------------------------------
        Teians = Tteian.Clones
        ' Each call starts a fresh search: candidate counts are cleared, the depth is set to 1,
        ' and level 1 of the chain is the entry being moved.
        TeNAMAX = 0
        TeAnnMAX = 0
        ANN = 0
        ANN2 = 0
        TenaLEVEL = 1 'コレ大事
        TELVL(TenaLEVEL) = Teians.Clones ' @f精密な照合条件のとき

        ' Lets the UI process pending messages before a search that can recurse deeply.
        Application.DoEvents()

        '.edit 146=============================================================
        Dim ibnn As Integer
        Dim ic As Integer
        Dim ii As Integer
        Dim im As Integer
        Dim iJJ As Integer
        Dim iz As Integer
        Dim iDD As Integer
        Dim iHH As Integer
        Dim ia As Integer
        Dim iB As Integer
        Dim ir As Integer
        '....................................................
        Dim itenum6 As Integer
        '=======================================================================
        If TeachTeNaMode = 1 Then
            ' In TeachTeNaMode 1 the entry is first lifted out of the grids, so its own current
            ' slot does not block the checks below; the snapshot is taken before the slot numbers
            ' are zeroed.
            If Tteian.intSJ = 1 Then
                Teians22 = tJYUGYOClones(JUGYO(Tteian.intNum))
                '-------------------------------------------------------------------------------------------------------------------
                '"授業として"のぞいてるとき
                Dim Start2 As Integer
                Start2 = JUGYO(Tteian.intNum).numMAX
                ' Only the parts whose intJnum matches the proposal lose their day and hour.
                For iz = 1 To Start2
                    If JUGYO(Tteian.intNum).intJnum(iz) = Tteian.intJnum Then
                        '"授業として"のぞいてる相手の時間を除外
                        JUGYO(Tteian.intNum).intDnum(iz) = 0
                        JUGYO(Tteian.intNum).intHnum(iz) = 0
                    End If
                Next iz

                Dim ACST As Short
                ACST = 0
                ' Hour of the part being removed, offset from the start hour; e.g. intSHH 3,
                ' intJnum 2 and intKnum 1 give 4.
                ACST = CShort(Tteian.intSHH + Tteian.intJnum - Tteian.intKnum)
                sJOutTujyo(Tteian.intNum, Tteian.intJnum,
                           Tteian.intLEN, Tteian.intSDD, ACST)

                '-------------------------------------------------------------------------------------------------------------------
            ElseIf Tteian.intSJ = 2 Then
                ' Same lifting step for an intSJ 2 entry, using the Sentaku record and
                ' sJOutTujyo2.
                goGOUDOs = tblGoudoClones(Sentaku(Tteian.intNum))

                '-------------------------------------------------------------------------------------------------------------------
                Dim Start3 As Integer
                Start3 = Sentaku(Tteian.intNum).numMAX
                For iz = 1 To Start3
                    If Sentaku(Tteian.intNum).intJnum(iz) = Tteian.intJnum Then
                        Sentaku(Tteian.intNum).intDnum(iz) = 0
                        Sentaku(Tteian.intNum).intHnum(iz) = 0
                    End If
                Next iz
                '-------------------------------------------------------------------------------------------------------------------

                Dim ACST As Short
                ACST = 0
                ACST = CShort(Tteian.intSHH + Tteian.intJnum - Tteian.intKnum)
                sJOutTujyo2(Tteian.intNum, Tteian.intJnum, Tteian.intLEN,
                            Tteian.intSDD, ACST)


            End If
        End If
        '''@d------------------------------------------------------------------------

        If Teians.intSJ = 1 Then '''授業の場合
            ' ANN classifies the target: 0, 20, 22 and 24 lead to the cases below, and any other
            ' value records nothing.
            ANN = fChkTJ(Teians, iD, iH)
        Else                        ''''空き時間の場合
            ANN = fChkTS(Teians, iD, iH)
        End If
        ' A positive gintMASK.iNM(0,0) switches the mask on; a masked target cell then forces ANN
        ' to 51, which no case handles, so no candidate is recorded.
        If gintMASK.iNM(0, 0) > 0 AndAlso
           gintMASK.iNM(iD, iH) > 0 AndAlso
           iD > 0 AndAlso iH > 0 Then
            ANN = 51
        End If

        ' A negative start day or hour is clamped to 0 before it is used as a mask index.
        If Tteian.intSDD < 0 Then Tteian.intSDD = 0
        If Tteian.intSHH < 0 Then Tteian.intSHH = 0

        ' The entry's own starting cell is also checked against the mask, so an entry sitting on a
        ' masked cell gets no candidates.
        If gintMASK.iNM(0, 0) > 0 AndAlso
           gintMASK.iNM(CInt(Tteian.intSDD), CInt(Tteian.intSHH)) > 0 AndAlso
           Tteian.intSDD > 0 AndAlso Tteian.intSHH > 0 Then
            ANN = 51
        End If

        ' TeiNow keeps the top-level entry being moved.
        If TenaLEVEL <= 1 Then TeiNow = Tteian.Clones

        ' Copies used as grid coordinates throughout the cases.
        iDD = iD
        iHH = iH

        Select Case ANN
            ' A free target: one candidate is recorded with branch number 0, and no nested search
            ' is needed.
            Case 0
                TeAnnMAX = TeAnnMAX + 1
                TeAnnEDA = 0
                '--------------------------------------------------------------- 追加 9.2
                Call sTeianINC(Teians, iDD, iHH)
                '----------------------------------------
            Case 20
                '        [ｱ]='交換（探し中）:授業
                '        [ｲ]='交換（探し中）:空時間

                If TeNAMAX < 22000 Then
                    ' Candidates are added only while TeNAMAX is below 22000, which bounds both
                    ' the list and the recursion it feeds.
                    TeAnnMAX = TeAnnMAX + 1
                    TeAnnEDA = 0
                    '--------------------------------------------------------------- 追加 9.2
                    Call sTeianINC(Teians, iDD, iHH)
                    '----------------------------------------

                    ii = TeNAMAX
                    ' ii and ic remember the list and candidate counts right after this push, so
                    ' the candidate can be withdrawn later if nothing is added under it.
                    ic = TeAnnMAX
                    TELVL(TenaLEVEL) = TeNA(TeNAMAX).Clones

                    ibnn = 0

                    ' Cycle guard: if any earlier level of the chain already holds an entry with
                    ' the same intSJ and intNum, the swap would loop, so ibnn becomes 1 and the
                    ' candidate is withdrawn.
                    If TenaLEVEL > 1 Then
                        For im = 1 To CInt(TenaLEVEL - 1)
                            If (TELVL(im).intSJ = TELVL(TenaLEVEL).intSJ) AndAlso
                                        (TELVL(im).intNum = TELVL(TenaLEVEL).intNum) Then
                                ibnn = 1
                                Exit For
                            End If
                        Next im
                    End If
                    If ibnn = 0 Then

                        '!! ===============================================
                        If Teians.intSJ = 1 Then '''授業の場合
                            ' The class and teacher from the entry's first CRLT row decide which
                            ' grid cells are tested.
                            ia = JUGYO(Teians.intNum).CRLT(0).intC
                            iB = JUGYO(Teians.intNum).CRLT(0).intT
                            '===============================================
                            If InClass2020(ia).DDHH(iDD)(iHH).intNum(0) = 1 AndAlso
                               InTeach2020(iB).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso
                               Teians.intLEN = 1 AndAlso
                               InClass2020(ia).DDHH(iDD)(iHH).HOPTsafe = True Then
                                ' Reached only when the class cell holds exactly one entry, the
                                ' teacher cell is free, the entry is one hour long and the cell is
                                ' flagged HOPTsafe; ibnn now holds the occupant's number.
                                ibnn = InClass2020(ia).DDHH(iDD)(iHH).intNum(1)
                                ' The occupant must differ from the entry being moved and have
                                ' intKnum equal to intJnum; otherwise the candidate is withdrawn.
                                If ibnn <> Teians.intNum AndAlso
                                   InClass2020(ia).DDHH(iDD)(iHH).intKnum(1) = InClass2020(ia).DDHH(iDD)(iHH).intJnum(1) Then

                                    ' Teians33 is rebuilt from the occupant's data in slot 1 of
                                    ' the cell, starting at the target day and hour with no
                                    ' destination yet.
                                    Teians33.intSJ = CShort(fSJHantei(InClass2020(ia).DDHH(iDD)(iHH).intHOPT(1)))
                                    Teians33.intNum = (InClass2020(ia).DDHH(iDD)(iHH).intNum(1))
                                    Teians33.intKnum = (InClass2020(ia).DDHH(iDD)(iHH).intKnum(1))
                                    Teians33.intJnum = (InClass2020(ia).DDHH(iDD)(iHH).intJnum(1))
                                    sTeiLenSet(Teians33)
                                    Teians33.intSDD = CShort(iDD)
                                    Teians33.intSHH = CShort(iHH)
                                    Teians33.intDDD = 0
                                    Teians33.intDHH = 0

                                    ' Because intKnum equals intJnum here, iJJ works out to iHH.
                                    iJJ = iHH + Teians33.intJnum - Teians33.intKnum
                                    If Teians33.intSJ = 1 Then
                                        sJOutTujyo(Teians33.intNum,
                                               Teians33.intJnum,
                                               Teians33.intLEN, iDD, iJJ)

                                    Else
                                        sJOutTujyo2(Teians33.intNum,
                                               Teians33.intJnum,
                                               Teians33.intLEN, iDD, iJJ)

                                    End If

                                    ' Swap: the occupant is removed first and the entry is placed
                                    ' in its cell, so the nested search sees the grids as they
                                    ' would be after the move.
                                    iJJ = iHH
                                    If Teians.intSJ = 1 Then
                                        sJSetTujyo(Teians.intNum, Teians.intJnum,
                                            Teians.intLEN, iDD, iJJ, Teians.intKnum)

                                    Else
                                        sJSetTujyo2(Teians.intNum, Teians.intJnum,
                                            Teians.intLEN, iDD, iJJ)

                                    End If
                                    ' The depth goes up around the nested search, so sTeianINC
                                    ' stamps the occupant's candidates with the next level and
                                    ' TELVL extends the chain.
                                    TenaLEVEL = TenaLEVEL + 1

                                    Call sTeianGO2(Teians33, bTeian, itenum6, 0)

                                    TenaLEVEL = TenaLEVEL - 1

                                    ' If TeNAMAX still equals ii, the nested search added no
                                    ' entries, so this candidate leads nowhere and is withdrawn;
                                    ' e.g. ii 7 and TeNAMAX 7 after the call drops the list back
                                    ' to 6.
                                    If ii = TeNAMAX Then
                                        TeNAMAX = TeNAMAX - 1
                                        TeAnnMAX = ic - 1
                                    Else
                                    End If


                                    ' Undo in the reverse order of the swap: take the entry out,
                                    ' then put the occupant back at its original hour.
                                    iJJ = iHH
                                    If Teians.intSJ = 1 Then
                                        sJOutTujyo(Teians.intNum, Teians.intJnum, Teians.intLEN, iDD, iJJ)
                                    Else
                                        sJOutTujyo2(Teians.intNum, Teians.intJnum, Teians.intLEN, iDD, iJJ)
                                    End If

                                    iJJ = iHH + Teians33.intJnum - Teians33.intKnum
                                    If Teians33.intSJ = 1 Then
                                        sJSetTujyo(Teians33.intNum, Teians33.intJnum, Teians33.intLEN, iDD, iJJ, Teians33.intKnum)

                                    Else
                                        sJSetTujyo2(Teians33.intNum, Teians33.intJnum, Teians33.intLEN, iDD, iJJ)

                                    End If
                                Else
                                    ' Withdraws the candidate pushed above and restores both
                                    ' counters.
                                    TeNAMAX = TeNAMAX - 1
                                    TeAnnMAX = ic - 1
                                End If


                            Else
                                TeNAMAX = TeNAMAX - 1
                                TeAnnMAX = ic - 1
                            End If

                        Else                        ''''空き時間の場合
                            ' An entry whose intSJ is not 1 gets no nested search here, and its
                            ' candidate is withdrawn.
                            TeNAMAX = TeNAMAX - 1
                            TeAnnMAX = ic - 1
                            If gintOSIDASI = 0 Then
                            End If

                        End If
                    Else
                        TeNAMAX = TeNAMAX - 1
                        TeAnnMAX = ic - 1
                    End If
                End If


            ' Like case 20, but the occupant comes from the teacher grid: the teacher cell holds
            ' one entry and the class cell is free.
            Case 22
                '        [ｳ]='振替（相手は授業）（探し中）:授業
                If TeNAMAX < 22000 Then
                    TeAnnMAX = TeAnnMAX + 1
                    TeAnnEDA = 0
                    '--------------------------------------------------------------- 追加 9.2
                    Call sTeianINC(Teians, iDD, iHH)
                    '----------------------------------------

                    ii = TeNAMAX
                    ic = TeAnnMAX
                    TELVL(TenaLEVEL) = TeNA(TeNAMAX).Clones

                    ibnn = 0

                    If TenaLEVEL > 1 Then
                        For im = 1 To CInt(TenaLEVEL - 1)
                            If (TELVL(im).intSJ = TELVL(TenaLEVEL).intSJ) AndAlso
                                        (TELVL(im).intNum = TELVL(TenaLEVEL).intNum) Then
                                ibnn = 1
                                Exit For
                            End If
                        Next im
                    End If
                    If ibnn = 0 Then
                        '!! ===============================================
                        If Teians.intSJ = 1 Then '''授業の場合
                            ia = JUGYO(Teians.intNum).CRLT(0).intC
                            iB = JUGYO(Teians.intNum).CRLT(0).intT
                            If InTeach2020(iB).DDHH(iDD)(iHH).intNum(0) = 1 AndAlso
                               InClass2020(ia).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso
                               Teians.intLEN = 1 AndAlso
                               InTeach2020(iB).DDHH(iDD)(iHH).HOPTsafe = True Then
                                ' Unlike case 20, the occupant is not compared with the entry
                                ' being moved.
                                ibnn = InTeach2020(iB).DDHH(iDD)(iHH).intNum(1)

                                Teians33.intSJ = CShort(fSJHantei(InTeach2020(iB).DDHH(iDD)(iHH).intHOPT(1)))
                                Teians33.intNum = CShort(InTeach2020(iB).DDHH(iDD)(iHH).intNum(1))
                                Teians33.intKnum = InTeach2020(iB).DDHH(iDD)(iHH).intKnum(1)
                                Teians33.intJnum = InTeach2020(iB).DDHH(iDD)(iHH).intJnum(1)
                                sTeiLenSet(Teians33)
                                Teians33.intSDD = CShort(iDD)
                                Teians33.intSHH = CShort(iHH)
                                Teians33.intDDD = 0
                                Teians33.intDHH = 0

                                ' sTeiIN is called before the nested search and sTeiOUT after it,
                                ' with the same arguments, in the places where case 20 makes its
                                ' explicit out and set calls.
                                sTeiIN(Teians, Teians33, iDD, iHH)

                                TenaLEVEL = TenaLEVEL + 1

                                Call sTeianGO2(Teians33, bTeian, itenum6, 0)

                                TenaLEVEL = TenaLEVEL - 1

                                If ii = TeNAMAX Then
                                    TeNAMAX = TeNAMAX - 1
                                    TeAnnMAX = ic - 1
                                Else
                                End If


                                sTeiOUT(Teians, Teians33, iDD, iHH)
                            Else
                                ' Only a multi-hour entry facing the same teacher and class
                                ' situation has its candidate withdrawn; in any other failing case
                                ' the candidate pushed above stays in the list.
                                If InTeach2020(iB).DDHH(iDD)(iHH).intNum(0) = 1 AndAlso
                                   InClass2020(ia).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso
                                   Teians.intLEN >= 2 Then
                                    '！！振替のあとの同時の条件を追加したので @237
                                    TeNAMAX = TeNAMAX - 1
                                    TeAnnMAX = TeAnnMAX - 1

                                End If

                            End If
                        Else                        ''''空き時間の場合
                            ' Both counters are decremented directly; nothing has changed them
                            ' since the push, so this matches restoring to ic - 1.
                            TeNAMAX = TeNAMAX - 1
                            TeAnnMAX = TeAnnMAX - 1
                            If gintOSIDASI = 0 Then
                            End If

                        End If
                    Else
                        TeNAMAX = TeNAMAX - 1
                        TeAnnMAX = TeAnnMAX - 1

                    End If
                End If

            ' Case 24 takes the occupant from the room of the entry's first CRLT row.
            Case 24
                '        [ｴ]='所移動（探し中）:授業
                If TeNAMAX < 22000 Then
                    TeAnnMAX = TeAnnMAX + 1
                    TeAnnEDA = 0
                    '--------------------------------------------------------------- 追加 9.2
                    Call sTeianINC(Teians, iDD, iHH)
                    '----------------------------------------

                    ii = TeNAMAX '@217
                    ic = TeAnnMAX 'œTeianINC TEANOUT　しても不変だから
                    TELVL(TenaLEVEL) = TeNA(TeNAMAX).Clones

                    ibnn = 0 '@221
                    If TenaLEVEL > 1 Then
                        For im = 1 To CInt(TenaLEVEL - 1)
                            If (TELVL(im).intSJ = TELVL(TenaLEVEL).intSJ) AndAlso
                                        (TELVL(im).intNum = TELVL(TenaLEVEL).intNum) Then
                                ibnn = 1
                                Exit For
                            End If
                        Next im
                    End If
                    If ibnn = 0 Then
                        If Teians.intSJ = 1 Then '''授業の場合
                            ia = JUGYO(Teians.intNum).CRLT(0).intC
                            iB = JUGYO(Teians.intNum).CRLT(0).intT
                            ir = JUGYO(Teians.intNum).CRLT(0).intR

                            ' The swap is tried only when teacher and class are both free, the
                            ' room cell count has reached Room(ir).intLEN, the entry is one hour
                            ' long, and the room cell is HOPTsafe with intHOPT(1) below 20.
                            If InTeach2020(iB).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso
                               InClass2020(ia).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso
                               InRoom2020(ir).DDHH(iDD)(iHH).intNum(0) >= Room(ir).intLEN AndAlso Teians.intLEN = 1 AndAlso
                               InRoom2020(ir).DDHH(iDD)(iHH).HOPTsafe = True AndAlso InRoom2020(ir).DDHH(iDD)(iHH).intHOPT(1) < 20 Then
                                ibnn = InRoom2020(ir).DDHH(iDD)(iHH).intNum(1)
                                Teians33.intSJ = CShort(fSJHantei(InRoom2020(ir).DDHH(iDD)(iHH).intHOPT(1)))
                                Teians33.intNum = CShort(InRoom2020(ir).DDHH(iDD)(iHH).intNum(1))
                                Teians33.intKnum = InRoom2020(ir).DDHH(iDD)(iHH).intKnum(1)
                                Teians33.intJnum = InRoom2020(ir).DDHH(iDD)(iHH).intJnum(1)
                                sTeiLenSet(Teians33)
                                Teians33.intSDD = CShort(iDD)
                                Teians33.intSHH = CShort(iHH)
                                Teians33.intDDD = 0
                                Teians33.intDHH = 0

                                sTeiIN(Teians, Teians33, iDD, iHH)

                                TenaLEVEL = TenaLEVEL + 1

                                Call sTeianGO2(Teians33, bTeian, itenum6, 0)

                                TenaLEVEL = TenaLEVEL - 1

                                If ii = TeNAMAX Then '！！descendantsのとき次と同レベルで最後が同じならば
                                    TeNAMAX = TeNAMAX - 1
                                    TeAnnMAX = ic - 1 '@246
                                Else
                                    '''No check 次の候補に
                                End If


                                sTeiOUT(Teians, Teians33, iDD, iHH)
                            Else
                                ' A multi-hour entry in the same full-room situation is withdrawn;
                                ' otherwise the candidate remains.
                                If InRoom2020(ir).DDHH(iDD)(iHH).intNum(0) >= Room(ir).intLEN AndAlso
                                   InClass2020(ia).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso
                                   InTeach2020(iB).DDHH(iDD)(iHH).intNum(0) = 0 AndAlso Teians.intLEN >= 2 Then
                                    TeNAMAX = TeNAMAX - 1
                                    TeAnnMAX = TeAnnMAX - 1

                                End If

                            End If
                        Else
                            TeNAMAX = TeNAMAX - 1
                            TeAnnMAX = TeAnnMAX - 1

                            If gintOSIDASI = 0 Then
                            End If

                        End If
                    Else
                        TeNAMAX = TeNAMAX - 1
                        TeAnnMAX = TeAnnMAX - 1

                    End If
                End If
        End Select
        '============================================================================================================================================
        Tteian = Teians.Clones

        ' Maps the result for the caller: a free target gives ANN 1; case 20 or 22 with a
        ' candidate left gives ANN2 1 and ANN 0; everything else, including case 24 and masked
        ' targets, gives both 0. For case 0, TeAnnMAX is 1 here, so ANN becomes 1.
        If ANN = 0 AndAlso TeAnnMAX > 0 Then
            ANN = 1
            ANN2 = 0
        ElseIf ((ANN = 22) Or (ANN = 20)) AndAlso TeAnnMAX > 0 Then
            ANN2 = 1
            ANN = 0
        Else
            ANN2 = 0
            ANN = 0
        End If

        ' Restores the record saved at the start and puts its slot back at the same offset hour,
        ' reversing the lifting step; intSJ 1 uses JUGYO, and any other value uses Sentaku.
        If TeachTeNaMode = 1 Then
            If Tteian.intSJ = 1 Then
                JUGYO(Tteian.intNum) = tJYUGYOClones(Teians22)
                Dim ACST As Short
                ACST = 0
                ACST = CShort(Tteian.intSHH + Tteian.intJnum - Tteian.intKnum)
                sJSetTujyo(Tteian.intNum, Tteian.intJnum,
                           Tteian.intLEN, Tteian.intSDD, ACST, Tteian.intKnum)
            Else
                Sentaku(Tteian.intNum) = tblGoudoClones(goGOUDOs)
                Dim ACST As Short
                ACST = 0
                ACST = CShort(Tteian.intSHH + Tteian.intJnum - Tteian.intKnum)
                sJSetTujyo2(Tteian.intNum, Tteian.intJnum, Tteian.intLEN,
                            Tteian.intSDD, ACST)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pushes one candidate onto TeNA at index TeNAMAX, leaving index 0 unused, and makes it the
    ''' current level of TELVL.
    ''' </summary>
    Friend Sub sTeianINC(ByRef wkTeian As tblTEIAN, ByVal i As Integer, ByVal j As Integer)
        TeNAMAX = TeNAMAX + 1
        ' Grows the list with 200 spare slots when it is full; e.g. TeNaDIM 100 with TeNAMAX
        ' reaching 100 gives TeNaDIM 300 and an upper bound of 301.
        If TeNaDIM <= TeNAMAX Then
            TeNaDIM = TeNAMAX + 200

            ReDim Preserve TeNA(TeNaDIM + 1)

        End If

        ' The stored entry gets the target day and hour as its destination, plus the current
        ' branch number and depth.
        TeNA(TeNAMAX) = wkTeian
        TeNA(TeNAMAX).intDDD = CShort(i)
        TeNA(TeNAMAX).intDHH = CShort(j)
        TeNA(TeNAMAX).intEDABAN = TeAnnEDA
        TeNA(TeNAMAX).intLeveL = TenaLEVEL
        TELVL(TenaLEVEL) = TeNA(TeNAMAX)
    End Sub

    ''' <summary>
    ''' Returns 1 when wkTeian repeats an entry in TeNA, scanning back from the newest, and 0
    ''' otherwise.
    ''' </summary>
    Friend Function fTeianCHK(ByRef wkTeian As tblTEIAN) As Integer
        fTeianCHK = 0
        Dim ED As Integer
        Dim JF As Integer

        ' ED carries the branch number of the entry just above JF as the scan moves down.
        ED = TeNA(TeNAMAX).intEDABAN
        For JF = TeNAMAX To 1 Step -1

            ' The equality test relies on an = operator defined for tblTEIAN.
            If TeNA(TeNAMAX) = wkTeian Then ''''SameDayTime..Attension Please
                fTeianCHK = 1
                Exit For

            ElseIf (ED < TeNA(JF).intEDABAN) AndAlso (ED > 0) Then
                ' A branch number that rises while moving backwards, with a positive ED, also ends
                ' the scan with 1; e.g. branch numbers 2, 2, 1 at indexes 4, 5, 6 stop the scan at
                ' index 5.
                fTeianCHK = 1

                Exit For
            End If
            ED = TeNA(JF).intEDABAN
        Next JF
        ' The first entry is compared as well, even when the loop ended early or did not run.
        If TeNA(1) = wkTeian Then fTeianCHK = 1
    End Function

End Module

' Builds randomised lists of day/hour slot coordinates and moves lessons between timetable slots.
' TenaTBLMake fills TenaTBL1 and TenaTBL2 from the slots whose gintKihon value is 1 or 9. Each
' list starts with a chosen head of slots, ends with a random permutation of the remaining usable
' slots, and stores its length in element 0. TenaTBLMakeS does the same with weights taken from
' one Sentaku entry, and hands off to TenaTBLMake when those weights cannot separate the slots.
' sWkTeianSet fills a tblTEIAN record from a slot, and sTeiIN and the sTeiIN_Next overloads use
' such records to take one lesson out and set another in. The module-level arrays TenaWK1, Tenawk2
' and RndDHtbl are rebuilt on every table build.
Partial Module TENAOSI


    ''' <summary>
    ''' Reads element 1 of the slot's intHOPT, intNum, intKnum and intJnum arrays, calls sTeiLenSet
    ''' once those fields are set, and records (iD, iH) as the source slot.
    ''' </summary>
    Friend Sub sWkTeianSet(ByRef wkTei As tblTEIAN, ByRef In1 As TblIN2020, ByRef iD As Integer, ByRef iH As Integer)
        'hh = 1 固定
        wkTei.intSJ = fSJHantei(In1.DDHH(iD)(iH).intHOPT(1))
        wkTei.intNum = In1.DDHH(iD)(iH).intNum(1)
        wkTei.intKnum = In1.DDHH(iD)(iH).intKnum(1)
        wkTei.intJnum = In1.DDHH(iD)(iH).intJnum(1)
        sTeiLenSet(wkTei)
        wkTei.intSDD = CShort(iD)
        wkTei.intSHH = CShort(iH)
        ' The destination day and hour start at 0. The four-parameter sTeiIN_Next later reads the
        ' source hour stored in intSHH.
        wkTei.intDDD = 0
        wkTei.intDHH = 0
    End Sub

    ''' <summary>
    ''' The head of TenaTBL1 holds slots whose A(2) margin is near the minimum. The head of TenaTBL2
    ''' holds fixed hours per day picked by gintHiruyasumi. Both lists then end with shuffled usable
    ''' slots.
    ''' </summary>
    Friend Sub TenaTBLMake()
        Dim i As Integer
        Dim ii As Integer
        Dim it As Integer
        Dim k As Integer
        Dim iD As Integer
        Dim iH As Integer
        Dim iD1 As Integer
        Dim iH1 As Integer
        Dim N(20) As Integer
        Dim C(20) As Integer
        Dim i1 As Integer
        Dim i1Min As Integer
        Dim tblWork As tblJIKAN
        Dim A(2) As tbl1416

        A(0) = New tbl1416(True)
        A(1) = New tbl1416(True)
        A(2) = New tbl1416(True)

        ' N(iD) counts the slots on day iD whose gintKihon value is 1 or 9. C starts as the
        ' identity list of day numbers. Both arrays have bounds 0 to 20, so days are indexed up to
        ' 20.
        For iD = 1 To gintDay
            N(iD) = 0
            C(iD) = iD
            For iH = 1 To gintHour
                If gintKihon.iNM(iD, iH) = 1 Or gintKihon.iNM(iD, iH) = 9 Then
                    N(iD) = N(iD) + 1
                End If
            Next iH
        Next iD

        ' Bubble sort, descending by N, that carries C along with it. The strict < leaves tied
        ' days in their original order. Example: N = 4, 6, 6 for days 1, 2, 3 gives C = 2, 3, 1.
        If gintDay > 1 Then
            For iD = 1 To gintDay - 1
                For iD1 = 1 To gintDay - iD
                    If N(iD1) < N(iD1 + 1) Then
                        i = N(iD1)
                        N(iD1) = N(iD1 + 1)
                        N(iD1 + 1) = i
                        i = C(iD1)
                        C(iD1) = C(iD1 + 1)
                        C(iD1 + 1) = i
                    End If
                Next iD1
            Next iD
        End If

        ' The arrays are cloned, so zeroing slots below leaves gintKihon unchanged.
        TenaWK1.iNM = DirectCast(gintKihon.iNM.Clone, Integer(,))
        Tenawk2.iNM = DirectCast(gintKihon.iNM.Clone, Integer(,))

        i = 0
        ' RndDHtbl starts as the identity map, with each (iD, iH) holding its own coordinates.
        ReDim RndDHtbl(gintDay, gintHour)
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                RndDHtbl(iD, iH).DDx = iD
                RndDHtbl(iD, iH).HHx = iH
                ' Slots whose value is not 1 or 9 are zeroed in both working copies. This keeps
                ' them out of the shuffles and tail appends below.
                If gintKihon.iNM(iD, iH) = 1 Or gintKihon.iNM(iD, iH) = 9 Then
                    i = i + 1
                Else
                    TenaWK1.iNM(iD, iH) = 0
                    Tenawk2.iNM(iD, iH) = 0
                End If
            Next iH
        Next iD


        '乱数

        ReDim TenaTBL1(gintDay * gintHour)
        ReDim TenaTBL2(gintDay * gintHour)

        Randomize()
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                ' Int(Rnd()*gintDay) gives 0 to gintDay-1. That is always less than gintDay, so
                ' the comparison is True (-1) and subtracting it adds 1, giving the range 1 to
                ' gintDay. Example: gintDay=5 and Rnd=0.93 give 4, then 5.
                iD1 = CInt(Int(Rnd() * gintDay))
                iD1 = iD1 - (iD1 <> gintDay)
                iH1 = CInt(Int(Rnd() * gintHour))
                iH1 = iH1 - (iH1 <> gintHour)
                ' A swap happens only when both slots are usable. Coordinates are therefore
                ' permuted among usable slots only, and unusable slots keep their own coordinates.
                If TenaWK1.iNM(iD, iH) > 0 And TenaWK1.iNM(iD1, iH1) > 0 Then
                    tblWork = RndDHtbl(iD, iH).Clones
                    RndDHtbl(iD, iH) = RndDHtbl(iD1, iH1).Clones
                    RndDHtbl(iD1, iH1) = tblWork.Clones
                End If
            Next iH
        Next iD

        ' A(0) counts, per slot, the classes whose intNum(0) is 0 there. A(1) starts at the full
        ' teacher count.
        For iD = 1 To gintDay
            For iH = 1 To gintHour

                For iC = 1 To gintClass
                    If InClass2020(iC).DDHH(iD)(iH).intNum(0) = 0 Then
                        A(0).iNM(iD, iH) += 1
                    End If
                Next iC

                A(1).iNM(iD, iH) = gintTeach

            Next iH
        Next iD

        ' 9999 is a start value above any reachable margin, so the first slot sets the minimum.
        i1Min = 9999
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                For iT = 1 To gintTeach
                    If InTeach2020(iT).DDHH(iD)(iH).intNum(0) > 0 Then
                        ' A(1) ends as the number of teachers whose intNum(0) is not positive at
                        ' this slot, and A(2) subtracts A(0) from it. Example: 10 teachers, 3 of
                        ' them positive, and 4 classes at 0 give A(2) = 7 - 4 = 3.
                        A(1).iNM(iD, iH) -= 1
                    End If
                Next iT
                A(2).iNM(iD, iH) = A(1).iNM(iD, iH) - A(0).iNM(iD, iH)

                If i1Min > A(2).iNM(iD, iH) Then
                    i1Min = A(2).iNM(iD, iH)
                End If
            Next iH
        Next iD


        'TenaTBL1 start
        ii = 0
        If gintDay > 12 Then
            MsgBox("")
        End If

        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If gintKihon.iNM(iD, iH) = 1 Or gintKihon.iNM(iD, iH) = 9 Then
                    ' A slot joins the head when its margin is within 2 of the minimum. Example:
                    ' with i1Min=-1, A(2)=1 qualifies because 2 > 1, but A(2)=2 does not.
                    If i1Min + 3 > A(2).iNM(iD, iH) Then
                        ii += 1
                        TenaTBL1(ii).DDx = iD
                        TenaTBL1(ii).HHx = iH
                    End If
                End If
            Next iH
        Next iD
        ' i1 keeps the head length, and the TenaTBL2 partial shuffle below uses it as its lower
        ' bound.
        i1 = ii
        ' The head holds at most gintDay*gintHour entries, and the tail adds at most that many
        ' usable slots. Growing by the head length therefore fits both parts. Head slots appear a
        ' second time in the tail.
        ReDim Preserve TenaTBL1(gintDay * gintHour + ii)

        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If TenaWK1.iNM(iD, iH) > 0 Then
                    ii += 1
                    TenaTBL1(ii) = RndDHtbl(iD, iH).Clones
                End If
            Next iH
        Next iD

        ' Element 0 holds the entry count in both fields.
        TenaTBL1(0).DDx = ii
        TenaTBL1(0).HHx = ii 'kariPG

        'TenaTBL2 start
        ii = 0
        ' For each day in C order (most usable slots first), fixed hours are added and zeroed in
        ' Tenawk2, so the tail append below skips them. Some hours are added without checking
        ' Tenawk2. The others are added only if they are within gintHour and still nonzero.
        Select Case (gintHiruyasumi)
            Case 3
                For iD = 1 To gintDay
                    iD1 = C(iD)
                    If iD1 > 12 Then
                        MsgBox("")
                    End If
                    'TenaTBL2
                    ii += 1
                    ' The order per day is hour 2, then hour 1, then hour 4 if it is present and
                    ' usable.
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 2
                    Tenawk2.iNM(iD1, 2) = 0

                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 1
                    Tenawk2.iNM(iD1, 1) = 0

                    If gintHour >= 4 Then
                        If Tenawk2.iNM(iD1, 4) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 4
                            Tenawk2.iNM(iD1, 4) = 0
                        End If
                    End If
                Next iD


            Case 4
                For iD = 1 To gintDay
                    iD1 = C(iD)
                    If iD1 > 12 Then
                        MsgBox("")
                    End If
                    ' The order per day is hour 3, then hour 5 if usable, then hour 1.
                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 3
                    Tenawk2.iNM(iD1, 3) = 0

                    If gintHour >= 5 Then
                        If Tenawk2.iNM(iD1, 5) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 5
                            Tenawk2.iNM(iD1, 5) = 0
                        End If
                    End If

                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 1
                    Tenawk2.iNM(iD1, 1) = 0

                Next iD

            Case 5
                For iD = 1 To gintDay
                    iD1 = C(iD)
                    If iD1 > 12 Then
                        MsgBox("")
                    End If
                    ' The order per day is hour 4, hour 1, hour 6 if usable, then hours 2 and 3.
                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 4
                    Tenawk2.iNM(iD1, 4) = 0

                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 1
                    Tenawk2.iNM(iD1, 1) = 0

                    If gintHour >= 6 Then
                        If Tenawk2.iNM(iD1, 6) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 6
                            Tenawk2.iNM(iD1, 6) = 0
                        End If
                    End If

                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 2
                    Tenawk2.iNM(iD1, 2) = 0

                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 3
                    Tenawk2.iNM(iD1, 3) = 0


                Next iD

            Case Else
                For iD = 1 To gintDay
                    iD1 = C(iD)
                    If iD1 > 12 Then
                        MsgBox("")
                    End If
                    'TenaTBL2
                    If gintHour >= 5 Then
                        If Tenawk2.iNM(iD1, 5) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 5
                            Tenawk2.iNM(iD1, 5) = 0
                        End If
                    End If
                    If gintHour >= 9 Then
                        If Tenawk2.iNM(iD1, 9) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 9
                            Tenawk2.iNM(iD1, 9) = 0
                        End If
                    End If
                    ii += 1
                    TenaTBL2(ii).DDx = iD1
                    TenaTBL2(ii).HHx = 1
                    Tenawk2.iNM(iD1, 1) = 0

                    If gintHour >= 7 Then
                        If Tenawk2.iNM(iD1, 7) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 7
                            Tenawk2.iNM(iD1, 7) = 0
                        End If
                    End If
                    If gintHour >= 3 Then
                        If Tenawk2.iNM(iD1, 3) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 3
                            Tenawk2.iNM(iD1, 3) = 0
                        End If
                    End If
                    If gintHour >= 11 Then
                        If Tenawk2.iNM(iD1, 11) > 0 Then
                            ii += 1
                            TenaTBL2(ii).DDx = iD1
                            TenaTBL2(ii).HHx = 11
                            Tenawk2.iNM(iD1, 11) = 0
                        End If
                    End If

                Next iD

        End Select

        Randomize()
        ' Each position from i1 to ii has a 23% chance of swapping with a random index k in 0 to
        ' ii-1. The swap happens only when k is above i1.
        For i = i1 To ii
            If Rnd() > 7.700000E-01 Then
                k = CInt(Int(Rnd() * ii))
                If k > i1 Then
                    tblWork = TenaTBL2(i).Clones
                    TenaTBL2(i) = TenaTBL2(k).Clones
                    TenaTBL2(k) = tblWork.Clones
                End If
            End If
        Next i



        '乱数
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                RndDHtbl(iD, iH).DDx = iD
                RndDHtbl(iD, iH).HHx = iH
            Next iH
        Next iD
        Randomize()
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                iD1 = CInt(Int(Rnd() * gintDay))
                iD1 = iD1 - (iD1 <> gintDay)
                iH1 = CInt(Int(Rnd() * gintHour))
                iH1 = iH1 - (iH1 <> gintHour)
                ' This shuffle uses Tenawk2, so the head hours zeroed above are neither swapped
                ' nor appended.
                If Tenawk2.iNM(iD, iH) > 0 And Tenawk2.iNM(iD1, iH1) > 0 Then
                    tblWork = RndDHtbl(iD, iH).Clones
                    RndDHtbl(iD, iH) = RndDHtbl(iD1, iH1).Clones
                    RndDHtbl(iD1, iH1) = tblWork.Clones
                End If
            Next iH
        Next iD

        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If Tenawk2.iNM(iD, iH) > 0 Then
                    ii += 1
                    ' ii still counts every usable slot, but entries are written only within the 0
                    ' to gintDay*gintHour bounds set by the earlier ReDim.
                    If ii <= gintDay * gintHour Then
                        TenaTBL2(ii) = RndDHtbl(iD, iH).Clones
                    End If
                End If
            Next iH
        Next iD

        TenaTBL2(0).DDx = ii
        TenaTBL2(0).HHx = ii 'kari PG
    End Sub

    ''' <summary>
    ''' This variant weights each slot by how many classes and teachers named in Sentaku(SS).CRLT
    ''' have intNum(0) = 0 there. It builds the TenaTBL1 head from the lowest-weight slots.
    ''' </summary>
    Friend Sub TenaTBLMakeS(ByRef SS As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iD As Integer
        Dim iH As Integer
        Dim iD1 As Integer
        Dim iH1 As Integer
        Dim N(20) As Integer
        Dim C(20) As Integer
        Dim i1 As Integer
        Dim i1Max As Integer
        Dim i1Min As Integer
        Dim tblWork As tblJIKAN
        Dim A(2) As tbl1416

        A(0) = New tbl1416(True)
        A(1) = New tbl1416(True)
        A(2) = New tbl1416(True)
        ' With no selection or an empty CRLT list there is nothing to weight, so the standard
        ' build is used instead.
        If SS = 0 Or Sentaku(SS).intCRLTMAX = 0 Then
            TenaTBLMake()
            Exit Sub
        End If

        For iD = 1 To gintDay
            N(iD) = 0
            C(iD) = iD
            For iH = 1 To gintHour
                If gintKihon.iNM(iD, iH) = 1 Or gintKihon.iNM(iD, iH) = 9 Then
                    N(iD) = N(iD) + 1
                End If
            Next iH
        Next iD

        If gintDay > 1 Then
            For iD = 1 To gintDay - 1
                For iD1 = 1 To gintDay - iD
                    If N(iD1) < N(iD1 + 1) Then
                        i = N(iD1)
                        N(iD1) = N(iD1 + 1)
                        N(iD1 + 1) = i
                        i = C(iD1)
                        C(iD1) = C(iD1 + 1)
                        C(iD1 + 1) = i
                    End If
                Next iD1
            Next iD
        End If

        TenaWK1.iNM = DirectCast(gintKihon.iNM.Clone, Integer(,))
        Tenawk2.iNM = DirectCast(gintKihon.iNM.Clone, Integer(,))

        i = 0
        ReDim RndDHtbl(gintDay, gintHour)
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                RndDHtbl(iD, iH).DDx = iD
                RndDHtbl(iD, iH).HHx = iH
                If gintKihon.iNM(iD, iH) = 1 Or gintKihon.iNM(iD, iH) = 9 Then
                    i = i + 1
                Else
                    TenaWK1.iNM(iD, iH) = 0
                    Tenawk2.iNM(iD, iH) = 0
                End If
            Next iH
        Next iD

        '乱数
        ReDim TenaTBL1(gintDay * gintHour)
        ReDim TenaTBL2(gintDay * gintHour)

        Randomize()
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                iD1 = CInt(Int(Rnd() * gintDay))
                iD1 = iD1 - (iD1 <> gintDay)
                iH1 = CInt(Int(Rnd() * gintHour))
                iH1 = iH1 - (iH1 <> gintHour)
                If TenaWK1.iNM(iD, iH) > 0 And TenaWK1.iNM(iD1, iH1) > 0 Then
                    tblWork = RndDHtbl(iD, iH).Clones
                    RndDHtbl(iD, iH) = RndDHtbl(iD1, iH1).Clones
                    RndDHtbl(iD1, iH1) = tblWork.Clones
                End If
            Next iH
        Next iD

        A(0) = New tbl1416(True)
        A(1) = New tbl1416(True)
        A(2) = New tbl1416(True)
        ' A class counts once per slot when it matches any CRLT intC and its intNum(0) is 0. Exit
        ' For stops a class listed several times from being counted twice.
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                For iC = 1 To gintClass
                    For j = 1 To Sentaku(SS).intCRLTMAX
                        If InClass2020(iC).DDHH(iD)(iH).intNum(0) = 0 And iC = Sentaku(SS).CRLT(j).intC Then
                            A(0).iNM(iD, iH) += 1
                            Exit For
                        End If
                    Next j    '指定授業、学級が入ってるか。
                Next iC
            Next iH
        Next iD
        '指定学校、教師が入っているか。
        i1Min = 9999
        i1Max = 0
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                For iT = 1 To gintTeach
                    For j = 1 To Sentaku(SS).intCRLTMAX
                        ' Listed teachers whose intNum(0) is 0 at the slot are added to the same
                        ' A(0) total.
                        If InTeach2020(iT).DDHH(iD)(iH).intNum(0) = 0 And iT = Sentaku(SS).CRLT(j).intT Then
                            A(0).iNM(iD, iH) += 1
                            Exit For
                        End If
                    Next j '指定先生、授業が入って言ったら。
                Next iT

                If i1Min > A(0).iNM(iD, iH) Then
                    i1Min = A(0).iNM(iD, iH)
                End If
                If i1Max < A(0).iNM(iD, iH) Then
                    i1Max = A(0).iNM(iD, iH)
                End If
            Next iH
        Next iD
        ' When every slot has the same weight, no head can be picked out, so the standard build
        ' replaces this one.
        If i1Max = i1Min Then
            TenaTBLMake()
            Exit Sub
        End If

        k = 0
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If gintKihon.iNM(iD, iH) = 1 Or gintKihon.iNM(iD, iH) = 9 Then
                    ' The head takes usable slots whose weight is within 2 of the minimum.
                    ' Example: with i1Min=0, weights 0 to 2 qualify and 3 does not.
                    If i1Min + 3 > A(0).iNM(iD, iH) Then
                        k += 1
                        TenaTBL1(k).DDx = iD
                        TenaTBL1(k).HHx = iH
                    End If
                End If
            Next iH
        Next iD
        i1 = k
        ' The resize follows the same reasoning as in TenaTBLMake: the head plus the usable tail
        ' always fits.
        ReDim Preserve TenaTBL1(gintDay * gintHour + k)

        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If TenaWK1.iNM(iD, iH) > 0 Then
                    k += 1
                    TenaTBL1(k) = RndDHtbl(iD, iH).Clones
                End If
            Next iH
        Next iD

        TenaTBL1(0).DDx = k
        TenaTBL1(0).HHx = k
        ' k restarts at 0 for TenaTBL2. No fixed hours are placed here and Tenawk2 keeps every
        ' usable slot, so TenaTBL2 becomes a shuffled list of all usable slots.
        k = 0

        Randomize()
        For i = i1 To k
            If Rnd() > 7.700000E-01 Then
                j = CInt(Int(Rnd() * k))
                If j > i1 Then
                    tblWork = TenaTBL2(i).Clones
                    TenaTBL2(i) = TenaTBL2(j).Clones
                    TenaTBL2(j) = tblWork.Clones
                End If
            End If
        Next i
        '乱数
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                ' The map is reset to identity before reshuffling for TenaTBL2.
                RndDHtbl(iD, iH).DDx = iD
                RndDHtbl(iD, iH).HHx = iH
            Next iH
        Next iD
        Randomize()
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                iD1 = CInt(Int(Rnd() * gintDay))
                iD1 = iD1 - (iD1 <> gintDay)
                iH1 = CInt(Int(Rnd() * gintHour))
                iH1 = iH1 - (iH1 <> gintHour)
                If Tenawk2.iNM(iD, iH) > 0 And Tenawk2.iNM(iD1, iH1) > 0 Then
                    tblWork = RndDHtbl(iD, iH).Clones
                    RndDHtbl(iD, iH) = RndDHtbl(iD1, iH1).Clones
                    RndDHtbl(iD1, iH1) = tblWork.Clones
                End If
            Next iH
        Next iD

        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If Tenawk2.iNM(iD, iH) > 0 Then
                    k += 1
                    ' The guard keeps writes within the bounds of TenaTBL2, while k goes on
                    ' counting.
                    If k <= gintDay * gintHour Then
                        TenaTBL2(k) = RndDHtbl(iD, iH).Clones
                    End If
                End If
            Next iH
        Next iD

        ' Element 0 holds the TenaTBL2 entry count in both fields.
        TenaTBL2(0).DDx = k
        TenaTBL2(0).HHx = k

    End Sub

    ''' <summary>
    ''' Sorts TenatblV entries 1 to TenatblVCnt by crltV, then by crltNumV. It then compacts the
    ''' list in place, dropping duplicates and any crltV kinds 1 to 4 whose TenaVFLG flag is 0.
    ''' </summary>
    Friend Sub sTenatblV()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim X As Integer


        ' With one entry or none, nothing is sorted, filtered or resized.
        If TenatblVCnt > 1 Then


            ' This bubble sort moves only crltV and crltNumV. SNumV stays put and is renumbered
            ' during compaction.
            For i = 1 To TenatblVCnt - 1
                For j = TenatblVCnt - 1 To i Step -1
                    If TenatblV(j).crltV > TenatblV(j + 1).crltV Then
                        X = TenatblV(j).crltV
                        k = TenatblV(j).crltNumV

                        TenatblV(j).crltV = TenatblV(j + 1).crltV
                        TenatblV(j).crltNumV = TenatblV(j + 1).crltNumV

                        TenatblV(j + 1).crltV = X
                        TenatblV(j + 1).crltNumV = k

                    ElseIf TenatblV(j).crltV = TenatblV(j + 1).crltV And TenatblV(j).crltNumV > TenatblV(j + 1).crltNumV Then


                        X = TenatblV(j).crltV
                        k = TenatblV(j).crltNumV

                        TenatblV(j).crltV = TenatblV(j + 1).crltV
                        TenatblV(j).crltNumV = TenatblV(j + 1).crltNumV

                        TenatblV(j + 1).crltV = X
                        TenatblV(j + 1).crltNumV = k

                    End If
                Next j
            Next i
            'ダブりとり、制限省き
            k = 0
            ' The write index k never passes i, and the earlier element compared against still
            ' holds its sorted value. Example: (2,5), (1,3), (2,5) sorts and dedupes to (1,3),
            ' (2,5); if TenaVFLGC is 0, only (2,5) remains.
            For i = 1 To TenatblVCnt
                If i = 1 OrElse (TenatblV(i - 1).crltV <> TenatblV(i).crltV Or TenatblV(i - 1).crltNumV <> TenatblV(i).crltNumV) Then
                    ' The empty branches drop an entry when its kind's flag is 0.
                    If TenatblV(i).crltV = 1 And TenaVFLGC = 0 Then
                    ElseIf TenatblV(i).crltV = 2 And TenaVFLGR = 0 Then
                    ElseIf TenatblV(i).crltV = 3 And TenaVFLGL = 0 Then
                    ElseIf TenatblV(i).crltV = 4 And TenaVFLGT = 0 Then
                    Else

                        k = k + 1
                        ' SNumV becomes the entry's new 1-based position.
                        TenatblV(k).SNumV = k
                        TenatblV(k).crltV = TenatblV(i).crltV
                        TenatblV(k).crltNumV = TenatblV(i).crltNumV
                    End If
                End If
            Next i
            TenatblVCnt = k
            ' Preserve keeps the kept entries and leaves one extra element after the last.
            ReDim Preserve TenatblV(TenatblVCnt + 1)
        End If
    End Sub

    Friend Sub TenatblReDim(ReCount As Integer)
        ' Existing entries up to ReCount are kept.
        ReDim Preserve TenatblV(ReCount)
    End Sub


    ''' <summary>
    ''' Returns 1 for intHOPT 10 to 13 and 20 to 23, and 2 for the listed 30s and 40s values.
    ''' Anything else, such as 43, gives 0.
    ''' </summary>
    Friend Function fintSJ(intHOPT As Integer) As Integer

        fintSJ = 0

        Select Case intHOPT
            Case 10 To 13, 20 To 23
                fintSJ = 1
            Case 30, 31, 32, 33, 40, 41, 42, 44
                fintSJ = 2
        End Select
    End Function

    ''' <summary>
    ''' Takes wkTeian2 out at day iD, then sets wkTeian at the same day. The removal comes first, so
    ''' the placement sees the slot state without the old lesson.
    ''' </summary>
    Friend Sub sTeiIN(ByRef wkTeian As tblTEIAN, ByRef wkTeian2 As tblTEIAN, ByRef iD As Integer, ByRef iH As Integer)

        Dim ijj As Integer
        ' The working hour is shifted by intJnum - intKnum. Example: iH=3, intJnum=2, intKnum=1
        ' gives 4.
        ijj = iH + wkTeian2.intJnum - wkTeian2.intKnum

        ' Only intSJ = 1 uses the Tujyo routines. Any other value, 0 or 2, uses the Tujyo2 forms.
        If wkTeian2.intSJ = 1 Then
            sJOutTujyo(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, iD, ijj)
        Else
            sJOutTujyo2(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, iD, ijj)
        End If

        ijj = iH + wkTeian.intJnum - wkTeian.intKnum

        If wkTeian.intSJ = 1 Then
            sJSetTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, iD, ijj, wkTeian.intKnum)
        Else
            sJSetTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, iD, ijj)
        End If

    End Sub

    ''' <summary>
    ''' Sets the lesson at hour iH as given, with no intJnum - intKnum shift. Parameters are ByVal,
    ''' so the caller's record and indices are untouched.
    ''' </summary>
    Friend Sub sTeiIN_Next(ByVal wkTeian As tblTEIAN, ByVal iD As Integer, ByVal iH As Integer)
        Dim ijj As Integer
        ijj = iH

        If wkTeian.intSJ = 1 Then
            sJSetTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, iD, ijj, wkTeian.intKnum)
        Else
            sJSetTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, iD, ijj)
        End If


    End Sub

    ''' <summary>
    ''' Removes wkTeian2 at its recorded source hour intSHH, on day iD rather than intSDD. It then
    ''' sets wkTeian at hour iH without any shift.
    ''' </summary>
    Friend Sub sTeiIN_Next(ByRef wkTeian As tblTEIAN, ByRef wkTeian2 As tblTEIAN, ByRef iD As Integer, ByRef iH As Integer)

        Dim ijJ As Integer
        ijJ = wkTeian2.intSHH

        If wkTeian2.intSJ = 1 Then
            sJOutTujyo(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, iD, ijJ)
        Else
            sJOutTujyo2(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, iD, ijJ)
        End If

        ijJ = iH

        If wkTeian.intSJ = 1 Then
            sJSetTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, iD, ijJ, wkTeian.intKnum)
        Else
            sJSetTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, iD, ijJ)
        End If


    End Sub


End Module

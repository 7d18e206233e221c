''' <summary>
''' Fills a day-by-period grid for one lesson proposal with a numeric code for each start cell,
''' leaves 0 where every check passes, and returns how many cells stay 0. fChkJ2 handles proposals
''' whose intNum indexes JUGYO, and fChkS2 handles those whose intNum indexes Sentaku. Each resets a
''' local copy of sTenaARI.iNM, marks the proposal's current cells with 62, and runs Parallel.For
''' over the days, calling FCJTHR or FCSTHR once per day; fChkS2 does this once for each
''' participating CRLT row. Each worker writes only its own day row while reading the shared tables
''' InTeach2020, InClass2020, InRoom2020, Teach, Class_Renamed, Lesson, Room, gintKihon and the gint
''' settings, and later checks test the code earlier ones left, so their order decides a cell's
''' final code. The global mask is reapplied and the copy assigned back to sTenaARI.iNM only at the
''' end, and under the conditions at the top of each entry function the work goes to fChkJ or fChkS
''' instead.
''' </summary>
Module AINext
    ''' <summary>
    ''' Returns the number of start cells left at 0 for the JUGYO proposal TenaTEIAN and assigns the
    ''' finished grid back to sTenaARI.iNM, or returns fChkJ's result when the first branch is
    ''' taken. The grid is indexed (day, period) from 1, and row and column 0 are not reset here.
    ''' The mask exits and the 98 exit return 0 without assigning sTenaARI.iNM, so the codes they
    ''' fill stay in the local ARN.
    ''' </summary>
    Function fChkJ2(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As Define.tbl1416) As Integer
        ' Static, so one value is kept across every call of fChkJ2, whoever the caller. It is
        ' cleared each time the work is handed to fChkJ and set again each time the parallel path
        ' runs.
        Static CORFLG As Boolean = True
        Dim intRC As Integer
        ' AndAlso binds tighter than OrElse, so this reads (gintCores <= gintDAY AndAlso CORFLG)
        ' OrElse gintOBIFLG > 0. With gintOBIFLG <= 0 and no more cores than days, successive
        ' calls alternate: one goes to fChkJ and clears CORFLG, and the next takes the parallel
        ' path and sets it again. With more cores than days every call takes the parallel path.
        ' With gintOBIFLG > 0 every call goes to fChkJ.
        If gintCores <= gintDAY AndAlso CORFLG = True OrElse gintOBIFLG > 0 Then
            CORFLG = False
            intRC = fChkJ(TenaTEIAN, sTenaARI)
        Else
            CORFLG = True

            ' Partner lesson lists for the gintABC rule, filled from gintOPTKam below and handed
            ' to FCJTHR as IabcB and IabcC. OPTKAMABCPO is how many slots from 1 upward are valid.
            ' Slot 0 is never written, and the arrays are fresh on each call.
            Dim OPTKAMABC(100) As Integer
            Dim OPTKAMABC2(100) As Integer
            Dim OPTKAMABCPO As Integer
            Dim ARN(12, 16) As Integer
            ' ARN receives a copy of the caller's grid, so every code written by this function and
            ' by its workers goes into ARN and reaches sTenaARI only through the assignment at the
            ' end. The declared bounds of ARN are replaced by those of sTenaARI.iNM.
            ARN = sTenaARI.iNM.Clone

            Dim J As Integer = TenaTEIAN.intNum
            Dim JNUM As Integer = TenaTEIAN.intJnum
            Dim KNUM As Integer = TenaTEIAN.intKnum
            Dim REN As Integer = TenaTEIAN.intLEN
            ' Class, room, lesson and teacher indexes come from row 0 of JUGYO(J).CRLT only, and
            ' every check in FCJTHR uses these four values.
            Dim CC As Integer = JUGYO(J).CRLT(0).intC
            Dim RR As Integer = JUGYO(J).CRLT(0).intR
            Dim LL As Integer = JUGYO(J).CRLT(0).intL
            Dim TT As Integer = JUGYO(J).CRLT(0).intT
            If TT = 47 Then TT = TT
            ' A set teacher mask fills the grid with 52 and ends the call with a result of 0, and
            ' the class and lesson masks below do the same with 53 and 54. The teacher test comes
            ' first, so a proposal caught by several masks gets 52.
            If gintTeachMASK > 0 AndAlso Teach(TT).optMASK > 0 Then
                intRC = 0
                For DD As Integer = 1 To gintDay
                    For HH As Integer = 1 To gintHour
                        ARN(DD, HH) = 52
                    Next
                Next
                Exit Function
            End If
            If gintClassMASK > 0 AndAlso Class_Renamed(CC).optMASK > 0 Then
                intRC = 0
                For DD As Integer = 1 To gintDay
                    For HH As Integer = 1 To gintHour
                        ARN(DD, HH) = 53
                    Next
                Next
                Exit Function
            End If
            If gintLessonMASK > 0 AndAlso Lesson(LL).optMASK > 0 Then
                intRC = 0
                For DD As Integer = 1 To gintDay
                    For HH As Integer = 1 To gintHour
                        ARN(DD, HH) = 54
                    Next
                Next
                Exit Function
            End If
            ' FCJTHR looks past the block at hh + jLen + jnum - knum, and this exit means every
            ' call it gets from here has jnum equal to knum, making that index hh + jLen. Unequal
            ' values fill 98 and return 0.
            If JNUM <> KNUM Then
                intRC = 0
                For DD As Integer = 1 To gintDay
                    For HH As Integer = 1 To gintHour
                        ARN(DD, HH) = 98
                    Next
                Next
                Exit Function
            End If
            ' Resets every cell from day 1 to gintDay and period 1 to gintHour, discarding the
            ' caller's earlier codes. A cell gets 51 when the global mask is switched on in
            ' gintMASK.iNM(0, 0) and set for that cell, and 0 otherwise. The DD > 0 and HH > 0
            ' tests always hold inside these loops.
            For DD As Integer = 1 To gintDay 'AI標準処置---------------------
                For HH As Integer = 1 To gintHour 'AI標準処置---------------------
                    If gintMASK.iNM(0, 0) > 0 AndAlso gintMASK.iNM(DD, HH) > 0 AndAlso DD > 0 AndAlso HH > 0 Then
                        ARN(DD, HH) = 51
                    Else
                        ARN(DD, HH) = 0
                    End If
                Next HH
            Next DD
            ' A zero intLEN means the block length is taken from JUGYO(J) as the count of its
            ' intJnum entries equal to JNUM. Example: intJnum(1..3) = 1, 1, 2 with JNUM = 1 gives
            ' REN = 2.
            If REN = 0 Then
                For I As Integer = 1 To JUGYO(J).numMAX
                    If JNUM = JUGYO(J).intJnum(I) Then REN += 1
                Next
            End If
            ' From here REN is at least 1, so the covered-period walks in FCJTHR run at least
            ' once.
            If REN = 0 Then REN = 1
            ' Marks the cells the proposal occupies now with 62, starting at (intSDD, intSHH) and
            ' running REN periods along the same day. A negative day or period skips the marking.
            ' Example: intSDD = 2, intSHH = 3, REN = 2 sets ARN(2, 3) and ARN(2, 4). Several
            ' worker checks read 62 to exempt or count these cells, so the marking has to follow
            ' the reset.
            For I As Integer = 1 To REN
                If TenaTEIAN.intSDD >= 0 AndAlso TenaTEIAN.intSHH >= 0 Then
                    ARN(TenaTEIAN.intSDD, TenaTEIAN.intSHH + I - 1) = 62
                End If
            Next

            Dim JCLRN As Integer
            If gintOBIFLG > 0 Then fChkObi(TenaTEIAN, sTenaARI)
            ' JCLRN is a fresh local at 0, so the list is built whenever LL is not 0. Each
            ' gintOPTKam column OP holds up to three lesson indexes in rows 1 to 3, and only
            ' columns whose row 1 is positive are read. When LL is in any of the three rows, the
            ' other positive values are recorded as a pair: the first goes into OPTKAMABC and the
            ' second, or 0, into OPTKAMABC2.
            If gintABC = 1 Then
                If JCLRN <> LL Then
                    OPTKAMABCPO = 0
                    JCLRN = LL
                    For OP As Integer = 1 To gintOPTKamMAX
                        ' Example: a column holding 5, 7, 9 gives the pair 7 and 9 for LL = 5, the
                        ' pair 5 and 9 for LL = 7, and the pair 5 and 7 for LL = 9. A column
                        ' holding 5, 7, 0 gives 7 and 0 for LL = 5.
                        If gintOPTKam(1, OP) > 0 Then
                            If gintOPTKam(1, OP) = LL Then
                                If gintOPTKam(2, OP) > 0 Then
                                    OPTKAMABCPO += 1
                                    OPTKAMABC(OPTKAMABCPO) = gintOPTKam(2, OP)
                                    If gintOPTKam(3, OP) > 0 Then
                                        OPTKAMABC2(OPTKAMABCPO) = gintOPTKam(3, OP)
                                    Else
                                        OPTKAMABC2(OPTKAMABCPO) = 0
                                    End If
                                ElseIf gintOPTKam(3, OP) > 0 Then
                                    OPTKAMABCPO += 1
                                    OPTKAMABC(OPTKAMABCPO) = gintOPTKam(3, OP)
                                    OPTKAMABC2(OPTKAMABCPO) = 0
                                End If
                            ElseIf gintOPTKam(2, OP) = LL Then
                                If gintOPTKam(1, OP) > 0 Then
                                    OPTKAMABCPO += 1
                                    OPTKAMABC(OPTKAMABCPO) = gintOPTKam(1, OP)
                                    If gintOPTKam(3, OP) > 0 Then
                                        OPTKAMABC2(OPTKAMABCPO) = gintOPTKam(3, OP)
                                    Else
                                        OPTKAMABC2(OPTKAMABCPO) = 0
                                    End If
                                ElseIf gintOPTKam(2, OP) > 0 Then
                                    OPTKAMABCPO += 1
                                    OPTKAMABC(OPTKAMABCPO) = gintOPTKam(2, OP)
                                    OPTKAMABC2(OPTKAMABCPO) = 0
                                End If
                            ElseIf gintOPTKam(3, OP) = LL Then
                                If gintOPTKam(1, OP) > 0 Then
                                    OPTKAMABCPO += 1
                                    OPTKAMABC(OPTKAMABCPO) = gintOPTKam(1, OP)
                                    If gintOPTKam(2, OP) > 0 Then
                                        OPTKAMABC2(OPTKAMABCPO) = gintOPTKam(2, OP)
                                    Else
                                        OPTKAMABC2(OPTKAMABCPO) = 0
                                    End If
                                ElseIf gintOPTKam(2, OP) > 0 Then
                                    OPTKAMABCPO += 1
                                    OPTKAMABC(OPTKAMABCPO) = gintOPTKam(2, OP)
                                    OPTKAMABC2(OPTKAMABCPO) = 0
                                End If
                            End If
                            ' Collecting stops once 100 pairs are stored, which fills the last
                            ' slot of both arrays.
                            If OPTKAMABCPO = 100 Then Exit For
                        End If
                    Next OP
                End If
            End If
            Dim TenaS As TENAOSI.tblTEIAN = TenaTEIAN.Clones()
            ' Parallel.For runs iDD from 1 to gintDay, because its upper bound is exclusive, and
            ' returns only after every iteration has finished, so the count below sees the whole
            ' grid. ARN is captured by the lambda and passed ByRef, so all iterations write into
            ' the same array, each only in row iDD. Each iteration passes the result of its own
            ' TenaS.Clones() call.
            Dim PRESULT As ParallelLoopResult = Parallel.For(1, gintDay + 1, Sub(iDD) FCJTHR(TenaS.Clones(), iDD, REN, ARN, J, CC, RR, LL, TT, JNUM, KNUM, OPTKAMABCPO, OPTKAMABC, OPTKAMABC2))
            ' Counts the cells still 0 after the workers, and that count is the return value, so 0
            ' means no start remains. Example: 5 days of 6 periods with four cells left at 0 gives
            ' 4.
            intRC = 0
            For DD As Integer = 1 To gintDay
                For HH As Integer = 1 To gintHour
                    ' The global mask is applied again after the workers, because some of their
                    ' checks write without testing the code and can replace a 51. This pass
                    ' requires exactly 1 in gintMASK.iNM(0, 0) and in the cell, while the reset
                    ' accepted any positive value. Cells forced back to 51 here are never counted.
                    If gintMASK.iNM(0, 0) = 1 Then
                        If gintMASK.iNM(DD, HH) = 1 Then
                            ARN(DD, HH) = 51
                            Continue For
                        End If
                    End If
                    If ARN(DD, HH) = 0 Then intRC += 1
                Next HH
            Next DD
            ' On the parallel path this is the only assignment of sTenaARI.iNM made by fChkJ2.
            sTenaARI.iNM = ARN.Clone
        End If
        Return intRC
    End Function
    ''' <summary>
    ''' Fills row iDD of INM for one day by running, for every start period hh, a fixed sequence of
    ''' checks. The cell keeps 0 if none applies; otherwise it holds the code of the last check that
    ''' wrote. JJ, CC, RR, LL, TT, jnum and knum describe the JUGYO lesson being placed, jLen is its
    ''' length in periods, and iABCmax, IabcB and IabcC are the partner lists built by fChkJ2. Most
    ''' checks write only when the current code is in a listed set, so a code outside that set
    ''' survives them. A few write without testing.
    ''' </summary>
    Sub FCJTHR(ByVal TenaTeian As TENAOSI.tblTEIAN, ByVal iDD As Integer, ByVal jLen As Integer, ByRef INM(,) As Integer,
               ByVal JJ As Integer, ByVal CC As Integer, ByVal RR As Integer, ByVal LL As Integer, ByVal TT As Integer,
               ByVal jnum As Integer, ByVal knum As Integer, ByVal iABCmax As Integer, ByVal IabcB() As Integer, ByVal IabcC() As Integer)
        Dim i As Integer
        Dim y As Integer
        Dim yy As Integer
        Dim ii As Integer
        Dim SS As Integer
        Dim INTG As Integer
        Dim INDTMAX As Integer
        Dim IN62 As Boolean
        Dim dd As Integer
        Dim OPTMAX As Integer
        Dim JJS As Integer
        Dim BBN As Integer
        Dim BBX As Integer
        Dim zzh As Integer
        For hh As Integer = 1 To gintHour
            ' Walks the jLen periods the block would cover from hh. A check that ends this walk
            ' with Exit For keeps its code and skips the remaining covered periods, but every
            ' check after the walk still runs for this hh.
            For dd = 1 To jLen
                INTG = hh + dd - 1
                ' A block running past the last period cannot start here. Example: gintHour = 6,
                ' hh = 6, jLen = 2 reaches INTG = 7 on the second pass and sets 99.
                If INTG > gintHour Then
                    INM(iDD, hh) = 99 : Exit For
                End If
                ' IsThis62 is called with the start hh rather than INTG. Its result exempts the
                ' proposal's own placement from the adjacency rules below unless TenaLEVEL > 1.
                IN62 = TenaTeian.IsThis62(jLen, hh, iDD)
                ' A covered period whose gintKihon value is 0, 17 or 57, or whose
                ' Class_Renamed(CC) option is 0, rules out this start with 99.
                If gintKihon.iNM(iDD, INTG) = 0 OrElse gintKihon.iNM(iDD, INTG) = 17 OrElse gintKihon.iNM(iDD, INTG) = 57 OrElse Class_Renamed(CC).iOPT.iNM(iDD, INTG) = 0 Then INM(iDD, hh) = 99 : Exit For
                If INTG > gintHour Then INM(iDD, hh) = 99 : Exit For
                ' The lesson option sets 11 without leaving the loop, so a later period can still
                ' replace it. The teacher option ends the loop with 10. Both are read at each
                ' covered period.
                If Lesson(LL).iOPT.iNM(iDD, INTG) > 89 Then
                    INM(iDD, hh) = 11
                ElseIf Teach(TT).iOPT.iNM(iDD, INTG) > 89 Then
                    INM(iDD, hh) = 10 : Exit For
                End If
                ' With gintTCLSRen set, the period just before the block is checked for teacher TT
                ' already teaching class CC. A JUGYO entry of class CC there gives 38 unless the
                ' slot holds JJ with the same jnum. A Sentaku entry gives 38 when any of its CRLT
                ' rows pairs TT with CC. The look-back is skipped for hh = 1 and when hh - 1
                ' equals gintHiruyasumi; for example, with gintHiruyasumi = 4 a block starting at
                ' period 5 is not compared with period 4.
                If gintTCLSRen > 0 Then
                    If hh > 1 AndAlso hh - 1 <> gintHiruyasumi Then
                        If InTeach2020(TT).DDHH(iDD)(hh - 1).intNum(0) > 0 Then
                            If IN62 = False OrElse TenaLEVEL > 1 Then
                                ' intHOPT(1) is the kind of the slot's first entry. Kinds 10 to 13
                                ' and 20 to 23 are resolved through JUGYO(intNum(1)), and kinds 30
                                ' to 33 and 40 to 43 through Sentaku(intNum(1)). Unlisted kinds
                                ' leave the code unchanged.
                                Select Case InTeach2020(TT).DDHH(iDD)(hh - 1).intHOPT(1)
                                    Case 10, 11, 12, 13, 20, 21, 22, 23
                                        If JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(hh - 1).intNum(1))).CRLT(0).intC = CC Then
                                            If InTeach2020(TT).DDHH(iDD)(hh - 1).INumFind(CShort(JJ)) Then
                                                If InTeach2020(TT).DDHH(iDD)(hh - 1).JnumFind(jnum, 0) = False Then
                                                    INM(iDD, hh) = 38
                                                End If
                                            Else
                                                INM(iDD, hh) = 38
                                            End If
                                        End If
                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                        SS = InTeach2020(TT).DDHH(iDD)(hh - 1).intNum(1)
                                        INDTMAX = Sentaku(SS).intCRLTMAX
                                        For i = 1 To INDTMAX
                                            If Sentaku(SS).CRLT(i).intT = TT AndAlso Sentaku(SS).CRLT(i).intC = CC Then
                                                INM(iDD, hh) = 38 : Exit For
                                            End If
                                        Next
                                End Select
                            End If
                        End If
                    End If
                    ' The same test for the period right after the block. Because fChkJ2 stops
                    ' with 98 whenever jnum differs from knum, this index is hh + jLen for its
                    ' calls, and the outer test keeps it at or below gintHour. Example: hh = 2,
                    ' jLen = 2 checks period 4. A block ending at gintHiruyasumi is not compared
                    ' with the period after it.
                    If hh + jLen - 1 < gintHour Then
                        If hh + jLen + jnum - knum <> gintHiruyasumi + 1 Then
                            If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intNum(0) > 0 Then
                                If IN62 = False OrElse TenaLEVEL > 1 Then
                                    Select Case InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            If JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1))).CRLT(0).intC = CC Then
                                                If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).INumFind(CShort(JJ)) Then
                                                    If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).JnumFind(jnum, 0) = False Then
                                                        INM(iDD, hh) = 38
                                                    End If
                                                Else
                                                    INM(iDD, hh) = 38
                                                End If
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            SS = InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1)
                                            INDTMAX = Sentaku(SS).intCRLTMAX
                                            For i = 1 To INDTMAX
                                                If Sentaku(SS).CRLT(i).intT = TT AndAlso Sentaku(SS).CRLT(i).intC = CC Then
                                                    INM(iDD, hh) = 38 : Exit For
                                                End If
                                            Next
                                    End Select
                                End If
                            End If
                        End If
                    End If
                End If
                ' When the teacher already has entries in the covered period and none of them is
                ' JJ, kinds 20 to 23 or 40 to 43 set 25. Kinds 30 to 33 set 27 but keep an
                ' existing 42. Kinds 10 to 13 from another lesson change nothing here.
                If TT > 0 Then
                    Select Case INM(iDD, hh)
                        Case 0, 20, 22, 27, 42, 62, 63
                            If InTeach2020(TT).DDHH(iDD)(INTG).intNum(0) > 0 Then
                                If InTeach2020(TT).DDHH(iDD)(INTG).INumFind(JJ) = False Then
                                    Select Case InTeach2020(TT).DDHH(iDD)(INTG).intHOPT(1)
                                        Case 20, 21, 22, 23, 40, 41, 42, 43
                                            INM(iDD, hh) = 25
                                        Case 30, 31, 32, 33
                                            If INM(iDD, hh) <> 42 Then
                                                INM(iDD, hh) = 27
                                            End If
                                    End Select
                                ElseIf InTeach2020(TT).DDHH(iDD)(INTG).intHOPT(1) < 29 Then
                                    If INM(iDD, hh) <> 62 AndAlso INM(iDD, hh) <> 42 Then
                                        INM(iDD, hh) = 63
                                    End If
                                End If
                            End If
                    End Select
                End If
                ' With gintNoTndm set and a non-blank strZoku2 on Lesson(LL), an entry of class CC
                ' in the period before the block gives 42 when its lesson has the same strZoku2.
                ' For Sentaku entries, any CRLT row with class CC and a matching strZoku2 counts.
                ' The rule is dropped when the neighbouring cell is 62 or the start is the
                ' proposal's own, unless TenaLEVEL > 1. It never replaces a 62 start cell.
                If gintNoTndm > 0 AndAlso Lesson(LL).strZoku2.Trim <> "" Then
                    If hh > 1 AndAlso hh - 1 <> gintHiruyasumi Then
                        If InClass2020(CC).DDHH(iDD)(hh - 1).intNum(0) > 0 Then
                            If INM(iDD, hh - 1) <> 62 OrElse TenaLEVEL > 1 Then
                                Select Case InClass2020(CC).DDHH(iDD)(hh - 1).intHOPT(1)
                                    Case 10, 11, 12, 13, 20, 21, 22, 23
                                        If Lesson(JUGYO(CInt(InClass2020(CC).DDHH(iDD)(hh - 1).intNum(1))).CRLT(0).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                            If IN62 = False OrElse TenaLEVEL > 1 Then
                                                If INM(iDD, hh) <> 62 Then
                                                    INM(iDD, hh) = 42
                                                End If
                                            End If
                                        End If
                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                        SS = InClass2020(CC).DDHH(iDD)(hh - 1).intNum(1)
                                        INDTMAX = Sentaku(SS).intCRLTMAX
                                        For i = 1 To INDTMAX
                                            If Sentaku(SS).CRLT(i).intC = CC Then
                                                If Lesson(Sentaku(SS).CRLT(i).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                    If IN62 = False OrElse TenaLEVEL > 1 Then
                                                        If INM(iDD, hh) <> 62 Then
                                                            INM(iDD, hh) = 42 : Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                End Select
                            End If
                        End If
                    End If
                    ' The same comparison for the period after the block, at the index used by the
                    ' teacher look-ahead. Only the neighbour cell's 62 code exempts it; IsThis62
                    ' is not consulted on this side.
                    If hh + jLen - 1 < gintHour Then
                        If hh + jLen + jnum - knum <> gintHiruyasumi + 1 Then
                            If InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intNum(0) > 0 Then
                                If INM(iDD, hh + jLen + jnum - knum) <> 62 OrElse TenaLEVEL > 1 Then
                                    Select Case InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            If Lesson(JUGYO(CInt(InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1))).CRLT(0).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                If INM(iDD, hh + jLen + jnum - knum) <> 62 OrElse TenaLEVEL > 1 Then
                                                    If INM(iDD, hh) <> 62 Then
                                                        INM(iDD, hh) = 42
                                                    End If
                                                End If
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            SS = InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1)
                                            INDTMAX = Sentaku(SS).intCRLTMAX
                                            For i = 1 To INDTMAX
                                                If Sentaku(SS).CRLT(i).intC = CC Then
                                                    If Lesson(Sentaku(SS).CRLT(i).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                        If INM(iDD, hh + jLen + jnum - knum) <> 62 OrElse TenaLEVEL > 1 Then
                                                            If INM(iDD, hh) <> 62 Then
                                                                INM(iDD, hh) = 42 : Exit For
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                    End Select
                                End If
                            End If
                        End If
                    End If
                End If
                ' Class occupancy: when class CC already has entries in the covered period,
                ' fTeachMASKCheck on the first entry decides 52. Otherwise kinds 20 to 23 or 40 to
                ' 43 give 25, kinds 30 to 33 give 27, and kinds 10 to 13 leave the code.
                Select Case INM(iDD, hh)
                    Case 0, 20, 22, 24, 27, 62, 63
                        If InClass2020(CC).DDHH(iDD)(INTG).intNum(0) > 0 Then
                            If fTeachMASKCheck(CInt(InClass2020(CC).DDHH(iDD)(INTG).intNum(1)), InClass2020(CC).DDHH(iDD)(INTG).intHOPT(1), 0) Then
                                INM(iDD, hh) = 52
                            Else
                                Select Case InClass2020(CC).DDHH(iDD)(INTG).intHOPT(1)
                                    Case 20, 21, 22, 23, 40, 41, 42, 43
                                        INM(iDD, hh) = 25
                                    Case 30, 31, 32, 33
                                        INM(iDD, hh) = 27
                                End Select
                            End If
                        End If
                End Select
                ' Room test, run only when RR > 0. A room slot already holding at least
                ' Room(RR).intLEN entries gives 21, unless the room slot contains both the number
                ' and the kind of the class slot's first entry at this period.
                If RR > 0 Then
                    Select Case INM(iDD, hh)
                        Case 0, 20, 22, 24, 27, 62, 63
                            If InRoom2020(RR).DDHH(iDD)(INTG).INumFind(InClass2020(CC).DDHH(iDD)(INTG).intNum(1)) = False OrElse InRoom2020(RR).DDHH(iDD)(INTG).HOPTFind(InClass2020(CC).DDHH(iDD)(INTG).intHOPT(1), 0) = False Then
                                If InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) <> 0 Then
                                    If InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) >= Room(RR).intLEN Then
                                        INM(iDD, hh) = 21
                                    End If
                                End If
                            End If
                            ' With gintOSIDASIRoom = 1, a room conflict is recoded from HOPTsafe
                            ' on the room slot: False gives 25 and True gives 24.
                            If INM(iDD, hh) = 21 Then
                                If gintOSIDASIRoom = 1 Then
                                    Select Case InRoom2020(RR).DDHH(iDD)(INTG).HOPTsafe()
                                        Case False
                                            INM(iDD, hh) = 25
                                        Case True
                                            INM(iDD, hh) = 24
                                    End Select
                                End If
                            End If
                            ' A room option of 0 at the covered period sets 21 whatever the room
                            ' result before it, replacing 24 or 25 as well.
                            If Room(RR).iOPT.iNM(iDD, INTG) = 0 Then
                                INM(iDD, hh) = 21
                            End If
                    End Select
                End If
            Next
            ' For a JUGYO entry with numMAX = 2, a result of 37 from fLLDaysRun sets 37 on hh over
            ' any earlier code. A result of 0, or any other value, leaves the code.
            If Jugyo(JJ).numMAX = 2 Then
                Select Case fLLDaysRun(LL, CC, iDD, jnum, TenaTeian.intNum, TenaTeian.intSJ)
                    Case 0
                    Case 37
                        INM(iDD, hh) = 37
                End Select
            End If
            ' With gintONAJI set, lessons with int2PerDay = 1 are judged by fLLPerDaysJ. A result
            ' of 30 or 36 turns a start coded 0, 20, 21, 22, 24, 27 or 63 into 36. Every other
            ' result, 23 included, changes nothing.
            If gintONAJI > 0 Then
                If Lesson(LL).int2PerDay = 1 Then
                    Select Case fLLPerDaysJ(JJ, LL, CC, iDD, hh, jnum, 0)
                        Case 0
                        Case 23

                        Case 30, 36
                            Select Case INM(iDD, hh)
                                Case 0, 20, 21, 22, 24, 27, 63
                                    INM(iDD, hh) = 36
                                Case 23

                                Case 25

                                Case 26

                            End Select
                    End Select

                Else
                    ' Otherwise, while the start is open, every period of the day is scanned for
                    ' an existing entry of lesson LL in class CC. A JUGYO entry counts unless it
                    ' is this JJ with the same jnum. A Sentaku entry counts only when gintONAJIJS
                    ' = 0 and one of its CRLT rows has lesson LL with ○ at the character given by
                    ' the entry's intJnum. The period holding the match gets 30 if its code is in
                    ' the list, which here also admits 10 and 25.
                    Select Case INM(iDD, hh)
                        Case 0, 20, 21, 22, 24, 27, 42, 63
                            For bb As Integer = 1 To gintHour
                                If InClass2020(CC).DDHH(iDD)(bb).intNum(0) > 0 Then
                                    For i = 1 To CInt(InClass2020(CC).DDHH(iDD)(bb).intNum(0))
                                        If CInt(InClass2020(CC).DDHH(iDD)(bb).intHOPT(i)) < 29 Then
                                            If JUGYO(CInt(InClass2020(CC).DDHH(iDD)(bb).intNum(i))).CRLT(0).intL = LL Then
                                                If InClass2020(CC).DDHH(iDD)(bb).intNum(i) <> JJ OrElse InClass2020(CC).DDHH(iDD)(bb).intJnum(i) <> jnum Then
                                                    Select Case INM(iDD, bb)
                                                        Case 0, 10, 20, 21, 22, 24, 25, 27, 42, 63
                                                            INM(iDD, bb) = 30 : GoTo NEXTBB
                                                    End Select
                                                End If
                                            End If
                                        Else
                                            If gintONAJIJS = 0 Then
                                                SS = InClass2020(CC).DDHH(iDD)(bb).intNum(i)
                                                INDTMAX = Sentaku(CInt(InClass2020(CC).DDHH(iDD)(bb).intNum(i))).intCRLTMAX
                                                For y = 1 To INDTMAX
                                                    If Sentaku(SS).CRLT(y).intL = LL Then
                                                        If Mid(Sentaku(SS).CRLT(y).jFlg, CInt(InClass2020(CC).DDHH(iDD)(bb).intJnum(i)), 1) = "○" Then
                                                            Select Case INM(iDD, bb)
                                                                Case 0, 10, 20, 21, 22, 24, 25, 27, 42, 63
                                                                    INM(iDD, bb) = 30 : Exit For
                                                            End Select
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                        If INM(iDD, bb) = 30 Then Exit For
                                    Next
                                End If
NEXTBB:
                                ' Once a period of the day holds 30, every cell of the day coded
                                ' 0, 10, 20, 21, 22, 24, 27, 42 or 63 becomes 30, including hh,
                                ' and the scan stops. Cells coded 62 are not in that list and keep
                                ' their code.
                                If INM(iDD, bb) = 30 Then
                                    For ii = 1 To gintHour
                                        Select Case INM(iDD, ii)
                                            Case 0, 10, 20, 21, 22, 24, 27, 42, 63
                                                INM(iDD, ii) = 30
                                        End Select
                                    Next
                                    Exit For
                                End If
                            Next
                    End Select
                End If
            End If
            ' gintABC rule: while the start is open and partner pairs exist, each period outside
            ' the block is searched for an entry of class CC whose lesson is IabcB(ii) or
            ' IabcC(ii). Example: with the pair 7 and 9 and a JUGYO entry of lesson 9 at period 1,
            ' period 1 gets 31. The spread below then turns the day's cells with listed codes into
            ' 31, hh among them.
            If gintABC = 1 Then
                Select Case INM(iDD, hh)
                    Case 0, 20, 21, 22, 24, 27, 42, 63
                        If iABCmax > 0 Then
                            For bb As Integer = 1 To gintHour
                                For ii = 1 To iABCmax
                                    If InClass2020(CC).DDHH(iDD)(bb).intNum(0) > 0 AndAlso (bb < hh OrElse bb > hh + jLen - 1) Then
                                        For i = 1 To CInt(InClass2020(CC).DDHH(iDD)(bb).intNum(0))
                                            SS = CInt(InClass2020(CC).DDHH(iDD)(bb).intNum(i))
                                            Select Case InClass2020(CC).DDHH(iDD)(bb).intHOPT(i)
                                                Case 10, 11, 12, 13, 20, 21, 22, 23
                                                    yy = JUGYO(SS).CRLT(0).intL
                                                    If yy = IabcB(ii) OrElse yy = IabcC(ii) Then
                                                        INM(iDD, bb) = 31
                                                        GoTo NEXTBB31
                                                    End If
                                                Case 30, 31, 32, 33
                                                    INDTMAX = Sentaku(SS).intCRLTMAX
                                                    For y = 1 To INDTMAX
                                                        yy = Sentaku(SS).CRLT(y).intL
                                                        If yy = IabcB(ii) OrElse yy = IabcC(ii) Then
                                                            INM(iDD, bb) = 31 : Exit For
                                                        End If
                                                    Next
                                                Case 40, 41, 42, 43
                                                    INDTMAX = Sentaku(SS).intCRLTMAX
                                                    For y = 1 To INDTMAX
                                                        yy = Sentaku(SS).CRLT(y).intL
                                                        If yy = IabcB(ii) OrElse yy = IabcC(ii) Then
                                                            INM(iDD, bb) = 31 : Exit For
                                                        End If
                                                    Next
                                                ' Entry kinds outside the listed ranges move on to
                                                ' the slot's next entry.
                                                Case Else
                                                    Continue For
                                            End Select
                                        Next
NEXTBB31:
                                    End If
                                    ' A 31 ends the search for this hh. It is copied to cells
                                    ' coded 0, 20, 22, 24, 27, 42 or 63, and then both the partner
                                    ' loop and the period loop exit. This spread list omits 21,
                                    ' which the check that started the search accepts.
                                    If INM(iDD, bb) = 31 Then
                                        For i = 1 To gintHour
                                            Select Case INM(iDD, i)
                                                Case 0, 20, 22, 24, 27, 42, 63
                                                    INM(iDD, i) = 31
                                            End Select
                                        Next
                                        Exit For
                                    End If
                                Next
                                If INM(iDD, bb) = 31 Then Exit For
                            Next
                        End If
                End Select
            End If
            ' Daily limit for the teacher: Teach(TT).optMAX, or gintOPTMAX when the teacher's own
            ' value is 0 or less.
            OPTMAX = Teach(TT).optMAX
            If OPTMAX <= 0 Then OPTMAX = gintOPTMAX
            ' Codes other than 0, 20, 21, 22, 24, 27, 62 and 63 jump to NEXTCC, so 42 jumps too.
            ' The jump skips the load, capacity, run, free-period and same-class teacher checks,
            ' leaving only the option test on the start period.
            Select Case INM(iDD, hh)
                Case 0, 20, 21, 22, 24, 27, 62, 63
                Case Else
                    GoTo NEXTCC
            End Select
            If TT > 0 Then
                ' Applies to teachers whose strZoku5 is not 非常勤, with a limit set and LL a
                ' counting lesson. yy counts the teacher's occupied periods outside the block
                ' whose lesson has intNOCount = 0. A slot whose first entry is this same JJ with
                ' jnum is left out. For a Sentaku slot the lesson comes from the first CRLT row
                ' taught by TT.
                If Teach(TT).strZoku5 <> "非常勤" AndAlso OPTMAX > 0 AndAlso Lesson(LL).intNOCount = 0 Then
                    yy = 0
                    For bb As Integer = 1 To gintHour
                        If InTeach2020(TT).DDHH(iDD)(bb).intNum(0) > 0 Then
                            If bb < hh OrElse bb > hh + jLen - 1 Then
                                If InTeach2020(TT).DDHH(iDD)(bb).intHOPT(1) < 29 Then
                                    JJS = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))).CRLT(0).intL
                                Else
                                    SS = CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))
                                    INDTMAX = Sentaku(SS).intCRLTMAX
                                    For i = 1 To INDTMAX
                                        If Sentaku(SS).CRLT(i).intT = TT Then
                                            JJS = Sentaku(SS).CRLT(i).intL : Exit For
                                        End If
                                    Next
                                End If
                                If Lesson(JJS).intNOCount = 0 Then
                                    If InTeach2020(TT).DDHH(iDD)(bb).intHOPT(1) >= 29 OrElse InTeach2020(TT).DDHH(iDD)(bb).intNum(1) <> JJ OrElse InTeach2020(TT).DDHH(iDD)(bb).intJnum(1) <> jnum Then
                                        yy += 1
                                    End If
                                End If
                            ElseIf bb >= hh AndAlso bb <= hh + jLen - 1 Then
                                bb = bb
                            End If
                        End If
                    Next
                    ' Example: OPTMAX = 5, yy = 4 and jLen = 2 give 6 > 5, so the start becomes
                    ' 32. yy = 3 gives 5, which passes.
                    If yy + jLen > OPTMAX Then
                        Select Case INM(iDD, hh)
                            Case 0, 20, 21, 22, 24, 27, 42, 62, 63
                                INM(iDD, hh) = 32
                        End Select
                    End If
                End If
            End If
            ' Capacity pass, run only while the code is not above 0. The first covered period
            ' where class CC holds at least Class_Renamed(CC).intLEN entries gives 20. Otherwise,
            ' teacher TT holding at least Teach(TT).intLEN gives 22. Otherwise, a non-empty room
            ' holding at least Room(RR).intLEN gives 21. The tests run in that order, and the
            ' first hit ends the pass.
            For dd = 1 To jLen
                INTG = hh + dd - 1
                If INTG > gintHour Then
                    Exit For
                End If
                If INM(iDD, hh) <= 0 Then
                    If InClass2020(CC).DDHH(iDD)(INTG).intNum(0) >= Class_Renamed(CC).intLEN Then
                        INM(iDD, hh) = 20 : Exit For
                    End If
                    If InTeach2020(TT).DDHH(iDD)(INTG).intNum(0) >= Teach(TT).intLEN AndAlso TT > 0 Then
                        INM(iDD, hh) = 22 : Exit For
                    End If
                    If InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) >= Room(RR).intLEN AndAlso RR > 0 AndAlso InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) <> 0 Then
                        INM(iDD, hh) = 21
                        ' Here the room result is recoded from HOPTsafe without consulting
                        ' gintOSIDASIRoom, so a full room ends as 25 or 24.
                        Select Case InRoom2020(RR).DDHH(iDD)(INTG).HOPTsafe()
                            Case False
                                INM(iDD, hh) = 25
                            Case True
                                INM(iDD, hh) = 24
                        End Select
                    End If
                End If
            Next
            If jLen = 0 Then jLen = 1
            ' Consecutive-period rule for teachers whose optRENZOK is 0, when gintOPTREN > 0 and
            ' LL is a counting lesson. yy adds up the teacher's run through the block: jLen for
            ' the start, plus 1 for each neighbouring occupied period whose lesson has intNOCount
            ' = 0. A run longer than gintOPTREN gives 33.
            If TT > 0 Then
                If Teach(TT).optRENZOK = 0 AndAlso gintOPTREN > 0 AndAlso Lesson(LL).intNOCount = 0 Then

                    If gintOBIFLG <= 0 Then
                        Select Case INM(iDD, hh)
                            Case 0, 20, 21, 22, 24, 27, 42, 63
                                yy = 0
                                BBN = hh : BBX = hh + jLen - 1
                                If hh > 0 Then
                                    ' Walks back from hh, and the start itself is taken even with
                                    ' no teacher entry. The walk stops at the first empty period,
                                    ' at a lesson whose intNOCount is not 0, or at the TEACHTeNA
                                    ' cell when TeachTeNaMode = 2 and gintSIKO = 1.
                                    For bb As Integer = hh To 1 Step -1
                                        If InTeach2020(TT).DDHH(iDD)(bb).intNum(0) > 0 OrElse bb = hh Then
                                            If InTeach2020(TT).DDHH(iDD)(bb).intHOPT(1) < 29 Then
                                                JJS = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))).CRLT(0).intL
                                            Else
                                                SS = CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))
                                                INDTMAX = Sentaku(SS).intCRLTMAX
                                                For i = 1 To INDTMAX
                                                    If Sentaku(SS).CRLT(i).intT = TT Then
                                                        JJS = Sentaku(SS).CRLT(i).intL : Exit For
                                                    End If
                                                Next
                                            End If
                                            If Lesson(JJS).intNOCount = 0 Then
                                                If TeachTeNaMode = 2 And gintSIKO = 1 And TEACHTeNA.intSDD = iDD And TEACHTeNA.intSHH = bb Then
                                                    Exit For
                                                Else
                                                    If bb = hh Then
                                                        yy += jLen
                                                    Else
                                                        yy += 1
                                                    End If
                                                End If
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                        BBN = bb
                                        ' With gintOPTRENBRK = 0 and a start after gintHiruyasumi,
                                        ' the walk stops once it has counted period gintHiruyasumi
                                        ' + 1, so periods up to gintHiruyasumi are not joined to
                                        ' the run.
                                        If gintOPTRENBRK = 0 AndAlso hh > gintHiruyasumi AndAlso bb = gintHiruyasumi + 1 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' A block spanning the gintHiruyasumi boundary (hh <=
                                ' gintHiruyasumi < hh + jLen) is judged twice. The backward count
                                ' is compared with gintOPTREN here and then reset, and the forward
                                ' count from after the block is compared at the end.
                                If gintOPTRENBRK = 0 AndAlso hh <= gintHiruyasumi AndAlso hh + jLen > gintHiruyasumi Then
                                    If yy > gintOPTREN AndAlso gintOPTREN > 0 Then
                                        INM(iDD, hh) = 33
                                    End If
                                    yy = 0
                                End If
                                ' Walks forward from the period after the block with the same stop
                                ' rules, testing the TEACHTeNA cell before the lesson. With
                                ' gintOPTRENBRK = 0 and hh <= gintHiruyasumi, it stops once it has
                                ' counted period gintHiruyasumi.
                                If hh + jLen <= gintHour Then
                                    For bb As Integer = hh + jLen To gintHour
                                        If InTeach2020(TT).DDHH(iDD)(bb).intNum(0) > 0 Then
                                            If InTeach2020(TT).DDHH(iDD)(bb).intHOPT(1) < 29 Then
                                                JJS = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))).CRLT(0).intL
                                            Else
                                                SS = CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))
                                                INDTMAX = Sentaku(SS).intCRLTMAX
                                                For i = 1 To INDTMAX
                                                    If Sentaku(SS).CRLT(i).intT = TT Then
                                                        JJS = Sentaku(SS).CRLT(i).intL : Exit For
                                                    End If
                                                Next
                                            End If
                                            If TeachTeNaMode = 2 And gintSIKO = 1 And TEACHTeNA.intSDD = iDD And TEACHTeNA.intSHH = bb Then
                                                Exit For
                                            Else
                                                If Lesson(JJS).intNOCount = 0 Then
                                                    yy += 1
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            Exit For
                                        End If
                                        BBX = bb
                                        If gintOPTRENBRK = 0 AndAlso hh <= gintHiruyasumi AndAlso bb = gintHiruyasumi Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' Example: gintOPTREN = 3, gintHiruyasumi = 4, teacher busy at
                                ' periods 1, 2 and 4 with counting lessons, hh = 3, jLen = 1.
                                ' Backward: 1 for hh, then periods 2 and 1 bring it to 3. Forward:
                                ' period 4 brings it to 4 and ends the walk at the boundary. 4 > 3
                                ' gives 33.
                                If yy > gintOPTREN AndAlso gintOPTREN > 0 Then
                                    INM(iDD, hh) = 33
                                End If
                        End Select

                    Else

                        ' With gintOBIFLG > 0 the run is followed across days. From the block's
                        ' last period it steps forward up to gintOPTREN - jLen + 1 usable periods,
                        ' passing from the last period to period 1 of the next day and from the
                        ' last day to day 1. It skips cells whose gintKihon value is 0, 17 or 57.
                        ' Example: gintHour = 6, hh = 5, jLen = 2 starts at period 1 of day iDD +
                        ' 1.
                        yy = jLen
                        BBN = hh + jLen - 1 : BBX = iDD
                        For bb As Integer = 1 To gintOPTREN - jLen + 1
                            BBN += 1
                            If BBN > gintHour Then BBN = 1 : BBX += 1 : If BBX > gintDay Then BBX = 1
                            Do While gintKihon.iNM(BBX, BBN) = 0 OrElse gintKihon.iNM(BBX, BBN) = 17 OrElse gintKihon.iNM(BBX, BBN) = 57
                                BBN += 1
                                If BBN > gintHour Then BBN = 1 : BBX += 1 : If BBX > gintDay Then BBX = 1
                            Loop
                            ' Each reached period adds 1 while the teacher is busy there with a
                            ' counting lesson. A 62 cell adds 1 only when TenaLEVEL > 1 or its
                            ' intKnum(1) differs from knum; otherwise the walk stops. The walk
                            ' also stops at an empty teacher slot or at a lesson whose intNOCount
                            ' is not 0. These reads of INM can reach other days' rows.
                            If InTeach2020(TT).DDHH(BBX)(BBN).intNum(0) > 0 OrElse (BBN = hh AndAlso BBX = iDD) Then
                                If InTeach2020(TT).DDHH(BBX)(BBN).intHOPT(1) < 29 Then
                                    JJS = JUGYO(CInt(InTeach2020(TT).DDHH(BBX)(BBN).intNum(1))).CRLT(0).intL
                                Else
                                    SS = CInt(InTeach2020(TT).DDHH(BBX)(BBN).intNum(1))
                                    INDTMAX = Sentaku(SS).intCRLTMAX
                                    For i = 1 To INDTMAX
                                        If Sentaku(SS).CRLT(i).intT = TT Then
                                            JJS = Sentaku(SS).CRLT(i).intL : Exit For
                                        End If
                                    Next
                                End If
                                If Lesson(JJS).intNOCount = 0 Then
                                    If INM(BBX, BBN) = 62 Then
                                        If TenaLEVEL > 1 Then
                                            yy += 1
                                        ElseIf InTeach2020(TT).DDHH(BBX)(BBN).intKnum(1) <> knum Then
                                            yy += 1
                                        Else
                                            Exit For
                                        End If
                                    ElseIf BBN = hh AndAlso BBX = iDD Then
                                        yy += jLen
                                    ElseIf INM(BBX, BBN) = 62 AndAlso InTeach2020(TT).DDHH(BBX)(BBN).intNum(1) = JJ Then
                                        Exit For
                                    Else
                                        yy += 1
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        ' The same walk backward from hh, passing from period 1 to the last period
                        ' of the previous day and from day 1 to the last day. Both walks add into
                        ' the one total, which started at jLen.
                        BBN = hh : BBX = iDD
                        For bb As Integer = 1 To gintOPTREN - jLen + 1
                            BBN -= 1
                            If BBN < 1 Then BBN = gintHour : BBX -= 1 : If BBX < 1 Then BBX = gintDay
                            Do While gintKihon.iNM(BBX, BBN) = 0 OrElse gintKihon.iNM(BBX, BBN) = 17 OrElse gintKihon.iNM(BBX, BBN) = 57
                                BBN -= 1
                                If BBN < 1 Then BBN = gintHour : BBX -= 1 : If BBX < 1 Then BBX = gintDay
                            Loop
                            If InTeach2020(TT).DDHH(BBX)(BBN).intNum(0) > 0 OrElse (BBN = hh AndAlso BBX = iDD) Then
                                If InTeach2020(TT).DDHH(BBX)(BBN).intHOPT(1) < 29 Then
                                    JJS = JUGYO(CInt(InTeach2020(TT).DDHH(BBX)(BBN).intNum(1))).CRLT(0).intL
                                Else
                                    SS = CInt(InTeach2020(TT).DDHH(BBX)(BBN).intNum(1))
                                    INDTMAX = Sentaku(SS).intCRLTMAX
                                    For i = 1 To INDTMAX
                                        If Sentaku(SS).CRLT(i).intT = TT Then
                                            JJS = Sentaku(SS).CRLT(i).intL : Exit For
                                        End If
                                    Next
                                End If
                                If Lesson(JJS).intNOCount = 0 Then
                                    If INM(BBX, BBN) = 62 Then
                                        If TenaLEVEL > 1 Then
                                            yy += 1
                                        ElseIf InTeach2020(TT).DDHH(BBX)(BBN).intKnum(1) <> knum Then
                                            yy += 1
                                        Else
                                            Exit For
                                        End If
                                    ElseIf BBN = hh AndAlso BBX = iDD Then
                                        yy += jLen
                                    ElseIf INM(BBX, BBN) = 62 AndAlso InTeach2020(TT).DDHH(BBX)(BBN).intNum(1) = JJ Then
                                        Exit For
                                    Else
                                        yy += 1
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        If yy > gintOPTREN AndAlso gintOPTREN > 0 Then
                            INM(iDD, hh) = 33
                        End If
                    End If

                End If
                ' Free-period rule, applied when the global gintOPT1JKN is set and the teacher's
                ' opt1JKN is 0, or when the teacher has its own optNJKN. yy counts the day's
                ' periods outside the block that qualify under the tests below. zzh counts the
                ' ones at or before gintHiruyasumi, or at or before period 4 when gintHiruyasumi
                ' is 0 or less.
                If (gintOPT1JKN > 0 AndAlso Teach(TT).opt1JKN = 0) OrElse Teach(TT).optNJKN > 0 Then
                    If Lesson(LL).intNOCount = 0 Then
                        yy = 0
                        zzh = 0
                        For bb As Integer = 1 To gintHour
                            ' The block's periods are left out: hh, hh + 1 when jLen is 2, and hh
                            ' + 1 and hh + 2 when jLen is 3. AndAlso binds tighter than OrElse, so
                            ' each pair forms one condition.
                            If bb = hh OrElse bb = hh + 1 AndAlso jLen = 2 OrElse bb = hh + 1 AndAlso jLen = 3 OrElse bb = hh + 2 AndAlso jLen = 3 Then
                            Else
                                If bb <> hh AndAlso INM(iDD, bb) <> 62 Then
                                    ' An empty teacher slot counts when the teacher's option there
                                    ' is positive and either below 89 or allowed by gintOPT1JKI =
                                    ' 1 or the teacher's opt1JKin = 1. Any other slot outside a 62
                                    ' cell counts only when the lesson found in it has intNOCount
                                    ' = 1.
                                    If InTeach2020(TT).DDHH(iDD)(bb).intNum(0) = 0 AndAlso Teach(TT).iOPT.iNM(iDD, bb) > 0 Then
                                        If Teach(TT).iOPT.iNM(iDD, bb) < 89 OrElse gintOPT1JKI = 1 OrElse Teach(TT).opt1JKin = 1 Then
                                            yy += 1
                                            If bb <= gintHiruyasumi OrElse (bb <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                                        End If
                                    Else
                                        If InTeach2020(TT).DDHH(iDD)(bb).intHOPT(1) < 29 Then
                                            JJS = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))).CRLT(0).intL
                                        Else
                                            SS = CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))
                                            INDTMAX = Sentaku(SS).intCRLTMAX
                                            For i = 1 To INDTMAX
                                                If Sentaku(SS).CRLT(i).intT = TT Then
                                                    JJS = Sentaku(SS).CRLT(i).intL : Exit For
                                                End If
                                            Next
                                        End If
                                        If Lesson(JJS).intNOCount = 1 Then
                                            yy += 1
                                            If bb <= gintHiruyasumi OrElse (bb <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                                        End If
                                    End If
                                Else
                                    ' Cells coded 62, where the proposal sits now, count when the
                                    ' teacher slot there is empty, or whenever TeachTeNaMode = 2.
                                    If InTeach2020(TT).DDHH(iDD)(bb).intNum(0) = 0 AndAlso INM(iDD, bb) = 62 Then
                                        yy += 1
                                        If bb <= gintHiruyasumi OrElse (bb <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                                    Else
                                        If TeachTeNaMode = 2 AndAlso INM(iDD, bb) = 62 Then
                                            yy += 1
                                            If bb <= gintHiruyasumi OrElse (bb <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The teacher's own optNJKN takes precedence over the global gintOPT1JKN.
                        ' Too few counted periods turns a start coded 0, 20, 21, 22, 24, 25, 27 or
                        ' 33 into 35. Example: gintOPT1JKN = 2 gives 35 for yy = 1 (since 1 <= 1)
                        ' and leaves the code for yy = 2.
                        If gintOPT1JKN > 0 AndAlso Teach(TT).opt1JKN = 0 AndAlso Teach(TT).optNJKN <= 0 Then
                            If yy <= gintOPT1JKN - 1 Then
                                Select Case INM(iDD, hh)
                                    Case 0, 20, 21, 22, 24, 25, 27, 33
                                        INM(iDD, hh) = 35
                                End Select
                            End If
                        ElseIf Teach(TT).optNJKN > 0 Then
                            If yy <= Teach(TT).optNJKN - 1 Then
                                Select Case INM(iDD, hh)
                                    Case 0, 20, 21, 22, 24, 25, 27, 33
                                        INM(iDD, hh) = 35
                                End Select
                            End If
                        End If
                        ' With gintOPTGOZEN or the teacher's optGOZEN set and no counted period at
                        ' or before the boundary, 35 is set over any code. This happens only in
                        ' the global case, gintOPT1JKN > 0 with opt1JKN <= 0.
                        If gintOPTGOZEN > 0 OrElse Teach(TT).optGOZEN > 0 Then
                            If zzh = 0 Then
                                If gintOPT1JKN > 0 AndAlso Teach(TT).opt1JKN <= 0 Then INM(iDD, hh) = 35
                            End If
                        End If
                    End If
                End If
            End If
            ' For a teacher with optONAJ = 1 and a counting lesson LL, the start gets 39 whatever
            ' its code when the teacher already teaches class CC in another period of the day with
            ' a lesson whose intNOCount is not 1. Periods coded 62 are ignored unless TenaLEVEL >
            ' 1.
            If Teach(TT).optONAJ = 1 AndAlso Lesson(LL).intNOCount = 0 Then
                For bb As Integer = 1 To gintHour
                    If bb <> hh AndAlso InTeach2020(TT).DDHH(iDD)(bb).intNum(0) > 0 Then
                        If INM(iDD, bb) <> 62 OrElse TenaLEVEL > 1 Then
                            If InTeach2020(TT).DDHH(iDD)(bb).intHOPT(1) < 29 Then
                                If CC = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))).CRLT(0).intC Then
                                    If Lesson(JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(bb).intNum(1))).CRLT(0).intL).intNOCount <> 1 Then
                                        INM(iDD, hh) = 39
                                    End If
                                End If
                            Else
                                SS = InTeach2020(TT).DDHH(iDD)(bb).intNum(1)
                                INDTMAX = Sentaku(SS).intCRLTMAX
                                For i = 1 To INDTMAX
                                    If Sentaku(SS).CRLT(i).intT = TT Then
                                        If CC = Sentaku(SS).CRLT(i).intC Then
                                            If Lesson(Sentaku(SS).CRLT(i).intL).intNOCount <> 1 Then
                                                INM(iDD, hh) = 39 : Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
NEXTCC:
            ' Final step for every hh, also reached by the jump above. An open start (0, 20, 21,
            ' 22, 24, 27, 42 or 63) becomes 11 when the lesson's option at the start period
            ' exceeds 89, or 10 when the teacher's does. Only hh itself is read here; the other
            ' covered periods were tested in the walk.
            Select Case INM(iDD, hh)
                Case 0, 20, 21, 22, 24, 27, 42, 63
                    If Lesson(LL).iOPT.iNM(iDD, hh) > 89 Then
                        INM(iDD, hh) = 11
                    ElseIf Teach(TT).iOPT.iNM(iDD, hh) > 89 Then
                        INM(iDD, hh) = 10
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Sentaku counterpart of fChkJ2: returns the number of start cells left at 0 for the Sentaku
    ''' proposal and assigns the grid back to sTenaARI.iNM, or returns fChkS's result. Each CRLT row
    ''' that takes part in the proposal's periods runs its own FCSTHR pass over all days on the same
    ''' grid, one row after another. A cell closed for one row keeps its code for later rows
    ''' wherever their checks test the code before writing.
    ''' </summary>
    Function fChkS2(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As Define.tbl1416) As Integer
        Dim intRC As Integer
        Dim JCLRN2 As Integer
        ' Unlike fChkJ2, the calls do not alternate. With 4 or fewer cores and fewer cores than
        ' days, or with gintOBIFLG > 0, every call goes to fChkS. Example: 4 cores and 5 days use
        ' fChkS, while 8 cores use the parallel path.
        If (gintCores <= 4 AndAlso gintCores < gintDAY) OrElse gintOBIFLG > 0 Then
            intRC = fChkS(TenaTEIAN, sTenaARI)
            GoTo EXITRC
        End If
        Dim OPTKAMABC(100) As Integer
        Dim OPTKAMABC2(100) As Integer
        Dim OPTKAMABCPO As Integer
        Dim ARN(12, 16) As Integer
        ' Local copy of the caller's grid, which reaches sTenaARI only through the assignment
        ' after all rows have run.
        ARN = sTenaARI.iNM.Clone

        Dim J As Integer = TenaTEIAN.intNum
        Dim JNUM As Integer = TenaTEIAN.intJnum
        Dim KNUM As Integer = TenaTEIAN.intKnum
        Dim REN As Integer = TenaTEIAN.intLEN

        ' The same reset as in fChkJ2, done once before any row, so the codes from all rows
        ' accumulate on top of it.
        For DD As Integer = 1 To gintDay 'AI標準処置---------------------
            For HH As Integer = 1 To gintHour 'AI標準処置---------------------
                If gintMASK.iNM(0, 0) > 0 AndAlso gintMASK.iNM(DD, HH) > 0 AndAlso DD > 0 AndAlso HH > 0 Then
                    ARN(DD, HH) = 51
                Else
                    ARN(DD, HH) = 0
                End If
            Next HH
        Next DD

        If gintOBIFLG > 0 Then fChkObi(TenaTEIAN, sTenaARI)

        ' When intLEN is 0, REN is counted from Sentaku(J).intJnum and, unlike in fChkJ2, is not
        ' raised to 1. With REN = 0 no cell is marked 62 and no row passes the ○ test below, so no
        ' worker runs and the result is the count of the reset grid.
        If REN = 0 Then
            For I As Integer = 1 To Sentaku(J).numMAX
                If JNUM = Sentaku(J).intJnum(I) Then REN += 1
            Next
        End If
        ' The same 62 marking of the proposal's current cells, from (intSDD, intSHH) for REN
        ' periods.
        For I As Integer = 1 To REN
            If TenaTEIAN.intSDD >= 0 AndAlso TenaTEIAN.intSHH >= 0 Then
                ARN(TenaTEIAN.intSDD, TenaTEIAN.intSHH - 1 + I) = 62
            End If
        Next

        Dim yCC, yRR, yLL, yTT, aAMAX As Integer
        Dim JCLRN As Integer

        ' Rows run one after another, and the row index is also handed to FCSTHR as SX.
        For JCLRN = 1 To Sentaku(J).intCRLTMAX
            Dim Cflgon As Integer = 0
            For K As Integer = 1 To REN
                ' A row takes part when its jFlg has ○ at any character from knum to knum + REN -
                ' 1, since Mid counts from 1. Example: knum = 2, REN = 2 looks at characters 2 and
                ' 3.
                If Mid(Sentaku(J).CRLT(JCLRN).jFlg, knum + K - 1, 1) = "○" Then Cflgon = 1
            Next
            If Cflgon = 1 Then
                yCC = Sentaku(J).CRLT(JCLRN).intC
                yRR = Sentaku(J).CRLT(JCLRN).intR
                yLL = Sentaku(J).CRLT(JCLRN).intL
                yTT = Sentaku(J).CRLT(JCLRN).intT
                ' A participating row with a class or lesson of 0 or below, or a room or teacher
                ' below 0, ends the call with 99 and no assignment back. Rooms and teachers of 0
                ' pass here, and the workers test RR > 0 and TT > 0 before several of their
                ' checks.
                If yCC <= 0 OrElse yRR < 0 OrElse yLL <= 0 OrElse yTT < 0 Then
                    intRC = 99 : GoTo EXITRC
                End If
                ' The first participating row whose teacher, class or lesson mask is set fills the
                ' grid with 52, 53 or 54 and ends with 0 without assigning it back, so the work of
                ' rows already run is dropped.
                If gintTeachMASK > 0 AndAlso Teach(yTT).optMASK > 0 Then
                    intRC = 0
                    For DD As Integer = 1 To gintDay
                        For HH As Integer = 1 To gintHour
                            ARN(DD, HH) = 52
                        Next
                    Next
                    GoTo EXITRC
                End If
                If gintClassMASK > 0 AndAlso Class_Renamed(yCC).optMASK > 0 Then
                    intRC = 0
                    For DD As Integer = 1 To gintDay
                        For HH As Integer = 1 To gintHour
                            ARN(DD, HH) = 53
                        Next
                    Next
                    GoTo EXITRC
                End If
                If gintLessonMASK > 0 AndAlso Lesson(yLL).optMASK > 0 Then
                    intRC = 0
                    For DD As Integer = 1 To gintDay
                        For HH As Integer = 1 To gintHour
                            ARN(DD, HH) = 54
                        Next
                    Next
                    GoTo EXITRC
                End If
                ' aAMAX counts the rows that share room yRR, leaving out any row whose class or
                ' teacher repeats one from an earlier row, whatever that earlier row's room.
                ' Example: rows (class 1, teacher 1, room 1), (class 2, teacher 2, room 1) and
                ' (class 2, teacher 3, room 1) give 1 + 1 + 0 = 2. FCSTHR adds this number to the
                ' room's existing count in its capacity tests.
                aAMAX = 0
                For K As Integer = 1 To Sentaku(J).intCRLTMAX
                    If yRR = Sentaku(J).CRLT(K).intR Then
                        Dim ACHK As Integer = 1
                        If K > 1 Then
                            For JCRLT2 As Integer = 1 To K - 1
                                If Sentaku(J).CRLT(K).intC = Sentaku(J).CRLT(JCRLT2).intC OrElse
                                    Sentaku(J).CRLT(K).intT = Sentaku(J).CRLT(JCRLT2).intT Then
                                    ACHK = 0 : Exit For
                                End If
                            Next
                        End If
                        aAMAX += ACHK
                    End If
                Next
                ' JCLRN2 keeps its value across the rows of one call, so the partner pairs are
                ' rebuilt only when a row's lesson differs from the lesson they were last built
                ' for. The build is the same as in fChkJ2.
                If gintABC = 1 Then
                    If JCLRN2 <> yLL Then
                        OPTKAMABCPO = 0
                        JCLRN2 = yLL
                        For OP As Integer = 1 To gintOPTKamMAX
                            If gintOPTKam(1, OP) > 0 Then
                                If gintOPTKam(1, OP) = yLL Then
                                    If gintOPTKam(2, OP) > 0 Then
                                        OPTKAMABCPO += 1
                                        OPTKAMABC(OPTKAMABCPO) = gintOPTKam(2, OP)
                                        If gintOPTKam(3, OP) > 0 Then
                                            OPTKAMABC2(OPTKAMABCPO) = gintOPTKam(3, OP)
                                        Else
                                            OPTKAMABC2(OPTKAMABCPO) = 0
                                        End If
                                    ElseIf gintOPTKam(3, OP) > 0 Then
                                        OPTKAMABCPO += 1
                                        OPTKAMABC(OPTKAMABCPO) = gintOPTKam(3, OP)
                                        OPTKAMABC2(OPTKAMABCPO) = 0
                                    End If
                                ElseIf gintOPTKam(2, OP) = yLL Then
                                    If gintOPTKam(1, OP) > 0 Then
                                        OPTKAMABCPO += 1
                                        OPTKAMABC(OPTKAMABCPO) = gintOPTKam(1, OP)
                                        If gintOPTKam(3, OP) > 0 Then
                                            OPTKAMABC2(OPTKAMABCPO) = gintOPTKam(3, OP)
                                        Else
                                            OPTKAMABC2(OPTKAMABCPO) = 0
                                        End If
                                    ElseIf gintOPTKam(2, OP) > 0 Then
                                        OPTKAMABCPO += 1
                                        OPTKAMABC(OPTKAMABCPO) = gintOPTKam(2, OP)
                                        OPTKAMABC2(OPTKAMABCPO) = 0
                                    End If
                                ElseIf gintOPTKam(3, OP) = yLL Then
                                    If gintOPTKam(1, OP) > 0 Then
                                        OPTKAMABCPO += 1
                                        OPTKAMABC(OPTKAMABCPO) = gintOPTKam(1, OP)
                                        If gintOPTKam(2, OP) > 0 Then
                                            OPTKAMABC2(OPTKAMABCPO) = gintOPTKam(2, OP)
                                        Else
                                            OPTKAMABC2(OPTKAMABCPO) = 0
                                        End If
                                    ElseIf gintOPTKam(2, OP) > 0 Then
                                        OPTKAMABCPO += 1
                                        OPTKAMABC(OPTKAMABCPO) = gintOPTKam(2, OP)
                                        OPTKAMABC2(OPTKAMABCPO) = 0
                                    End If
                                End If
                                If OPTKAMABCPO = 100 Then Exit For
                            End If
                        Next OP
                    End If
                End If
                ' Clones is called once per row, and that single TenaS goes to every day's
                ' iteration of the row.
                Dim TenaS As TENAOSI.tblTEIAN = TenaTEIAN.Clones()
                ' Parallel.For returns only when all of the row's days are done, so rows never
                ' overlap. FCSTHR receives J as SS, the row index as SX, aAMAX as iRR_Renamed, and
                ' the row's class, room, lesson and teacher.
                Parallel.For(1, gintDay + 1, Sub(iDD) FCSTHR(TenaS, iDD, REN, ARN, J, JCLRN, aAMAX, yCC, yRR, yLL, yTT, JNUM, KNUM, OPTKAMABCPO, OPTKAMABC, OPTKAMABC2))
            End If
        Next
        ' Counts the cells still at 0 and reapplies the mask as in fChkJ2. This also runs when no
        ' row took part.
        intRC = 0
        For DD As Integer = 1 To gintDay
            For HH As Integer = 1 To gintHour
                If gintMASK.iNM(0, 0) = 1 Then
                    If gintMASK.iNM(DD, HH) = 1 Then
                        ARN(DD, HH) = 51 : Continue For
                    End If
                End If
                If ARN(DD, HH) = 0 Then intRC += 1
            Next HH
        Next DD
        sTenaARI.iNM = ARN.Clone
EXITRC:
        Return intRC
    End Function
    ''' <summary>
    ''' Fills row iDD of INM for CRLT row SX of Sentaku(SS), following the order of FCJTHR with
    ''' these differences. Covered periods are tested only where the row's jFlg marks them with ○.
    ''' Room tests add iRR_Renamed to the room's count. Entries of SS itself are what exempt a slot,
    ''' and several code lists also accept 25. CC, RR, LL and TT are the row's own indexes, and jnum
    ''' and knum may differ here.
    ''' </summary>
    Sub FCSTHR(ByVal TenaTeian As TENAOSI.tblTEIAN, ByVal iDD As Integer, ByVal jLen As Integer, ByRef INM(,) As Integer, ByVal SS As Integer, ByVal SX As Integer, ByVal iRR_Renamed As Integer,
               ByVal CC As Integer, ByVal RR As Integer, ByVal LL As Integer, ByVal TT As Integer, ByVal jnum As Integer, ByVal knum As Integer, ByVal iABCmax As Integer, ByVal IabcB() As Integer, ByVal IabcC() As Integer)
        Dim i, j, y, yy, ii, INTG, INDTMAX, bb, dd, hh, kk As Integer
        Dim OPTMAX, xx, LLi, BBN, BBX, zzh, yABC, yLLY, jcrt2, yLLX As Integer
        Dim IN62 As Boolean
        For hh = 1 To gintHour
            For dd = 1 To jLen
                ' Covered periods without the row's ○ mark are not tested in this walk. Example:
                ' if only the second character of the span is ○, only period hh + 1 is checked.
                If Mid(Sentaku(SS).CRLT(SX).jFlg, knum + dd - 1, 1) = "○" Then
                    INTG = hh + dd - 1
                    IN62 = TenaTeian.IsThis62(jLen, hh, iDD)
                    If INTG > gintHour Then
                        INM(iDD, hh) = 99 : Exit For
                    End If
                    ' Unlike in FCJTHR, 99, 11 and 10 do not end the walk, so the later checks of
                    ' the same pass still run, and the 38 and 42 rules below can replace these
                    ' codes.
                    If gintKihon.iNM(iDD, INTG) = 0 OrElse gintKihon.iNM(iDD, INTG) = 17 OrElse gintKihon.iNM(iDD, INTG) = 57 OrElse Class_Renamed(CC).iOPT.iNM(iDD, INTG) = 0 Then
                        INM(iDD, hh) = 99
                    ElseIf INTG > gintHour Then
                        INM(iDD, hh) = 99
                    ElseIf Lesson(LL).iOPT.iNM(iDD, INTG) > 89 Then
                        INM(iDD, hh) = 11
                    ElseIf Teach(TT).iOPT.iNM(iDD, INTG) > 89 Then
                        INM(iDD, hh) = 10
                    End If
                    ' Teacher occupancy: when SS is not in the slot, kinds 20 to 23 or 40 to 43
                    ' give 25 and kinds 30 to 33 give 27, with no exception for 42. When SS is
                    ' present, a first kind above 29 gives 63 unless the cell is 62.
                    If TT > 0 Then
                        Select Case INM(iDD, hh)
                            Case 0, 20, 22, 24, 27, 62, 63
                                If InTeach2020(TT).DDHH(iDD)(INTG).intNum(0) > 0 Then
                                    If InTeach2020(TT).DDHH(iDD)(INTG).INumFind(SS) = False Then
                                        Select Case InTeach2020(TT).DDHH(iDD)(INTG).intHOPT(1)
                                            Case 20, 21, 22, 23, 40, 41, 42, 43
                                                INM(iDD, hh) = 25
                                            Case 30, 31, 32, 33
                                                INM(iDD, hh) = 27
                                        End Select
                                    Else
                                        If InTeach2020(TT).DDHH(iDD)(INTG).intHOPT(1) > 29 Then
                                            If INM(iDD, hh) <> 62 Then
                                                INM(iDD, hh) = 63
                                            End If
                                        End If
                                    End If
                                End If
                        End Select
                    End If

                    ' Class occupancy as in FCJTHR, except that 27 is withheld when INM(iDD,
                    ' INTG), the grid cell of the covered period itself, is 62 or 63.
                    Select Case INM(iDD, hh)
                        Case 0, 20, 22, 24, 27, 62, 63
                            If InClass2020(CC).DDHH(iDD)(INTG).intNum(0) > 0 Then
                                If fTeachMASKCheck(CInt(InClass2020(CC).DDHH(iDD)(INTG).intNum(1)), InClass2020(CC).DDHH(iDD)(INTG).intHOPT(1), 0) Then
                                    INM(iDD, hh) = 52
                                Else
                                    Select Case InClass2020(CC).DDHH(iDD)(INTG).intHOPT(1)
                                        Case 20, 21, 22, 23, 40, 41, 42, 43
                                            INM(iDD, hh) = 25
                                        Case 30, 31, 32, 33
                                            If INM(iDD, INTG) <> 62 AndAlso INM(iDD, INTG) <> 63 Then
                                                INM(iDD, hh) = 27
                                            End If
                                    End Select
                                End If
                            End If
                    End Select
                    ' Same-class adjacency under gintTCLSRen. A JUGYO neighbour of class CC gives
                    ' 38 with no exemption. For a Sentaku neighbour, the first CRLT row with
                    ' teacher TT and class CC decides, and the slot is exempt only when it holds
                    ' SS with the same jnum.
                    If gintTCLSRen > 0 Then
                        If hh > 1 AndAlso hh - 1 <> gintHiruyasumi Then
                            If InTeach2020(TT).DDHH(iDD)(hh - 1).intNum(0) > 0 Then
                                If IN62 = False OrElse TenaLEVEL > 1 Then
                                    Select Case InTeach2020(TT).DDHH(iDD)(hh - 1).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            If JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(hh - 1).intNum(1))).CRLT(0).intC = CC Then
                                                INM(iDD, hh) = 38
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            kk = InTeach2020(TT).DDHH(iDD)(hh - 1).intNum(1)
                                            INDTMAX = Sentaku(kk).intCRLTMAX
                                            For i = 1 To INDTMAX
                                                If Sentaku(kk).CRLT(i).intT = TT Then
                                                    If Sentaku(kk).CRLT(i).intC = CC Then
                                                        If InTeach2020(TT).DDHH(iDD)(hh - 1).INumFind(SS) Then
                                                            If InTeach2020(TT).DDHH(iDD)(hh - 1).JnumFind(jnum, 0) = False Then
                                                                INM(iDD, hh) = 38
                                                            End If
                                                        Else
                                                            INM(iDD, hh) = 38
                                                        End If
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                    End Select
                                End If
                            End If
                        End If
                        If hh + jLen - 1 < gintHour Then
                            ' The look-ahead period is hh + jLen + jnum - knum, and fChkS2 does
                            ' not require jnum = knum, so the period shifts by their difference.
                            ' Example: hh = 2, jLen = 1 checks period 3 when jnum = knum and
                            ' period 4 when jnum - knum = 1. The outer test bounds only hh + jLen
                            ' - 1.
                            If hh + jLen + jnum - knum <> gintHiruyasumi + 1 Then
                                If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intNum(0) > 0 Then
                                    If IN62 = False OrElse TenaLEVEL > 1 Then
                                        Select Case InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intHOPT(1)
                                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                                If JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1))).CRLT(0).intC = CC Then
                                                    INM(iDD, hh) = 38
                                                End If
                                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                                kk = InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1)
                                                INDTMAX = Sentaku(kk).intCRLTMAX
                                                For i = 1 To INDTMAX
                                                    If Sentaku(kk).CRLT(i).intT = TT Then
                                                        If Sentaku(kk).CRLT(i).intC = CC Then
                                                            If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).INumFind(SS) Then
                                                                If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).JnumFind(jnum, 0) = False Then
                                                                    INM(iDD, hh) = 38
                                                                End If
                                                            Else
                                                                INM(iDD, hh) = 38
                                                            End If
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Same-strZoku2 adjacency as in FCJTHR, but the start cell is protected when
                    ' it holds 63 as well as 62.
                    If gintNoTndm > 0 AndAlso Lesson(LL).strZoku2.Trim <> "" Then
                        If hh > 1 AndAlso hh - 1 <> gintHiruyasumi Then
                            If InClass2020(CC).DDHH(iDD)(hh - 1).intNum(0) > 0 Then
                                If INM(iDD, hh - 1) <> 62 OrElse TenaLEVEL > 1 Then
                                    Select Case InClass2020(CC).DDHH(iDD)(hh - 1).intHOPT(1)
                                        Case 10, 11, 12, 13, 20, 21, 22, 23
                                            If Lesson(JUGYO(CInt(InClass2020(CC).DDHH(iDD)(hh - 1).intNum(1))).CRLT(0).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                If IN62 = False OrElse TenaLEVEL > 1 Then
                                                    If INM(iDD, hh) <> 62 AndAlso INM(iDD, hh) <> 63 Then
                                                        INM(iDD, hh) = 42
                                                    End If
                                                End If
                                            End If
                                        Case 30, 31, 32, 33, 40, 41, 42, 43
                                            kk = InClass2020(CC).DDHH(iDD)(hh - 1).intNum(1)
                                            INDTMAX = Sentaku(kk).intCRLTMAX
                                            For i = 1 To INDTMAX
                                                If Sentaku(kk).CRLT(i).intC = CC Then
                                                    If Lesson(Sentaku(kk).CRLT(i).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                        If IN62 = False OrElse TenaLEVEL > 1 Then
                                                            If INM(iDD, hh) <> 62 AndAlso INM(iDD, hh) <> 63 Then
                                                                ' For a Sentaku neighbour, 42 is withheld when the
                                                                ' teacher's slot at that period holds SS with the
                                                                ' same jnum. The first matching CRLT row that
                                                                ' reaches this test ends the search either way.
                                                                If InTeach2020(TT).DDHH(iDD)(hh - 1).INumFind(SS) Then
                                                                    If InTeach2020(TT).DDHH(iDD)(hh - 1).JnumFind(jnum, 0) = False Then
                                                                        INM(iDD, hh) = 42
                                                                    End If
                                                                Else
                                                                    INM(iDD, hh) = 42
                                                                End If
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                    End Select
                                End If
                            End If
                        End If
                        If hh + jLen - 1 < gintHour Then
                            If hh + jLen + jnum - knum <> gintHiruyasumi + 1 Then
                                If InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intNum(0) > 0 Then
                                    If INM(iDD, hh + jLen + jnum - knum) <> 62 OrElse TenaLEVEL > 1 Then
                                        Select Case InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intHOPT(1)
                                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                                If Lesson(JUGYO(CInt(InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1))).CRLT(0).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                    If INM(iDD, hh + jLen + jnum - knum) <> 62 OrElse TenaLEVEL > 1 Then
                                                        If INM(iDD, hh) <> 62 AndAlso INM(iDD, hh) <> 63 Then
                                                            INM(iDD, hh) = 42
                                                        End If
                                                    End If
                                                End If
                                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                                kk = InClass2020(CC).DDHH(iDD)(hh + jLen + jnum - knum).intNum(1)
                                                INDTMAX = Sentaku(kk).intCRLTMAX
                                                For i = 1 To INDTMAX
                                                    If Sentaku(kk).CRLT(i).intC = CC Then
                                                        If Lesson(Sentaku(kk).CRLT(i).intL).strZoku2 = Lesson(LL).strZoku2 Then
                                                            If INM(iDD, hh + jLen + jnum - knum) <> 62 OrElse TenaLEVEL > 1 Then
                                                                If INM(iDD, hh) <> 62 AndAlso INM(iDD, hh) <> 63 Then
                                                                    If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).INumFind(SS) Then
                                                                        If InTeach2020(TT).DDHH(iDD)(hh + jLen + jnum - knum).JnumFind(jnum, 0) = False Then
                                                                            INM(iDD, hh) = 42
                                                                        End If
                                                                    Else
                                                                        INM(iDD, hh) = 42
                                                                    End If
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Room test: besides a room already at Room(RR).intLEN, 21 is set when the
                    ' room's current count plus iRR_Renamed exceeds its capacity.
                    If RR > 0 Then
                        Select Case INM(iDD, hh)
                            Case 0, 20, 22, 24, 27, 62, 63
                                If InRoom2020(RR).DDHH(iDD)(INTG).INumFind(InClass2020(CC).DDHH(iDD)(INTG).intNum(1)) = False OrElse InRoom2020(RR).DDHH(iDD)(INTG).HOPTFind(InClass2020(CC).DDHH(iDD)(INTG).intHOPT(1), 0) = False Then
                                    If InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) <> 0 Then
                                        If InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) >= Room(RR).intLEN Then
                                            INM(iDD, hh) = 21
                                        ElseIf InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) + iRR_Renamed > Room(RR).intLEN Then
                                            INM(iDD, hh) = 21
                                        End If
                                    End If
                                End If
                                If INM(iDD, hh) = 21 AndAlso gintOSIDASIRoom = 1 Then
                                    Select Case InRoom2020(RR).DDHH(iDD)(INTG).HOPTsafe()
                                        Case False
                                            INM(iDD, hh) = 25
                                        Case True
                                            INM(iDD, hh) = 24
                                    End Select
                                End If
                                If Room(RR).iOPT.iNM(iDD, INTG) = 0 Then
                                    INM(iDD, hh) = 21
                                End If
                        End Select
                    End If
                End If
            Next
            ' The same fLLDaysRun test as in FCJTHR, here keyed on the selection's own numMAX.
            If Sentaku(SS).numMAX = 2 Then
                Select Case fLLDaysRun(LL, CC, iDD, jnum, TenaTeian.intNum, TenaTeian.intSJ)
                    Case 0
                    Case 37
                        INM(iDD, hh) = 37
                End Select
            End If
            If gintONAJI > 0 Then
                If Lesson(LL).int2PerDay = 1 Then
                    ' A result of 30 or 36 from fLLPerDaysS sets 36, here also over 25 and 42.
                    Select Case fLLPerDaysS(SS, LL, CC, iDD, hh, jnum, 0)
                        Case 0
                        Case 23

                        Case 30, 36
                            Select Case INM(iDD, hh)
                                Case 0, 20, 21, 22, 24, 25, 27, 42, 63
                                    INM(iDD, hh) = 36
                            End Select
                    End Select

                Else
                    Select Case INM(iDD, hh)
                        Case 0, 20, 21, 22, 24, 25, 27, 42
                            For ii = 1 To gintHour
                                If InClass2020(CC).DDHH(iDD)(ii).intNum(0) > 0 Then
                                    For i = 1 To CInt(InClass2020(CC).DDHH(iDD)(ii).intNum(0))
                                        If CInt(InClass2020(CC).DDHH(iDD)(ii).intHOPT(i)) < 29 Then
                                            ' In this day scan, gintONAJIJS = 0 is needed to
                                            ' compare with JUGYO entries, while FCJTHR needs it to
                                            ' compare with Sentaku entries. In both workers, a
                                            ' nonzero value limits the same-day check to entries
                                            ' of the worker's own kind.
                                            If gintONAJIJS = 0 Then
                                                If JUGYO(CInt(InClass2020(CC).DDHH(iDD)(ii).intNum(i))).CRLT(0).intL = LL Then
                                                    Select Case INM(iDD, ii)
                                                        Case 0, 20, 21, 22, 24, 25, 27, 42, 63
                                                            INM(iDD, ii) = 30 : GoTo NEXTII
                                                    End Select
                                                End If
                                            End If
                                        Else
                                            INDTMAX = Sentaku(CInt(InClass2020(CC).DDHH(iDD)(ii).intNum(i))).intCRLTMAX
                                            For bb = 1 To INDTMAX
                                                ' A Sentaku entry counts when one of its CRLT rows
                                                ' has ○ at the character given by the entry's
                                                ' intKnum (FCJTHR reads intJnum), that row's lesson
                                                ' is LL, and the entry is not SS with the same jnum.
                                                If Mid(Sentaku(CInt(InClass2020(CC).DDHH(iDD)(ii).intNum(i))).CRLT(bb).jFlg, CInt(InClass2020(CC).DDHH(iDD)(ii).intKnum(i)), 1) = "○" Then
                                                    If Sentaku(CInt(InClass2020(CC).DDHH(iDD)(ii).intNum(i))).CRLT(bb).intL = LL Then
                                                        If InClass2020(CC).DDHH(iDD)(ii).intNum(i) <> SS OrElse InClass2020(CC).DDHH(iDD)(ii).intJnum(i) <> jnum Then
                                                            ' With gintONAJIJSEN = 1, only entries of this same
                                                            ' selection SS at another jnum count.
                                                            If gintONAJIJSEN = 1 Then
                                                                If InClass2020(CC).DDHH(iDD)(ii).intNum(i) = SS Then
                                                                    Select Case INM(iDD, ii)
                                                                        Case 0, 20, 21, 22, 24, 25, 27, 42, 63
                                                                            INM(iDD, ii) = 30 : GoTo NEXTII
                                                                    End Select
                                                                End If
                                                            Else
                                                                Select Case INM(iDD, ii)
                                                                    Case 0, 20, 21, 22, 24, 25, 27, 42, 63
                                                                        INM(iDD, ii) = 30 : GoTo NEXTII
                                                                End Select
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
NEXTII:
                                        If INM(iDD, ii) = 30 Then Exit For
                                    Next
                                End If
                                ' Spreads 30 over the day as in FCJTHR; this list includes 25 and
                                ' leaves out 10.
                                If INM(iDD, ii) = 30 Then
                                    For dd = 1 To gintHour
                                        Select Case INM(iDD, dd)
                                            Case 0, 20, 21, 22, 24, 25, 27, 42, 63
                                                INM(iDD, dd) = 30
                                        End Select
                                    Next
                                    Exit For
                                End If
                            Next
                        Case 23
                        Case 26
                    End Select
                End If
            End If
            ' The partner rule is applied to the class of every CRLT row of Sentaku(SS), not only
            ' to CC, and runs without first testing the start's code. The pairs are those built
            ' for lesson LL.
            If gintABC = 1 Then
                For yABC = 1 To Sentaku(SS).intCRLTMAX
                    yLLY = Sentaku(SS).CRLT(yABC).intC
                    If iABCmax > 0 Then
                        For ii = 1 To gintHour
                            For jcrt2 = 1 To iABCmax
                                If InClass2020(yLLY).DDHH(iDD)(ii).intNum(0) > 0 AndAlso (ii < hh OrElse ii > hh + jLen - 1) Then
                                    For i = 1 To CInt(InClass2020(yLLY).DDHH(iDD)(ii).intNum(0))
                                        yLLX = InClass2020(yLLY).DDHH(iDD)(ii).intNum(i)
                                        Select Case InClass2020(yLLY).DDHH(iDD)(ii).intHOPT(i)
                                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                                yy = JUGYO(yLLX).CRLT(0).intL
                                                If yy = IabcB(jcrt2) OrElse yy = IabcC(jcrt2) Then
                                                    INM(iDD, ii) = 31 : GoTo NEXTABC
                                                End If
                                            Case 30, 31, 32, 33
                                                ' Sentaku entries are skipped at periods coded 62;
                                                ' JUGYO entries are not.
                                                If INM(iDD, ii) <> 62 Then
                                                    INDTMAX = Sentaku(yLLX).intCRLTMAX
                                                    For j = 1 To INDTMAX
                                                        yy = Sentaku(yLLX).CRLT(j).intL
                                                        If yy = IabcB(jcrt2) OrElse yy = IabcC(jcrt2) Then
                                                            INM(iDD, ii) = 31
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Case 40, 41, 42, 43
                                                If INM(iDD, ii) <> 62 Then
                                                    INDTMAX = Sentaku(yLLX).intCRLTMAX
                                                    For j = 1 To INDTMAX
                                                        yy = Sentaku(yLLX).CRLT(j).intL
                                                        If yy = IabcB(jcrt2) OrElse yy = IabcC(jcrt2) Then
                                                            INM(iDD, ii) = 31
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Case Else
                                                Continue For
                                        End Select
                                    Next
NEXTABC:
                                End If
                                ' A 31 is copied to the day's cells coded 0, 20, 22, 24, 25, 27,
                                ' 42 or 63, and then the search for this hh ends.
                                If INM(iDD, ii) = 31 Then
                                    For i = 1 To gintHour
                                        Select Case INM(iDD, i)
                                            Case 0, 20, 22, 24, 25, 27, 42, 63
                                                INM(iDD, i) = 31
                                        End Select
                                    Next
                                    Exit For
                                End If
                            Next
                            If INM(iDD, ii) = 31 Then Exit For
                        Next
                    End If
                Next
            End If

            ' The teacher's daily limit, with the same fallback to gintOPTMAX as in FCJTHR.
            OPTMAX = Teach(TT).optMAX
            If OPTMAX <= 0 Then OPTMAX = gintOPTMAX
            If TT > 0 Then
                If Teach(TT).strZoku5 <> "非常勤" Then
                    If OPTMAX > 0 AndAlso Lesson(LL).intNOCount = 0 Then
                        xx = 0
                        For ii = 1 To gintHour
                            If InTeach2020(TT).DDHH(iDD)(ii).intNum(0) > 0 Then
                                If ii < hh OrElse ii > hh + jLen - 1 Then
                                    If InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) < 29 Then
                                        LLi = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(ii).intNum(1))).CRLT(0).intL
                                    Else
                                        kk = InTeach2020(TT).DDHH(iDD)(ii).intNum(1)
                                        INDTMAX = Sentaku(kk).intCRLTMAX
                                        For i = 1 To INDTMAX
                                            If Sentaku(kk).CRLT(i).intT = TT Then
                                                LLi = Sentaku(kk).CRLT(i).intL : Exit For
                                            End If
                                        Next
                                    End If
                                    If Lesson(LLi).intNOCount = 0 Then
                                        ' Every JUGYO entry of a counting lesson adds to xx, while
                                        ' a Sentaku entry is left out only when it is SS with the
                                        ' same jnum. No code jump comes before this check, so it
                                        ' runs whatever the start's code, and the 32 list includes
                                        ' 25.
                                        If InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) <= 29 OrElse InTeach2020(TT).DDHH(iDD)(ii).intNum(1) <> SS OrElse InTeach2020(TT).DDHH(iDD)(ii).intJnum(1) <> jnum Then
                                            xx += 1
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If xx + jLen > OPTMAX Then
                            Select Case INM(iDD, hh)
                                Case 0, 20, 22, 24, 25, 27, 42, 62, 63
                                    INM(iDD, hh) = 32
                            End Select
                        End If
                    End If
                End If
            End If
            ' Capacity pass over every covered period, whether or not it carries ○. A start
            ' running past the last period gets 99. A code above 0 skips the tests for that
            ' period. The order here is teacher (22), then class (20), then room (21).
            For dd = 1 To jLen
                INTG = hh + dd - 1
                If INTG > gintHour Then
                    INM(iDD, hh) = 99
                    Exit For
                End If
                If INM(iDD, hh) > 0 Then Continue For
                If InTeach2020(TT).DDHH(iDD)(INTG).intNum(0) >= Teach(TT).intLEN AndAlso TT > 0 Then
                    INM(iDD, hh) = 22
                ElseIf InClass2020(CC).DDHH(iDD)(INTG).intNum(0) >= Class_Renamed(CC).intLEN Then
                    INM(iDD, hh) = 20
                ElseIf InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) >= Room(RR).intLEN AndAlso RR > 0 Then
                    INM(iDD, hh) = 21
                    ' With gintOSIDASIRoom = 1, a full room is recoded to 24 when any of its
                    ' entries has kind 10 to 13 or 30 to 33; otherwise it stays 21.
                    If INM(iDD, hh) = 21 AndAlso gintOSIDASIRoom = 1 Then
                        For j = 1 To InRoom2020(RR).DDHH(iDD)(INTG).intNum(0)
                            Select Case InRoom2020(RR).DDHH(iDD)(INTG).intHOPT(j)
                                Case 10, 11, 12, 13, 30, 31, 32, 33
                                    INM(iDD, hh) = 24 : Exit For
                            End Select
                        Next
                    End If
                ElseIf InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) <> 0 Then
                    If InRoom2020(RR).DDHH(iDD)(INTG).intNum(0) + iRR_Renamed > Room(RR).intLEN AndAlso RR > 0 Then
                        INM(iDD, hh) = 21
                        If INM(iDD, hh) = 21 AndAlso gintOSIDASIRoom = 1 Then
                            For j = 1 To InRoom2020(RR).DDHH(iDD)(INTG).intNum(0)
                                Select Case InRoom2020(RR).DDHH(iDD)(INTG).intHOPT(j)
                                    Case 10, 11, 12, 13, 30, 31, 32, 33
                                        INM(iDD, hh) = 24 : Exit For
                                End Select
                            Next
                        End If
                    End If
                End If
            Next
            ' Consecutive-period rule as in FCJTHR, acting on 25 rather than 21 among the open
            ' codes. A slot holding SS with the same jnum and a first kind above 29 ends the walk
            ' instead of adding to it.
            If TT > 0 Then
                If Teach(TT).optRENZOK = 0 AndAlso gintOPTREN > 0 AndAlso Lesson(LL).intNOCount = 0 Then
                    If gintOBIFLG <= 0 Then
                        Select Case INM(iDD, hh)
                            Case 0, 20, 22, 24, 25, 27, 42, 63
                                xx = 0
                                BBN = hh : BBX = hh + jLen - 1
                                If hh > 0 Then
                                    For ii = hh To 1 Step -1
                                        If InTeach2020(TT).DDHH(iDD)(ii).intNum(0) > 0 OrElse ii = hh Then
                                            If InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) < 29 Then
                                                LLi = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(ii).intNum(1))).CRLT(0).intL
                                            Else
                                                kk = InTeach2020(TT).DDHH(iDD)(ii).intNum(1)
                                                INDTMAX = Sentaku(kk).intCRLTMAX
                                                For i = 1 To INDTMAX
                                                    If Sentaku(kk).CRLT(i).intT = TT Then
                                                        LLi = Sentaku(kk).CRLT(i).intL : Exit For
                                                    End If
                                                Next
                                            End If
                                            If Lesson(LLi).intNOCount = 0 AndAlso (InTeach2020(TT).DDHH(iDD)(ii).INumFind(SS) = False OrElse InTeach2020(TT).DDHH(iDD)(ii).JnumFind(jnum, 0) = False OrElse InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) <= 29) Then
                                                If ii = hh Then
                                                    xx += jLen
                                                Else
                                                    xx += 1
                                                End If
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                        BBN = ii
                                        ' With gintOPTRENBRK = 0, the backward walk stops after
                                        ' period gintHiruyasumi + 1 wherever the block starts,
                                        ' whereas FCJTHR applies this only to starts after
                                        ' gintHiruyasumi. There is no separate judgement for
                                        ' blocks spanning the boundary.
                                        If ii = gintHiruyasumi + 1 AndAlso gintOPTRENBRK = 0 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' The forward walk is skipped when the block ends at
                                ' gintHiruyasumi and gintOPTRENBRK = 0.
                                If hh + jLen <= gintHour AndAlso (hh + jLen <> gintHiruyasumi + 1 OrElse gintOPTRENBRK <> 0) Then
                                    For ii = hh + jLen To gintHour
                                        If InTeach2020(TT).DDHH(iDD)(ii).intNum(0) > 0 Then
                                            If InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) < 29 Then
                                                LLi = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(ii).intNum(1))).CRLT(0).intL
                                            Else
                                                kk = InTeach2020(TT).DDHH(iDD)(ii).intNum(1)
                                                INDTMAX = Sentaku(kk).intCRLTMAX
                                                For i = 1 To INDTMAX
                                                    If Sentaku(kk).CRLT(i).intT = TT Then
                                                        LLi = Sentaku(kk).CRLT(i).intL : Exit For
                                                    End If
                                                Next
                                            End If
                                            If TeachTeNaMode = 2 And gintSIKO = 1 And TEACHTeNA.intSDD = iDD And TEACHTeNA.intSHH = ii Then
                                                Exit For
                                            End If
                                            If Lesson(LLi).intNOCount = 0 AndAlso (InTeach2020(TT).DDHH(iDD)(ii).INumFind(SS) = False OrElse InTeach2020(TT).DDHH(iDD)(ii).JnumFind(jnum, 0) = False OrElse InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) <= 29) Then
                                                xx += 1
                                            Else
                                                Exit For
                                            End If
                                        Else
                                            Exit For
                                        End If
                                        BBX = ii
                                        If ii = gintHiruyasumi AndAlso gintOPTRENBRK = 0 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' The backward walk here has no TEACHTeNA stop. Instead, jLen is
                                ' taken off the total when the TEACHTeNA cell is the start itself
                                ' with TeachTeNaMode = 2 and gintSIKO = 1.
                                If TeachTeNaMode = 2 AndAlso gintSIKO = 1 AndAlso TEACHTeNA.intSDD = iDD AndAlso TEACHTeNA.intSHH = hh Then
                                    xx -= jLen
                                End If
                                If xx > gintOPTREN AndAlso gintOPTREN > 0 Then
                                    INM(iDD, hh) = 33
                                End If
                        End Select
                    Else
                        ' Cross-day walk that steps, wraps and skips gintKihon cells as in FCJTHR,
                        ' with xx starting at jLen.
                        xx = jLen
                        BBN = hh + jLen - 1 : BBX = iDD
                        For ii = 1 To gintOPTREN - jLen + 1
                            BBN += 1
                            If BBN > gintHour Then BBN = 1 : BBX += 1 : If BBX > gintDay Then BBX = 1
                            Do While gintKihon.iNM(BBX, BBN) = 0 OrElse gintKihon.iNM(BBX, BBN) = 17 OrElse gintKihon.iNM(BBX, BBN) = 57
                                BBN += 1
                                If BBN > gintHour Then BBN = 1 : BBX += 1 : If BBX > gintDay Then BBX = 1
                            Loop
                            If InTeach2020(TT).DDHH(BBX)(BBN).intNum(0) > 0 OrElse (BBN = hh AndAlso BBX = iDD) Then
                                If InTeach2020(TT).DDHH(BBX)(BBN).intHOPT(1) < 29 Then
                                    LLi = JUGYO(CInt(InTeach2020(TT).DDHH(BBX)(BBN).intNum(1))).CRLT(0).intL
                                Else
                                    kk = InTeach2020(TT).DDHH(BBX)(BBN).intNum(1)
                                    INDTMAX = Sentaku(kk).intCRLTMAX
                                    For i = 1 To INDTMAX
                                        If Sentaku(kk).CRLT(i).intT = TT Then
                                            LLi = Sentaku(kk).CRLT(i).intL : Exit For
                                        End If
                                    Next
                                End If
                                If Lesson(LLi).intNOCount = 0 Then
                                    If INM(BBX, BBN) = 62 Then
                                        If TenaLEVEL > 1 Then
                                            xx += 1
                                        ElseIf InTeach2020(TT).DDHH(BBX)(BBN).intKnum(1) <> knum Then
                                            xx += 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        If BBN = hh AndAlso BBX = iDD Then
                                            xx += jLen
                                        ElseIf INM(BBX, BBN) = 62 AndAlso InTeach2020(TT).DDHH(BBX)(BBN).INumFind(y) Then
                                            Exit For
                                        Else
                                            xx += 1
                                        End If
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        BBN = hh : BBX = iDD
                        For ii = 1 To gintOPTREN - jLen + 1
                            BBN -= 1
                            If BBN < 1 Then BBN = gintHour : BBX -= 1 : If BBX < 1 Then BBX = gintDay
                            Do While gintKihon.iNM(BBX, BBN) = 0 OrElse gintKihon.iNM(BBX, BBN) = 17 OrElse gintKihon.iNM(BBX, BBN) = 57
                                BBN -= 1
                                If BBN < 1 Then BBN = gintHour : BBX -= 1 : If BBX < 1 Then BBX = gintDay
                            Loop
                            If InTeach2020(TT).DDHH(BBX)(BBN).intNum(0) > 0 OrElse (BBN = hh AndAlso BBX = iDD) Then
                                If InTeach2020(TT).DDHH(BBX)(BBN).intHOPT(1) < 29 Then
                                    LLi = JUGYO(CInt(InTeach2020(TT).DDHH(BBX)(BBN).intNum(1))).CRLT(0).intL
                                Else
                                    kk = InTeach2020(TT).DDHH(BBX)(BBN).intNum(1)
                                    INDTMAX = Sentaku(kk).intCRLTMAX
                                    For i = 1 To INDTMAX
                                        If Sentaku(kk).CRLT(i).intT = TT Then
                                            LLi = Sentaku(kk).CRLT(i).intL : Exit For
                                        End If
                                    Next
                                End If
                                If Lesson(LLi).intNOCount = 0 Then
                                    If INM(BBX, BBN) = 62 Then
                                        If TenaLEVEL > 1 Then
                                            xx += 1
                                        ElseIf InTeach2020(TT).DDHH(BBX)(BBN).intKnum(1) <> knum Then
                                            xx += 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        If BBN = hh AndAlso BBX = iDD Then
                                            xx += jLen
                                        ElseIf INM(BBX, BBN) = 62 AndAlso InTeach2020(TT).DDHH(BBX)(BBN).INumFind(y) Then
                                            Exit For
                                        Else
                                            xx += 1
                                        End If
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        If xx > gintOPTREN AndAlso gintOPTREN > 0 Then
                            INM(iDD, hh) = 33
                        End If
                    End If
                End If
                ' Free-period rule as in FCJTHR, except that block periods are excluded by range
                ' for any jLen, and the proposal's cells are recognised through IsThis62 instead
                ' of through 62 codes in INM.
                If (gintOPT1JKN > 0 AndAlso Teach(TT).opt1JKN = 0) OrElse Teach(TT).optNJKN > 0 Then
                    If Lesson(LL).intNOCount = 0 Then
                        xx = 0 : zzh = 0
                        For ii = 1 To gintHour
                            If ii <> hh AndAlso (ii < hh OrElse ii > hh + jLen - 1) AndAlso TenaTeian.IsThis62(jLen, ii, iDD) = False Then
                                If InTeach2020(TT).DDHH(iDD)(ii).intNum(0) = 0 AndAlso Teach(TT).iOPT.iNM(iDD, ii) > 0 Then
                                    If Teach(TT).iOPT.iNM(iDD, ii) < 89 OrElse gintOPT1JKI = 1 OrElse Teach(TT).opt1JKin = 1 Then
                                        xx += 1
                                        If ii <= gintHiruyasumi OrElse (ii <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                                    End If
                                Else
                                    If InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) < 29 Then
                                        LLi = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(ii).intNum(1))).CRLT(0).intL
                                    Else
                                        kk = InTeach2020(TT).DDHH(iDD)(ii).intNum(1)
                                        INDTMAX = Sentaku(kk).intCRLTMAX
                                        For i = 1 To INDTMAX
                                            If Sentaku(kk).CRLT(i).intT = TT Then
                                                LLi = Sentaku(kk).CRLT(i).intL : Exit For
                                            End If
                                        Next
                                    End If
                                    If Lesson(LLi).intNOCount = 1 Then
                                        xx += 1
                                        If ii <= gintHiruyasumi OrElse (ii <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                                    End If
                                End If
                            ElseIf InTeach2020(TT).DDHH(iDD)(ii).intNum(0) = 0 AndAlso TenaTeian.IsThis62(jLen, ii, iDD) Then
                                xx += 1
                                If ii <= gintHiruyasumi OrElse (ii <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                            ElseIf TeachTeNaMode = 2 AndAlso TenaTeian.IsThis62(jLen, ii, iDD) Then
                                xx += 1
                                If ii <= gintHiruyasumi OrElse (ii <= 4 AndAlso gintHiruyasumi <= 0) Then zzh += 1
                            End If
                        Next
                        If gintOPT1JKN > 0 AndAlso Teach(TT).opt1JKN = 0 AndAlso Teach(TT).optNJKN <= 0 Then
                            If xx <= gintOPT1JKN - 1 Then
                                Select Case INM(iDD, hh)
                                    Case 0, 20, 21, 22, 24, 25, 27, 33
                                        INM(iDD, hh) = 35
                                End Select
                            End If
                        ElseIf Teach(TT).optNJKN > 0 Then
                            If xx <= Teach(TT).optNJKN - 1 Then
                                Select Case INM(iDD, hh)
                                    Case 0, 20, 21, 22, 24, 25, 27, 33
                                        INM(iDD, hh) = 35
                                End Select
                            End If
                        End If
                        If gintOPTGOZEN > 0 OrElse Teach(TT).optGOZEN > 0 Then
                            If zzh = 0 Then
                                If gintOPT1JKN > 0 AndAlso Teach(TT).opt1JKN <= 0 Then INM(iDD, hh) = 35
                            End If
                        End If
                    End If
                End If
                ' Same-class teacher rule as in FCJTHR, but periods coded 62 are always ignored
                ' here, with no TenaLEVEL exception.
                If Teach(TT).optONAJ = 1 AndAlso Lesson(LL).intNOCount = 0 Then
                    For ii = 1 To gintHour
                        If ii <> hh AndAlso InTeach2020(TT).DDHH(iDD)(ii).intNum(0) > 0 AndAlso INM(iDD, ii) <> 62 Then
                            If InTeach2020(TT).DDHH(iDD)(ii).intHOPT(1) < 29 Then
                                If CC = JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(ii).intNum(1))).CRLT(0).intC Then
                                    If Lesson(JUGYO(CInt(InTeach2020(TT).DDHH(iDD)(ii).intNum(1))).CRLT(0).intL).intNOCount <> 1 Then
                                        INM(iDD, hh) = 39
                                    End If
                                End If
                            Else
                                kk = InTeach2020(TT).DDHH(iDD)(ii).intNum(1)
                                INDTMAX = Sentaku(kk).intCRLTMAX
                                For i = 1 To INDTMAX
                                    If Sentaku(kk).CRLT(i).intT = TT Then
                                        If CC = Sentaku(kk).CRLT(i).intC Then
                                            If Lesson(Sentaku(kk).CRLT(i).intL).intNOCount <> 1 Then
                                                INM(iDD, hh) = 39 : Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If
            ' The same final option test on the start period as at the end of FCJTHR.
            Select Case INM(iDD, hh)
                Case 0, 20, 21, 22, 24, 27, 42, 63
                    If Lesson(LL).iOPT.iNM(iDD, hh) > 89 Then
                        INM(iDD, hh) = 11
                    ElseIf Teach(TT).iOPT.iNM(iDD, hh) > 89 Then
                        INM(iDD, hh) = 10
                    End If
            End Select
        Next
    End Sub
End Module

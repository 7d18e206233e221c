Option Strict Off
Option Explicit On
Partial Module AIgogo

    ' flag = the AutoMode handed on to STeianGONext (True only in fTuduki2020's automatic passes); ratio = the share (0.1 = 10 %) of a block's free periods, best first, among which its period is drawn.
    ''' <summary>
    ''' One placement pass over the unplaced blocks of the complete electives (Sentaku), in the
    ''' order fChkSRT leaves in setSentaku. Each block is handled as FSenDOAK2020 handles one piece:
    ''' STeianGONext finds its free periods and the chosen chain is applied with
    ''' sJOutTujyo2/sJSetTujyo2. A block with no free period stays a remaining piece. The pass stops
    ''' placing once gintCHUDAN is set and returns the number of pieces (periods) still unplaced; 0
    ''' means done. sGoFlg 2 and 3 lower gintSIKO while gintLIMIT is low, as in FSenDOAK2020.
    ''' </summary>
    Public Function fSenDO2020(ByVal sGoFlg As Integer, ByVal flag As Boolean, ByVal ratio As Double) As Integer
        Dim SikoBackup As Integer = gintSIKO
        Dim ModeBackup As Integer = TeachTeNaMode
        Dim zan As Integer = 0
        Dim i, u, jn, ln As Integer

        If gintSJyugyo = 0 Then Return 0 '選択授業の授業数=0 なら処理しなくてよい

        Select Case sGoFlg
            Case 3 'HBpairのため
                If gintLIMIT < 50 Then gintSIKO = gintSIKO + (gintSIKO > 2) + (gintSIKO > 4) + (gintSIKO > 16) * 3
            Case 2 'ＳＥの教員間
                If gintLIMIT < 30 Then gintSIKO = gintSIKO + (gintSIKO > 2) + (gintSIKO > 4) + (gintSIKO > 16) * 3
        End Select
        If gintKamokuLL > 0 Or gintShiteFLG > 0 Then
            gintKamokuLLres(1) = 0
            If gintShiteFLG = 2 Then gintKamokuLLres(0) = 0 : gintKamokuLLres(2) = 0 : gintKamokuLLres(3) = 0
        End If
        TeachTeNaMode = 5 '教師全て。組み合わせなのでクラスも全て

        For Each SS As Integer In fDOOrder2020(setSentaku, gintSJyugyo)
            ' Only complete electives, as sJSSETALL counts them.
            If Sentaku(SS).intCRLTMAX = 0 OrElse Sentaku(SS).numMAX = 0 Then Continue For
            u = 0
            For i = 1 To Sentaku(SS).intCRLTMAX
                If Sentaku(SS).CRLT(i).intC = 0 Or Sentaku(SS).CRLT(i).intR = 0 Or Sentaku(SS).CRLT(i).intL = 0 Or Sentaku(SS).CRLT(i).intT = 0 Then u = 1
            Next
            If u <> 0 Then Continue For
            ' The subject (gintKamokuLL) and the specified-lesson (gintShiteFLG) selections of
            ' FSenDOAK2020: the others are not this pass's pieces.
            If gintKamokuLL > 0 Then
                u = gintKamokuLL
                For i = 1 To Sentaku(SS).intCRLTMAX
                    If gintKamokuLL = Sentaku(SS).CRLT(i).intL Then u = 0 : Exit For
                Next i
            End If
            If gintShiteFLG = 1 Then '無視の場合
                If fSMatch(SS) = 0 Then u = 1
            ElseIf gintShiteFLG = 2 Then
                If gintPrnOptSen(SS).FLG = 0 Then u = 1
            End If
            If u <> 0 Then Continue For

            For i = 1 To Sentaku(SS).numMAX
                ' A fixed slot (above 39) or one already placed is not this pass's piece; a block
                ' is taken at its first slot.
                If Sentaku(SS).intHOPT(i) > 39 OrElse Sentaku(SS).intDnum(i) <> 0 OrElse Sentaku(SS).intHnum(i) <> 0 Then Continue For
                If Array.IndexOf(Sentaku(SS).intJnum, Sentaku(SS).intJnum(i), 1) <> i Then Continue For
                jn = Sentaku(SS).intJnum(i)
                ln = fDOLen2020(Sentaku(SS), jn)
                If gintCHUDAN = 0 Then Application.DoEvents() 'フリーズ防止策
                If gintCHUDAN = 0 AndAlso Not Sentaku(SS).CannotIn Then
                    BolShuffleMode = True
                    fDOBlock2020(2, SS, jn, ln, flag, ratio)
                    BolShuffleMode = False '2021/06/30 ランダムを解除
                End If
                If Sentaku(SS).intDnum(i) = 0 Then zan += ln
            Next i
        Next

        TeachTeNaMode = ModeBackup
        gintSIKO = SikoBackup
        If gintKamokuLL > 0 Or gintShiteFLG > 0 Then gintKamokuLLres(1) = zan
        gintKamokuLLres(0) = gintKamokuLLres(1) + gintKamokuLLres(2) + gintKamokuLLres(3)
        Call sJSSETALL(True)
        Call MainAndSub.sJSSETNOKORI()
        Return zan
    End Function

    ' flag = the AutoMode handed on to STeianGONext (True only in fTuduki2020's automatic passes); ratio = the share (0.1 = 10 %) of a block's free periods, best first, among which its period is drawn.
    ''' <summary>
    ''' One placement pass over the unplaced blocks of the complete ordinary lessons (JUGYO), in the
    ''' order fChkSRT leaves in setJugyo, each block handled as FJyuDOAK2020 handles one piece
    ''' (sJOutTujyo/sJSetTujyo). It stops placing once gintCHUDAN is set and returns the number of
    ''' pieces (periods) still unplaced; 0 means done. sGoFlg 2 and 3 lower gintSIKO while
    ''' gintLIMIT is low, as in FJyuDOAK2020; sGoFlg 4 (fJYURGo) takes only blocks of two or more
    ''' periods.
    ''' </summary>
    Public Function fJYUDO2020(ByVal sGoFlg As Integer, ByVal flag As Boolean, ByVal ratio As Double) As Integer
        Dim SikoBackup As Integer = gintSIKO
        Dim ModeBackup As Integer = TeachTeNaMode
        Dim zan As Integer = 0
        Dim i, jn, ln, wJ As Integer

        If gintJyugyo = 0 Then Return 0

        gintTYOICNT = 0
        If gintKamokuLL > 0 Or gintShiteFLG = 1 Then gintKamokuLLres(3) = 0
        Select Case sGoFlg
            Case 3 'HBpairのため
                If gintLIMIT < 50 Then gintSIKO = gintSIKO + (gintSIKO > 2) + (gintSIKO > 4) + (gintSIKO > 16) * 4
            Case 2 'ＳＥの教員間
                If gintLIMIT < 30 Then gintSIKO = gintSIKO + (gintSIKO > 2) + (gintSIKO > 4) + (gintSIKO > 16) * 4
        End Select
        TeachTeNaMode = 5

        For Each SS As Integer In fDOOrder2020(setJugyo, gintJyugyo)
            ' Only complete lessons, as sJSSETALL counts them.
            If JUGYO(SS).numMAX = 0 Then Continue For
            If JUGYO(SS).CRLT(0).intC = 0 Or JUGYO(SS).CRLT(0).intR = 0 Or JUGYO(SS).CRLT(0).intL = 0 Or JUGYO(SS).CRLT(0).intT = 0 Then Continue For
            ' The subject (gintKamokuLL) and the specified-lesson (gintShiteFLG = 1) selections.
            If gintKamokuLL > 0 AndAlso gintKamokuLL <> JUGYO(SS).CRLT(0).intL Then Continue For
            wJ = SS
            If gintShiteFLG = 1 AndAlso fJMatch(wJ) = 0 Then Continue For

            For i = 1 To JUGYO(SS).numMAX
                ' A fixed slot (above 19) or one already placed is not this pass's piece; a block
                ' is taken at its first slot.
                If JUGYO(SS).intHOPT(i) > 19 OrElse JUGYO(SS).intDnum(i) <> 0 OrElse JUGYO(SS).intHnum(i) <> 0 Then Continue For
                If Array.IndexOf(JUGYO(SS).intJnum, JUGYO(SS).intJnum(i), 1) <> i Then Continue For
                jn = JUGYO(SS).intJnum(i)
                ln = fDOLen2020(JUGYO(SS), jn)
                ' sGoFlg 4 is fJYURGo's pass over the linked lessons (連駒): single periods are left
                ' to the other passes and not counted.
                If sGoFlg = 4 AndAlso ln < 2 Then Continue For
                If gintCHUDAN = 0 Then Application.DoEvents() 'フリーズ防止策
                If gintCHUDAN = 0 AndAlso Not JUGYO(SS).CannotIn Then
                    fDOBlock2020(1, SS, jn, ln, flag, ratio)
                End If
                If JUGYO(SS).intDnum(i) = 0 Then zan += ln
            Next i
        Next

        TeachTeNaMode = ModeBackup
        gintSIKO = SikoBackup
        If gintKamokuLL > 0 Or gintShiteFLG = 1 Then gintKamokuLLres(3) = zan
        gintKamokuLLres(0) = gintKamokuLLres(1) + gintKamokuLLres(2) + gintKamokuLLres(3)
        Call sJSSETALL(True)
        Call MainAndSub.sJSSETNOKORI()
        Return zan
    End Function

    ''' <summary>
    ''' Lesson numbers 1 to cnt in the order of row 0 of setX (setJugyo or setSentaku, sorted by
    ''' fChkSRT); numbers the table lacks (not sorted yet, or added since) follow in their own
    ''' order.
    ''' </summary>
    Private Function fDOOrder2020(ByVal setX(,) As Integer, ByVal cnt As Integer) As List(Of Integer)
        Dim lst As New List(Of Integer)
        Dim seen As New HashSet(Of Integer)
        Dim n As Integer
        If setX IsNot Nothing AndAlso setX.GetUpperBound(0) >= 0 Then
            For n = 1 To Math.Min(cnt, setX.GetUpperBound(1))
                If setX(0, n) >= 1 AndAlso setX(0, n) <= cnt AndAlso seen.Add(setX(0, n)) Then lst.Add(setX(0, n))
            Next
        End If
        For n = 1 To cnt
            If seen.Add(n) Then lst.Add(n)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' The block length: the number of slots 1 to numMAX that share intJnum jn.
    ''' </summary>
    Private Function fDOLen2020(ByRef jyu As Define2.TblAllJYUGYO, ByVal jn As Integer) As Integer
        Dim n As Integer = 0
        For p As Integer = 1 To jyu.numMAX
            If jyu.intJnum(p) = jn Then n += 1
        Next
        Return n
    End Function

    ''' <summary>
    ''' Places one unplaced block (sj 1 = JUGYO, 2 = Sentaku) as the per-piece versions do:
    ''' STeianGONext marks its free periods in TenaARI (0) and lists the chains in TeNA. The free
    ''' periods are taken in the order TenaTBLMake prepares (TenaTBL1 for one period, TenaTBL2 for
    ''' a block, as FSenDOAK2020), one of the first ratio of them is drawn, and the level-1 chain
    ''' starting there is applied: each step leaves its old place (sJOutTujyo/2), takes its new day
    ''' and period, and is set there (sJSetTujyo/2). Returns True when the block got a place.
    ''' </summary>
    Private Function fDOBlock2020(ByVal sj As Integer, ByVal SS As Integer, ByVal jn As Integer, ByVal ln As Integer,
                                  ByVal AutoMode As Boolean, ByVal ratio As Double) As Boolean
        Dim tei As tblTEIAN
        Dim ANN As Integer
        Dim ANN2 As Integer
        Dim tbl() As TENAOSI.tblJIKAN
        Dim cand As New List(Of TENAOSI.tblJIKAN)
        Dim steps As New List(Of tblTEIAN)
        Dim D, H, i, k, lv, st, w, wLEN As Integer

        Try
            tei.intSJ = sj
            tei.intNum = SS
            tei.intJnum = jn : tei.intKnum = jn
            tei.intLEN = ln
            tei.intSDD = 0 : tei.intSHH = 0
            tei.intDDD = 0 : tei.intDHH = 0

            '正念場
            TENAOSINEXT.STeianGONext(tei, TenaARI, ANN, ANN2, AutoMode)
            If ANN = 0 OrElse gintCHUDAN <> 0 Then Return False

            If TenaTBL1 Is Nothing OrElse TenaTBL2 Is Nothing Then TenaTBLMake()
            If ln = 1 Then tbl = TenaTBL1 Else tbl = TenaTBL2
            For i = 1 To Math.Min(tbl(0).DDx, tbl.Length - 1)
                fDOCand2020(cand, tbl(i).DDx, tbl(i).HHx)
            Next
            ' Free periods the table does not list come last.
            For D = 1 To gintDay
                For H = 1 To gintHour
                    fDOCand2020(cand, D, H)
                Next
            Next
            If cand.Count = 0 Then Return False

            k = CInt(Math.Ceiling(cand.Count * ratio))
            If k < 1 Then k = 1
            If k > cand.Count Then k = cand.Count
            i = CInt(Int(Rnd() * k))
            D = cand(i).DDx : H = cand(i).HHx

            ' The level-1 entry at D, H starts the chain; the entries after it belong to the chain
            ' while their level keeps rising.
            st = 0
            For i = 1 To TeNAMAX
                If TeNA(i).intLeveL = 1 AndAlso TeNA(i).intDDD = D AndAlso TeNA(i).intDHH = H Then st = i : Exit For
            Next
            If st = 0 Then Return False
            lv = 0
            For i = st To TeNAMAX
                If TeNA(i).intLeveL <= lv Then Exit For
                lv = TeNA(i).intLeveL
                steps.Add(TeNA(i).Clones)
            Next

            For Each c As tblTEIAN In steps
                If c.intSDD > 0 And c.intSHH > 0 Then
                    wLEN = c.intLEN
                    If c.intSJ = 1 Then
                        sJOutTujyo(c.intNum, c.intJnum, wLEN, c.intSDD, c.intSHH)
                    Else
                        sJOutTujyo2(c.intNum, c.intJnum, wLEN, c.intSDD, c.intSHH)
                    End If
                End If
                For w = c.intJnum To c.intJnum + c.intLEN - 1
                    If c.intSJ = 1 Then
                        JUGYO(c.intNum).intDnum(w) = c.intDDD
                        JUGYO(c.intNum).intHnum(w) = c.intDHH + w - c.intJnum
                    Else
                        Sentaku(c.intNum).intDnum(w) = c.intDDD
                        Sentaku(c.intNum).intHnum(w) = c.intDHH + w - c.intJnum
                    End If
                Next
                If c.intDDD > 0 And c.intDHH > 0 Then
                    wLEN = c.intLEN
                    If c.intSJ = 1 Then
                        sJSetTujyo(c.intNum, c.intJnum, wLEN, c.intDDD, c.intDHH, c.intKnum)
                    Else
                        sJSetTujyo2(c.intNum, c.intJnum, wLEN, c.intDDD, c.intDHH)
                    End If
                End If
            Next
            If sj = 1 Then Return JUGYO(SS).intDnum(jn) <> 0
            Return Sentaku(SS).intDnum(jn) <> 0
        Catch ex As Exception
            ' As in the per-piece versions, a failed search leaves the block unplaced.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds day D, period H to the candidates when it is inside the grid, free in TenaARI (0) and
    ''' not listed yet.
    ''' </summary>
    Private Sub fDOCand2020(ByVal cand As List(Of TENAOSI.tblJIKAN), ByVal D As Integer, ByVal H As Integer)
        Dim c As TENAOSI.tblJIKAN
        If D < 1 OrElse D > gintDay OrElse H < 1 OrElse H > gintHour Then Exit Sub
        If TenaARI.iNM(D, H) <> 0 Then Exit Sub
        If cand.Exists(Function(x) x.DDx = D AndAlso x.HHx = H) Then Exit Sub
        c.DDx = D : c.HHx = H
        cand.Add(c)
    End Sub
End Module

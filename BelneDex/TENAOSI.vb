' Keeps the shared state for proposals and replacements, and the routines that swap one attribute
' of a scheduled lesson and then place it again in the timetable. sJchange works on a JUGYO entry
' and sSchange on a Sentaku entry. Each one snapshots the entry, changes its class, room, lesson
' or teacher, and calls PrepareForAI. Then, slot by slot, it removes the old placement, checks the
' freed position with the 2020 checker, and either puts the slot back or marks it blocked. It ends
' by calling sJSSETALL(False). sTeJJCRSTSet and sTeSSCRSTSet load attributes into a TenaDDS,
' tagging the source as 1 or 2, the same codes the change routines store in intSJ.
Partial Module TENAOSI
    Friend TenaAflg As Integer      '０＝処理しない、１＝　処理する

    Friend iTeianCNT As Integer
    Friend wkTeianCNT As Integer
    Friend gintTeianCNT As Integer
    Friend gintTeianCNT2 As Integer
    Friend giSikoBAK As Integer
    Friend gintDD As Integer
    ''' <summary>
    ''' Nested concurrent map: the outer key is an Integer, the inner key a pair of Integers, and
    ''' the value an Int16. Both levels can be read and written from several threads without extra
    ''' locking.
    ''' </summary>
    Friend OsiDicDHRNeededVacancy As Concurrent.ConcurrentDictionary(Of Integer, Concurrent.ConcurrentDictionary(Of Tuple(Of Integer, Integer), Int16))

    Friend BolShuffleMode As Boolean = False
    Friend BolNeedft2refresh As Boolean = False
    Friend TeDDS As TenaDDS
    Friend TeDDD As TenaDDS
    Friend TeMigi As TenaDDS
    Friend TeBlue As TenaDDS

    Friend TenatblV() As TenaTBL

    Friend TenatblVCnt As Integer

    Friend TenatblVI() As TenaTBL
    Friend TenatblVICnt As Integer

    '提案データ
    Friend TeNAMAX As Integer
    Friend TeNaDIM As Integer
    Friend TeAnnMAX As Integer
    Friend TeAnnEDA As Integer
    Friend TeNA() As tblTEIAN '定型の提案データ
    Friend TenaLEVEL As Integer
    Friend Const TENAOSI_1 As Integer = 1
    Friend TenaLV(96) As tblTEIAN

    '置き換え元データ
    Friend TeOSI() As tblTEIAN
    Friend TeOSIMAX As Integer

    Friend TeSU(,) As Integer  '選択を保留する時、保留中に選択した配列数を記録する為
    Friend nowSJ As Integer
    Friend nowJJSS As Integer
    Friend TEACHTeNA As tblTEIAN
    Friend TeachTeNaMode As Integer
    Friend TenaSJ As Integer
    Friend tenaNUM As Integer
    Friend tenaJnum As Integer
    Friend tenaKnum As Integer
    Friend tenaLen As Integer
    Friend TenaDD As Integer
    Friend TenaHH As Integer

    Friend gintTeTableMAX As Integer
    Friend gintiOSI As Integer  '素休読まれた回数
    Friend TenaTBL1() As tblJIKAN
    Friend TenaTBL2() As tblJIKAN
    Friend RndDHtbl(,) As tblJIKAN
    Friend iTenaTBL1 As Integer
    Friend iTenaTBL2 As Integer
    Friend TenaWK1 As Define.tbl1416
    Friend Tenawk2 As Define.tbl1416
    ''' <summary>
    ''' Built once at module load with the True constructor, while TenaWK1 and Tenawk2 start as
    ''' default values.
    ''' </summary>
    Friend TenaARI As Define.tbl1416 = New Define.tbl1416(True)
    ''' <summary>
    ''' VB array bounds are upper indexes, so TELVL holds indexes 0 to 100, TeTable 0 to 20 and
    ''' TenaLV 0 to 96.
    ''' </summary>
    Friend TELVL(100) As tblTEIAN
    Friend TeTable(20) As tblTEIAN

    Friend Function TenaDDSClones(ByVal target As TenaDDS) As TenaDDS
        Return target.Clones()
    End Function

    ''' <summary>
    ''' TeD is ByRef, so the caller's variable is replaced by the newly created TenaDDS.
    ''' </summary>
    Friend Sub sTeTCRTClear(ByRef TeD As TenaDDS)
        With TeD
            TeD = New TenaDDS
            .sRk = 1
        End With
    End Sub

    ''' <summary>
    ''' Reads class, room, lesson and teacher from the first CRLT entry of JUGYO(.sJJ), so .sJJ must
    ''' already be set and in range. sSJ = 1 marks JUGYO as the source.
    ''' </summary>
    Friend Sub sTeJJCRSTSet(ByRef TeD As TenaDDS)
        With TeD
            .sCC = JUGYO(.sJJ).CRLT(0).intC
            .sRR = JUGYO(.sJJ).CRLT(0).intR
            .sRk = 1
            .sLL = JUGYO(.sJJ).CRLT(0).intL
            .sTT = JUGYO(.sJJ).CRLT(0).intT
            .sSJ = 1
        End With
    End Sub

    ''' <summary>
    ''' Works like sTeJJCRSTSet but reads entry X of Sentaku(.sJJ).CRLT, keeps X in JNO and marks
    ''' the source with sSJ = 2. X is only read even though it is ByRef.
    ''' </summary>
    Friend Sub sTeSSCRSTSet(ByRef TeD As TenaDDS, ByRef X As Integer)
        With TeD
            .sCC = Sentaku(.sJJ).CRLT(X).intC
            .sRR = Sentaku(.sJJ).CRLT(X).intR
            .sLL = Sentaku(.sJJ).CRLT(X).intL
            .sTT = Sentaku(.sJJ).CRLT(X).intT
            .sRk = 1
            .JNO = X
            .sSJ = 2
        End With
    End Sub

    ''' <summary>
    ''' Returns 1 when, across CRLT entries 0 to intCRLTMAX, some entry has a selected class, some a
    ''' selected room, some a selected lesson and some a selected teacher. The four hits may come
    ''' from different entries: if entry 0 matches class and room and entry 1 matches lesson and
    ''' teacher, the result is 1. Otherwise it returns 0.
    ''' </summary>
    Friend Function fSMatch(ByRef SS As Integer) As Integer
        Dim wk As Integer = 0
        Dim inti As Integer
        Dim Intk As Integer = 0
        Dim iMini As Integer = 0
        Dim Intj As Integer = 0
        Dim Intx As Integer


        For Intx = 0 To Sentaku(SS).intCRLTMAX
            If gintSELClass(Sentaku(SS).CRLT(Intx).intC).FLG = 1 Then Intk = 1
            If gintSELRoom(Sentaku(SS).CRLT(Intx).intR).FLG = 1 Then iMini = 1
            If gintSELLesson(Sentaku(SS).CRLT(Intx).intL).FLG = 1 Then Intj = 1
            If gintSELTeach(Sentaku(SS).CRLT(Intx).intT).FLG = 1 Then inti = 1
        Next Intx

        If Intk > 0 And iMini > 0 And Intj > 0 And inti > 0 Then wk = 1

        Return wk
    End Function

    ''' <summary>
    ''' Stricter than fSMatch: only CRLT(0) is tested, and all four of its selection flags must be 1
    ''' for a result of 1.
    ''' </summary>
    Friend Function fJMatch(ByRef JJ As Integer) As Integer
        Dim wk As Integer = 0

        If gintSELClass(JUGYO(JJ).CRLT(0).intC).FLG = 1 _
          And gintSELLesson(JUGYO(JJ).CRLT(0).intL).FLG = 1 _
          And gintSELRoom(JUGYO(JJ).CRLT(0).intR).FLG = 1 _
          And gintSELTeach(JUGYO(JJ).CRLT(0).intT).FLG = 1 Then wk = 1

        Return wk
    End Function

    ''' <summary>
    ''' Flags elements 1 to Imax and stores the count in element 0's iNum, so index 0 acts as a
    ''' header. Imax must fit in a Short, and the array needs at least Imax + 1 elements. When Imax
    ''' is 0, no flag is set and iNum becomes 0.
    ''' </summary>
    Friend Sub sFILFLG(ByRef WkprnTBL() As prin.tprnTBL, ByRef Imax As Object)
        Dim i As Integer
        For i = 1 To CShort(Imax)
            WkprnTBL(i).FLG = 1
        Next i
        WkprnTBL(0).iNum = CShort(Imax)
    End Sub

    ''' <summary>
    ''' cCRLT picks which attribute of CRLT(0) becomes iDe: 1 class, 2 room, 3 lesson, 4 teacher.
    ''' Any other code, iSo equal to iDe, or a negative id returns without changing anything.
    ''' </summary>
    Friend Sub sJchange(ByRef JJ As Integer, ByRef cCRLT As Integer, ByRef iSo As Integer, ByRef iDe As Integer)
        Dim i, j, Iroom, k, x, y As Integer
        Dim OneOsi As tblTEIAN
        Dim Aro(2) As Define2.TblAllJYUGYO
        Aro(0) = New Define2.TblAllJYUGYO(True)
        Aro(1) = New Define2.TblAllJYUGYO(True)
        Aro(2) = New Define2.TblAllJYUGYO(True)
        If iSo = iDe Or iSo < 0 Or iDe < 0 Then Exit Sub

        ' Aro(0) keeps the attributes from before the change so the old placement can be removed
        ' under them. Aro(2) later holds the state after the change.
        Aro(0) = tJYUGYOClones(JUGYO(JJ))

        Select Case cCRLT
            Case 1
                '教科置換

                If Trim(Class_Renamed(JUGYO(JJ).CRLT(0).intC).strName) = Trim(Room(JUGYO(JJ).CRLT(0).intR).strName) Then
                    JUGYO(JJ).CRLT(0).intC = iDe
                    Iroom = 0
                    For i = 1 To gintRoom
                        If Trim(Class_Renamed(JUGYO(JJ).CRLT(0).intC).strName) = Trim(Room(i).strName) Then Iroom = i : Exit For
                    Next
                    If Iroom = 0 And JUGYO(JJ).CRLT(0).intC <= gintRoom Then Iroom = JUGYO(JJ).CRLT(0).intC
                    JUGYO(JJ).CRLT(0).intR = Iroom
                Else
                    JUGYO(JJ).CRLT(0).intC = iDe
                End If

            Case 2
                '教室置換
                JUGYO(JJ).CRLT(0).intR = iDe

            Case 3
                '科目置換


                If Lesson(JUGYO(JJ).CRLT(0).intL).intRoom = JUGYO(JJ).CRLT(0).intR Then
                    If Lesson(iDe).intRoom = 0 Then
                    Else
                        JUGYO(JJ).CRLT(0).intR = Lesson(iDe).intRoom
                    End If
                End If
                JUGYO(JJ).CRLT(0).intL = iDe

            Case 4
                '教員置換
                JUGYO(JJ).CRLT(0).intT = iDe
            Case Else
                Exit Sub
        End Select
        Aro(2) = tJYUGYOClones(JUGYO(JJ))
        JUGYO(JJ).J_PrepareForAI()
        If JUGYO(JJ).numMAX = 0 Then Exit Sub
        For k = 1 To JUGYO(JJ).numMAX
            ' Each slot gets a fresh grid for fChkJ2020Next to fill: days 0 to gintDay, each with
            ' hours 0 to gintHour of new INMSet values, and hour 0 flagged with RType -1.
            Dim inm(gintDay)() As AI2020.INMSet
            inm = Array.ConvertAll(inm, Function(wkAR As AI2020.INMSet())
                                            Array.Resize(wkAR, gintHour + 1)
                                            wkAR = Array.ConvertAll(wkAR, Function(chNH As AI2020.INMSet) New AI2020.INMSet(True))
                                            wkAR(0).RType = -1
                                            Return wkAR
                                        End Function)
            ' For the first slot of a block (intJnum equal to intKnum), the old attributes go back
            ' first so the removal below matches what was placed.
            If JUGYO(JJ).intJnum(k) = JUGYO(JJ).intKnum(k) Then
                JUGYO(JJ).CRLT(0) = Aro(0).CRLT(0).Clones
            End If
            x = JUGYO(JJ).intDnum(k)
            i = JUGYO(JJ).intHnum(k)
            If x >= 0 And i >= 0 Then
                OneOsi.intSJ = 1
                OneOsi.intNum = JJ
                OneOsi.intKnum = k
                OneOsi.intJnum = k
                OneOsi.intLEN = 0
                ' intLEN counts the slots that share this slot's intJnum, giving the block length
                ' that the removal and placement calls use.
                For j = 1 To JUGYO(JJ).numMAX
                    If JUGYO(JJ).intJnum(j) = JUGYO(JJ).intJnum(k) Then
                        OneOsi.intLEN = OneOsi.intLEN + 1
                    End If
                Next
                OneOsi.intSDD = 0
                OneOsi.intSHH = 0
                OneOsi.intDDD = 0
                OneOsi.intDHH = 0
                ' The block must end within gintHour. For example, i=5 with length 2 ends at 6
                ' and passes when gintHour >= 6.
                If (OneOsi.intLEN + i - 1 <= gintHour) AndAlso
                        (JUGYO(JJ).intJnum(k) = JUGYO(JJ).intKnum(k)) Then

                    ' An intHOPT below 19 takes the regular removal; 19 and above takes the
                    ' Kakutei removal.
                    If JUGYO(JJ).intHOPT(k) < 19 Then
                        Call sJOutTujyo(OneOsi.intNum, OneOsi.intJnum,
                                            OneOsi.intLEN, x, i)
                    Else
                        komaCHK.sOutKakutei(2, OneOsi.intNum, OneOsi.intJnum, OneOsi.intLEN, x, i)

                    End If

                    ' After removal the new attributes are restored and the slot is cleared, so
                    ' the check sees the lesson as unplaced under its new values.
                    JUGYO(JJ).CRLT(0) = Aro(2).CRLT(0).Clones
                    JUGYO(JJ).intDnum(k) = 0
                    JUGYO(JJ).intHnum(k) = 0
                    j = fChkJ2020Next(OneOsi, inm)
                    ' The slot is put back only if the old day x and hour i report RType 0 and
                    ' Canremove 0. True is -1 in VB, so each gSPFlg equal to 5 adds 1 to the test.
                    ' For example, iDe = 0 with gSPFlg = 5 gives 0 + 1 = 1 and passes, but iDe = 0
                    ' with neither flag at 5 gives 0 and fails.
                    If inm(x)(i).RType = 0 AndAlso inm(x)(i).Canremove = 0 AndAlso
                        (iDe - (gSPFlg = 5) - (gSPFlg2 = 5)) > 0 Then
                        If JUGYO(JJ).intHOPT(k) < 19 Then
                            Call sJSetTujyo(OneOsi.intNum, OneOsi.intJnum,
                                                OneOsi.intLEN, x, i, OneOsi.intKnum)
                        Else
                            Call sJSetKakutei(OneOsi.intNum, OneOsi.intJnum,
                                                OneOsi.intLEN, x, i)
                        End If

                        JUGYO(JJ).intDnum(k) = x
                        JUGYO(JJ).intHnum(k) = i

                    Else
                        ' When the slot cannot return, it stays cleared and iOPT marks the old day
                        ' and hour. An intHOPT above 19 drops by 10, so 25 becomes 15 and takes
                        ' the regular route afterwards; 19 itself stays.
                        JUGYO(JJ).iOPT(x, i) = 1
                        If JUGYO(JJ).intHOPT(k) > 19 Then JUGYO(JJ).intHOPT(k) = JUGYO(JJ).intHOPT(k) - 10

                    End If
                    ' Refreshes the post-change snapshot so later head slots restore the latest
                    ' state, including placements just made.
                    Aro(2) = tJYUGYOClones(JUGYO(JJ))
                Else
                    y = i + JUGYO(JJ).intKnum(k) - JUGYO(JJ).intJnum(k)

                    ' Slots that are not block heads, or blocks that run past gintHour, follow the
                    ' previous slot: if it has an hour, this slot takes the next hour on the same
                    ' day. Otherwise it is cleared. For k = 1 this reads index 0.
                    If JUGYO(JJ).intHnum(k - 1) > 0 Then
                        JUGYO(JJ).intHnum(k) = JUGYO(JJ).intHnum(k - 1) + 1
                        JUGYO(JJ).intDnum(k) = JUGYO(JJ).intDnum(k - 1)
                    Else
                        JUGYO(JJ).intDnum(k) = 0
                        JUGYO(JJ).intHnum(k) = 0
                        If JUGYO(JJ).intHOPT(k) > 19 Then JUGYO(JJ).intHOPT(k) = JUGYO(JJ).intHOPT(k) - 10

                    End If

                End If
            End If
        Next
        Aro(2) = tJYUGYOClones(JUGYO(JJ))
        ' PrepareForAI runs again on the final state before sJSSETALL(False).
        JUGYO(JJ).J_PrepareForAI()
        Call sJSSETALL(False)

    End Sub
    '通常用
    Friend Sub sSchange(ByVal SS As Integer, ByVal cCRLT As Integer, ByVal iSo As Integer, ByVal iDe As Integer, ByVal iJUN As Integer)
        Dim i, j, Iroom, k, x, y As Integer
        Dim OneOsi As tblTEIAN
        Dim Aro(2) As Define2.TblAllJYUGYO
        ' Aro is set up before the early-exit test. Aro(0) and Aro(2) play the same roles as in
        ' sJchange, filled through tblGoudoClones.
        Define2.InitTbGOUDO(Aro)
        If iSo = iDe Or iDe < 0 Or iSo < 0 Then Exit Sub

        Aro(0) = Define2.tblGoudoClones(Sentaku(SS))

        Select Case cCRLT
            Case 1
                '教科置換

                If Trim(Class_Renamed(Sentaku(SS).CRLT(iJUN).intC).strName) = Trim(Room(Sentaku(SS).CRLT(iJUN).intR).strName) Then
                    Sentaku(SS).CRLT(iJUN).intC = iDe

                    Iroom = 0
                    For i = 1 To gintRoom
                        If Trim(Class_Renamed(Sentaku(SS).CRLT(iJUN).intC).strName) = Trim(Room(i).strName) Then Iroom = i : Exit For
                    Next
                    If Iroom = 0 And Sentaku(SS).CRLT(iJUN).intC <= gintRoom Then Iroom = Sentaku(SS).CRLT(iJUN).intC
                    Sentaku(SS).CRLT(iJUN).intR = Iroom
                Else
                    Sentaku(SS).CRLT(iJUN).intC = iDe
                End If

            Case 2
                '教室置換
                Sentaku(SS).CRLT(iJUN).intR = iDe

            Case 3
                '科目置換


                If Lesson(Sentaku(SS).CRLT(iJUN).intL).intRoom = Sentaku(SS).CRLT(iJUN).intR Then
                    If Lesson(iDe).intRoom = 0 Then
                    Else
                        Sentaku(SS).CRLT(iJUN).intR = Lesson(iDe).intRoom
                    End If
                End If
                Sentaku(SS).CRLT(iJUN).intL = iDe

            Case 4
                '教員置換
                Sentaku(SS).CRLT(iJUN).intT = iDe
            Case Else
                Exit Sub
        End Select
        Aro(2) = Define2.tblGoudoClones(Sentaku(SS))
        Sentaku(SS).S_PrepareForAI()
        If Sentaku(SS).numMAX = 0 Then Exit Sub
        For k = 1 To Sentaku(SS).numMAX
            Dim inm(gintDay)() As AI2020.INMSet
            inm = Array.ConvertAll(inm, Function(wkAR As AI2020.INMSet())
                                            Array.Resize(wkAR, gintHour + 1)
                                            wkAR = Array.ConvertAll(wkAR, Function(chNH As AI2020.INMSet) New AI2020.INMSet(True))
                                            wkAR(0).RType = -1
                                            Return wkAR
                                        End Function)
            x = Sentaku(SS).intDnum(k)
            i = Sentaku(SS).intHnum(k)
            If x >= 0 And i >= 0 Then
                OneOsi.intSJ = 2
                OneOsi.intNum = SS
                OneOsi.intKnum = k
                OneOsi.intJnum = k
                OneOsi.intLEN = 0
                For j = 1 To Sentaku(SS).numMAX
                    If Sentaku(SS).intJnum(j) = Sentaku(SS).intJnum(k) Then
                        OneOsi.intLEN = OneOsi.intLEN + 1
                    End If
                Next
                OneOsi.intSDD = 0
                OneOsi.intSHH = 0
                OneOsi.intDDD = 0
                OneOsi.intDHH = 0

                If OneOsi.intLEN + i - 1 <= gintHour _
                        AndAlso Sentaku(SS).intJnum(k) = Sentaku(SS).intKnum(k) Then
                    ' The old attributes of entry iJUN go back only here, just before removal. In
                    ' this routine removal uses sJOutTujyo2 whatever intHOPT is.
                    Sentaku(SS).CRLT(iJUN) = Aro(0).CRLT(iJUN).Clones

                    Call sJOutTujyo2(OneOsi.intNum, OneOsi.intJnum,
                                            OneOsi.intLEN, x, i)
                    Sentaku(SS).CRLT(iJUN) = Aro(2).CRLT(iJUN).Clones
                    Sentaku(SS).intDnum(k) = 0
                    Sentaku(SS).intHnum(k) = 0
                    j = fChkS2020Next(OneOsi, inm)
                    ' Same RType, Canremove and iDe/gSPFlg test as in sJchange.
                    If inm(x)(i).RType = 0 AndAlso inm(x)(i).Canremove = 0 AndAlso
                        (iDe - (gSPFlg = 5) - (gSPFlg2 = 5)) > 0 Then
                        ' The threshold here is 39: below 39 places the slot regularly, 39 and
                        ' above uses the Kakutei placement. On failure, values above 39 drop by
                        ' 10, for example 45 to 35.
                        If Sentaku(SS).intHOPT(k) < 39 Then
                            Call sJSetTujyo2(OneOsi.intNum, OneOsi.intJnum,
                                                OneOsi.intLEN, x, i)
                        Else
                            Call sJSetKakutei2(OneOsi.intNum, OneOsi.intJnum,
                                                OneOsi.intLEN, x, i)
                        End If

                        Sentaku(SS).intDnum(k) = x
                        Sentaku(SS).intHnum(k) = i

                    Else
                        Sentaku(SS).iOPT(x, i) = 1
                        If Sentaku(SS).intHOPT(k) > 39 Then Sentaku(SS).intHOPT(k) = Sentaku(SS).intHOPT(k) - 10

                    End If
                    Aro(2) = Define2.tblGoudoClones(Sentaku(SS))
                Else
                    y = i + Sentaku(SS).intKnum(k) - Sentaku(SS).intJnum(k)

                    ' Only the hour follows the previous slot here; intDnum(k) keeps its current
                    ' value.
                    If Sentaku(SS).intHnum(k - 1) > 0 Then
                        Sentaku(SS).intHnum(k) = Sentaku(SS).intHnum(k - 1) + 1
                    Else
                        Sentaku(SS).intDnum(k) = 0
                        Sentaku(SS).intHnum(k) = 0
                        If Sentaku(SS).intHOPT(k) > 39 Then Sentaku(SS).intHOPT(k) = Sentaku(SS).intHOPT(k) - 10
                    End If

                End If
            End If
        Next
        Aro(2) = Define2.tblGoudoClones(Sentaku(SS))
        ' Final PrepareForAI on the changed entry, followed by sJSSETALL(False) as in sJchange.
        Sentaku(SS).S_PrepareForAI()
        Call sJSSETALL(False)
    End Sub

End Module

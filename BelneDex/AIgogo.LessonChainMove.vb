' Moves one lesson to another slot by applying a chain of relocation proposals, and keeps the
' shared timetable globals consistent while doing so. FJyuDOAK2020 asks TENAOSINEXT.STeianGONext
' for proposals on a single lesson. It then reads the levelled entries in TeNA and picks one chain
' from them. It applies that chain's steps in level order to JUGYO or Sentaku through the sJOut
' and sJSet routines. It narrows Define.gintSIKO and TeachTeNaMode while it works and restores
' both at the end. fSenDO and fJYUDO simply forward to their 2020 routines.
Option Strict Off
Option Explicit On
Partial Module AIgogo
    ''' <summary>
    ''' Both wrappers pass the fixed arguments False and 0.1 to the matching 2020 routine and return
    ''' its result unchanged.
    ''' </summary>
    Public Function fSenDO(ByVal sGoFlg As Integer) As Integer
        Return fSenDO2020(sGoFlg, False, 0.1)
    End Function
    Public Function fJYUDO(ByVal sGoFlg As Integer) As Integer
        fJYUDO = fJYUDO2020(sGoFlg, False, 0.1)
    End Function
    ''' <summary>
    ''' Returns 1 only when a chain was found and applied, and 0 when moves are switched off,
    ''' nothing qualifies, or an exception occurs.
    ''' </summary>
    Public Function FJyuDOAK2020(ByVal sGoFlg As Integer, ByRef SS As Integer, ByRef JJ As Integer) As Integer
        Dim sj As Integer
        Dim num As Integer
        Dim WK() As TENAOSI.tblTEIAN
        Dim wkR2 As TENAOSI.tblTEIAN
        Dim tagJ1 As Integer
        Dim hagJ1 As Integer
        Dim tagZen As Integer
        Dim tag As Integer
        Dim cnt2 As Integer
        Dim tTUIKA As Integer
        Dim tmemo As Integer
        Dim CT2 As Integer
        Dim iLV As Integer
        Dim tagZOKI As Integer
        ' WK is indexed by level, so a level over 100 throws, and the Catch swallows it and
        ' returns 0.
        ReDim WK(100)

        Try
            ' This exit comes before any global is saved or changed, so it skips the restore block
            ' without harm.
            If Define.gintJyugyo = 0 Then
                FJyuDOAK2020 = 0
                Exit Function
            End If
            gintTYOICNT = 0
            FJyuDOAK2020 = 0
            If gintKamokuLL > 0 Or Define.gintShiteFLG = 1 Then
                gintKamokuLLres(3) = 0
            End If
            ' Saved here so the lines after the Try can restore them, even when an exception was
            ' swallowed.
            sj = TeachTeNaMode
            num = Define.gintSIKO
            giSikoBAK = Define.gintSIKO
            ' With Option Strict Off, a True comparison counts as -1, so each threshold lowers
            ' gintSIKO. For example, 20 becomes 20-1-1-4=14 and 3 becomes 2.
            Select Case sGoFlg
                Case 3 'HBpairのため
                    If gintLIMIT < 50 Then
                        Define.gintSIKO = Define.gintSIKO +
                        (Define.gintSIKO > 2) +
                        (Define.gintSIKO > 4) +
                        (Define.gintSIKO > 16) * 4
                    End If
                Case 2 'ＳＥの教員間
                    If gintLIMIT < 30 Then
                        Define.gintSIKO = Define.gintSIKO +
                        (Define.gintSIKO > 2) +
                        (Define.gintSIKO > 4) +
                        (Define.gintSIKO > 16) * 4
                    End If
            End Select
            tagJ1 = 1
            hagJ1 = 1
            If gintKamokuLL > 0 Then
                If gintKamokuLL = JUGYO(SS).CRLT(0).intL Then
                    tagZOKI = 0
                Else
                    tagZOKI = gintKamokuLL
                End If
            Else
                tagZOKI = 0
            End If

            If Define.gintShiteFLG = 1 Then
                If fJMatch(SS) = 0 Then tagZOKI = 1
            End If
            ' Only a lesson that already has a nonzero day at JJ is considered for a move.
            If JUGYO(SS).intDnum(JJ) <> 0 Then
                TeachTeNaMode = 5
                cnt2 = 0
                tmemo = JUGYO(SS).intJnum(JJ)
                ' Counts the entries from 1 to numMAX that share JJ's intJnum. Only a lesson whose
                ' value is unique gets a proposal.
                For iLV = 1 To JUGYO(SS).numMAX
                    If tmemo = JUGYO(SS).intJnum(iLV) Then cnt2 = cnt2 + 1
                Next iLV
                If cnt2 = 1 Then
                    ' The request covers one lesson whose source is its current day and hour. Its
                    ' destination is left at zero for the proposal routine to decide.
                    wkR2.intSJ = 1
                    wkR2.intNum = SS
                    wkR2.intJnum = tmemo
                    wkR2.intKnum = tmemo
                    wkR2.intLEN = cnt2
                    wkR2.intSDD = JUGYO(SS).intDnum(tmemo)
                    wkR2.intSHH = JUGYO(SS).intHnum(tmemo)
                    wkR2.intDDD = 0
                    wkR2.intDHH = 0
                    Dim tenMaxSender As Integer = 0
                    Dim tenMaxReciever As Integer = 0

                    tagJ1 = 1
                    TENAOSINEXT.STeianGONext(wkR2, TenaARI, tenMaxSender, tenMaxReciever, True)
                    ' No proposal means nothing is changed and the result stays 0.
                    If tenMaxSender > 0 Then
                        FJyuDOAK2020 = 1
                        If tenMaxSender > 1 Then
                            ' Rnd() > 0.5 is -1 when True, so negating it gives 1. With several
                            ' proposals, chain 0 or chain 1 is chosen at random.
                            tagZOKI = -(Rnd() > 0.5)
                        Else
                            tagZOKI = 0
                        End If


                        tagZen = 0
                        tag = 0
                        cnt2 = 0
                        For CT2 = 1 To TeNAMAX
                            If TeNA(CT2).intLeveL > tagZen Then
                                tagZen = TeNA(CT2).intLeveL
                                WK(tagZen) = TeNA(CT2).Clones
                            Else
                                If cnt2 = tagZOKI Then
                                    tag = tagZen
                                    Exit For
                                End If
                                cnt2 = cnt2 + 1
                                tagZen = TeNA(CT2).intLeveL
                                WK(tagZen) = TeNA(CT2).Clones
                            End If
                        Next CT2

                        If tag = 0 Then tag = tagZen
                        For CT2 = 1 To tag
                            ' The lesson is first cleared from its old slot, but only if it had a
                            ' real day and hour.
                            If WK(CT2).intSDD > 0 And WK(CT2).intSHH > 0 Then
                                tTUIKA = WK(CT2).intSHH + WK(CT2).intJnum - WK(CT2).intKnum
                                If WK(CT2).intSJ = 1 Then
                                    Call sJOutTujyo(WK(CT2).intNum, WK(CT2).intJnum, WK(CT2).intLEN, WK(CT2).intSDD, WK(CT2).intSHH)

                                Else
                                    Call sJOutTujyo2(WK(CT2).intNum, WK(CT2).intJnum, WK(CT2).intLEN, WK(CT2).intSDD, WK(CT2).intSHH)
                                End If
                            End If
                            ' Every lesson in the run gets the destination day, and its hour is
                            ' offset by its position. For a run of 2 starting at DHH=3, the hours
                            ' are 3 and 4.
                            For iLV = WK(CT2).intJnum To WK(CT2).intJnum + WK(CT2).intLEN - 1
                                If WK(CT2).intSJ = 1 Then
                                    JUGYO(WK(CT2).intNum).intDnum(iLV) = WK(CT2).intDDD
                                    JUGYO(WK(CT2).intNum).intHnum(iLV) = WK(CT2).intDHH + iLV - WK(CT2).intJnum
                                Else
                                    Sentaku(WK(CT2).intNum).intDnum(iLV) = WK(CT2).intDDD
                                    Sentaku(WK(CT2).intNum).intHnum(iLV) = WK(CT2).intDHH + iLV - WK(CT2).intJnum
                                End If
                            Next iLV
                            ' A zero destination leaves the lessons written as unplaced without
                            ' calling the set routine.
                            If WK(CT2).intDDD > 0 And WK(CT2).intDHH > 0 Then
                                tTUIKA = WK(CT2).intDHH
                                If WK(CT2).intSJ = 1 Then
                                    Call sJSetTujyo(WK(CT2).intNum, WK(CT2).intJnum, WK(CT2).intLEN, WK(CT2).intDDD, tTUIKA, WK(CT2).intKnum)

                                Else
                                    Call sJSetTujyo2(WK(CT2).intNum, WK(CT2).intJnum, WK(CT2).intLEN, WK(CT2).intDDD, tTUIKA)
                                End If
                            End If
                        Next CT2
                    End If
                End If
            End If
        Catch ex As Exception
            ' A failed move is not reported as done.
            FJyuDOAK2020 = 0
        End Try
        ' Slot 0 is recomputed as the sum of slots 1 to 3 on every path that reaches the end.
        gintKamokuLLres(0) = gintKamokuLLres(1) + gintKamokuLLres(2) + gintKamokuLLres(3)
        Define.gintSIKO = num
        TeachTeNaMode = sj
        ' The refresh runs whether or not the move succeeded.
        Call sJSSETALL(True)

    End Function
End Module

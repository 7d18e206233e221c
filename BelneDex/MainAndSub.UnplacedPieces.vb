Option Strict Off
Option Explicit On

Partial Module MainAndSub
    ''' <summary>
    ''' 残り駒配列の作成 NOKORI()の生成. Makes the same scan as sJSSETALL: the complete lessons
    ''' (JUGYO whose CRLT(0) has class, room, lesson and teacher; Sentaku whose every CRLT row has
    ''' them) and their slots that are not fixed (intHOPT up to 19 / 39) and have no day and period.
    ''' Each unplaced block gets one NOKORI entry, taken at its first slot: Ktype 0 for JUGYO and 1
    ''' for Sentaku, the lesson number, intJnum = intKnum = the block's Jnum, intLEN its length, and
    ''' the class, room, lesson and teacher (for a Sentaku those of its first CRLT row marked for the
    ''' slot, whose index is intJ). NOKORI(0).intNum holds the number of entries, and gintNOKORISJ
    ''' the number of unplaced slots, counted as sJSSETALL counts gintNOKORI.
    ''' </summary>
    Public Sub sJSSETNOKORI()
        Dim lst As New List(Of AIgogo.tblNOKORI)
        Dim wk As AIgogo.tblNOKORI
        Dim cnt As Integer = 0
        Dim h, i, k, p, flgA As Integer

        '# 通常授業
        For h = 1 To gintJyugyo
            If JUGYO(h).CRLT(0).intC <> 0 And JUGYO(h).CRLT(0).intR <> 0 And JUGYO(h).CRLT(0).intL <> 0 And JUGYO(h).CRLT(0).intT <> 0 Then
                For i = 1 To JUGYO(h).numMAX
                    If JUGYO(h).intHOPT(i) <= 19 And JUGYO(h).intDnum(i) = 0 And JUGYO(h).intHnum(i) = 0 Then
                        cnt += 1
                        If Array.IndexOf(JUGYO(h).intJnum, JUGYO(h).intJnum(i), 1) = i Then
                            wk = New AIgogo.tblNOKORI
                            wk.Ktype = 0
                            wk.intNum = h
                            wk.intJnum = JUGYO(h).intJnum(i)
                            wk.intKnum = wk.intJnum
                            For p = 1 To JUGYO(h).numMAX
                                If JUGYO(h).intJnum(p) = wk.intJnum Then wk.intLEN += 1
                            Next p
                            wk.intC = JUGYO(h).CRLT(0).intC
                            wk.intR = JUGYO(h).CRLT(0).intR
                            wk.intL = JUGYO(h).CRLT(0).intL
                            wk.intT = JUGYO(h).CRLT(0).intT
                            lst.Add(wk)
                        End If
                    End If
                Next i
            End If
        Next h

        '# 選択授業
        For h = 1 To gintSJyugyo
            flgA = 0
            For k = 1 To Sentaku(h).intCRLTMAX
                If Sentaku(h).CRLT(k).intC = 0 Or Sentaku(h).CRLT(k).intR = 0 Or Sentaku(h).CRLT(k).intL = 0 Or Sentaku(h).CRLT(k).intT = 0 Then flgA = 1
            Next k
            If Sentaku(h).intCRLTMAX > 0 And flgA = 0 Then
                For i = 1 To Sentaku(h).numMAX
                    If Sentaku(h).intHOPT(i) <= 39 And Sentaku(h).intDnum(i) = 0 And Sentaku(h).intHnum(i) = 0 Then
                        cnt += 1
                        If Array.IndexOf(Sentaku(h).intJnum, Sentaku(h).intJnum(i), 1) = i Then
                            wk = New AIgogo.tblNOKORI
                            wk.Ktype = 1
                            wk.intNum = h
                            wk.intJnum = Sentaku(h).intJnum(i)
                            wk.intKnum = wk.intJnum
                            For p = 1 To Sentaku(h).numMAX
                                If Sentaku(h).intJnum(p) = wk.intJnum Then wk.intLEN += 1
                            Next p
                            ' The first row marked "○" for this slot; the first row when none is.
                            wk.intJ = 1
                            For k = 1 To Sentaku(h).intCRLTMAX
                                If Sentaku(h).CRLT(k).jFlg IsNot Nothing AndAlso Sentaku(h).CRLT(k).jFlg.Length >= i AndAlso Sentaku(h).CRLT(k).jFlg(i - 1) = "○"c Then
                                    wk.intJ = k
                                    Exit For
                                End If
                            Next k
                            wk.intC = Sentaku(h).CRLT(wk.intJ).intC
                            wk.intR = Sentaku(h).CRLT(wk.intJ).intR
                            wk.intL = Sentaku(h).CRLT(wk.intJ).intL
                            wk.intT = Sentaku(h).CRLT(wk.intJ).intT
                            lst.Add(wk)
                        End If
                    End If
                Next i
            End If
        Next h

        ReDim NOKORI(lst.Count)
        For i = 1 To lst.Count
            NOKORI(i) = lst(i - 1)
        Next i
        NOKORI(0).intNum = lst.Count
        gintNOKORISJ = cnt
    End Sub
End Module

' Checks day/hour slots for records held in the shared JUGYO and Sentaku arrays, whose entries
' 1..numMAX carry a placed day (intDnum), hour (intHnum), entry key (intJnum) and head key
' (intKnum). fChkJ fills a caller-supplied day-by-hour grid with status codes for one JUGYO entry
' and returns how many slots stay 0. fChkTObi returns 34 when a candidate slot lies within
' gintOBIFLG usable steps of an already placed entry. fAKCNT counts placed head entries that
' fWatchJ or fWatchS flag with StatFLG 7 or more. All of them walk a grid of gintDay days by
' gintHour hours, indexed from 1.
Partial Module AIgogo
    ''' <summary>
    ''' Returns 34 when the slot (iDs, iHs) sits too close to an already placed entry, else 0.
    ''' Distance is counted in usable slots. From each placed slot the code walks gintOBIFLG steps
    ''' forward and the same number backward, hours first, rolling into the next or previous day and
    ''' from the last day back to the first, so the grid behaves as one ring. iDs and iHs are only
    ''' read.
    ''' </summary>
    Function fChkTObi(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef iDs As Integer, ByRef iHs As Integer) As Integer
        ' A run-time error, such as an index past an array bound, resumes at the following
        ' statement instead of leaving the function, so the scan carries on and the result stays 0
        ' unless a match sets 34.
        On Error Resume Next
        Dim Ds, Ds2, Hs, Hs2, bn, cr, i, cls, knm, LEN1 As Integer
        Dim myLSN, myCLS1, myNUM, myJnum, myKnum As Integer
        fChkTObi = 0
        Dim ii1 As Integer = 0
        Dim ii2 As Integer = 0
        myLSN = 0
        myCLS1 = 0
        ' gintOBIFLG is both the switch and the step count; with 0 or less nothing is checked and
        ' 0 is returned.
        If gintOBIFLG > 0 Then
            ' With gintNIDOBI above 0, only the other entries of the candidate's own record are
            ' compared. Otherwise the Else branch below also compares entries of other records.
            If gintNIDOBI > 0 Then '二時限以上確保
                ' intSJ = 1 selects the JUGYO array; any other value selects Sentaku, and the walk
                ' is the same in both.
                If TenaTEIAN.intSJ = 1 Then
                    myNUM = TenaTEIAN.intNum
                    myJnum = TenaTEIAN.intJnum
                    myKnum = TenaTEIAN.intKnum
                    LEN1 = TenaTEIAN.intLEN
                    ' Entries are read from index 1 up to numMAX; with numMAX 0 nothing is
                    ' compared.
                    If JUGYO(myNUM).numMAX >= 1 Then
                        For i = 1 To JUGYO(myNUM).numMAX
                            ' Entries sharing the candidate's intJnum are passed over so the
                            ' candidate is not measured against itself. Entries with day or hour 0
                            ' count as unplaced and are ignored.
                            If JUGYO(myNUM).intJnum(i) <> myJnum And JUGYO(myNUM).intDnum(i) > 0 And JUGYO(myNUM).intHnum(i) > 0 Then
                                Ds = JUGYO(myNUM).intDnum(i)
                                ' Ds/Hs walk forward and Ds2/Hs2 walk backward, both starting at
                                ' the placed slot. The placed slot itself is never compared, only
                                ' its neighbours.
                                Ds2 = Ds
                                Hs = JUGYO(myNUM).intHnum(i)
                                Hs2 = Hs
                                ' Example with gintHour 6, gintDay 5, gintOBIFLG 2, an entry at
                                ' day 2 hour 6 and no skipped slots. Step 1 gives forward (3,1)
                                ' and backward (2,5), and step 2 gives (3,2) and (2,4), so a
                                ' candidate at any of these four returns 34. Forward and backward
                                ' are tested in turn at each step, and the first hit ends the
                                ' search.
                                For knm = 1 To gintOBIFLG
                                    Hs = Hs + 1
                                    ' Past the last hour the walk moves to hour 1 of the next day,
                                    ' and past the last day it returns to day 1, so the last slot
                                    ' of the grid neighbours the first.
                                    If Hs > gintHour Then
                                        Hs = 1
                                        Ds = Ds + 1
                                        If Ds > gintDay Then
                                            Ds = 1
                                        End If
                                    End If
                                    ' Passes over slots whose base-grid value is 0, 17 or 57 so they
                                    ' do not use up a step.
                                    Do While gintKihon.iNM(Ds, Hs) = 0 Or gintKihon.iNM(Ds, Hs) = 17 Or gintKihon.iNM(Ds, Hs) = 57
                                        Hs = Hs + 1
                                        If Hs > gintHour Then
                                            Hs = 1
                                            Ds = Ds + 1
                                            If Ds > gintDay Then
                                                Ds = 1
                                            End If
                                        End If
                                    Loop
                                    ' The test comes after skipping, so the forward walk only ever
                                    ' lands on a usable slot. A candidate sitting on a skipped
                                    ' slot is never matched by it.
                                    If Ds = iDs And Hs = iHs Then
                                        fChkTObi = 34
                                        Exit Function
                                    End If
                                    ' The backward walk mirrors the forward one: before hour 1 it
                                    ' moves to the last hour of the previous day, and before day 1
                                    ' to the last day.
                                    Hs2 = Hs2 - 1
                                    If Hs2 < 1 Then
                                        Hs2 = gintHour
                                        Ds2 = Ds2 - 1
                                        If Ds2 < 1 Then
                                            Ds2 = gintDay
                                        End If
                                    End If
                                    ' Skips the same three base-grid values going backward, so
                                    ' skipped slots do not count toward the distance in either
                                    ' direction.
                                    Do While gintKihon.iNM(Ds2, Hs2) = 0 Or gintKihon.iNM(Ds2, Hs2) = 17 Or gintKihon.iNM(Ds2, Hs2) = 57
                                        Hs2 = Hs2 - 1
                                        If Hs2 < 1 Then
                                            Hs2 = gintHour
                                            Ds2 = Ds2 - 1
                                            If Ds2 < 1 Then
                                                Ds2 = gintDay
                                            End If
                                        End If
                                    Loop
                                    ' A backward match also returns 34, so the spacing rule
                                    ' applies on both sides of each placed slot.
                                    If Ds2 = iDs And Hs2 = iHs Then
                                        fChkTObi = 34
                                        Exit Function
                                    End If
                                Next knm
                            End If
                        Next i
                    End If
                Else
                    ' Same walk as the JUGYO branch, applied to the candidate's own Sentaku
                    ' record.
                    myNUM = TenaTEIAN.intNum
                    myJnum = TenaTEIAN.intJnum
                    myKnum = TenaTEIAN.intKnum
                    LEN1 = TenaTEIAN.intLEN
                    If Sentaku(myNUM).numMAX >= 1 Then
                        For i = 1 To Sentaku(myNUM).numMAX
                            If Sentaku(myNUM).intJnum(i) <> myJnum And Sentaku(myNUM).intDnum(i) > 0 And Sentaku(myNUM).intHnum(i) > 0 Then
                                Ds = Sentaku(myNUM).intDnum(i)
                                Ds2 = Ds
                                Hs = Sentaku(myNUM).intHnum(i)
                                Hs2 = Hs
                                For knm = 1 To gintOBIFLG
                                    Hs = Hs + 1
                                    If Hs > gintHour Then
                                        Hs = 1
                                        Ds = Ds + 1
                                        If Ds > gintDay Then
                                            Ds = 1
                                        End If
                                    End If
                                    Do While gintKihon.iNM(Ds, Hs) = 0 Or gintKihon.iNM(Ds, Hs) = 17 Or gintKihon.iNM(Ds, Hs) = 57
                                        Hs = Hs + 1
                                        If Hs > gintHour Then
                                            Hs = 1
                                            Ds = Ds + 1
                                            If Ds > gintDay Then
                                                Ds = 1
                                            End If
                                        End If
                                    Loop
                                    If Ds = iDs And Hs = iHs Then
                                        fChkTObi = 34
                                        Exit Function
                                    End If
                                    Hs2 = Hs2 - 1
                                    If Hs2 < 1 Then
                                        Hs2 = gintHour
                                        Ds2 = Ds2 - 1
                                        If Ds2 < 1 Then
                                            Ds2 = gintDay
                                        End If
                                    End If
                                    Do While gintKihon.iNM(Ds2, Hs2) = 0 Or gintKihon.iNM(Ds2, Hs2) = 17 Or gintKihon.iNM(Ds2, Hs2) = 57
                                        Hs2 = Hs2 - 1
                                        If Hs2 < 1 Then
                                            Hs2 = gintHour
                                            Ds2 = Ds2 - 1
                                            If Ds2 < 1 Then
                                                Ds2 = gintDay
                                            End If
                                        End If
                                    Loop
                                    If Ds2 = iDs And Hs2 = iHs Then
                                        fChkTObi = 34
                                        Exit Function
                                    End If
                                Next knm
                            End If
                        Next i
                    End If
                End If
            Else '連続確保
                ' In this mode the candidate is compared against entries of other records as well
                ' as its own. For a JUGYO candidate, the class and lesson keys come from entry 0
                ' of its record's CRLT list.
                If TenaTEIAN.intSJ = 1 Then
                    myNUM = TenaTEIAN.intNum
                    myLSN = JUGYO(myNUM).CRLT(0).intL
                    myCLS1 = JUGYO(myNUM).CRLT(0).intC
                    myJnum = TenaTEIAN.intJnum
                    myKnum = TenaTEIAN.intKnum
                    LEN1 = TenaTEIAN.intLEN
                    ' Every JUGYO record from index 0 to gintJyugyo is scanned with no class or
                    ' lesson filter. The only entry passed over is the candidate's own: same
                    ' record and same intJnum.
                    For bn = 0 To gintJyugyo
                        If JUGYO(bn).numMAX >= 1 Then
                            For i = 1 To JUGYO(bn).numMAX
                                If JUGYO(bn).intDnum(i) > 0 And JUGYO(bn).intHnum(i) > 0 Then
                                    If bn <> TenaTEIAN.intNum Or (bn = TenaTEIAN.intNum And JUGYO(bn).intJnum(i) <> myJnum) Then
                                        Ds = JUGYO(bn).intDnum(i)
                                        Ds2 = Ds
                                        Hs = JUGYO(bn).intHnum(i)
                                        Hs2 = Hs
                                        For knm = 1 To gintOBIFLG
                                            Hs = Hs + 1
                                            If Hs > gintHour Then
                                                Hs = 1
                                                Ds = Ds + 1
                                                If Ds > gintDay Then
                                                    Ds = 1
                                                End If
                                            End If
                                            Do While gintKihon.iNM(Ds, Hs) = 0 Or gintKihon.iNM(Ds, Hs) = 17 Or gintKihon.iNM(Ds, Hs) = 57
                                                Hs = Hs + 1
                                                If Hs > gintHour Then
                                                    Hs = 1
                                                    Ds = Ds + 1
                                                    If Ds > gintDay Then
                                                        Ds = 1
                                                    End If
                                                End If
                                            Loop
                                            If Ds = iDs And Hs = iHs Then
                                                fChkTObi = 34
                                                Exit Function
                                            End If
                                            Hs2 = Hs2 - 1
                                            If Hs2 < 1 Then
                                                Hs2 = gintHour
                                                Ds2 = Ds2 - 1
                                                If Ds2 < 1 Then
                                                    Ds2 = gintDay
                                                End If
                                            End If
                                            Do While gintKihon.iNM(Ds2, Hs2) = 0 Or gintKihon.iNM(Ds2, Hs2) = 17 Or gintKihon.iNM(Ds2, Hs2) = 57
                                                Hs2 = Hs2 - 1
                                                If Hs2 < 1 Then
                                                    Hs2 = gintHour
                                                    Ds2 = Ds2 - 1
                                                    If Ds2 < 1 Then
                                                        Ds2 = gintDay
                                                    End If
                                                End If
                                            Loop
                                            If Ds2 = iDs And Hs2 = iHs Then
                                                fChkTObi = 34
                                                Exit Function
                                            End If
                                        Next knm
                                    End If
                                End If
                            Next i
                        End If
                    Next bn
                    ' A Sentaku record counts only when some CRLT entry (indexes 0 to intCRLTMAX)
                    ' carries the candidate's class key and some entry, not necessarily the same
                    ' one, carries its lesson key. ii1 and ii2 are reset for each record so a
                    ' match does not carry over to the next one.
                    For bn = 0 To gintSJyugyo
                        ii1 = 0
                        ii2 = 0
                        For i = 0 To Sentaku(bn).intCRLTMAX
                            If Sentaku(bn).CRLT(i).intC = myCLS1 Then
                                ii1 = 1
                            End If
                            If Sentaku(bn).CRLT(i).intL = myLSN Then
                                ii2 = 1
                            End If
                        Next i
                        ' Every placed entry of a matching Sentaku record is compared, with no
                        ' intJnum exclusion, because the candidate itself belongs to JUGYO.
                        If Sentaku(bn).numMAX >= 1 And ii1 = 1 And ii2 = 1 Then
                            For i = 1 To Sentaku(bn).numMAX
                                If Sentaku(bn).intDnum(i) > 0 And Sentaku(bn).intHnum(i) > 0 Then
                                    Ds = Sentaku(bn).intDnum(i)
                                    Ds2 = Ds
                                    Hs = Sentaku(bn).intHnum(i)
                                    Hs2 = Hs
                                    For knm = 1 To gintOBIFLG
                                        Hs = Hs + 1
                                        If Hs > gintHour Then
                                            Hs = 1
                                            Ds = Ds + 1
                                            If Ds > gintDay Then
                                                Ds = 1
                                            End If
                                        End If
                                        Do While gintKihon.iNM(Ds, Hs) = 0 Or gintKihon.iNM(Ds, Hs) = 17 Or gintKihon.iNM(Ds, Hs) = 57
                                            Hs = Hs + 1
                                            If Hs > gintHour Then
                                                Hs = 1
                                                Ds = Ds + 1
                                                If Ds > gintDay Then
                                                    Ds = 1
                                                End If
                                            End If
                                        Loop
                                        If Ds = iDs And Hs = iHs Then
                                            fChkTObi = 34
                                            Exit Function
                                        End If
                                        Hs2 = Hs2 - 1
                                        If Hs2 < 1 Then
                                            Hs2 = gintHour
                                            Ds2 = Ds2 - 1
                                            If Ds2 < 1 Then
                                                Ds2 = gintDay
                                            End If
                                        End If
                                        Do While gintKihon.iNM(Ds2, Hs2) = 0 Or gintKihon.iNM(Ds2, Hs2) = 17 Or gintKihon.iNM(Ds2, Hs2) = 57
                                            Hs2 = Hs2 - 1
                                            If Hs2 < 1 Then
                                                Hs2 = gintHour
                                                Ds2 = Ds2 - 1
                                                If Ds2 < 1 Then
                                                    Ds2 = gintDay
                                                End If
                                            End If
                                        Loop
                                        If Ds2 = iDs And Hs2 = iHs Then
                                            fChkTObi = 34
                                            Exit Function
                                        End If
                                    Next knm
                                End If
                            Next i
                        End If
                    Next bn
                Else
                    ' For a Sentaku candidate the whole scan repeats once per CRLT entry of its
                    ' record, starting at index 1, each pass taking that entry's lesson and class
                    ' keys.
                    myNUM = TenaTEIAN.intNum
                    myJnum = TenaTEIAN.intJnum
                    myKnum = TenaTEIAN.intKnum
                    LEN1 = TenaTEIAN.intLEN
                    For cr = 1 To Sentaku(myNUM).intCRLTMAX
                        myLSN = Sentaku(myNUM).CRLT(cr).intL
                        myCLS1 = Sentaku(myNUM).CRLT(cr).intC
                        ' This JUGYO scan does not use myLSN or myCLS1, so every placed JUGYO
                        ' entry is compared again on each pass of cr.
                        For cls = 0 To gintJyugyo
                            If JUGYO(cls).numMAX >= 1 Then
                                For i = 1 To JUGYO(cls).numMAX
                                    If JUGYO(cls).intDnum(i) > 0 And JUGYO(cls).intHnum(i) > 0 Then
                                        Ds = JUGYO(cls).intDnum(i)
                                        Ds2 = Ds
                                        Hs = JUGYO(cls).intHnum(i)
                                        Hs2 = Hs
                                        For knm = 1 To gintOBIFLG
                                            Hs = Hs + 1
                                            If Hs > gintHour Then
                                                Hs = 1
                                                Ds = Ds + 1
                                                If Ds > gintDay Then
                                                    Ds = 1
                                                End If
                                            End If
                                            Do While gintKihon.iNM(Ds, Hs) = 0 Or gintKihon.iNM(Ds, Hs) = 17 Or gintKihon.iNM(Ds, Hs) = 57
                                                Hs = Hs + 1
                                                If Hs > gintHour Then
                                                    Hs = 1
                                                    Ds = Ds + 1
                                                    If Ds > gintDay Then
                                                        Ds = 1
                                                    End If
                                                End If
                                            Loop
                                            If Ds = iDs And Hs = iHs Then
                                                fChkTObi = 34
                                                Exit Function
                                            End If
                                            Hs2 = Hs2 - 1
                                            If Hs2 < 1 Then
                                                Hs2 = gintHour
                                                Ds2 = Ds2 - 1
                                                If Ds2 < 1 Then
                                                    Ds2 = gintDay
                                                End If
                                            End If
                                            Do While gintKihon.iNM(Ds2, Hs2) = 0 Or gintKihon.iNM(Ds2, Hs2) = 17 Or gintKihon.iNM(Ds2, Hs2) = 57
                                                Hs2 = Hs2 - 1
                                                If Hs2 < 1 Then
                                                    Hs2 = gintHour
                                                    Ds2 = Ds2 - 1
                                                    If Ds2 < 1 Then
                                                        Ds2 = gintDay
                                                    End If
                                                End If
                                            Loop
                                            If Ds2 = iDs And Hs2 = iHs Then
                                                fChkTObi = 34
                                                Exit Function
                                            End If
                                        Next knm
                                    End If
                                Next i
                            End If
                        Next cls
                        ' Sentaku records are filtered by the current pass's class and lesson
                        ' keys, as in the JUGYO branch above. Within the candidate's own record,
                        ' entries with its intJnum are passed over.
                        For bn = 0 To gintSJyugyo
                            ii1 = 0
                            ii2 = 0
                            For i = 0 To Sentaku(bn).intCRLTMAX
                                If Sentaku(bn).CRLT(i).intC = myCLS1 Then
                                    ii1 = 1
                                End If
                                If Sentaku(bn).CRLT(i).intL = myLSN Then
                                    ii2 = 1
                                End If
                            Next i
                            If Sentaku(bn).numMAX >= 1 And ii1 = 1 And ii2 = 1 Then
                                For i = 1 To Sentaku(bn).numMAX
                                    If Sentaku(bn).intDnum(i) > 0 And Sentaku(bn).intHnum(i) > 0 Then
                                        If bn <> TenaTEIAN.intNum Or (bn = TenaTEIAN.intNum And Sentaku(bn).intJnum(i) <> myJnum) Then
                                            Ds = Sentaku(bn).intDnum(i)
                                            Ds2 = Ds
                                            Hs = Sentaku(bn).intHnum(i)
                                            Hs2 = Hs
                                            For knm = 1 To gintOBIFLG
                                                Hs = Hs + 1
                                                If Hs > gintHour Then
                                                    Hs = 1
                                                    Ds = Ds + 1
                                                    If Ds > gintDay Then
                                                        Ds = 1
                                                    End If
                                                End If
                                                Do While gintKihon.iNM(Ds, Hs) = 0 Or gintKihon.iNM(Ds, Hs) = 17 Or gintKihon.iNM(Ds, Hs) = 57
                                                    Hs = Hs + 1
                                                    If Hs > gintHour Then
                                                        Hs = 1
                                                        Ds = Ds + 1
                                                        If Ds > gintDay Then
                                                            Ds = 1
                                                        End If
                                                    End If
                                                Loop
                                                If Ds = iDs And Hs = iHs Then
                                                    fChkTObi = 34
                                                    Exit Function
                                                End If
                                                Hs2 = Hs2 - 1
                                                If Hs2 < 1 Then
                                                    Hs2 = gintHour
                                                    Ds2 = Ds2 - 1
                                                    If Ds2 < 1 Then
                                                        Ds2 = gintDay
                                                    End If
                                                End If
                                                Do While gintKihon.iNM(Ds2, Hs2) = 0 Or gintKihon.iNM(Ds2, Hs2) = 17 Or gintKihon.iNM(Ds2, Hs2) = 57
                                                    Hs2 = Hs2 - 1
                                                    If Hs2 < 1 Then
                                                        Hs2 = gintHour
                                                        Ds2 = Ds2 - 1
                                                        If Ds2 < 1 Then
                                                            Ds2 = gintDay
                                                        End If
                                                    End If
                                                Loop
                                                If Ds2 = iDs And Hs2 = iHs Then
                                                    fChkTObi = 34
                                                    Exit Function
                                                End If
                                            Next knm
                                        End If
                                    End If
                                Next i
                            End If
                        Next bn
                    Next cr
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Counts placed head entries (intJnum equal to intKnum) that the watch functions rate with
    ''' StatFLG 7 or more. JAKCnt gets the JUGYO count and SAKCnt the Sentaku count. The return
    ''' value is their sum, so 0 means no entry reached that level. Both counters are reset on
    ''' entry, so any values passed in are discarded.
    ''' </summary>
    Function fAKCNT(ByRef JAKCnt As Integer, ByRef SAKCnt As Integer) As Integer
        Dim retsu, Jidx, Jtea, SIDX, STEA As Integer
        ' One probe record is reused for every entry. The seven fields set below are overwritten
        ' before each call, and no other field is set here.
        Dim TenaARI As TENAOSI.tblTEIAN = Nothing
        Dim WatchK As AIgogo.tblHYOUKA = Nothing
        retsu = 0
        JAKCnt = 0
        SAKCnt = 0
        '制約チェックは、「絶対」条件の制約に引っ掛かるのかを確認している
        If gintJyugyo = 0 And gintSJyugyo = 0 Then Exit Function
        If gintJyugyo > 0 Then
            ' Records are read from index 1 here, so index 0 of JUGYO and Sentaku is never
            ' counted, whereas the scans in fChkTObi start at 0.
            For Jidx = 1 To gintJyugyo
                For Jtea = 1 To JUGYO(Jidx).numMAX
                    ' Only head entries are rated; entries whose intJnum differs from intKnum add
                    ' nothing.
                    If JUGYO(Jidx).intJnum(Jtea) = JUGYO(Jidx).intKnum(Jtea) Then
                        TenaARI.intDDD = JUGYO(Jidx).intDnum(Jtea)
                        TenaARI.intDHH = JUGYO(Jidx).intHnum(Jtea)
                        TenaARI.intJnum = JUGYO(Jidx).intJnum(Jtea)
                        TenaARI.intKnum = JUGYO(Jidx).intKnum(Jtea)
                        TenaARI.intNum = CShort(Jidx)
                        ' Each probe covers a single slot (intLEN 1) at the entry's placed day and
                        ' hour, and intSJ 1 marks it as JUGYO.
                        TenaARI.intLEN = 1
                        TenaARI.intSJ = 1
                        ' The return value of fWatchJ is not used for counting; only the StatFLG
                        ' left in WatchK decides whether JAKCnt grows.
                        retsu = fWatchJ(TenaARI, WatchK)
                        If WatchK.StatFLG >= 7 Then
                            JAKCnt = JAKCnt + 1
                        End If
                    End If
                Next Jtea
            Next Jidx
        End If
        If gintSJyugyo > 0 Then
            For SIDX = 1 To gintSJyugyo
                For STEA = 1 To Sentaku(SIDX).numMAX
                    ' Entries whose intJnum is listed in the record's DisabledJnums are skipped
                    ' before the head test, so they never add to SAKCnt.
                    If Sentaku(SIDX).DisabledJnums.Contains(Sentaku(SIDX).intJnum(STEA)) Then Continue For
                    If Sentaku(SIDX).intJnum(STEA) = Sentaku(SIDX).intKnum(STEA) Then
                        TenaARI.intDDD = Sentaku(SIDX).intDnum(STEA)
                        TenaARI.intDHH = Sentaku(SIDX).intHnum(STEA)
                        TenaARI.intJnum = Sentaku(SIDX).intJnum(STEA)
                        TenaARI.intKnum = Sentaku(SIDX).intKnum(STEA)
                        TenaARI.intNum = CShort(SIDX)
                        TenaARI.intLEN = 1
                        ' intSJ 2 marks the probe as Sentaku, and fWatchS rates it instead of
                        ' fWatchJ.
                        TenaARI.intSJ = 2
                        retsu = fWatchS(TenaARI, WatchK)
                        If WatchK.StatFLG >= 7 Then
                            SAKCnt = SAKCnt + 1
                        End If
                    End If
                Next STEA
            Next SIDX
        End If
        ' retsu is replaced by the sum, so the last watch result is discarded.
        retsu = JAKCnt + SAKCnt
        Return retsu '0=Success
    End Function
    ''' <summary>
    ''' Fills sTenaARI.iNM for one JUGYO entry with a status code per slot (days 1..gintDay, hours
    ''' 1..gintHour) and returns how many slots are left 0. The codes set here are 52, 53 and 54 for
    ''' a Teach, Class_Renamed or Lesson mask, 98 for a non-head entry, 51 for a masked slot and 62
    ''' for the entry's own fixed slots. fChkObi and FCJTHR are then handed the grid. The keys tC,
    ''' tR, tL and tT come from entry 0 of JUGYO(tN).CRLT.
    ''' </summary>
    Function fChkJ(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As tbl1416) As Integer
        Dim retsu, i, RCnt, rj As Integer
        Dim s As Integer
        Dim tdd, thh, tN, tT, tL, tC, tR, tJ, tK, l1 As Integer
        Dim ll As Integer
        ' TGT and TGK hold up to 100 paired values taken from gintOPTKam, filled from index 1;
        ' index 0 is not used.
        Dim TGT(100), TGK(100) As Integer
        tN = TenaTEIAN.intNum
        tJ = TenaTEIAN.intJnum
        tK = TenaTEIAN.intKnum
        l1 = TenaTEIAN.intLEN
        tC = JUGYO(tN).CRLT(0).intC
        tR = JUGYO(tN).CRLT(0).intR
        tL = JUGYO(tN).CRLT(0).intL
        tT = JUGYO(tN).CRLT(0).intT
        ' Each mask test needs both the global switch and the flag on the record. When both are
        ' set, the whole grid gets one code and 0 is returned, meaning no free slot, and none of
        ' the later steps run.
        If gintTeachMASK > 0 And Teach(tT).optMASK > 0 Then
            '教師のマスク設定があれば、授業配置を行わない(全期間除外)
            retsu = 0
            For tdd = 1 To gintDay
                For thh = 1 To gintHour
                    sTenaARI.iNM(tdd, thh) = 52
                Next thh
            Next tdd
            Return retsu
        End If
        ' Tested only when no Teach mask applied, so a record matching both shows 52, not 53.
        If gintClassMASK > 0 And Class_Renamed(tC).optMASK > 0 Then
            'クラスのマスク設定があれば、授業配置を行わない
            retsu = 0
            For tdd = 1 To gintDay
                For thh = 1 To gintHour
                    sTenaARI.iNM(tdd, thh) = 53
                Next thh
            Next tdd
            Return retsu
        End If
        ' Same pattern for the Lesson mask with code 54, tested last of the three.
        If gintLessonMASK > 0 And Lesson(tL).optMASK > 0 Then
            '科目のマスク設定があれば、その科目には授業配置を行わない
            retsu = 0
            For tdd = 1 To gintDay
                For thh = 1 To gintHour
                    sTenaARI.iNM(tdd, thh) = 54
                Next thh
            Next tdd
            Return retsu
        End If
        ' The whole grid gets 98 and 0 is returned, so a caller sees no free slot for such an
        ' entry.
        If tJ <> tK Then
            '頭鍵（頭グループ最初の授業者）以外を配置
            '最初の授業者を配置してから「同置き」で配置
            retsu = 0
            For tdd = 1 To gintDay
                For thh = 1 To gintHour
                    sTenaARI.iNM(tdd, thh) = 98
                Next thh
            Next tdd
            Return retsu
        End If
        ' Every slot is reset here, so nothing from an earlier call survives. gintMASK.iNM(0,0)
        ' acts as the mask's switch and the other cells mark blocked slots with 51. The tdd > 0
        ' and thh > 0 parts always hold inside these loops.
        For tdd = 1 To gintDay
            For thh = 1 To gintHour
                If gintMASK.iNM(0, 0) > 0 And gintMASK.iNM(tdd, thh) > 0 And tdd > 0 And thh > 0 Then
                    sTenaARI.iNM(tdd, thh) = 51
                Else
                    sTenaARI.iNM(tdd, thh) = 0
                End If
            Next thh
        Next tdd
        ' When intLEN is 0, the length becomes the number of entries in JUGYO(tN) that share this
        ' intJnum. For example, three entries with intJnum 4 give l1 = 3, and if none match, 1 is
        ' used.
        If l1 = 0 Then
            For i = 1 To JUGYO(tN).numMAX
                If tJ = JUGYO(tN).intJnum(i) Then
                    l1 = l1 + 1
                End If
            Next i
        End If
        If l1 = 0 Then l1 = 1
        ' Marks the entry's fixed start and the following l1 - 1 hours of the same day with 62.
        ' For example, intSDD 3, intSHH 2 and l1 2 mark (3,2) and (3,3). Nothing is marked when
        ' either value is negative.
        For i = 1 To l1
            '授業者固有曜日設定
            If TenaTEIAN.intSDD >= 0 And TenaTEIAN.intSHH >= 0 Then sTenaARI.iNM(TenaTEIAN.intSDD, TenaTEIAN.intSHH + i - 1) = 62
        Next i
        '空けて配置（コマ数）
        If gintOBIFLG > 0 Then fChkObi(TenaTEIAN, sTenaARI)
        '授業者クラスリスト作成
        If gintABC = 1 AndAlso ll <> tL Then
            ' ll is a local that starts at 0 on every call, so this block runs whenever gintABC is
            ' 1 and tL is not 0. Otherwise RCnt stays 0 and FCJTHR receives an empty list.
            RCnt = 0
            ll = tL
            ' Each column rj of gintOPTKam holds up to three values in rows 1 to 3, and only
            ' columns with row 1 above 0 are read. When tL is found in a row, another value of
            ' that column goes to TGT and a third, if above 0, to TGK.
            For rj = 1 To gintOPTKamMAX
                If gintOPTKam(1, rj) > 0 Then
                    ' tL in row 1: row 2 is the partner and row 3 the TGK, so column (5, 8, 7)
                    ' gives TGT 8 and TGK 7. If row 2 is 0, row 3 becomes the partner with TGK 0.
                    If gintOPTKam(1, rj) = tL Then
                        If gintOPTKam(2, rj) > 0 Then
                            RCnt = RCnt + 1
                            TGT(RCnt) = gintOPTKam(2, rj)
                            If gintOPTKam(3, rj) > 0 Then
                                TGK(RCnt) = gintOPTKam(3, rj)
                            Else
                                TGK(RCnt) = 0
                            End If
                        Else
                            If gintOPTKam(3, rj) > 0 Then
                                RCnt = RCnt + 1
                                TGT(RCnt) = gintOPTKam(3, rj)
                                TGK(RCnt) = 0
                            End If
                        End If
                    Else
                        ' tL in row 2: row 1 is the partner and row 3 the TGK, so column (3, 5, 0)
                        ' gives TGT 3 and TGK 0.
                        If gintOPTKam(2, rj) = tL Then
                            If gintOPTKam(1, rj) > 0 Then
                                RCnt = RCnt + 1
                                TGT(RCnt) = gintOPTKam(1, rj)
                                If gintOPTKam(3, rj) > 0 Then
                                    TGK(RCnt) = gintOPTKam(3, rj)
                                Else
                                    TGK(RCnt) = 0
                                End If
                            Else
                                If gintOPTKam(2, rj) > 0 Then
                                    RCnt = RCnt + 1
                                    TGT(RCnt) = gintOPTKam(2, rj)
                                    TGK(RCnt) = 0
                                End If
                            End If
                        Else
                            ' tL in row 3: row 1 is the partner and row 2 the TGK, so column (3,
                            ' 4, 5) gives TGT 3 and TGK 4. A column that holds tL in no row adds
                            ' nothing.
                            If gintOPTKam(3, rj) = tL Then
                                If gintOPTKam(1, rj) > 0 Then
                                    RCnt = RCnt + 1
                                    TGT(RCnt) = gintOPTKam(1, rj)
                                    If gintOPTKam(2, rj) > 0 Then
                                        TGK(RCnt) = gintOPTKam(2, rj)
                                    Else
                                        TGK(RCnt) = 0
                                    End If
                                Else
                                    If gintOPTKam(2, rj) > 0 Then
                                        RCnt = RCnt + 1
                                        TGT(RCnt) = gintOPTKam(2, rj)
                                        TGK(RCnt) = 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Stops at 100 pairs, the highest index TGT and TGK can hold.
                    If RCnt = 100 Then
                        Exit For
                    End If
                End If
            Next rj
        End If
        ' FCJTHR is called once per day s, receiving the grid array, the length l1, every record
        ' key and the partner list with its count.
        For s = 1 To gintDay
            FCJTHR(TenaTEIAN, s, l1, sTenaARI.iNM, tN, tC, tR, tL, tT, tJ, tK, RCnt, TGT, TGK)
        Next s
        retsu = 0
        ' Masked slots are written with 51 again after FCJTHR, so any mark placed on a masked slot
        ' is replaced. This pass needs the switch and the slot to equal exactly 1, while the first
        ' pass accepted any value above 0.
        For tdd = 1 To gintDay
            For thh = 1 To gintHour
                If gintMASK.iNM(0, 0) = 1 Then
                    If gintMASK.iNM(tdd, thh) = 1 Then
                        sTenaARI.iNM(tdd, thh) = 51
                    End If
                End If
                ' The result counts slots that no step above marked; for example, a 5 by 6 grid
                ' with 8 marked slots returns 22.
                If sTenaARI.iNM(tdd, thh) = 0 Then retsu = retsu + 1 '未配置 = 0
            Next thh
        Next tdd
        Return retsu
    End Function
End Module

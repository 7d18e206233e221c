' Holds shared scheduling state plus helpers that inspect or undo timetable placements held in
' JUGYO and Sentaku records. RsjOut, TsjOut and CsjOut take one day/hour cell of a room, teacher
' or class grid. For every period listed there they clear its day and hour, lower any code in the
' 20s or 40s by 10, and then call sJSSETALL(True) once. TsjTuKaku instead flips the code of the
' first entry of a teacher cell. fCJcheck, fLJcheck and fRJcheck compare, for one class, lesson or
' room, the periods needing a slot plus the slots taken by fixed periods against the usable cells
' of its iOPT.iNM grid, resetting out-of-grid placements along the way. fintMSKLsn and fintMSKCls
' return 1 when a lesson or class mask covers a period, otherwise 0.
Partial Module AIgogo
    ''' <summary>
    ''' Scratch grid shared by fCJcheck and fLJcheck: each call ReDims it, fills it and Erases it,
    ''' so nothing survives between calls; fRJcheck declares its own local Ccnt that hides this one.
    ''' </summary>
    Dim Ccnt(,) As Integer
    Dim Rcnt(,) As Integer
    Dim LCNT(,) As Integer
    Dim tCNT(,) As Integer

    Public Narabi As Integer
    Public gHyouka As tblHYOUKA
    Public TeiNow As TENAOSI.tblTEIAN

    ''' <summary>
    ''' Returns whatever target.Clones() produces; what gets copied depends entirely on that method.
    ''' </summary>
    Function tblNOKORIClones(target As tblNOKORI) As tblNOKORI
        Return target.Clones()
    End Function

    Public gintAkCCnt As Integer
    Public gintGOGOflg As Integer
    Public gintSEIGEN As Integer
    Public gintLIMIT As Integer
    Public errJUGYO As Integer
    Public errSJUGYO As Integer
    Public gintCheckCHK As Integer
    Public gintKamokuLL As Integer
    Public BolAKorNot As Boolean
    Public gintTYOI As Integer
    Public gintTYOICNT As Integer
    Public TenaFLG As Integer
    Public gintKamokuLLres(3) As Integer
    Public NOKORI() As tblNOKORI
    Public iOSIDASI As Integer
    Public gTimeUp As Integer

    '授業選択ランク所用時限マスター
    Public setTeach(,) As Integer
    Public setJugyo(,) As Integer
    Public setSentaku(,) As Integer
    Public intNarabiH() As Integer
    Public intNarabiD() As Integer
    ''' <summary>
    ''' Returns 1 only when lesson masking is active and the period is tied to a lesson whose
    ''' optMASK is 1. Every other path returns 0, including an index above gintJyugyo or
    ''' gintSJyugyo. The ByRef parameters are never changed.
    ''' </summary>
    Public Function fintMSKLsn(ByRef iNum As Integer, ByRef iOPT As Byte, ByRef jnum As Integer) As Integer
        ' Either switch turns masking off: with gintLessonMASK = 0, or with gintUsers at 0 or 1,
        ' the empty first branch leaves n at 0.
        Dim n As Integer = 0
        'ゲスト関連処理
        If gintLessonMASK = 0 Or gintUsers <= 1 Then
        ElseIf iOPT < 30 Then
            ' An iOPT below 30 (e.g. 12) selects the JUGYO table, whose owning lesson is CRLT(0),
            ' and jnum is not used; 30 and above (e.g. 41) takes the Sentaku branch, whose entries
            ' start at CRLT(1).
            If iNum <= gintJyugyo Then
                If Lesson(JUGYO(iNum).CRLT(0).intL).optMASK = 1 Then
                    n = 1
                End If
            End If
        Else
            If iNum <= gintSJyugyo Then
                For i = 1 To Sentaku(iNum).intCRLTMAX
                    If Lesson(Sentaku(iNum).CRLT(i).intL).optMASK = 1 Then
                        ' jFlg holds one character per period, and position jnum must be "○" for
                        ' this entry to take part in period jnum. A masked lesson marked only for
                        ' other periods therefore still yields 0. Exit For stops at the first
                        ' match.
                        If Mid(Sentaku(iNum).CRLT(i).jFlg, jnum, 1) = "○" Then
                            n = 1
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        Return n
    End Function
    ''' <summary>
    ''' Same decision as fintMSKLsn, but driven by gintClassMASK and by the optMASK of the
    ''' Class_Renamed entry reached through intC instead of intL.
    ''' </summary>
    Public Function fintMSKCls(ByRef iNum As Integer, ByRef iOPT As Byte, ByRef jnum As Integer) As Integer
        Dim n As Integer = 0
        'ゲスト関連処理
        If gintClassMASK = 0 Or gintUsers <= 1 Then
        ElseIf iOPT < 30 Then
            If iNum <= gintJyugyo Then
                If Class_Renamed(JUGYO(iNum).CRLT(0).intC).optMASK = 1 Then
                    n = 1
                End If
            End If
        Else
            If iNum <= gintSJyugyo Then
                For i = 1 To Sentaku(iNum).intCRLTMAX
                    If Class_Renamed(Sentaku(iNum).CRLT(i).intC).optMASK = 1 Then
                        If Mid(Sentaku(iNum).CRLT(i).jFlg, jnum, 1) = "○" Then
                            n = 1
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        Return n
    End Function
    ''' <summary>
    ''' Undoes every placement listed in room cell (iD, iH). intNum(0) is the entry count, and an
    ''' empty cell returns at once without touching counters, tables or sJSSETALL. The cell is not
    ''' edited here: the JUGYO/Sentaku records change and then sJSSETALL(True) runs.
    ''' </summary>
    Public Sub RsjOut(RR As Integer, iD As Integer, iH As Integer, Iflg As Integer)
        '相談室の仮置きを外す
        If InRoom2020(RR).DDHH(iD)(iH).intNum(0) = 0 Then Exit Sub
        ' Iflg = 1 counts the action in TesuCNT and ItteCount and also calls sItteJ/sItteS. Iflg =
        ' 2 or more only makes those calls, and Iflg = 0 does neither.
        If Iflg = 1 Then
            TesuCNT += 1
            ItteCount += 1
        End If
        Dim cnt, pnum, jHm As Integer
        ' JN is read once, so the loop covers the entries present on entry even though the records
        ' change inside it.
        Dim JN As Integer = InRoom2020(RR).DDHH(iD)(iH).intNum(0)
        For pnum = 1 To JN
            ' Codes in the 10s and 20s point at a JUGYO record, codes in the 30s and 40s at a
            ' Sentaku record; any other code is skipped.
            Select Case InRoom2020(RR).DDHH(iD)(iH).intHOPT(pnum)
                Case 10, 11, 12, 13, 20, 21, 22, 23
                    jHm = InRoom2020(RR).DDHH(iD)(iH).intNum(pnum)
                    If Iflg > 0 Then
                        ' Called before the period is altered, so it sees the record still in its
                        ' placed state.
                        sItteJ(jHm)
                    End If
                    For cnt = 1 To JUGYO(jHm).numMAX
                        ' The cell stores which period id (intJnum) it holds, and each period of
                        ' the record with that id loses its day and hour. A code above 19 drops by
                        ' 10 (e.g. 22 becomes 12), while a code already in the 10s keeps its
                        ' value.
                        If InRoom2020(RR).DDHH(iD)(iH).intJnum(pnum) = JUGYO(jHm).intJnum(cnt) Then
                            JUGYO(jHm).intDnum(cnt) = 0
                            JUGYO(jHm).intHnum(cnt) = 0
                            If JUGYO(jHm).intHOPT(cnt) > 19 Then
                                JUGYO(jHm).intHOPT(cnt) = JUGYO(jHm).intHOPT(cnt) - 10
                            End If
                        End If
                    Next
                Case 30, 31, 32, 33, 40, 41, 42, 43
                    jHm = InRoom2020(RR).DDHH(iD)(iH).intNum(pnum)
                    If Iflg > 0 Then
                        sItteS(jHm)
                    End If
                    For cnt = 1 To Sentaku(jHm).numMAX
                        If InRoom2020(RR).DDHH(iD)(iH).intJnum(pnum) = Sentaku(jHm).intJnum(cnt) Then
                            Sentaku(jHm).intDnum(cnt) = 0
                            Sentaku(jHm).intHnum(cnt) = 0
                            If Sentaku(jHm).intHOPT(cnt) > 39 Then
                                Sentaku(jHm).intHOPT(cnt) = CShort(Sentaku(jHm).intHOPT(cnt) - 10)
                            End If
                        End If
                    Next
            End Select
        Next
        ' Runs once after all entries are processed, not per entry.
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' Same procedure as RsjOut, applied to the teacher grid InTeach2020.
    ''' </summary>
    Public Sub TsjOut(TT As Integer, iD As Integer, iH As Integer, Iflg As Integer)
        '先生の仮置きを外す
        If InTeach2020(TT).DDHH(iD)(iH).intNum(0) = 0 Then Exit Sub
        If Iflg = 1 Then
            TesuCNT += 1
            ItteCount += 1
        End If
        Dim cnt, pnum, jHm As Integer
        Dim JN As Integer = InTeach2020(TT).DDHH(iD)(iH).intNum(0)
        For pnum = 1 To JN
            Select Case InTeach2020(TT).DDHH(iD)(iH).intHOPT(pnum)
                Case 10, 11, 12, 13, 20, 21, 22, 23
                    jHm = InTeach2020(TT).DDHH(iD)(iH).intNum(pnum)
                    If Iflg > 0 Then
                        sItteJ(jHm)
                    End If
                    For cnt = 1 To JUGYO(jHm).numMAX
                        If InTeach2020(TT).DDHH(iD)(iH).intJnum(pnum) = JUGYO(jHm).intJnum(cnt) Then
                            JUGYO(jHm).intDnum(cnt) = 0
                            JUGYO(jHm).intHnum(cnt) = 0
                            If JUGYO(jHm).intHOPT(cnt) > 19 Then
                                JUGYO(jHm).intHOPT(cnt) = JUGYO(jHm).intHOPT(cnt) - 10
                            End If
                        End If
                    Next
                Case 30, 31, 32, 33, 40, 41, 42, 43
                    jHm = InTeach2020(TT).DDHH(iD)(iH).intNum(pnum)
                    If Iflg > 0 Then
                        sItteS(jHm)
                    End If
                    For cnt = 1 To Sentaku(jHm).numMAX
                        If InTeach2020(TT).DDHH(iD)(iH).intJnum(pnum) = Sentaku(jHm).intJnum(cnt) Then
                            Sentaku(jHm).intDnum(cnt) = 0
                            Sentaku(jHm).intHnum(cnt) = 0
                            If Sentaku(jHm).intHOPT(cnt) > 39 Then
                                Sentaku(jHm).intHOPT(cnt) = CShort(Sentaku(jHm).intHOPT(cnt) - 10)
                            End If
                        End If
                    Next
            End Select
        Next
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' Same procedure for the class grid InClass2020.
    ''' </summary>
    Public Sub CsjOut(CC As Integer, iD As Integer, iH As Integer, Iflg As Integer)
        '教室の仮置きを外す
        If InClass2020(CC).DDHH(iD)(iH).intNum(0) = 0 Then Exit Sub
        If Iflg = 1 Then
            TesuCNT += 1
            ItteCount += 1
        End If
        Dim cnt, pnum, jHm As Integer
        Dim JN As Integer = InClass2020(CC).DDHH(iD)(iH).intNum(0)
        ' Here jHm walks the cell entries and pnum holds the record index, the reverse of RsjOut
        ' and TsjOut.
        For jHm = 1 To JN
            Select Case InClass2020(CC).DDHH(iD)(iH).intHOPT(jHm)
                Case 10, 11, 12, 13, 20, 21, 22, 23
                    pnum = InClass2020(CC).DDHH(iD)(iH).intNum(jHm)
                    If Iflg > 0 Then
                        sItteJ(pnum)
                    End If
                    For cnt = 1 To JUGYO(pnum).numMAX
                        If InClass2020(CC).DDHH(iD)(iH).intJnum(jHm) = JUGYO(pnum).intJnum(cnt) Then
                            JUGYO(pnum).intDnum(cnt) = 0
                            JUGYO(pnum).intHnum(cnt) = 0
                            If JUGYO(pnum).intHOPT(cnt) > 19 Then
                                JUGYO(pnum).intHOPT(cnt) = JUGYO(pnum).intHOPT(cnt) - 10
                            End If
                        End If
                    Next
                Case 30, 31, 32, 33, 40, 41, 42, 43
                    pnum = InClass2020(CC).DDHH(iD)(iH).intNum(jHm)
                    If Iflg > 0 Then
                        sItteS(pnum)
                    End If
                    For cnt = 1 To Sentaku(pnum).numMAX
                        If InClass2020(CC).DDHH(iD)(iH).intJnum(jHm) = Sentaku(pnum).intJnum(cnt) Then
                            Sentaku(pnum).intDnum(cnt) = 0
                            Sentaku(pnum).intHnum(cnt) = 0
                            If Sentaku(pnum).intHOPT(cnt) > 39 Then
                                Sentaku(pnum).intHOPT(cnt) = CShort(Sentaku(pnum).intHOPT(cnt) - 10)
                            End If
                        End If
                    Next
            End Select
        Next
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' Toggles the code of the period held by the first entry of a teacher cell between its lower
    ''' and upper band, leaving its day and hour assigned. Iflg has the same counting meaning as in
    ''' RsjOut.
    ''' </summary>
    Public Sub TsjTuKaku(TT As Integer, iD As Integer, iH As Integer, Iflg As Integer)
        '先生授業の優先フラグ反転
        Dim cnt, pnum, jHm As Integer
        If InTeach2020(TT).DDHH(iD)(iH).intNum(0) = 0 Then Exit Sub
        If Iflg = 1 Then
            TesuCNT += 1
            ItteCount += 1
        End If
        ' pnum is fixed at 1, so in a cell holding several entries only the first one changes.
        pnum = 1
        Select Case InTeach2020(TT).DDHH(iD)(iH).intHOPT(pnum)
            Case 10, 11, 12, 13, 20, 21, 22, 23
                jHm = InTeach2020(TT).DDHH(iD)(iH).intNum(pnum)
                If Iflg > 0 Then
                    sItteJ(jHm)
                End If
                For cnt = 1 To JUGYO(jHm).numMAX
                    If InTeach2020(TT).DDHH(iD)(iH).intJnum(pnum) = JUGYO(jHm).intJnum(cnt) Then
                        ' The flip is symmetric: 12 becomes 22 and 22 becomes 12, so two calls
                        ' restore the original code.
                        If JUGYO(jHm).intHOPT(cnt) > 19 Then
                            JUGYO(jHm).intHOPT(cnt) = JUGYO(jHm).intHOPT(cnt) - 10
                        Else
                            JUGYO(jHm).intHOPT(cnt) = JUGYO(jHm).intHOPT(cnt) + 10
                        End If
                    End If
                Next
            Case 30, 31, 32, 33, 40, 41, 42, 43
                jHm = InTeach2020(TT).DDHH(iD)(iH).intNum(pnum)
                If Iflg > 0 Then
                    sItteS(jHm)
                End If
                For cnt = 1 To Sentaku(jHm).numMAX
                    If InTeach2020(TT).DDHH(iD)(iH).intJnum(pnum) = Sentaku(jHm).intJnum(cnt) Then
                        ' Same toggle for Sentaku codes, e.g. 31 and 41 swap; CShort converts the
                        ' Integer sum before it is stored.
                        If Sentaku(jHm).intHOPT(cnt) > 39 Then
                            Sentaku(jHm).intHOPT(cnt) = CShort(Sentaku(jHm).intHOPT(cnt) - 10)
                        Else
                            Sentaku(jHm).intHOPT(cnt) = CShort(Sentaku(jHm).intHOPT(cnt) + 10)
                        End If
                    End If
                Next
        End Select
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' 教室に完成済みの授業があるか？
    ''' </summary>
    ''' <param name="CC">対象教室</param>
    Public Function fCJcheck(CC As Integer, ByRef Jcnt As Integer, ByRef SJcnt As Integer, ByRef CCcnt As Integer, ByRef c0 As Integer) As Integer
        Dim n As Integer = 0
        c0 = 0
        Dim j, jj, jjj, hcnt As Integer
        Dim s1, sc1, s2, sc2 As Integer
        s1 = 0 : sc1 = 0 : s2 = 0 : sc2 = 0
        ' An out-of-range class returns 0 after only c0 has been reset, so Jcnt, SJcnt and CCcnt
        ' keep the caller's values.
        If CC > gintClass Or CC <= 0 Then Return n
        ' The grid is never smaller than indices 0..14 by 0..16 and grows to gintDay by gintHour
        ' beyond that; Ccnt(0,0) later serves as the tally of marked cells.
        If gintDay <= 14 Then
            If gintHour <= 16 Then
                ReDim Ccnt(14, 16)
            Else
                ReDim Ccnt(14, gintHour)
            End If
        Else
            If gintHour <= 16 Then
                ReDim Ccnt(gintDay, 16)
            Else
                ReDim Ccnt(gintDay, gintHour)
            End If
        End If
        For j = 1 To gintDay
            For jj = 1 To gintHour
                ' Only cells whose iNM code is 1, 9 or 57 count as usable; e.g. a 5-day, 6-hour
                ' grid with 28 such cells gives c0 = 28.
                Select Case Class_Renamed(CC).iOPT.iNM(j, jj)
                    Case 1, 9, 57
                    Case Else
                        Continue For
                End Select
                c0 += 1
            Next
        Next
        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                ' A JUGYO record belongs to this class through CRLT(0).intC.
                If CC = JUGYO(j).CRLT(0).intC Then
                    hcnt = JUGYO(j).numMAX
                    For jj = 1 To hcnt
                        ' A period coded 10–13 always adds to s1. If its day or hour lies beyond
                        ' the grid, both are reset to 0 but the code is kept.
                        Select Case JUGYO(j).intHOPT(jj)
                            Case 10 To 13
                                s1 += 1
                                If gintDay >= JUGYO(j).intDnum(jj) And gintHour >= JUGYO(j).intHnum(jj) Then
                                Else
                                    JUGYO(j).intDnum(jj) = 0
                                    JUGYO(j).intHnum(jj) = 0
                                End If
                                Continue For
                            ' A period coded 20–23 inside the grid adds to sc1 and marks its cell,
                            ' so two of them at the same day and hour add 2 to sc1 but one cell to
                            ' the tally. Outside the grid it is lowered by 10, cleared and counted
                            ' in s1 instead.
                            Case 20 To 23
                                If gintDay >= JUGYO(j).intDnum(jj) And gintHour >= JUGYO(j).intHnum(jj) Then
                                    sc1 += 1
                                    Ccnt(JUGYO(j).intDnum(jj), JUGYO(j).intHnum(jj)) = 1
                                Else
                                    s1 += 1
                                    JUGYO(j).intHOPT(jj) = JUGYO(j).intHOPT(jj) - 10
                                    JUGYO(j).intDnum(jj) = 0
                                    JUGYO(j).intHnum(jj) = 0
                                End If
                        End Select
                    Next
                End If
            Next
        End If
        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                ' Sentaku records are considered only when they have both entries and periods.
                If Sentaku(j).intCRLTMAX > 0 Then
                    If Sentaku(j).numMAX > 0 Then
                        For jj = 1 To Sentaku(j).numMAX
                            For jjj = 1 To Sentaku(j).intCRLTMAX
                                ' The class takes part in period jj only when its entry's jFlg has
                                ' "○" at position jj. Exit For stops at the first such entry, so
                                ' each period of a record is counted at most once even if the
                                ' class appears in several entries.
                                If CC = Sentaku(j).CRLT(jjj).intC Then
                                    If Mid(Sentaku(j).CRLT(jjj).jFlg, jj, 1) = "○" Then
                                        Select Case Sentaku(j).intHOPT(jj)
                                            Case 30 To 33
                                                s2 += 1
                                                If gintDay >= Sentaku(j).intDnum(jj) And gintHour >= Sentaku(j).intHnum(jj) Then
                                                Else
                                                    Sentaku(j).intDnum(jj) = 0
                                                    Sentaku(j).intHnum(jj) = 0
                                                End If
                                            Case 40 To 43
                                                If gintDay >= Sentaku(j).intDnum(jj) And gintHour >= Sentaku(j).intHnum(jj) Then
                                                    sc2 += 1
                                                    Ccnt(Sentaku(j).intDnum(jj), Sentaku(j).intHnum(jj)) = 1
                                                Else
                                                    s2 += 1
                                                    Sentaku(j).intHOPT(jj) = Sentaku(j).intHOPT(jj) - 10
                                                    Sentaku(j).intDnum(jj) = 0
                                                    Sentaku(j).intHnum(jj) = 0
                                                End If
                                        End Select
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Next
        End If
        ' Counts marked cells into Ccnt(0,0), which starts at 0 because ReDim zeroed the grid.
        For j = 1 To gintDay
            For jj = 1 To gintHour
                If Ccnt(j, jj) = 1 Then
                    Ccnt(0, 0) += 1
                End If
            Next
        Next
        ' Worked case: s1 = 4, s2 = 2, three marked cells and c0 = 8 give CCcnt = 9 and n = 1.
        n = s2 + s1 + Ccnt(0, 0) - c0
        CCcnt = s2 + s1 + Ccnt(0, 0)
        Jcnt = s1 + sc1
        SJcnt = s2 + sc2
        ' Releases the shared grid so stale marks cannot reach the next call, which ReDims it
        ' again.
        Erase Ccnt
        Return n
    End Function

    ''' <summary>
    ''' Same calculation for a lesson: JUGYO records match through CRLT(0).intL, Sentaku entries
    ''' through intL, and capacity comes from Lesson(CC).iOPT.iNM. The difference is that fixed
    ''' periods are tallied per period, not per cell.
    ''' </summary>
    Public Function fLJcheck(CC As Integer, ByRef Jcnt As Integer, ByRef SJcnt As Integer, ByRef CCcnt As Integer, ByRef c0 As Integer) As Integer
        Dim n As Integer = 0
        c0 = 0
        Dim j, jj, jjj As Integer
        Dim s1, sc1 As Integer, s2, sc2 As Integer
        s1 = 0 : sc1 = 0 : s2 = 0 : sc2 = 0
        If CC > gintLesson Or CC <= 0 Then Return n
        If gintDay <= 14 Then
            If gintHour <= 16 Then
                ReDim Ccnt(14, 16)
            Else
                ReDim Ccnt(14, gintHour)
            End If
        Else
            If gintHour <= 16 Then
                ReDim Ccnt(gintDay, 16)
            Else
                ReDim Ccnt(gintDay, gintHour)
            End If
        End If
        For j = 1 To gintDay
            For jj = 1 To gintHour
                Select Case Lesson(CC).iOPT.iNM(j, jj)
                    Case 1, 9, 57
                    Case Else
                        Continue For
                End Select
                c0 += 1
            Next
        Next
        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                If CC = JUGYO(j).CRLT(0).intL Then
                    Dim hcnt As Integer
                    hcnt = JUGYO(j).numMAX
                    For jj = 1 To hcnt
                        Select Case JUGYO(j).intHOPT(jj)
                            Case 10 To 13
                                s1 += 1
                                If gintDay >= JUGYO(j).intDnum(jj) And gintHour >= JUGYO(j).intHnum(jj) Then
                                Else
                                    JUGYO(j).intDnum(jj) = 0
                                    JUGYO(j).intHnum(jj) = 0
                                End If
                                Continue For
                            Case 20 To 23
                                If gintDay >= JUGYO(j).intDnum(jj) And gintHour >= JUGYO(j).intHnum(jj) Then
                                    sc1 += 1
                                    ' += lets several fixed periods share a cell: two at day 2,
                                    ' hour 3 make Ccnt(2,3) = 2 and add 2 to the tally, where
                                    ' fCJcheck would add 1.
                                    Ccnt(JUGYO(j).intDnum(jj), JUGYO(j).intHnum(jj)) += 1
                                Else
                                    s1 += 1
                                    JUGYO(j).intHOPT(jj) = JUGYO(j).intHOPT(jj) - 10
                                    JUGYO(j).intDnum(jj) = 0
                                    JUGYO(j).intHnum(jj) = 0
                                End If
                        End Select
                    Next
                End If
            Next
        End If
        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                If Sentaku(j).intCRLTMAX > 0 Then
                    If Sentaku(j).numMAX > 0 Then
                        For jj = 1 To Sentaku(j).numMAX
                            For jjj = 1 To Sentaku(j).intCRLTMAX
                                If CC = Sentaku(j).CRLT(jjj).intL Then
                                    If Mid(Sentaku(j).CRLT(jjj).jFlg, jj, 1) = "○" Then
                                        Select Case Sentaku(j).intHOPT(jj)
                                            Case 30 To 33
                                                s2 += 1
                                                If gintDay >= Sentaku(j).intDnum(jj) And gintHour >= Sentaku(j).intHnum(jj) Then
                                                Else
                                                    Sentaku(j).intDnum(jj) = 0
                                                    Sentaku(j).intHnum(jj) = 0
                                                End If
                                            Case 40 To 43
                                                If gintDay >= Sentaku(j).intDnum(jj) And gintHour >= Sentaku(j).intHnum(jj) Then
                                                    sc2 += 1
                                                    Ccnt(Sentaku(j).intDnum(jj), Sentaku(j).intHnum(jj)) += 1
                                                Else
                                                    s2 += 1
                                                    Sentaku(j).intHOPT(jj) = Sentaku(j).intHOPT(jj) - 10
                                                    Sentaku(j).intDnum(jj) = 0
                                                    Sentaku(j).intHnum(jj) = 0
                                                End If
                                        End Select
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Next
        End If
        For j = 1 To gintDay
            For jj = 1 To gintHour
                ' Sums the cell counts instead of counting marked cells, matching the += marking
                ' above.
                If Ccnt(j, jj) >= 1 Then
                    Ccnt(0, 0) += Ccnt(j, jj)
                End If
            Next
        Next
        n = s2 + s1 + Ccnt(0, 0) - c0
        CCcnt = s2 + s1 + Ccnt(0, 0)
        Jcnt = s1 + sc1
        SJcnt = s2 + sc2
        Erase Ccnt
        Return n
    End Function

    ''' <summary>
    ''' Room version of the check. Capacity counts cell by cell using intLEN, and Sentaku demand is
    ''' weighted by per-period values from DiciRR_Renamed. An overflow test on heavily used periods
    ''' can replace the usual result.
    ''' </summary>
    Public Function fRJcheck(CC As Integer, ByRef Jcnt As Integer, ByRef SJcnt As Integer, ByRef CCcnt As Integer, ByRef c0 As Integer) As Integer
        Dim n As Integer = 0
        c0 = 0
        Dim j, jj As Integer
        Dim s1, sc1 As Integer, s2, sc2 As Integer
        Dim sa As Integer = 0
        s1 = 0 : sc1 = 0 : s2 = 0 : sc2 = 0
        ' An out-of-range room returns 0 with only c0 reset, leaving the other ByRef outputs as
        ' passed.
        If CC > gintRoom Or CC <= 0 Then Return n
        ' This local grid hides the module-level Ccnt, so this function neither reads nor releases
        ' the shared one.
        Dim Ccnt(,) As Integer
        If gintDay <= 14 Then
            If gintHour <= 16 Then
                ReDim Ccnt(14, 16)
            Else
                ReDim Ccnt(14, gintHour)
            End If
        Else
            If gintHour <= 16 Then
                ReDim Ccnt(gintDay, 16)
            Else
                ReDim Ccnt(gintDay, gintHour)
            End If
        End If
        For j = 1 To gintDay
            For jj = 1 To gintHour
                ' Codes 1 and 9 add the room's intLEN per cell, while 57 adds only 1; e.g. intLEN
                ' 3 with five 1-cells and two 57-cells gives c0 = 17. The CC <= gintRoom test
                ' always holds after the guard above.
                Select Case Room(CC).iOPT.iNM(j, jj)
                    Case 0, 17
                        Continue For
                    Case 57
                        If CC <= gintRoom Then
                            c0 += 1
                        End If
                    Case 1, 9
                        c0 += Room(CC).intLEN
                    Case Else
                        Continue For
                End Select
            Next
        Next
        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                ' JUGYO records match through CRLT(0).intR and are counted as in fCJcheck: one per
                ' period, with distinct cells for fixed ones.
                If CC = JUGYO(j).CRLT(0).intR Then
                    Dim hcnt As Integer
                    hcnt = JUGYO(j).numMAX
                    For jj = 1 To hcnt
                        Select Case JUGYO(j).intHOPT(jj)
                            Case 10 To 13
                                s1 += 1
                                If gintDay >= JUGYO(j).intDnum(jj) And gintHour >= JUGYO(j).intHnum(jj) Then
                                Else
                                    JUGYO(j).intDnum(jj) = 0
                                    JUGYO(j).intHnum(jj) = 0
                                End If
                                Continue For
                            Case 20 To 23
                                If gintDay >= JUGYO(j).intDnum(jj) And gintHour >= JUGYO(j).intHnum(jj) Then
                                    sc1 += 1
                                    Ccnt(JUGYO(j).intDnum(jj), JUGYO(j).intHnum(jj)) = 1
                                Else
                                    s1 += 1
                                    JUGYO(j).intHOPT(jj) = JUGYO(j).intHOPT(jj) - 10
                                    JUGYO(j).intDnum(jj) = 0
                                    JUGYO(j).intHnum(jj) = 0
                                End If
                        End Select
                    Next
                End If
            Next
        End If
        Dim SentakuDicRR As Short()
        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                If Sentaku(j).intCRLTMAX > 0 Then
                    If Sentaku(j).numMAX > 0 Then
                        ' On success TryGetValue fills SentakuDicRR with this room's Short array,
                        ' indexed by period; records with no entry for CC are skipped.
                        SentakuDicRR = New Short() {}
                        If Sentaku(j).DiciRR_Renamed.TryGetValue(CC, SentakuDicRR) Then
                            For jj = 1 To Sentaku(j).numMAX
                                ' Any exception while handling one period is caught and discarded,
                                ' and the loop moves on to the next period.
                                Try
                                    ' 無効フラグの立っているJnumを除外する
                                    If Sentaku(j).DisabledJnums.Contains(CShort(jj)) Then
                                        Continue For
                                    End If
                                    ' Periods at or beyond the array's length are skipped, so a
                                    ' short array contributes only its leading entries.
                                    If jj < SentakuDicRR.Length Then
                                        ' Counts periods whose value exceeds half of intLEN. With
                                        ' intLEN 5 the limit is 2.5, so 3 counts and 2 does not.
                                        ' The test runs before the code check, so a period with
                                        ' any code can count.
                                        If SentakuDicRR(jj) > Room(CC).intLEN / 2 Then
                                            sa += 1
                                        End If
                                        Select Case Sentaku(j).intHOPT(jj)
                                            Case 30 To 33
                                                ' Sentaku demand adds the array value rather than 1,
                                                ' e.g. 4 for a period whose value is 4.
                                                s2 += SentakuDicRR(jj)
                                                If gintDay >= Sentaku(j).intDnum(jj) And gintHour >= Sentaku(j).intHnum(jj) Then
                                                Else
                                                    Sentaku(j).intDnum(jj) = 0
                                                    Sentaku(j).intHnum(jj) = 0
                                                End If
                                            Case 40 To 43
                                                If gintDay >= Sentaku(j).intDnum(jj) And gintHour >= Sentaku(j).intHnum(jj) Then
                                                    sc2 += SentakuDicRR(jj)
                                                    ' A fixed Sentaku period adds its value to sc2 but
                                                    ' marks its cell only once, like the JUGYO marking.
                                                    Ccnt(Sentaku(j).intDnum(jj), Sentaku(j).intHnum(jj)) = 1
                                                Else
                                                    s2 += SentakuDicRR(jj)
                                                    Sentaku(j).intHOPT(jj) = Sentaku(j).intHOPT(jj) - 10
                                                    Sentaku(j).intDnum(jj) = 0
                                                    Sentaku(j).intHnum(jj) = 0
                                                End If
                                        End Select
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                    End If
                End If
            Next
        End If
        For j = 1 To gintDay
            For jj = 1 To gintHour
                If Ccnt(j, jj) = 1 Then
                    Ccnt(0, 0) += 1
                End If
            Next
        Next
        ' When more periods exceed half capacity than the grid has cells, the excess becomes n,
        ' e.g. sa = 32 in a 5 × 6 grid gives n = 2. In that case Jcnt, SJcnt and CCcnt are left as
        ' the caller passed them.
        If sa > gintDay * gintHour Then
            n = sa - gintDay * gintHour
        Else
            ' Otherwise n uses the fCJcheck formula, with capacity and Sentaku demand weighted as
            ' above.
            n = s2 + s1 + Ccnt(0, 0) - c0
            CCcnt = s2 + s1 + Ccnt(0, 0)
            Jcnt = s1 + sc1
            SJcnt = s2 + sc2
            Array.Clear(Ccnt, 0, Ccnt.Length)
        End If
        Return n
    End Function
End Module

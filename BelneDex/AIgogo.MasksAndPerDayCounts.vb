' Records placements of Sentaku entries into the shared per-day, per-hour slot tables of classes,
' lessons, teachers and rooms, and reads those tables back to judge further placements.
' sJSetTujyo2 writes a block of consecutive periods tagged with hOPT codes 30 to 33. The mask
' checks use an entry's hOPT to decide whether SSJJ indexes JUGYO or Sentaku, and return 1 when a
' masked teacher, class or lesson is involved. The per-day functions count how often a lesson
' already sits in a class on each day and turn that count into 0, 23 or 36, and fLLDaysRunAR
' returns 37 when a neighbouring day already holds the same entry. Every slot list keeps its entry
' count in intNum(0) and its entries at indexes 1 to 20.
Imports System.Runtime.CompilerServices

Partial Module AIgogo
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Sub sJSetTujyo2(ByVal SNo As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)
        If iD <= 0 Or iH <= 0 Then Exit Sub
        Dim LL, CC, RR, TT, s, hh, y, k, hOPT, kNum, jj, jVal, rCnt As Short
        Dim bTT As Boolean = Sentaku(SNo).JName(0) = "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)"
        ' With jLen 0, the length becomes the number of periods 1..numMAX whose intJnum equals
        ' that of jnum, jnum itself included, so it is at least 1; the ByRef parameter hands this
        ' count back to the caller.
        If jLen = 0 Then
            jVal = Sentaku(SNo).intJnum(jnum)
            For s = 1 To Sentaku(SNo).numMAX
                If jVal = Sentaku(SNo).intJnum(s) Then jLen = jLen + 1
            Next s
        End If
        For y = 1 To jLen
            hh = iH + y - 1
            jj = jnum + y - 1
            If jLen = 1 Then
                hOPT = 30
            ElseIf y = 1 Then
                hOPT = 31
            ElseIf y = jLen Then
                hOPT = 33
            Else
                hOPT = 32
            End If
            ' WK_Dnum(jnum) written here is the day that fLLPerDaysS compares with iD for this
            ' period.
            Sentaku(SNo).intHOPT(jj) = hOPT
            Sentaku(SNo).WK_Dnum(jj) = iD
            Sentaku(SNo).WK_Hnum(jj) = hh
            Sentaku(SNo).iOPT(iD, hh) = hOPT
            kNum = Sentaku(SNo).intKnum(jj)
            For k = 1 To Sentaku(SNo).intCRLTMAX
                CC = Sentaku(SNo).CRLT(k).intC
                ' Out-of-range class, lesson and teacher numbers are reset to 0 both locally and
                ' in the CRLT row itself, so such rows are booked into index 0 of the slot tables
                ' and stay 0 on later calls.
                If CC > gintClass Then
                    CC = 0
                    Sentaku(SNo).CRLT(k).intC = 0
                End If
                LL = Sentaku(SNo).CRLT(k).intL
                If LL > gintLesson Then
                    LL = 0
                    Sentaku(SNo).CRLT(k).intL = 0
                End If
                TT = Sentaku(SNo).CRLT(k).intT
                If TT > gintTeach Then
                    TT = 0
                    Sentaku(SNo).CRLT(k).intT = 0
                End If
                hh = iH + y - 1
                jj = jnum + y - 1
                ' jFlg is 0-based while periods count from 1, hence jj - 1.
                If Sentaku(SNo).CRLT(k).jFlg(jj - 1) = "○"c Then
                    ' intNum(0) holds the entry count and entries start at index 1. Once the count
                    ' reaches 20, s stays at 20 and each further booking overwrites slot 20.
                    ' Example: count 19 gives s = 20 and count 20; the next call computes 21, caps
                    ' it to 20 and replaces that entry.
                    s = InClass2020(CC).DDHH(iD)(hh).intNum(0) + 1
                    If s > 19 Then
                        s = 20
                        InClass2020(CC).DDHH(iD)(hh).intNum(0) = s
                    Else
                        InClass2020(CC).DDHH(iD)(hh).intNum(0) = s
                    End If
                    InClass2020(CC).DDHH(iD)(hh).intNum(s) = SNo
                    InClass2020(CC).DDHH(iD)(hh).intKnum(s) = kNum
                    ' Every hour of the block stores the starting jnum, not jj, so readers that
                    ' index jFlg with intJnum - 1 look up the first period's flags.
                    InClass2020(CC).DDHH(iD)(hh).intJnum(s) = jnum
                    InClass2020(CC).DDHH(iD)(hh).intHOPT(s) = hOPT
                    ' Same append-and-cap rule for the lesson table, then for the teacher table
                    ' below.
                    s = InLesson2020(LL).DDHH(iD)(hh).intNum(0) + 1
                    If s > 19 Then
                        s = 20
                        InLesson2020(LL).DDHH(iD)(hh).intNum(0) = s
                    Else
                        InLesson2020(LL).DDHH(iD)(hh).intNum(0) = s
                    End If
                    InLesson2020(LL).DDHH(iD)(hh).intNum(s) = SNo
                    InLesson2020(LL).DDHH(iD)(hh).intKnum(s) = kNum
                    InLesson2020(LL).DDHH(iD)(hh).intJnum(s) = jnum
                    InLesson2020(LL).DDHH(iD)(hh).intHOPT(s) = hOPT
                    s = InTeach2020(TT).DDHH(iD)(hh).intNum(0) + 1
                    If s > 19 Then
                        s = 20
                        InTeach2020(TT).DDHH(iD)(hh).intNum(0) = s
                    Else
                        InTeach2020(TT).DDHH(iD)(hh).intNum(0) = s
                    End If
                    InTeach2020(TT).DDHH(iD)(hh).intNum(s) = SNo
                    InTeach2020(TT).DDHH(iD)(hh).intKnum(s) = kNum
                    InTeach2020(TT).DDHH(iD)(hh).intJnum(s) = jnum
                    InTeach2020(TT).DDHH(iD)(hh).intHOPT(s) = hOPT
                End If
            Next k
            ' Rooms come from KRRdict keyed by the period's kNum rather than from the CRLT flags;
            ' a kNum without an entry books no room.
            If Sentaku(SNo).KRRdict.ContainsKey(kNum) Then
                For Each RR In Sentaku(SNo).KRRdict(kNum)
                    ' A room number beyond gintRoom is cleared from every CRLT row that uses it,
                    ' and the booking goes to room 0 instead; assigning RR changes only this pass,
                    ' not the list being iterated.
                    If RR > gintRoom Then
                        For k = 1 To Sentaku(SNo).intCRLTMAX
                            If Sentaku(SNo).CRLT(k).intR = RR Then Sentaku(SNo).CRLT(k).intR = 0
                        Next k
                        RR = 0
                    End If
                    ' rCnt is how many times the room is booked in this hour. It is 1 for the TT
                    ' entry (JName(0) equal to the TT label); otherwise it is
                    ' DiciRR_Renamed(RR)(kNum) when the room has an entry there, else 1. A stored
                    ' 0 books nothing, and each booking takes a slot toward the cap of 20.
                    If bTT Then
                        rCnt = 1
                    Else
                        If Sentaku(SNo).DiciRR_Renamed.ContainsKey(RR) Then
                            rCnt = Sentaku(SNo).DiciRR_Renamed(RR)(kNum)
                        Else
                            rCnt = 1
                        End If
                    End If
                    For r As Integer = 1 To rCnt
                        s = InRoom2020(RR).DDHH(iD)(hh).intNum(0) + 1
                        If s > 19 Then
                            s = 20
                            InRoom2020(RR).DDHH(iD)(hh).intNum(0) = s
                        Else
                            InRoom2020(RR).DDHH(iD)(hh).intNum(0) = s
                        End If
                        InRoom2020(RR).DDHH(iD)(hh).intNum(s) = SNo
                        InRoom2020(RR).DDHH(iD)(hh).intKnum(s) = kNum
                        InRoom2020(RR).DDHH(iD)(hh).intJnum(s) = jnum
                        InRoom2020(RR).DDHH(iD)(hh).intHOPT(s) = hOPT
                    Next r
                Next
            End If
        Next y
    End Sub

    ''' <summary>
    ''' Brings forward the first MDI child named frmTeachS whose LblTeach text parses through Val to
    ''' TT, and restores it to normal size; later matches are left alone. Only when none matches is
    ''' a new frmTeachS opened, with gintTNO set to TT and Teach(TT).iLock set to 1 before Show.
    ''' </summary>
    Public Sub sTeachShow(ByVal TT As Integer)
        Dim f As Object
        Dim i As Integer = 0
        For Each f In mdi2020.Instance.MdiChildren
            If f.Name = "frmTeachS" Then
                If Val(f.LblTeach.Text) = TT Then
                    If i = 0 Then
                        f.BringToFront()
                        f.WindowState = FormWindowState.Normal
                        i = 1
                    Else
                    End If
                End If
            End If
        Next
        If i = 0 Then
            Dim f4 As New frmTeachS
            gintTNO = TT
            Teach(gintTNO).iLock = 1
            f4.Show()
            f4.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when entry SSJJ involves a teacher whose optMASK is 1, else 0; the early exits
    ''' return the default 0. hOPT decides the table: below 30, SSJJ is a JUGYO entry and only its
    ''' CRLT(0) teacher is checked. From 30 on, the codes sJSetTujyo2 writes, SSJJ is a Sentaku
    ''' entry and every CRLT row is checked. An index above gintJyugyo or gintSJyugyo yields 0.
    ''' </summary>
    Public Function fTeachMASKCheck(ByVal SSJJ As Integer, ByVal hOPT As Integer, ByVal knum As Integer) As Integer
        Dim r1 As Integer
        If SSJJ = 0 OrElse hOPT = 0 Then Exit Function                      '20200828
        If gintTeachMASK = 0 Then Exit Function
        If hOPT < 30 Then           'OPT(固定)
            If SSJJ <= gintJyugyo Then                                      '20200829
                If Teach(JUGYO(SSJJ).CRLT(0).intT).optMASK = 1 Then
                    r1 = 1
                End If
            End If
        Else                        'OPT(固定)以外
            If SSJJ <= gintSJyugyo Then
                Dim i, j As Integer
                For i = 1 To Sentaku(SSJJ).intCRLTMAX
                    ' With knum above 0, only rows flagged ○ at period knum count (knum 3 tests
                    ' jFlg(2)); a knum of 0 or below lets every row count.
                    If knum > 0 Then
                        If Sentaku(SSJJ).CRLT(i).jFlg(knum - 1) = "○"c Then
                            j = 1
                        Else
                            j = 0
                        End If
                    Else
                        j = 1
                    End If
                    If Teach(Sentaku(SSJJ).CRLT(i).intT).optMASK = 1 And j = 1 Then
                        r1 = 1
                        Exit For
                    End If
                Next i
            End If
        End If
        fTeachMASKCheck = r1
    End Function

    '20200826***************
    Public Function fClassMASKCheck(ByVal SSJJ As Integer, ByVal hOPT As Integer, ByVal knum As Integer) As Integer
        ' Same rule as fTeachMASKCheck, applied to the class of each row and gated by
        ' gintClassMASK.
        Dim r1 As Integer = 0
        If SSJJ = 0 Or hOPT = 0 Then Exit Function
        If gintClassMASK = 0 Then Exit Function
        If hOPT < 30 Then           'OPT(固定)
            If SSJJ <= gintJyugyo Then                                      '20200829
                If Class_Renamed(JUGYO(SSJJ).CRLT(0).intC).optMASK = 1 Then r1 = 1
            End If
        Else                        'OPT(固定)以外
            If SSJJ <= gintSJyugyo Then
                Dim i, j As Integer
                For i = 1 To Sentaku(SSJJ).intCRLTMAX
                    If knum > 0 Then
                        If Sentaku(SSJJ).CRLT(i).jFlg(knum - 1) = "○"c Then
                            j = 1
                        Else
                            j = 0
                        End If
                    Else
                        j = 1
                    End If
                    If Class_Renamed(Sentaku(SSJJ).CRLT(i).intC).optMASK = 1 And j = 1 Then
                        r1 = 1
                        Exit For
                    End If
                Next i
            End If
        End If
        fClassMASKCheck = r1
    End Function

    ''' <summary>
    ''' Lesson version of the mask check, gated by gintLessonMASK. The JUGYO path accepts any
    ''' optMASK of 1 or more, while the row path requires exactly 1. Mid reads the 1-based character
    ''' knum, which is the same as jFlg(knum - 1).
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Function fLessonMASKCheck(ByVal SSJJ As Integer, ByVal hOPT As Integer, ByVal knum As Integer) As Integer
        Dim r1 As Integer = 0
        If SSJJ = 0 Or hOPT = 0 Then Exit Function
        If gintLessonMASK = 0 Then Exit Function
        If hOPT < 30 Then           'OPT(固定)
            If SSJJ <= gintJyugyo Then                                      '20200829
                If Lesson(JUGYO(SSJJ).CRLT(0).intL).optMASK >= 1 Then r1 = 1
            End If
        Else                        'OPT(固定)以外
            If SSJJ <= gintSJyugyo Then
                Dim i, j As Integer
                For i = 1 To Sentaku(SSJJ).intCRLTMAX
                    If knum > 0 Then
                        If Mid(New String(Sentaku(SSJJ).CRLT(i).jFlg), knum, 1) = "○" Then
                            j = 1
                        Else
                            j = 0
                        End If
                    Else
                        j = 1
                    End If
                    If Lesson(Sentaku(SSJJ).CRLT(i).intL).optMASK = 1 And j = 1 Then
                        r1 = 1
                        Exit For
                    End If
                Next i
            End If
        End If
        fLessonMASKCheck = r1
    End Function

#Region "fLLPerDays"

    ''' <summary>
    ''' Rates placing period jnum of JUGYO entry JNO (lesson LL, class CC) on day iD by how often LL
    ''' already appears in CC on each day, returning 0, 23 or 36. Lessons with intNOCount above 0
    ''' always get 0. iH is not read, and AddCnt is only read, where it raises both thresholds.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Function fLLPerDaysJ(ByVal JNO As Integer, ByVal LL As Integer, ByVal CC As Integer, ByVal iD As Integer, ByVal iH As Integer, ByVal jnum As Integer, ByRef AddCnt As Integer) As Integer
        Dim kbool1 As Boolean
        If Lesson(LL).intNOCount > 0 Then
            fLLPerDaysJ = 0
            Exit Function
        End If
        Dim SBLLDAYSHOUR(gintDay) As Integer
        Dim i, k1, j, kk1 As Integer
        Dim LLnumBF As Integer      '20200827
        kbool1 = JUGYO(JNO).AvailableDays.ContainsKey(jnum) AndAlso JUGYO(JNO).AvailableDays(jnum).Keys.Count < JUGYO(JNO).numMAX
        '20200828S******************
        For j = 1 To gintDay                        'true *******************************     20200827
            For k1 = 1 To gintHour
                If InClass2020(CC).DDHH(j)(k1).intNum(0) > 0 Then
                    LLnumBF = 0                                ' 同一授業を2つカウントしない　20200828
                    For kk1 = 1 To InClass2020(CC).DDHH(j)(k1).intNum(0)
                        ' Entries with hOPT below 29 are JUGYO entries, judged by their CRLT(0)
                        ' lesson. The entry being placed (same JUGYO and jnum) is skipped so it
                        ' does not count itself.
                        If InClass2020(CC).DDHH(j)(k1).intHOPT(kk1) < 29 Then    ' OPT(固定) = 30～
                            i = InClass2020(CC).DDHH(j)(k1).intNum(kk1)
                            If i > 0 Then
                                If JUGYO(i).CRLT(0).intL = LL Then
                                    If (InClass2020(CC).DDHH(j)(k1).intJnum(kk1) = jnum) AndAlso (i = JNO) Then
                                    Else
                                        SBLLDAYSHOUR(j) = SBLLDAYSHOUR(j) + 1
                                    End If
                                End If
                            End If
                        Else        'OPT(固定)のとき
                            ' Sentaku entries count only while gintONAJIJS is 0. One counts when
                            ' any of its rows has lesson LL and is flagged ○ at the stored
                            ' intJnum. LLnumBF holds the Sentaku counted last, so its repeated
                            ' slots in this hour add nothing; it is reset each hour.
                            If gintONAJIJS = 0 Then     '同一SS制限(してるの)
                                i = InClass2020(CC).DDHH(j)(k1).intNum(kk1)
                                For k2 As Integer = 1 To Sentaku(i).intCRLTMAX
                                    If (LLnumBF <> i) AndAlso (Sentaku(i).CRLT(k2).intL = LL) Then
                                        If Sentaku(i).CRLT(k2).jFlg(InClass2020(CC).DDHH(j)(k1).intJnum(kk1) - 1) = "○"c Then
                                            SBLLDAYSHOUR(j) = SBLLDAYSHOUR(j) + 1
                                            LLnumBF = i     '20200828
                                            Exit For
                                        End If
                                    End If
                                Next k2
                            End If
                        End If
                    Next kk1
                End If
            Next k1
        Next j
        Dim LSUM1 As Integer
        Dim kLlFull As Integer = 0
        ' LSUM1 counts free days, meaning days with no LL yet. With int2PDEach above 0, only days
        ' listed in AvailableDays(jnum) count, and none count when jnum has no entry; otherwise
        ' all gintDay days count.
        If Lesson(LL).int2PDEach > 0 Then   'もし、1日1コマあたりの枠が1以上だったら、総数
            LSUM1 = 0
            For i = 1 To gintDay
                If (JUGYO(JNO).AvailableDays.ContainsKey(jnum) AndAlso JUGYO(JNO).AvailableDays(jnum).ContainsKey(i)) Then
                    If SBLLDAYSHOUR(i) = 0 Then
                        LSUM1 = LSUM1 + 1
                    End If
                End If
            Next
        Else                                    'もしそうでなかったら、RR.Numをカウントする。(20200827)
            LSUM1 = 0                           '更新は事前に行う
            For i = 1 To gintDay
                If SBLLDAYSHOUR(i) = 0 Then         '使えるところの数：使えないところはカウントしない。
                    LSUM1 = LSUM1 + 1
                End If
            Next
        End If
        ' When iD already holds LL and free days remain, the second test is true whenever the
        ' first is false, because then WK_Dnum(jnum) equals iD and its count is above 0. So this
        ' branch returns 36 each time it is reached.
        If Lesson(LL).int2PDEach > 0 Then                                           ' -->
            If (LSUM1 > 0) AndAlso (SBLLDAYSHOUR(iD) > 0) Then
                If (JUGYO(JNO).WK_Dnum(jnum) <> iD) OrElse SBLLDAYSHOUR(JUGYO(JNO).WK_Dnum(jnum)) <> 0 Then
                    fLLPerDaysJ = 36
                    Exit Function
                End If
            End If
        End If
        If SBLLDAYSHOUR(iD) = 0 Then
            fLLPerDaysJ = 0
            Exit Function
        End If
        ' Fewer than a quarter of the days free, with exactly one LL on iD, also rates 0. Example:
        ' gintDay 5 and LSUM1 1 give 0.2, below 0.25, so the result is 0.
        If (0.25 > CDbl(LSUM1) / CDbl(gintDay)) AndAlso (SBLLDAYSHOUR(iD) = 1) Then
            fLLPerDaysJ = 0                                                           '追加は一回までであることを表すコード
            Exit Function
        End If
        ' Otherwise the count on iD is compared against AddCnt. With AddCnt 0, one occurrence
        ' gives 23 and two or more give 36; with AddCnt 1, one gives 0, two give 23 and three give
        ' 36.
        If SBLLDAYSHOUR(iD) >= 2 + AddCnt Then                            '20200901
            fLLPerDaysJ = 36                                                           '既に定員なのでOK
            Exit Function
        ElseIf SBLLDAYSHOUR(iD) = 1 + AddCnt Then                      '20200901
            fLLPerDaysJ = 23                                                           '追加可
            Exit Function
        End If

        fLLPerDaysJ = 0

    End Function

    ''' <summary>
    ''' Sentaku counterpart of fLLPerDaysJ for entry SNo, with the same counting, thresholds and
    ''' codes. It has no intNOCount exit, the gintONAJIJS = 0 gate applies to JUGYO entries instead
    ''' of Sentaku ones, and the self-exclusion moves to the Sentaku branch.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Function fLLPerDaysS(ByVal SNo As Integer, ByVal LL As Integer, ByVal CC As Integer, ByVal iD As Integer, ByVal iH As Integer, ByVal jnum As Integer, ByRef AddCnt As Integer) As Integer
        Dim SBLLDAYSHOUR(gintDay) As Integer
        Dim i, k1, j, kk1, LLnum As Integer
        Dim LLnumBF As Integer
        For j = 1 To gintDay                        'true *******************************     20200827
            For k1 = 1 To gintHour
                If InClass2020(CC).DDHH(j)(k1).intNum(0) > 0 Then
                    LLnumBF = 0                                ' 同一授業を2つカウントしない　20200828
                    For kk1 = 1 To InClass2020(CC).DDHH(j)(k1).intNum(0)
                        ' JUGYO entries are counted on their lesson alone, with no self-exclusion,
                        ' and only while gintONAJIJS is 0.
                        If InClass2020(CC).DDHH(j)(k1).intHOPT(kk1) < 29 Then    ' OPT(固定) = 30～
                            If gintONAJIJS = 0 Then     '同一SS制限(してるの)
                                If JUGYO(InClass2020(CC).DDHH(j)(k1).intNum(kk1)).CRLT(0).intL = LL Then SBLLDAYSHOUR(j) = SBLLDAYSHOUR(j) + 1
                            End If
                        Else        'OPT(固定)のとき
                            ' A Sentaku counts when one of its rows with lesson LL is flagged ○ at
                            ' the stored intJnum, except for the entry being placed (SNo at jnum).
                            ' LLnumBF keeps the Sentaku counted last, so its repeated slots in
                            ' this hour add nothing.
                            For k2 As Integer = 1 To Sentaku(InClass2020(CC).DDHH(j)(k1).intNum(kk1)).intCRLTMAX
                                LLnum = InClass2020(CC).DDHH(j)(k1).intNum(kk1)
                                If (LLnum <> LLnumBF) AndAlso Sentaku(LLnum).CRLT(k2).intL = LL AndAlso (InClass2020(CC).DDHH(j)(k1).intJnum(kk1) <> jnum OrElse LLnum <> SNo) Then
                                    If Sentaku(LLnum).CRLT(k2).jFlg(InClass2020(CC).DDHH(j)(k1).intJnum(kk1) - 1) = "○"c Then
                                        SBLLDAYSHOUR(j) = SBLLDAYSHOUR(j) + 1
                                        LLnumBF = LLnum
                                        Exit For
                                    End If
                                End If
                            Next k2
                        End If
                    Next kk1
                End If
            Next k1
        Next j
        Dim LSUM1 As Integer
        Dim kLlFull As Integer = 0
        If Lesson(LL).int2PDEach > 0 Then   'もし、1日1コマあたりの枠が1以上だったら、総数
            LSUM1 = 0
            For i = 1 To gintDay
                If (Sentaku(SNo).AvailableDays.ContainsKey(jnum) AndAlso Sentaku(SNo).AvailableDays(jnum).ContainsKey(i)) Then
                    If SBLLDAYSHOUR(i) = 0 Then
                        LSUM1 = LSUM1 + 1
                    Else
                        kLlFull = kLlFull + 1
                    End If
                End If
            Next
        Else                                    'もしそうでなかったら、RR.Numをカウントする。(20200827)
            LSUM1 = 0                           '更新は事前に行う
            For i = 1 To gintDay
                If SBLLDAYSHOUR(i) = 0 Then         '使えるところの数：使えないところはカウントしない。　20200901
                    LSUM1 = LSUM1 + 1
                Else
                    kLlFull = kLlFull + 1
                End If
            Next
        End If
        If Lesson(LL).int2PDEach > 0 Then   ' -->
            If (LSUM1 > 0) AndAlso (SBLLDAYSHOUR(iD) > 0) Then
                ' WK_Dnum(jnum) is the day field sJSetTujyo2 fills for each placed period. As in
                ' fLLPerDaysJ, this branch returns 36 whenever it is reached.
                If (Sentaku(SNo).WK_Dnum(jnum) <> iD) OrElse SBLLDAYSHOUR(Sentaku(SNo).WK_Dnum(jnum)) <> 0 Then     ' ->
                    fLLPerDaysS = 36
                    Exit Function
                End If
            End If
        End If
        If SBLLDAYSHOUR(iD) = 0 Then
            fLLPerDaysS = 0
            Exit Function
        End If
        If (0.25 > CDbl(LSUM1) / CDbl(gintDay)) AndAlso (SBLLDAYSHOUR(iD) = 1) Then                    '追加は一回までであることを表すコード
            fLLPerDaysS = 0
            Exit Function
        End If
        If SBLLDAYSHOUR(iD) >= 2 + AddCnt Then                            '20200901
            fLLPerDaysS = 36                                                           '既に定員なのでOK
            Exit Function
        ElseIf SBLLDAYSHOUR(iD) = 1 + AddCnt Then                      '20200901
            fLLPerDaysS = 23                                                           '追加可
            Exit Function
        End If

        fLLPerDaysS = 0

    End Function

    ''' <summary>
    ''' Returns 37 when entry intN already has a period of any lesson in LLAR on a day next to iD in
    ''' any class of CCAR, else 0. intSJ 1 matches JUGYO slots (hOPT below 29), 2 matches Sentaku
    ''' slots, and other values never count. The result is 0 for iD 0, for prin.gintOBIFLG above 0,
    ''' or when no lesson in LLAR has int2DayRun set; an empty LLAR passes TrueForAll and so gives
    ''' 0.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Function fLLDaysRunAR(ByVal LLAR() As Integer, ByVal CCAR() As Integer, ByVal iD As Integer, ByVal jnum As Integer, ByVal intN As Integer, ByVal intSJ As Integer) As Integer
        Dim SBLLDaysRR(gintDay) As Integer                  ' 20200904
        Dim RetV As Integer = 0
        Dim dayW As Short
        Dim i1, kk1, k1, k2 As Integer
        If iD = 0 Then
            RetV = 0
        ElseIf Array.TrueForAll(LLAR, Function(wkinside) Lesson(wkinside).int2DayRun = 0) OrElse prin.gintOBIFLG > 0 Then
        Else
            ' DayAR holds the neighbours of iD. Days wrap around, so day 1 and gintDay are
            ' neighbours, unless every lesson has int2DayWKEND above 0; then ReDim Preserve drops
            ' the wrapped day. Example with gintDay 5: iD 1 checks days 2 and 5, or only 2, and iD
            ' 5 checks 4 and 1, or only 4.
            Dim DayAR(1) As Short
            If iD = 1 Then
                DayAR(0) = iD + 1
                If Array.TrueForAll(LLAR, Function(LL) Lesson.Length > LL AndAlso Lesson(LL).int2DayWKEND > 0) Then
                    ReDim Preserve DayAR(0)                        ' iD:月、iD+1:火 以外はWK_Dnumと等しくないとダメ
                Else
                    DayAR(1) = gintDay
                End If
            ElseIf iD > 1 AndAlso iD < gintDay Then
                ' Day names in gstrDay are compared, not day numbers, so a middle day named like
                ' day 1 checks only the next day, and one named like the last day checks only the
                ' previous day.
                If Array.TrueForAll(LLAR, Function(LL) Lesson.Length > LL AndAlso Lesson(LL).int2DayWKEND > 0) Then
                    If gstrDay(iD) = gstrDay(1) Then       '20200904 曜日の比較にした
                        DayAR(0) = iD + 1
                        ReDim Preserve DayAR(0)                    ' 上記の場合のみ
                    ElseIf gstrDay(iD) = gstrDay(gintDay) Then
                        DayAR(0) = iD - 1
                        ReDim Preserve DayAR(0)                    ' 上記の場合のみ
                    Else
                        DayAR(0) = iD + 1
                        DayAR(1) = iD - 1
                    End If
                Else
                    DayAR(0) = iD + 1
                    DayAR(1) = iD - 1
                End If
            ElseIf iD = gintDay Then
                DayAR(0) = iD - 1
                If Array.TrueForAll(LLAR, Function(LL) Lesson.Length > LL AndAlso Lesson(LL).int2DayWKEND > 0) Then
                    ReDim Preserve DayAR(0)                    ' iD-1:日　 以外はWK_Dnumと等しくないとダメ
                Else
                    DayAR(1) = 1
                End If
            End If
            ' SBLLDaysRR is shared by all classes in CCAR and is not cleared between them, but any
            ' nonzero neighbour returns at once, so a later class is scanned only when earlier
            ' ones found nothing.
            For Each LLnumBF As Integer In CCAR
                For Each dayW In DayAR
                    For k1 = 1 To gintHour
                        If InClass2020(LLnumBF).DDHH(dayW)(k1).intNum(0) > 0 Then
                            For kk1 = 1 To InClass2020(LLnumBF).DDHH(dayW)(k1).intNum(0)
                                If InClass2020(LLnumBF).DDHH(dayW)(k1).intHOPT(kk1) < 29 Then    ' OPT(固定) = 30～
                                    ' For a JUGYO slot the test reduces to: intSJ is 1, the slot
                                    ' holds intN, its CRLT(0) lesson is in LLAR, and its stored
                                    ' jnum differs from jnum. One match counts the hour, and Exit
                                    ' For moves on to the next hour.
                                    If (intSJ = 1 AndAlso InClass2020(LLnumBF).DDHH(dayW)(k1).intNum(kk1) = intN AndAlso _
                                        Array.Exists(LLAR, Function(LLN) LLN = JUGYO(InClass2020(LLnumBF).DDHH(dayW)(k1).intNum(kk1)).CRLT(0).intL)) AndAlso _
                                        (InClass2020(LLnumBF).DDHH(dayW)(k1).intJnum(kk1) <> jnum OrElse InClass2020(LLnumBF).DDHH(dayW)(k1).intNum(kk1) <> intN OrElse intSJ <> 1) Then
                                        SBLLDaysRR(dayW) = SBLLDaysRR(dayW) + 1
                                        Exit For
                                    End If
                                Else        'OPT(固定)のとき
                                    i1 = InClass2020(LLnumBF).DDHH(dayW)(k1).intNum(kk1)    'ss# 
                                    If intN = i1 Then
                                        For k2 = 1 To Sentaku(i1).intCRLTMAX
                                            ' For a Sentaku slot holding intN, the first clause
                                            ' reduces to intSJ being 2 with a stored jnum
                                            ' different from jnum. A row whose lesson is in LLAR
                                            ' and is flagged ○ at that jnum counts the hour, and
                                            ' GoTo LOOP2 leaves both inner loops for the next
                                            ' hour.
                                            If (intSJ = 2 AndAlso (intSJ = 2 AndAlso i1 = intN AndAlso jnum = InClass2020(LLnumBF).DDHH(dayW)(k1).intJnum(kk1)) = False) AndAlso _
                                                Array.Exists(LLAR, Function(LLN) LLN = Sentaku(i1).CRLT(k2).intL) AndAlso _
                                                Sentaku(i1).CRLT(k2).jFlg(InClass2020(LLnumBF).DDHH(dayW)(k1).intJnum(kk1) - 1) = "○"c AndAlso _
                                                (InClass2020(LLnumBF).DDHH(dayW)(k1).intJnum(kk1) <> jnum OrElse i1 <> intN OrElse intSJ <> 2) Then
                                                SBLLDaysRR(dayW) = SBLLDaysRR(dayW) + 1
                                                GoTo LOOP2
                                            End If
                                        Next k2
                                    End If
                                End If
                            Next kk1
                        End If
LOOP2:
                    Next k1
                    SBLLDaysRR(0) = SBLLDaysRR(0) + SBLLDaysRR(dayW)
                Next dayW                                               '20200904
                '20200904  3
                If SBLLDaysRR(iD) <> 0 Then
                    RetV = 37
                    Return RetV
                End If
                ' With iD 1 the first case wins even if gintDay is also 1. A neighbour that was
                ' not scanned keeps 0, so only scanned days can lead to 37, and two clean
                ' neighbours move on to the next class.
                Select Case iD
                    Case 1
                        If SBLLDaysRR(gintDay) = 0 AndAlso SBLLDaysRR(2) = 0 Then
                            Continue For
                        End If
                    Case gintDay
                        If SBLLDaysRR(gintDay - 1) = 0 AndAlso SBLLDaysRR(1) = 0 Then       '20200904
                            Continue For
                        End If
                    Case Else
                        If SBLLDaysRR(iD - 1) = 0 AndAlso SBLLDaysRR(iD + 1) = 0 Then
                            Continue For
                        End If
                End Select
                RetV = 37
                Return RetV
            Next LLnumBF                                                ' 20200904
            ' No class in CCAR showed the entry on a neighbouring day.
            RetV = 0
        End If
        fLLDaysRunAR = RetV
    End Function
#End Region

End Module

' Places lesson pieces into a day-by-period timetable and takes them out again, for regular
' lessons held in JUGYO and electives held in Sentaku. A set routine walks a run of jLen
' consecutive pieces starting at piece jnum. It writes a position marker into the owner's iOPT
' grid at (iD, period) and appends an entry to the matching DDHH cell of InClass2020, InRoom2020,
' InLesson2020 and InTeach2020. Regular lessons take a single class, room, subject and teacher
' from CRLT(0), while electives look up lists of them in dictionaries keyed by the piece's
' intKnum. Remove routines reset the grid from gintKihon.iNM and hand each affected cell to
' OutKoma through four synchronized wrappers, passing the jnum the set routines stored.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.CompilerServices
Imports BelneDex.Common2021
Imports BelneDex.prin


Partial Module AIgogo
    ''' <summary>
    ''' Commits a regular lesson's run of pieces to day iD starting at period iH, using markers 20
    ''' to 23, and records it in the four cell tables for the lesson's CRLT(0) class, room, subject
    ''' and teacher. jLen is ByRef: when it comes in as 0 it is counted here and the caller receives
    ''' the count.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Sub sJSetKakutei(ByVal JyUGYO As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)
        Dim j As Integer

        Dim Rw As Integer
        Dim k As Integer
        Dim tCnum As Integer
        Dim tRnum As Integer
        Dim tLnum As Integer
        Dim tTnum As Integer
        Dim tOpt As Integer

        Dim wCount As Integer
        Dim wCount3 As Integer
        tCnum = JUGYO(JyUGYO).CRLT(0).intC
        tRnum = JUGYO(JyUGYO).CRLT(0).intR
        ' A room index above gintRoom is clamped to gintRoom, and the clamped value is written
        ' back into CRLT(0) so that sJOutTujyo and later calls read the same room.
        If tRnum > gintRoom Then
            JUGYO(JyUGYO).CRLT(0).intR = gintRoom
            tRnum = gintRoom
        End If
        tLnum = JUGYO(JyUGYO).CRLT(0).intL
        tTnum = JUGYO(JyUGYO).CRLT(0).intT

        If iD = 5 And iH = 2 Then
            iD = iD
        End If

        '===
        If jLen = 0 Then
            ' When jLen is 0, the run length is the number of pieces 1..numMAX whose intJnum
            ' equals that of piece jnum; for example intJnum(1..5) = 3,3,3,5,5 with jnum = 1 gives
            ' jLen = 3.
            tOpt = JUGYO(JyUGYO).intJnum(jnum)
            If tOpt <> jnum Then
                tOpt = tOpt
            End If


            wCount3 = JUGYO(JyUGYO).numMAX
            For wCount = 1 To wCount3
                If tOpt = JUGYO(JyUGYO).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next
        End If

        '====
        For wCount = 1 To jLen '授業コマ数分ループ
            ' Piece k = jnum + wCount - 1 goes to period Rw = iH + wCount - 1 of the same day, so
            ' the run's pieces must be numbered consecutively from jnum; e.g. jnum = 4, iH = 2,
            ' jLen = 3 places pieces 4, 5, 6 in periods 2, 3, 4.
            Rw = iH + wCount - 1
            k = jnum + wCount - 1
            ' The marker's last digit gives the piece's place in the run: 20 for a lone piece,
            ' otherwise 21 for the first, 23 for the last and 22 for any in between, so jLen = 3
            ' yields 21, 22, 23.
            If jLen = 1 Then
                tOpt = 20
            Else
                If wCount = 1 Then
                    tOpt = 21
                Else
                    If wCount = jLen Then
                        tOpt = 23
                    Else
                        tOpt = 22
                    End If
                End If
            End If

            ' j is the piece's intKnum value, stored in each cell entry beside the lesson number;
            ' WK_Dnum and WK_Hnum below record where piece k now sits, and sJOutTujyo zeroes them
            ' again.
            j = JUGYO(JyUGYO).intKnum(k)
            '空きエリアに配置
            JUGYO(JyUGYO).WK_Dnum(k) = iD
            JUGYO(JyUGYO).WK_Hnum(k) = Rw
            JUGYO(JyUGYO).intHOPT(k) = tOpt
            ' The grid keeps only the marker; removal restores the cell from gintKihon.iNM rather
            ' than from any saved earlier value.
            JUGYO(JyUGYO).iOPT(iD, Rw) = tOpt

            ' Each DDHH cell holds a list whose count sits in intNum(0) and whose entries sit in
            ' slots 1 to 20 of intNum, intKnum, intJnum and intHOPT. The count is capped at 20:
            ' with a count of 19 the new entry goes to slot 20, and once full every further entry
            ' overwrites slot 20 while the count stays 20.
            wCount3 = InClass2020(tCnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InClass2020(tCnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InClass2020(tCnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InClass2020(tCnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            ' Every period of the run stores jnum, the run's first piece, not k; the removal
            ' routines pass that same jnum to OutKoma.
            InClass2020(tCnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InClass2020(tCnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt
            ' The same capped append is repeated for the room, subject and teacher cells, each
            ' keeping its own count.
            wCount3 = InRoom2020(tRnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InRoom2020(tRnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InRoom2020(tRnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InRoom2020(tRnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InRoom2020(tRnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InRoom2020(tRnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt

            wCount3 = InLesson2020(tLnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InLesson2020(tLnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InLesson2020(tLnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InLesson2020(tLnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InLesson2020(tLnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InLesson2020(tLnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt
            wCount3 = InTeach2020(tTnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InTeach2020(tTnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InTeach2020(tTnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InTeach2020(tTnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InTeach2020(tTnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InTeach2020(tTnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt
        Next
    End Sub

    '******************** 選択授業ルーチン ***********************
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Sub sJSetKakutei2(ByVal SNo As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)
        ''11/04
        Dim i, j, k1, k2, k, j1, j2, hp, Rw, ii As Integer

        ' Commits an elective's run of pieces with markers 40 to 43 and fans each piece out to
        ' every class, room, subject and teacher listed for its intKnum in KCCdict, KRRdict,
        ' KLLdict and KTTdict. A piece whose intKnum is absent from one dictionary adds no entries
        ' to that kind of table.
        Dim iROOMS() As Integer = New Integer() {}
        Dim cFlg As Boolean = False
        Dim iRoom As Integer
        Dim sFlg As Boolean = False


        ii = 0
        k = 0
        Dim wCount As Integer
        Dim wCount3 As Integer
        ' sFlg is set only when the first JName exactly equals this literal; it makes every listed
        ' room receive one entry per period instead of the repeat count from DiciRR_Renamed.
        If Sentaku(SNo).JName(0) = "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)" Then
            sFlg = True
        End If
        If jLen = 0 Then
            ' The run length is counted as in sJSetKakutei, but over Sentaku's intJnum and numMAX.
            k2 = Sentaku(SNo).intJnum(jnum)
            wCount3 = Sentaku(SNo).numMAX
            For wCount = 1 To wCount3
                If k2 = Sentaku(SNo).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next
        End If

        '====
        For wCount = 1 To jLen '授業コマ数分ループ
            Rw = iH + wCount - 1
            k = jnum + wCount - 1

            ' Markers for committed electives: 40 for a lone piece, 41 first, 42 middle, 43 last.
            If jLen = 1 Then
                hp = 40
            Else
                If wCount = 1 Then
                    hp = 41
                Else
                    If wCount = jLen Then
                        hp = 43
                    Else
                        hp = 42
                    End If
                End If
            End If

            ' WK_Dnum and WK_Hnum record the day and period of piece k; sJOutTujyo2 zeroes them,
            ' while sJOutTujyo20 leaves them.
            Sentaku(SNo).intHOPT(k) = hp
            Sentaku(SNo).WK_Dnum(k) = iD
            Sentaku(SNo).WK_Hnum(k) = Rw
            Sentaku(SNo).iOPT(iD, Rw) = hp

            ' k1, the piece's intKnum, is the key into all four dictionaries, converted to Short
            ' for the lookup, and is also stored in each cell entry.
            k1 = Sentaku(SNo).intKnum(k)
            If Sentaku(SNo).KCCdict.ContainsKey(CType(k1, Short)) Then
                For Each i In Sentaku(SNo).KCCdict(CType(k1, Short))
                    wCount3 = InClass2020(i).DDHH(iD)(Rw).intNum(0) + 1
                    If wCount3 > 19 Then
                        wCount3 = 20
                        InClass2020(i).DDHH(iD)(Rw).intNum(0) = wCount3
                    Else
                        InClass2020(i).DDHH(iD)(Rw).intNum(0) = wCount3
                    End If
                    InClass2020(i).DDHH(iD)(Rw).intNum(wCount3) = SNo
                    InClass2020(i).DDHH(iD)(Rw).intKnum(wCount3) = k1
                    InClass2020(i).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                    InClass2020(i).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                Next
            End If

            If Sentaku(SNo).KRRdict.ContainsKey(CType(k1, Short)) Then
                For Each j In Sentaku(SNo).KRRdict(CType(k1, Short))
                    ' For each listed room, iRoom is how many entries the room receives this
                    ' period: 1 under sFlg or when DiciRR_Renamed has no entry for the room,
                    ' otherwise DiciRR_Renamed(room)(k1).
                    If sFlg Then '20201219
                        iRoom = 1
                    Else
                        If Sentaku(SNo).DiciRR_Renamed.ContainsKey(j) Then
                            iRoom = Sentaku(SNo).DiciRR_Renamed(j)(k1)
                        Else
                            iRoom = 1
                        End If
                    End If

                    ' Each repeat appends a separate, identical entry, so iRoom = 2 raises the
                    ' room's count by 2; an iRoom of 0 or less adds nothing for that room.
                    For j2 = 1 To iRoom '20200814
                        wCount3 = InRoom2020(j).DDHH(iD)(Rw).intNum(0) + 1
                        If wCount3 > 19 Then
                            wCount3 = 20
                            InRoom2020(j).DDHH(iD)(Rw).intNum(0) = wCount3
                        Else
                            InRoom2020(j).DDHH(iD)(Rw).intNum(0) = wCount3
                        End If
                        InRoom2020(j).DDHH(iD)(Rw).intNum(wCount3) = SNo
                        InRoom2020(j).DDHH(iD)(Rw).intKnum(wCount3) = k1
                        InRoom2020(j).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                        InRoom2020(j).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                    Next
                Next
            End If

            ' Subject and teacher cells get exactly one entry per listed index, with the same
            ' capped append as the class cells.
            If Sentaku(SNo).KLLdict.ContainsKey(CType(k1, Short)) Then
                For Each j1 In Sentaku(SNo).KLLdict(CType(k1, Short))
                    wCount3 = InLesson2020(j1).DDHH(iD)(Rw).intNum(0) + 1
                    If wCount3 > 19 Then
                        wCount3 = 20
                        InLesson2020(j1).DDHH(iD)(Rw).intNum(0) = wCount3
                    Else
                        InLesson2020(j1).DDHH(iD)(Rw).intNum(0) = wCount3
                    End If
                    InLesson2020(j1).DDHH(iD)(Rw).intNum(wCount3) = SNo
                    InLesson2020(j1).DDHH(iD)(Rw).intKnum(wCount3) = k1
                    InLesson2020(j1).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                    InLesson2020(j1).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                Next
            End If


            If Sentaku(SNo).KTTdict.ContainsKey(CType(k1, Short)) Then
                For Each j2 In Sentaku(SNo).KTTdict(CType(k1, Short))
                    wCount3 = InTeach2020(j2).DDHH(iD)(Rw).intNum(0) + 1
                    If wCount3 > 19 Then
                        wCount3 = 20
                        InTeach2020(j2).DDHH(iD)(Rw).intNum(0) = wCount3
                    Else
                        InTeach2020(j2).DDHH(iD)(Rw).intNum(0) = wCount3
                    End If
                    InTeach2020(j2).DDHH(iD)(Rw).intNum(wCount3) = SNo
                    InTeach2020(j2).DDHH(iD)(Rw).intKnum(wCount3) = k1
                    InTeach2020(j2).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                    InTeach2020(j2).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                Next
            End If

        Next

    End Sub

    '*************** レベル２の一般授業のコマを戻す *******************
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Sub sJOutTujyo(ByVal JyUGYO As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)
        ' Takes a regular lesson's run off day iD from period iH. It restores the grid, clears
        ' each piece's WK_Dnum and WK_Hnum, and passes the class, room, subject and teacher cells
        ' from CRLT(0) to OutKoma with this lesson and jnum.
        Dim Rw As Integer
        Dim k As Integer
        Dim tOpt As Integer
        Dim tCnum As Integer
        Dim tRnum As Integer
        Dim tLnum As Integer
        Dim tTnum As Integer
        Dim wCount As Integer
        Dim wCount3 As Integer

        ' The call ends early only when iD is 0 and iH is 0 or less together; a zero day with a
        ' positive period still proceeds.
        If iD = 0 AndAlso iH <= 0 Then
            Exit Sub
        End If

        tCnum = JUGYO(JyUGYO).CRLT(0).intC
        tRnum = JUGYO(JyUGYO).CRLT(0).intR
        tLnum = JUGYO(JyUGYO).CRLT(0).intL
        tTnum = JUGYO(JyUGYO).CRLT(0).intT
        '===
        If jLen = 0 Then
            ' jLen is counted as in the set routines, and the count reaches the caller even if the
            ' length check below then ends the call.
            tOpt = JUGYO(JyUGYO).intJnum(jnum)

            wCount3 = JUGYO(JyUGYO).numMAX
            For wCount = 1 To wCount3
                If tOpt = JUGYO(JyUGYO).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next

        End If
        '====
        If jLen > gintHour Then
            ' A run longer than gintHour periods is not removed at all, leaving the grid and
            ' tables as they were.
            Exit Sub
        End If

        For wCount = 1 To jLen '授業コマ数分ループ
            Rw = iH + wCount - 1
            k = jnum + wCount - 1
            ' Each grid cell goes back to its base value in gintKihon.iNM for that day and period.
            JUGYO(JyUGYO).iOPT(iD, Rw) = gintKihon.iNM(iD, Rw)
            JUGYO(JyUGYO).WK_Dnum(k) = 0
            JUGYO(JyUGYO).WK_Hnum(k) = 0

            ' Kind 1 is passed for regular lessons and kind 2 for electives; jnum, not k, is
            ' passed for every period, matching what the set routines stored.
            OutKomaC(JyUGYO, jnum, 1, InClass2020(tCnum).DDHH(iD)(Rw))
            OutKomaR(JyUGYO, jnum, 1, InRoom2020(tRnum).DDHH(iD)(Rw))
            OutKomaL(JyUGYO, jnum, 1, InLesson2020(tLnum).DDHH(iD)(Rw))
            OutKomaT(JyUGYO, jnum, 1, InTeach2020(tTnum).DDHH(iD)(Rw))
        Next
        '================
    End Sub

    '*************** レベル２の選択授業のコマを戻す *******************
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Sub sJOutTujyo2(ByVal SNo As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)
        ' Removes an elective's run with the same early exits and run-length counting as
        ' sJOutTujyo. For each period it then resets the grid, clears WK_Dnum and WK_Hnum, and
        ' calls OutKoma with kind 2 on every cell listed for the piece's intKnum in the four
        ' dictionaries.
        Dim i As Integer
        Dim Rw As Integer
        Dim j As Integer
        Dim k As Integer
        Dim wk As Integer

        If iD = 0 AndAlso iH <= 0 Then
            Exit Sub
        End If

        Dim wCount As Integer
        Dim wCount3 As Integer
        If jLen = 0 Then
            wk = Sentaku(SNo).intJnum(jnum)

            wCount3 = Sentaku(SNo).numMAX
            For wCount = 1 To wCount3
                If wk = Sentaku(SNo).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next
        End If
        '====
        If jLen > gintHour Then
            Exit Sub
        End If

        i = jLen
        For j = 1 To i '授業コマ数分ループ
            Rw = iH + j - 1
            k = jnum + j - 1
            Sentaku(SNo).iOPT(iD, Rw) = gintKihon.iNM(iD, Rw)
            Sentaku(SNo).WK_Dnum(k) = 0
            Sentaku(SNo).WK_Hnum(k) = 0

            ' Each dictionary is checked separately, so a piece absent from one skips only that
            ' kind of table; each listed room gets one OutKoma call, whatever repeat count it
            ' received when placed.
            If Sentaku(SNo).KCCdict.ContainsKey(CType(Sentaku(SNo).intKnum(k), Short)) Then
                For Each k1 As Integer In Sentaku(SNo).KCCdict(CType(Sentaku(SNo).intKnum(k), Short))
                    OutKomaC(SNo, jnum, 2, InClass2020(k1).DDHH(iD)(Rw))
                Next
            End If

            If Sentaku(SNo).KRRdict.ContainsKey(CType(Sentaku(SNo).intKnum(k), Short)) Then
                For Each k2 As Integer In Sentaku(SNo).KRRdict(CType(Sentaku(SNo).intKnum(k), Short))
                    OutKomaR(SNo, jnum, 2, InRoom2020(k2).DDHH(iD)(Rw))
                Next
            End If

            If Sentaku(SNo).KLLdict.ContainsKey(CType(Sentaku(SNo).intKnum(k), Short)) Then
                For Each k3 As Integer In Sentaku(SNo).KLLdict(CType(Sentaku(SNo).intKnum(k), Short))
                    OutKomaL(SNo, jnum, 2, InLesson2020(k3).DDHH(iD)(Rw))
                Next
            End If

            If Sentaku(SNo).KTTdict.ContainsKey(CType(Sentaku(SNo).intKnum(k), Short)) Then
                For Each k4 As Integer In Sentaku(SNo).KTTdict(CType(Sentaku(SNo).intKnum(k), Short))
                    OutKomaT(SNo, jnum, 2, InTeach2020(k4).DDHH(iD)(Rw))
                Next
            End If
        Next
        '================
    End Sub

    ''' <summary>
    ''' Removes elective SNo rule by rule, for rules 1 to intCRLTMAX + 1, using each rule's single
    ''' class, room, subject and teacher. Only periods whose rule flag is "○" are cleared from
    ''' the grid and tables. WK_Dnum and WK_Hnum are not touched here.
    ''' </summary>
    Public Sub sJOutTujyo20(ByVal SNo As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)

        Dim i, j, wk As Integer
        Dim Rw, ToR, ToC, ToL, ToT, jruleNo As Integer
        Dim wCount As Integer
        Dim wCount3 As Integer
        ' Same early exit as the other removal routines; when jLen comes in as 0 it is counted
        ' from intJnum and returned to the caller.
        If iD = 0 AndAlso iH <= 0 Then
            Exit Sub
        End If
        '===
        If jLen = 0 Then
            wk = Sentaku(SNo).intJnum(jnum)

            wCount3 = Sentaku(SNo).numMAX
            For wCount = 1 To wCount3
                If wk = Sentaku(SNo).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next
        End If

        i = jLen

        '制限ルール
        For jruleNo = 1 To Sentaku(SNo).intCRLTMAX + 1
            ' An index above its maximum (gintClass, gintRoom, gintLesson or gintTeach) is
            ' replaced by 0 and the 0 is saved into the rule, so that rule addresses table entry 0
            ' in this and every later call.
            ToC = Sentaku(SNo).CRLT(jruleNo).intC
            If ToC > gintClass Then
                ToC = 0
                Sentaku(SNo).CRLT(jruleNo).intC = ToC
            End If
            ToR = Sentaku(SNo).CRLT(jruleNo).intR
            If ToR > gintRoom Then
                ToR = 0
                Sentaku(SNo).CRLT(jruleNo).intR = ToR
            End If
            ToL = Sentaku(SNo).CRLT(jruleNo).intL '20201216
            If ToL > gintLesson Then
                ToL = 0
                Sentaku(SNo).CRLT(jruleNo).intL = ToL
            End If
            ToT = Sentaku(SNo).CRLT(jruleNo).intT
            If ToT > gintTeach Then
                ToT = 0
                Sentaku(SNo).CRLT(jruleNo).intT = ToT
            End If

            For j = 1 To i '授業コマ数分ループ
                Rw = iH + j - 1
                ' The flag for the j-th piece of the run is read at index jnum + j - 2, so with
                ' jnum = 3 the first piece reads jFlg(2); a piece whose flag is not ○ keeps its
                ' grid marker and table entries for this rule.
                If Sentaku(SNo).CRLT(jruleNo).jFlg(jnum + j - 2) = "○"c Then
                    Sentaku(SNo).iOPT(iD, Rw) = gintKihon.iNM(iD, Rw)
                    OutKomaC(SNo, jnum, 2, InClass2020(ToC).DDHH(iD)(Rw))
                    OutKomaR(SNo, jnum, 2, InRoom2020(ToR).DDHH(iD)(Rw))
                    OutKomaL(SNo, jnum, 2, InLesson2020(ToL).DDHH(iD)(Rw))
                    OutKomaT(SNo, jnum, 2, InTeach2020(ToT).DDHH(iD)(Rw))
                End If
            Next
        Next
        '================
    End Sub

    ''' <summary>
    ''' The four wrappers forward to the cell's own OutKoma. Synchronized on a module method locks
    ''' on the module's type, so all four share one lock and at most one call through them runs at a
    ''' time; ByRef lets the changes land in the DDHH element passed in.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub OutKomaC(ByVal sno As Integer, ByVal jnum As Short, ByVal hpt As Short, ByRef tbindh As Define2.tblINDH2020)
        tbindh.OutKoma(sno, jnum, hpt)
    End Sub
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub OutKomaR(ByVal sno As Integer, ByVal jnum As Short, ByVal hpt As Short, ByRef tbindh As Define2.tblINDH2020)
        tbindh.OutKoma(sno, jnum, hpt)
    End Sub
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub OutKomaL(ByVal sno As Integer, ByVal jnum As Short, ByVal hpt As Short, ByRef tbindh As Define2.tblINDH2020)
        tbindh.OutKoma(sno, jnum, hpt)
    End Sub
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub OutKomaT(ByVal sno As Integer, ByVal jnum As Short, ByVal hpt As Short, ByRef tbindh As Define2.tblINDH2020)
        tbindh.OutKoma(sno, jnum, hpt)
    End Sub

    '*************** レベル２の一般授業の入れ先をセット＊＊＊＊＊*************
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Sub sJSetTujyo(ByVal JyUGYO As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer, ByVal knum As Integer)
        ' Places a regular lesson tentatively with markers 10 to 13, making the same grid and
        ' table writes as sJSetKakutei but without clamping the room index. It returns at once if
        ' either iD or iH is 0 or less.
        If iD <= 0 Or iH <= 0 Then
            Exit Sub
        End If

        Dim Rw As Integer
        Dim j As Integer
        Dim tOpt As Integer
        Dim k As Integer
        Dim tCnum As Integer
        Dim tRnum As Integer
        Dim tLnum As Integer
        Dim tTnum As Integer

        Dim wCount As Integer
        Dim wCount3 As Integer
        tCnum = JUGYO(JyUGYO).CRLT(0).intC
        tRnum = JUGYO(JyUGYO).CRLT(0).intR
        tLnum = JUGYO(JyUGYO).CRLT(0).intL
        tTnum = JUGYO(JyUGYO).CRLT(0).intT

        '===
        If jLen = 0 Then
            tOpt = JUGYO(JyUGYO).intJnum(jnum)


            wCount3 = JUGYO(JyUGYO).numMAX
            For wCount = 1 To wCount3
                If tOpt = JUGYO(JyUGYO).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next
        End If

        '====
        For wCount = 1 To jLen '授業コマ数分ループ
            Rw = iH + wCount - 1
            k = jnum + wCount - 1
            ' Tentative regular markers: 10 for a lone piece, 11 first, 12 middle, 13 last.
            If jLen = 1 Then
                tOpt = 10
            Else
                If wCount = 1 Then
                    tOpt = 11
                Else
                    If wCount = jLen Then '11/11
                        tOpt = 13
                    Else
                        tOpt = 12
                    End If
                End If
            End If

            j = JUGYO(JyUGYO).intKnum(k)
            '空きエリアに配置
            JUGYO(JyUGYO).WK_Dnum(k) = iD
            JUGYO(JyUGYO).WK_Hnum(k) = Rw
            JUGYO(JyUGYO).intHOPT(k) = tOpt
            JUGYO(JyUGYO).iOPT(iD, Rw) = tOpt

            ' Same capped append as in sJSetKakutei: count in intNum(0), at most 20 entries, and
            ' slot 20 reused once the list is full.
            wCount3 = InClass2020(tCnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InClass2020(tCnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InClass2020(tCnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InClass2020(tCnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InClass2020(tCnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InClass2020(tCnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt
            wCount3 = InRoom2020(tRnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InRoom2020(tRnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InRoom2020(tRnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InRoom2020(tRnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InRoom2020(tRnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InRoom2020(tRnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt

            wCount3 = InLesson2020(tLnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InLesson2020(tLnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InLesson2020(tLnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InLesson2020(tLnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InLesson2020(tLnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InLesson2020(tLnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt
            wCount3 = InTeach2020(tTnum).DDHH(iD)(Rw).intNum(0) + 1
            If wCount3 > 19 Then
                wCount3 = 20
            End If
            InTeach2020(tTnum).DDHH(iD)(Rw).intNum(0) = wCount3
            InTeach2020(tTnum).DDHH(iD)(Rw).intNum(wCount3) = JyUGYO
            InTeach2020(tTnum).DDHH(iD)(Rw).intKnum(wCount3) = j
            InTeach2020(tTnum).DDHH(iD)(Rw).intJnum(wCount3) = jnum
            InTeach2020(tTnum).DDHH(iD)(Rw).intHOPT(wCount3) = tOpt
        Next
    End Sub

    '*************** レベル２の選択授業の入れ先をセット＊＊＊＊＊*************
    Public Sub sJSetTujyo2a(ByVal SNo As Integer, ByVal jnum As Integer, ByRef jLen As Integer, ByVal iD As Integer, ByVal iH As Integer)
        ' Places an elective tentatively with markers 30 to 33, fanning out through the four
        ' dictionaries as sJSetKakutei2 does, including the per-room repeat count. It returns at
        ' once if iD or iH is 0 or less.
        If iD <= 0 Or iH <= 0 Then
            Exit Sub
        End If
        Dim i As Integer
        Dim Rw As Integer
        Dim hp As Integer
        Dim k As Integer
        Dim j1 As Integer
        Dim j2 As Integer
        Dim j3 As Integer
        Dim k1 As Integer


        Dim kNum2 As Integer

        i = 0
        k = 0

        Dim sFlg As Boolean = False
        If Sentaku(SNo).JName(0) = "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)" Then
            sFlg = True
        End If
        Dim wCount As Integer
        Dim wCount3 As Integer

        Dim iRoom As Integer
        If jLen = 0 Then
            ' When jLen is 0, the run length is the count of pieces sharing piece jnum's intJnum,
            ' returned to the caller through the ByRef jLen.
            kNum2 = Sentaku(SNo).intJnum(jnum)
            wCount3 = Sentaku(SNo).numMAX
            For wCount = 1 To wCount3
                If kNum2 = Sentaku(SNo).intJnum(wCount) Then
                    jLen = jLen + 1 '授業コマ数分ループ
                End If
            Next
        End If

        '====
        For wCount = 1 To jLen '授業コマ数分ループ
            Rw = iH + wCount - 1
            k = jnum + wCount - 1
            If jLen = 1 Then
                ' Tentative elective markers: 30 for a lone piece, 31 first, 32 middle, 33 last.
                hp = 30
            Else
                If wCount = 1 Then
                    hp = 31
                Else
                    If wCount = jLen Then
                        hp = 33
                    Else
                        hp = 32
                    End If
                End If
            End If

            Sentaku(SNo).intHOPT(k) = hp
            ' The position is saved only when gintOBIFLG is positive, and then into intDnum and
            ' intHnum rather than the WK_Dnum and WK_Hnum fields the other set routines use;
            ' sJOutTujyo2 clears only the WK fields.
            If gintOBIFLG > 0 Then
                Sentaku(SNo).intDnum(k) = iD
                Sentaku(SNo).intHnum(k) = Rw
            End If
            Sentaku(SNo).iOPT(iD, Rw) = hp
            k1 = Sentaku(SNo).intKnum(k)
            If Sentaku(SNo).KCCdict.ContainsKey(k1) Then
                For Each i In Sentaku(SNo).KCCdict(k1)
                    wCount3 = InClass2020(i).DDHH(iD)(Rw).intNum(0) + 1
                    If wCount3 > 19 Then
                        wCount3 = 20
                        InClass2020(i).DDHH(iD)(Rw).intNum(0) = wCount3
                    Else
                        InClass2020(i).DDHH(iD)(Rw).intNum(0) = wCount3
                    End If
                    InClass2020(i).DDHH(iD)(Rw).intNum(wCount3) = SNo
                    InClass2020(i).DDHH(iD)(Rw).intKnum(wCount3) = k1
                    InClass2020(i).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                    InClass2020(i).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                Next
            End If

            If Sentaku(SNo).KRRdict.ContainsKey(k1) Then
                For Each j1 In Sentaku(SNo).KRRdict(k1)
                    ' The room repeat count works as in sJSetKakutei2: 1 under sFlg or with no
                    ' DiciRR_Renamed entry for the room, otherwise DiciRR_Renamed(room)(k1).
                    If sFlg Then '20201219
                        iRoom = 1
                    Else
                        If Sentaku(SNo).DiciRR_Renamed.ContainsKey(j1) Then  '20201225
                            iRoom = Sentaku(SNo).DiciRR_Renamed(j1)(k1)
                        Else
                            iRoom = 1
                        End If
                    End If

                    For j2 = 1 To iRoom '20200814
                        wCount3 = InRoom2020(j1).DDHH(iD)(Rw).intNum(0) + 1
                        If wCount3 > 19 Then
                            wCount3 = 20
                            InRoom2020(j1).DDHH(iD)(Rw).intNum(0) = wCount3
                        Else
                            InRoom2020(j1).DDHH(iD)(Rw).intNum(0) = wCount3
                        End If
                        InRoom2020(j1).DDHH(iD)(Rw).intNum(wCount3) = SNo
                        InRoom2020(j1).DDHH(iD)(Rw).intKnum(wCount3) = k1
                        InRoom2020(j1).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                        InRoom2020(j1).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                    Next
                Next
            End If

            If Sentaku(SNo).KLLdict.ContainsKey(k1) Then
                For Each j2 In Sentaku(SNo).KLLdict(k1)
                    wCount3 = InLesson2020(j2).DDHH(iD)(Rw).intNum(0) + 1
                    If wCount3 > 19 Then
                        wCount3 = 20
                        InLesson2020(j2).DDHH(iD)(Rw).intNum(0) = wCount3
                    Else
                        InLesson2020(j2).DDHH(iD)(Rw).intNum(0) = wCount3
                    End If
                    InLesson2020(j2).DDHH(iD)(Rw).intNum(wCount3) = SNo
                    InLesson2020(j2).DDHH(iD)(Rw).intKnum(wCount3) = k1
                    InLesson2020(j2).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                    InLesson2020(j2).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                Next
            End If


            ' Teachers, like classes and subjects, get one entry per listed index per period.
            If Sentaku(SNo).KTTdict.ContainsKey(k1) Then
                For Each j3 In Sentaku(SNo).KTTdict(k1)
                    wCount3 = InTeach2020(j3).DDHH(iD)(Rw).intNum(0) + 1
                    If wCount3 > 19 Then
                        wCount3 = 20
                        InTeach2020(j3).DDHH(iD)(Rw).intNum(0) = wCount3
                    Else
                        InTeach2020(j3).DDHH(iD)(Rw).intNum(0) = wCount3
                    End If
                    InTeach2020(j3).DDHH(iD)(Rw).intNum(wCount3) = SNo
                    InTeach2020(j3).DDHH(iD)(Rw).intKnum(wCount3) = k1
                    InTeach2020(j3).DDHH(iD)(Rw).intJnum(wCount3) = jnum
                    InTeach2020(j3).DDHH(iD)(Rw).intHOPT(wCount3) = hp
                Next
            End If
        Next

    End Sub

End Module

' Screens every possible start period on day iDD for a block of jLen consecutive periods of JUGYO
' entry JJ, and writes the verdict into INM(iDD). A rejected start gets RType = -1 and a true
' BolAR flag whose index names the failed rule. A start blocked only by removable placements gets
' Canremove = 1. Each start passes ordered gates: calendar and option masks, Teach/Class/Room
' occupancy, neighbour rules, per-day rules, then Teach hour, run and minimum limits. Some gates
' reject a range of starts or the whole day at once, and the loop skips starts already marked
' rejected.
Imports System.Runtime.CompilerServices
Imports BelneDex.Define2

Partial Module AI2020
    '----------------------------------------------------------------
    'FCJTHR 教師時間失敗理由　次々の教師
    '----------------------------------------------------------------
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Friend Sub FCJTHR2020Next(ByVal TenaTeian As TENAOSI.tblTEIAN, ByVal iDD As Integer, ByVal jLen As Integer, ByRef INM()() As INMSet, ByVal JJ As Integer, ByVal CC As Integer, ByVal RR As Integer, ByVal LL As Integer, ByVal TT As Integer, ByVal jnum As Integer, ByVal knum As Integer)
        ' Most of these locals are scratch values reused by several later sections; cnt, SEN, l,
        ' kk and i are reassigned by whichever section uses them next.
        Dim i As Integer = Nothing
        Dim j As Integer = Nothing
        Dim l As Integer = Nothing
        Dim sHH As Integer = Nothing
        Dim sDD As Integer = Nothing
        Dim abcLL As Integer = Nothing
        Dim cnt As Integer = Nothing
        Dim nHH As Integer = Nothing
        Dim kk As Integer = Nothing
        Dim hh As Integer = Nothing
        Dim abcNum As Integer = Nothing
        ' Receives intJnum(1) values of occupied slots, which serve as keys into the Sentaku
        ' dictionaries JTTdict, JCCdict and JLLdict.
        Dim sJnum As Short
        Dim jkn As Integer = Nothing
        Dim amCount As Integer = Nothing
        Dim SEN As Integer = Nothing
        Dim iHH As Integer
        ' The three arrays are the per-period rows of day iDD for class CC, room RR and Teach TT,
        ' indexed 1 to gintHour. intNum(0) is read as the number of entries in a slot, and
        ' intNum(1), intHOPT(1) and intJnum(1) as its first entry.
        Dim ClassDDHH() As Define2.tblINDH2020 = InClass2020(CC).DDHH(iDD) '学級
        Dim RoomDDHH() As Define2.tblINDH2020 = InRoom2020(RR).DDHH(iDD) '講義室
        Dim TeachDDHH() As Define2.tblINDH2020 = InTeach2020(TT).DDHH(iDD) '教師
        ' In VB the single As Integer applies to all three names in the list.
        Dim jBtn, jkt, bol As Integer
        ' INMp is the same array object as INM(iDD), so every RType, BolAR, Canremove and Bol flag
        ' written through it lands in the caller's row for this day.
        Dim INMp() As INMSet = INM(iDD)
        ' Makes the ABC exclusion scan further down run at most once per call; it becomes True on
        ' every path through that section.
        Dim OPTABCDIC As Boolean = False
        Dim targetLL As HashSet(Of Integer)
        Dim int_OPTREN_ONOFF As Integer
        ' Each per-day switch defaults to -1 when day options are off or the day has no entry. The
        ' limits below are multiplied by the negated switch: -1 keeps a limit, 0 zeroes it, and a
        ' positive value makes it negative, and a limit not above zero is skipped. Example: a day
        ' entry of 0 turns jkt = 4 into 0, which disables the run check for that day.
        If Gint_OPT_DAYS_ONOFF = 0 OrElse CLOPT_DAYS_ONOFF.DIC_OPT_OPTREN_ONOFF.TryGetValue(iDD, int_OPTREN_ONOFF) = False Then int_OPTREN_ONOFF = -1
        Dim int_OPTMAX_ONOFF As Integer
        ' Same default rule for the daily-maximum switch that scales jkn further down.
        If Gint_OPT_DAYS_ONOFF = 0 OrElse CLOPT_DAYS_ONOFF.DIC_OPT_OPTMAX_ONOFF.TryGetValue(iDD, int_OPTMAX_ONOFF) = False Then int_OPTMAX_ONOFF = -1
        Dim int_OPT1JKN_ONOFF As Integer
        ' This switch is not used as a multiplier: the minimum-hours gate runs only while it is
        ' still -1.
        If Gint_OPT_DAYS_ONOFF = 0 OrElse CLOPT_DAYS_ONOFF.DIC_OPT_OPT1JKN_ONOFF.TryGetValue(iDD, int_OPT1JKN_ONOFF) = False Then int_OPT1JKN_ONOFF = -1
        ' Start periods are numbered from 1. Each iteration decides INMp(iHH), although some rules
        ' also mark later starts or the whole day.
        For iHH = 1 To Define.gintHour
            ' Starts already rejected are skipped without re-evaluation, whether by an earlier
            ' call or by a range-marking rule in an earlier iteration of this loop.
            If INMp(iHH).RType = -1 Then Continue For '★１時間目からスタート
            '-----------------------------------------------------------
            jBtn = iHH + jLen + jnum - knum '教師基準　終了
            ' Tests every period nHH the block would cover. A hard failure jumps to the label at
            ' the end of the outer loop, so the remaining gates for this start are not run.
            For kk = 1 To jLen '④連続時間数の　授業登録　可否調査
                nHH = iHH + kk - 1
                ' A block that would run past the last period cannot start here. Example: gintHour
                ' = 6, iHH = 6 and jLen = 2 give nHH = 7, flag 99.
                If nHH > Define.gintHour Then '★授業数＞時限数　ならデータバグ
                    INMp(iHH).RType = -1
                    INMp(iHH).BolAR(99) = True
                    GoTo FCJTHR2020SKIP 'FCJ-EXIT
                ElseIf Define.gintKihon.iNM(iDD, nHH) = AIgogo.sBLK_ OrElse Define.gintKihon.iNM(iDD, nHH) = AIgogo.sKYUJITU_ OrElse
                       Define.gintKihon.iNM(iDD, nHH) = AIgogo.sTOKU_Sys_ OrElse Define.Class_Renamed(CC).iOPT.iNM(iDD, nHH) = 0 Then '★＊行事　学級休み
                    ' Calendar cells marked blocked, holiday or system-special, or a class option
                    ' of 0 for the period, reject the start with flag 99.
                    INMp(iHH).RType = -1
                    INMp(iHH).BolAR(99) = True
                    GoTo FCJTHR2020SKIP 'FCJ-EXIT
                ElseIf nHH > Define.gintHour Then '★授業数＞時限数　ならデータバグ
                    INMp(iHH).RType = -1
                    INMp(iHH).BolAR(99) = True
                    GoTo FCJTHR2020SKIP '   FCJ-EXIT
                ElseIf Define.Lesson(LL).iOPT.iNM(iDD, nHH) > 89 Then '関連講義
                    ' A lesson option above 89 on a covered period sets flag 11, and the kk loop
                    ' carries on with the remaining checks for that period.
                    INMp(iHH).RType = -1 '     FCJ-EXIT
                    INMp(iHH).BolAR(11) = True
                ElseIf Define.Teach(TT).iOPT.iNM(iDD, nHH) > 89 Then 'OPTOUTAUT
                    ' A Teach option above 89 sets flag 10. Exit For leaves only the kk loop, so
                    ' the neighbour, per-day and limit gates still run for this start.
                    INMp(iHH).RType = -1 '     FCJ-EXIT
                    INMp(iHH).BolAR(10) = True
                    Exit For
                End If
                ' Teach occupancy is consulted only for a positive TT.
                If TT > 0 Then '教師合同は、教師のルールを　チェックしない
                    '教師コマ数チェック
                    If TeachDDHH(nHH).intNum(0) >= 1 Then '制約・(授業)・拘束
                        If TeachDDHH(nHH).INumFind(JJ) = False OrElse TeachDDHH(nHH).intHOPT(1) >= 29 Then
                            ' Codes 20–23 and 40–43 reject the start with flag 25. Codes 30–33 and
                            ' 10–13 leave it usable but set Canremove = 1 with flag 27 or 22.
                            ' Other codes add nothing.
                            Select Case TeachDDHH(nHH).intHOPT(1) '拘束優先度チェック
                                Case 20 To 23, 40 To 43 '禁止
                                    INMp(iHH).RType = -1 '     FCJ-EXIT
                                    INMp(iHH).BolAR(25) = True
                                Case 30 To 33 '契約
                                    INMp(iHH).Canremove = 1
                                    INMp(iHH).BolAR(27) = True
                                Case 10 To 13 '固定
                                    INMp(iHH).Canremove = 1
                                    INMp(iHH).BolAR(22) = True
                            End Select
                        ElseIf TeachDDHH(nHH).intHOPT(1) < 29 AndAlso INMp(nHH).Bol62 = False Then '同じ授業だったら　可
                            INMp(iHH).Bol63 = True
                        End If
                    End If
                End If
                '-----------------------------------------------------------
                If ClassDDHH(nHH).intNum(0) >= 1 Then '制約・(授業)・拘束
                    If AIgogo.fTeachMASKCheck(ClassDDHH(nHH).intNum(1), ClassDDHH(nHH).intHOPT(1), 0) = 0 Then
                        Select Case ClassDDHH(nHH).intHOPT(1)
                            Case 20 To 23, 40 To 43
                                INMp(iHH).RType = -1 '     FCJ-EXIT
                                INMp(iHH).BolAR(25) = True
                            Case 30 To 33
                                INMp(iHH).Canremove = 1
                                INMp(iHH).BolAR(27) = True
                            ' A 10–13 class placement is marked removable (flag 20) only when
                            ' neither Bol62 nor Bol63 is set on this start.
                            Case 10 To 13
                                If INMp(iHH).Bol62 = False AndAlso INMp(iHH).Bol63 = False Then
                                    INMp(iHH).Canremove = 1
                                    INMp(iHH).BolAR(20) = True
                                End If
                        End Select
                    Else
                        INMp(iHH).RType = -1 '     FCJ-EXIT
                        INMp(iHH).BolAR(52) = True
                        GoTo FCJTHR2020SKIP 'エラーで終了
                    End If
                End If
                If RR > 0 Then '教室
                    ' The room is no conflict when its slot already holds the class slot's entry
                    ' and HOPT code, or is empty. Otherwise a room holding at least intLEN entries
                    ' sets Bol21.
                    If RoomDDHH(nHH).INumFind(ClassDDHH(nHH).intNum(1)) AndAlso RoomDDHH(nHH).HOPTFind(ClassDDHH(nHH).intHOPT(1)) Then '同じ講義だったら　可
                    ElseIf RoomDDHH(nHH).intNum(0) = 0 Then
                    ElseIf RoomDDHH(nHH).intNum(0) >= Define.Room(RR).intLEN Then '４−３講義室数チェック
                        INMp(iHH).Bol21 = True 'FCJ-EXIT
                    End If
                    ' When gintOSIDASIRoom = 1, HOPTsafeRoom decides whether the full room can be
                    ' freed. False rejects with flag 25; True clears Bol21 and marks the start
                    ' removable with flag 24. With the setting off, Bol21 simply stays set.
                    If INMp(iHH).Bol21 = True AndAlso Define.gintOSIDASIRoom = 1 Then '４−３講義室数チェック
                        Select Case RoomDDHH(nHH).HOPTsafeRoom(Define.Room(RR).intLEN, 1)
                            Case False
                                INMp(iHH).RType = -1 '     FCJ-EXIT
                                INMp(iHH).BolAR(25) = True
                            Case True
                                INMp(iHH).Bol21 = False
                                INMp(iHH).Canremove = 1
                                INMp(iHH).BolAR(24) = True
                        End Select
                    End If
                    ' A room option of 0 for the period rejects the start with flag 99.
                    If Define.Room(RR).iOPT.iNM(iDD, nHH) = 0 Then
                        INMp(iHH).RType = -1 '     FCJ-EXIT
                        INMp(iHH).BolAR(99) = True
                        GoTo FCJTHR2020SKIP 'エラーで終了
                    End If
                End If
            Next kk
            '-----------------------------------------------------------
            If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) OrElse (Define.Teach(TT).optGakunen > 0 AndAlso Define.Class_Renamed(CC).strZoku1 <> "") Then '◇教師　同じクラス連続不可
                '開始前
                If iHH > 1 Then '１時間目の時、上のコマはない
                    ' Same-class neighbour rules. The period before the block is ignored when it
                    ' is the last period before lunch (gintHiruyasumi). An occupant flagged Bol62
                    ' is considered only when TenaLEVEL is above 1.
                    If iHH - 1 = Define.gintHiruyasumi Then '授業開始時間が（開始前）とめん目なら
                    ElseIf TeachDDHH(iHH - 1).intNum(0) > 0 AndAlso (INMp(iHH - 1).Bol62 = False OrElse TENAOSI.TenaLEVEL > 1) Then
                        Select Case TeachDDHH(iHH - 1).intHOPT(1) '拘束優先度チェック()
                            Case 10 To 13, 20 To 23  '講座・群
                                ' For codes 10–13 and 20–23, intNum(1) indexes Define.JUGYO and
                                ' CRLT(0).intC gives its class. The same class CC gives flag 38,
                                ' and a class with a different strZoku1 gives flag 43.
                                If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) AndAlso Define.JUGYO(TeachDDHH(iHH - 1).intNum(1)).CRLT(0).intC = CC Then '◇教師　同じクラス連続不可
                                    INMp(iHH).RType = -1 '     FCJ-EXIT
                                    INMp(iHH).BolAR(38) = True
                                    Continue For
                                ElseIf Define.Teach(TT).optGakunen > 0 AndAlso Define.Class_Renamed(CC).strZoku1 <> Define.Class_Renamed(Define.JUGYO(TeachDDHH(iHH - 1).intNum(1)).CRLT(0).intC).strZoku1 Then
                                    INMp(iHH).RType = -1 '     FCJ-EXIT
                                    INMp(iHH).BolAR(43) = True
                                    Continue For
                                End If
                            Case 30 To 33, 40 To 43   '選択・択
                                ' For Sentaku codes the rule applies only when CannotIn is False
                                ' and TT is listed in JTTdict for the neighbour's jnum. Then CC in
                                ' JCCdict gives 38, and any listed class with another strZoku1
                                ' gives 43.
                                SEN = TeachDDHH(iHH - 1).intNum(1)
                                sJnum = TeachDDHH(iHH - 1).intJnum(1)
                                If Define.Sentaku(SEN).CannotIn = False AndAlso Define.Sentaku(SEN).JTTdict.ContainsKey(sJnum) AndAlso Array.Exists(Define.Sentaku(SEN).JTTdict(sJnum), Function(t) t = TT) Then
                                    If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) AndAlso Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) c = CC) Then
                                        INMp(iHH).RType = -1 '     FCJ-EXIT
                                        INMp(iHH).BolAR(38) = True
                                        Continue For
                                    ElseIf Define.Teach(TT).optGakunen > 0 AndAlso Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) Define.Class_Renamed(c).strZoku1 <> Define.Class_Renamed(CC).strZoku1) Then
                                        INMp(iHH).RType = -1 '     FCJ-EXIT
                                        INMp(iHH).BolAR(43) = True
                                        Continue For
                                    End If
                                End If
                        End Select
                    End If
                End If
                '後方
                If (iHH + jLen - 1) < Define.gintHour Then
                    ' The rear neighbour jBtn is examined only when the block ends before the last
                    ' period. It is ignored when it is the first period after lunch, and the tests
                    ' mirror the front neighbour.
                    If jBtn = Define.gintHiruyasumi + 1 Then
                    ElseIf TeachDDHH(jBtn).intNum(0) > 0 AndAlso (INMp(jBtn).Bol62 = False OrElse TENAOSI.TenaLEVEL > 1) Then
                        Select Case TeachDDHH(jBtn).intHOPT(1) '拘束優先度チェック()
                            Case 10 To 13, 20 To 23  '講座・群
                                If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) AndAlso Define.JUGYO(TeachDDHH(jBtn).intNum(1)).CRLT(0).intC = CC Then '◇教師　同じクラス連続不可
                                    INMp(iHH).RType = -1 '     FCJ-EXIT
                                    INMp(iHH).BolAR(38) = True
                                    Continue For
                                ElseIf Define.Teach(TT).optGakunen > 0 AndAlso Define.Class_Renamed(CC).strZoku1 <> Define.Class_Renamed(Define.JUGYO(TeachDDHH(jBtn).intNum(1)).CRLT(0).intC).strZoku1 Then
                                    INMp(iHH).RType = -1 '     FCJ-EXIT
                                    INMp(iHH).BolAR(43) = True
                                    Continue For
                                End If
                            Case 30 To 33, 40 To 43   '選択・択
                                SEN = TeachDDHH(jBtn).intNum(1)
                                sJnum = TeachDDHH(jBtn).intJnum(1)
                                If Define.Sentaku(SEN).CannotIn = False AndAlso Define.Sentaku(SEN).JTTdict.ContainsKey(sJnum) AndAlso Array.Exists(Define.Sentaku(SEN).JTTdict(sJnum), Function(t) t = TT) Then
                                    If (Define.gintTCLSRen > 0 OrElse Define.Teach(TT).optTCLSRen > 0) AndAlso Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) c = CC) Then
                                        INMp(iHH).RType = -1 '     FCJ-EXIT
                                        INMp(iHH).BolAR(38) = True
                                        Continue For
                                    ElseIf Define.Teach(TT).optGakunen > 0 AndAlso Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) Define.Class_Renamed(c).strZoku1 <> Define.Class_Renamed(CC).strZoku1) Then
                                        INMp(iHH).RType = -1 '     FCJ-EXIT
                                        INMp(iHH).BolAR(43) = True
                                        Continue For
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If
            '-----------------------------------------------------------
            If Define.gintNoTndm > 0 AndAlso Define.Lesson(LL).strZoku2 <> "" AndAlso Define.Lesson(LL).strZoku2.Trim <> "" Then '◇同じ群の連続不可
                '開始前
                If iHH > 1 Then '１時間目の時、上のコマはない
                    ' The Zoku2 gate is entered only for a non-blank strZoku2; the plain <> ""
                    ' test also keeps Trim from running on Nothing, which VB compares equal to "".
                    ' Unlike the gate above, it reads the class grid instead of the Teach grid.
                    If iHH - 1 = Define.gintHiruyasumi Then '授業開始時間が（開始前）とめん目なら
                    ElseIf ClassDDHH(iHH - 1).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse INMp(iHH - 1).Bol62 = False) Then
                        Select Case ClassDDHH(iHH - 1).intHOPT(1) '拘束優先度チェック()
                            Case 10 To 13, 20 To 23  '講座・群
                                ' A JUGYO neighbour whose lesson has the same strZoku2 rejects
                                ' with flag 42, unless this start itself is flagged Bol62.
                                If Define.Lesson(Define.JUGYO(ClassDDHH(iHH - 1).intNum(1)).CRLT(0).intL).strZoku2 = Define.Lesson(LL).strZoku2 AndAlso (INMp(iHH - 1).Bol62 = False OrElse TENAOSI.TenaLEVEL > 1) Then
                                    If INMp(iHH).Bol62 = False Then
                                        INMp(iHH).RType = -1 '     FCJ-EXIT
                                        INMp(iHH).BolAR(42) = True
                                        Continue For
                                    End If
                                End If
                            Case 30 To 33, 40 To 43   '選択・択
                                SEN = ClassDDHH(iHH - 1).intNum(1)
                                sJnum = ClassDDHH(iHH - 1).intJnum(1)
                                ' A Sentaku neighbour matters only if CC is in its class list for
                                ' that jnum and the jnum does not exceed numMAX. It then rejects
                                ' when any of its lessons for that jnum shares strZoku2.
                                If Define.Sentaku(SEN).JCCdict.ContainsKey(sJnum) AndAlso Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) c = CC) Then
                                    If sJnum <= Define.Sentaku(SEN).numMAX Then
                                        If Define.Sentaku(SEN).JLLdict.ContainsKey(sJnum) AndAlso Array.Exists(Define.Sentaku(SEN).JLLdict(sJnum), Function(x) Define.Lesson(x).strZoku2 = Define.Lesson(LL).strZoku2) Then
                                            INMp(iHH).RType = -1 '     FCJ-EXIT
                                            INMp(iHH).BolAR(42) = True
                                            Continue For
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                End If
                '後方
                If (iHH + jLen - 1) < Define.gintHour Then
                    ' Rear Zoku2 check on period jBtn, with the same lunch and last-period
                    ' exclusions as the rear same-class check.
                    If jBtn = Define.gintHiruyasumi + 1 Then
                    ElseIf ClassDDHH(jBtn).intNum(0) > 0 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse INMp(jBtn).Bol62 = False) Then
                        Select Case ClassDDHH(jBtn).intHOPT(1) '拘束優先度チェック()
                            Case 10 To 13, 20 To 23  '講座・群
                                If Define.Lesson(Define.JUGYO(ClassDDHH(jBtn).intNum(1)).CRLT(0).intL).strZoku2 = Define.Lesson(LL).strZoku2 AndAlso (TENAOSI.TenaLEVEL > 1 OrElse INMp(jBtn).Bol62 = False) Then
                                    If INMp(iHH).Bol62 = False Then
                                        INMp(iHH).RType = -1 '     FCJ-EXIT
                                        INMp(iHH).BolAR(42) = True
                                        Continue For
                                    End If
                                End If
                            Case 30 To 33, 40 To 43   '選択・択
                                SEN = ClassDDHH(jBtn).intNum(1)
                                sJnum = ClassDDHH(jBtn).intJnum(1)
                                If Define.Sentaku(SEN).JCCdict.ContainsKey(sJnum) AndAlso Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) c = CC) Then
                                    If sJnum <= Define.Sentaku(SEN).numMAX Then
                                        If Define.Sentaku(SEN).JLLdict.ContainsKey(sJnum) AndAlso Array.Exists(Define.Sentaku(SEN).JLLdict(sJnum), Function(x) Define.Lesson(x).strZoku2 = Define.Lesson(LL).strZoku2) Then
                                            INMp(iHH).RType = -1 '     FCJ-EXIT
                                            INMp(iHH).BolAR(42) = True
                                            Continue For
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If
            '-----------------------------------------------------------
            If Define.JUGYO(JJ).numMAX = 2 Then '連続２時間基本の場合
                '➊同じ日に講座２時間以上入っているか
                Select Case AIgogo.fLLDaysRun(LL, CC, iDD, jnum, TenaTeian.intNum, TenaTeian.intSJ)
                    Case 0
                    Case 37 'NGRULE
                        ' When JJ's numMAX is 2, fLLDaysRun returning 37 rejects every start of
                        ' the day with flag 37 and ends the call; any other result lets the start
                        ' continue.
                        For hh = 1 To Define.gintHour
                            INMp(hh).RType = -1 '     FCJ-EXIT
                            INMp(hh).BolAR(37) = True
                        Next
                        Exit Sub 'エラーで終了
                End Select
            End If
            ' Applies to lessons with intCareAFTN = 1 that start after lunch with a block length
            ' other than numMAX. A result of 40 from fLL2NoAfterNoonJ rejects this start and all
            ' later ones with flag 40, and the check at the top of the loop then skips them.
            If Define.JUGYO(JJ).numMAX >= 2 AndAlso iHH > Define.gintHiruyasumi AndAlso Define.Lesson(LL).intCareAFTN = 1 AndAlso Define.JUGYO(JJ).numMAX <> jLen Then '午後専任
                Select Case AIgogo.fLL2NoAfterNoonJ(JJ, LL, jnum)
                    Case 0
                    Case 40
                        For hh = iHH To Define.gintHour
                            INMp(hh).RType = -1 '     FCJ-EXIT
                            INMp(hh).BolAR(40) = True
                        Next
                        Continue For
                End Select
            End If
            '-----------------------------------------------------------
            If Define.gintONAJI > 0 Then '講義の複数回／日のチェック
                If Define.Lesson(LL).int2PerDay = 1 Then
                    ' With int2PerDay = 1 the repeat-per-day test is delegated to fLLPerDaysJ.
                    ' Results 30 and 36 reject this start with flag 36, while 0, 23 and any other
                    ' value pass.
                    Select Case AIgogo.fLLPerDaysJ(JJ, LL, CC, iDD, iHH, jnum, 0) '「授業」複数回／日
                        Case 0
                        Case 23
                        Case 30, 36
                            INMp(iHH).RType = -1 '     FCJ-EXIT
                            INMp(iHH).BolAR(36) = True
                            Continue For
                    End Select
                Else
                    '講義一覧で（講義の複数回／日）チェックが無い場合
                    For kk = 1 To Define.gintHour
                        ' Otherwise the class's whole day is scanned. SEN remembers the last
                        ' Sentaku seen in the current period so that the same group is not tested
                        ' again for its next entry.
                        SEN = 0
                        If ClassDDHH(kk).intNum(0) > 0 Then '自クラス希望あり（クラスの講義（選択）を全部取り出してチェックする）
                            For j = 1 To ClassDDHH(kk).intNum(0)
                                If ClassDDHH(kk).intHOPT(j) < 29 Then '講義（講座　群）
                                    ' Another JUGYO entry of lesson LL on this day rejects the
                                    ' whole day with flag 30 and ends the call, unless it is this
                                    ' very JJ/jnum. Example: JJ = 5 with jnum 2 already placed
                                    ' blocks JJ = 5 with jnum 1.
                                    If Define.JUGYO(ClassDDHH(kk).intNum(j)).CRLT(0).intL = LL AndAlso (ClassDDHH(kk).intNum(j) <> JJ OrElse ClassDDHH(kk).intJnum(j) <> jnum) Then
                                        For hh = 1 To Define.gintHour
                                            INMp(hh).RType = -1 '     FCJ-EXIT
                                            INMp(hh).BolAR(30) = True
                                        Next
                                        Exit Sub 'エラーで終了
                                    End If
                                Else '講義（選択）
                                    ' Sentaku entries are tested only when gintONAJIJS is 0. A
                                    ' group whose lesson list for the occupying jnum contains LL
                                    ' rejects the whole day with flag 30.
                                    If Define.gintONAJIJS = 0 AndAlso SEN <> ClassDDHH(kk).intNum(j) Then
                                        SEN = ClassDDHH(kk).intNum(j)
                                        If Array.Exists(Define.Sentaku(SEN).JLLdict(InClass2020(CC).DDHH(iDD)(kk).intJnum(j)), Function(x) x = LL) Then
                                            For hh = 1 To Define.gintHour
                                                INMp(hh).RType = -1 '     FCJ-EXIT
                                                INMp(hh).BolAR(30) = True
                                            Next
                                            Exit Sub 'エラーで終了
                                        End If
                                    End If
                                End If
                            Next j
                        End If
                    Next kk
                End If
            End If '講義複数回数／日　終了
            ' ABC exclusion: when lesson LL has an entry in OPTABCdictLL, the class's day is
            ' scanned once. Any slot not flagged Bol62 whose lesson is in the target set rejects
            ' the whole day with flag 31; for a Sentaku, any lesson of its jnum counts.
            If Define.gintABC = 1 AndAlso OPTABCDIC = False AndAlso OPTABCdictLL.Count > 0 Then
                If OPTABCdictLL.TryGetValue(LL, targetLL) Then
                    OPTABCDIC = True '1回だけやる
                    For p As Integer = 1 To Define.gintHour
                        If InClass2020(CC).DDHH(iDD)(p).intNum(0) > 0 AndAlso INMp(p).Bol62 = False Then '自クラス希望あり
                            For j = 1 To InClass2020(CC).DDHH(iDD)(p).intNum(0)
                                abcNum = InClass2020(CC).DDHH(iDD)(p).intNum(j) '講義NO
                                Select Case InClass2020(CC).DDHH(iDD)(p).intHOPT(j)
                                    Case 10 To 13, 20 To 23
                                        'ある科目　同時　NG
                                        abcLL = Define.JUGYO(abcNum).CRLT(0).intL '講義NO取り出し
                                        If targetLL.Contains(abcLL) Then
                                            For q As Integer = 1 To Define.gintHour
                                                INMp(q).RType = -1
                                                INMp(q).BolAR(31) = True
                                            Next
                                            Exit Sub
                                        End If
                                    Case 30 To 33, 40 To 43
                                        If Array.Exists(Define.Sentaku(abcNum).JLLdict(InClass2020(CC).DDHH(iDD)(p).intJnum(j)), Function(x) targetLL.Contains(x)) Then
                                            For q As Integer = 1 To Define.gintHour
                                                INMp(q).RType = -1
                                                INMp(q).BolAR(31) = True
                                            Next
                                            Exit Sub
                                        End If
                                    Case Else
                                        ' Other HOPT codes move on to the next entry j of the same
                                        ' slot.
                                        Continue For
                                End Select
                            Next j
                        End If
                    Next p
                Else
                    OPTABCDIC = True
                End If
            Else
                ' Setting the flag on every path keeps the ABC section from repeating for later
                ' starts in this call.
                OPTABCDIC = True '1回だけやる
            End If
            '-----------------------------------------------------------
            jkn = Define.Teach(TT).optMAX
            If jkn <= 0 Then jkn = Define.gintOPTMAX
            jkn = jkn * (-int_OPTMAX_ONOFF)
            If TT > 0 Then
                '-----------------------------------------------------------
                '教師最大授業時間数　事前
                If Define.Teach(TT).strZoku5 <> "非常勤" AndAlso jkn > 0 AndAlso Define.Lesson(LL).intNOCount = 0 Then
                    '時間割記号のない講義はカウントしない
                    cnt = 0 '授業時間数
                    ' Counts Teach slots outside the block whose lesson is counted (intNOCount =
                    ' 0). For a Sentaku slot, the lesson comes from the first CRLT row that
                    ' belongs to TT. A slot already holding this JJ/jnum with a low code is not
                    ' counted.
                    For kk = 1 To Define.gintHour '◆教師最大授業時間数  チェック
                        If TeachDDHH(kk).intNum(0) > 0 AndAlso (kk < iHH OrElse kk > iHH + jLen - 1) Then
                            If TeachDDHH(kk).intHOPT(1) < 29 Then
                                l = Define.JUGYO(TeachDDHH(kk).intNum(1)).CRLT(0).intL
                            Else
                                SEN = TeachDDHH(kk).intNum(1)
                                For i = 1 To Define.Sentaku(SEN).intCRLTMAX
                                    If Define.Sentaku(SEN).CRLT(i).intT = TT Then
                                        l = Define.Sentaku(SEN).CRLT(i).intL
                                        Exit For
                                    End If
                                Next i
                            End If
                            If Define.Lesson(l).intNOCount = 0 Then '0:カウントする
                                If TeachDDHH(kk).intHOPT(1) < 29 AndAlso TeachDDHH(kk).intNum(1) = JJ AndAlso TeachDDHH(kk).intJnum(1) = jnum Then '同じ授業だった場合は　カウントしない。
                                Else
                                    cnt = cnt + 1
                                End If
                            End If
                        End If
                    Next kk
                    ' Example: jkn = 5, four counted slots elsewhere and jLen = 2 give 6 > 5, so
                    ' the start fails with flag 32.
                    If cnt + jLen > jkn Then
                        INMp(iHH).RType = -1 '     FCJ-EXIT
                        INMp(iHH).BolAR(32) = True
                        Continue For 'LLFOR
                    End If
                End If
            End If
            '-----------------------------------------------------------
            If TT > 0 Then '➌連続
                ' jkt is the run ceiling (optRENs, or gintOPTREN when that is 0 or less) scaled by
                ' the day switch. bol is zero when either lunch-break setting is zero, and a zero
                ' bol makes the scans below stop at lunch.
                If Define.Teach(TT).optRENs > 0 Then jkt = Define.Teach(TT).optRENs Else jkt = Define.gintOPTREN
                bol = Define.gintOPTRENBRK * Define.Teach(TT).optRENBRK
                jkt = jkt * (-int_OPTREN_ONOFF)
                If Define.Teach(TT).optRENZOK = 0 AndAlso jkt > 0 AndAlso Define.Lesson(LL).intNOCount = 0 Then '時間割記号のある講義はカウントする　
                    ' When gintOBIFLG is 0 or less, the run is counted inside day iDD only:
                    ' backwards from iHH, then forwards from the period after the block.
                    If prin.gintOBIFLG <= 0 Then
                        cnt = 0
                        sHH = iHH
                        sDD = iHH + jLen - 1
                        ' A start right after lunch with bol = 0 begins a fresh run, so only the
                        ' block's own jLen is counted before the forward scan.
                        If Define.gintHiruyasumi > 0 AndAlso iHH = Define.gintHiruyasumi + 1 AndAlso bol = 0 Then
                            cnt = jLen
                        ElseIf iHH > 0 Then
                            ' Walks back while slots are occupied and counted: iHH itself adds
                            ' jLen, and earlier slots add 1 unless flagged Bol62. The walk stops
                            ' at a gap or an uncounted lesson. It also stops after the first
                            ' period after lunch when lunch splits runs.
                            For kk = iHH To 1 Step -1
                                If TeachDDHH(kk).intNum(0) > 0 OrElse kk = iHH Then
                                    If TeachDDHH(kk).intHOPT(1) < 29 Then
                                        l = Define.JUGYO(TeachDDHH(kk).intNum(1)).CRLT(0).intL
                                    Else
                                        SEN = TeachDDHH(kk).intNum(1)
                                        For i = 1 To Define.Sentaku(SEN).intCRLTMAX
                                            If Define.Sentaku(SEN).CRLT(i).intT = TT Then
                                                l = Define.Sentaku(SEN).CRLT(i).intL
                                                Exit For
                                            End If
                                        Next i
                                    End If
                                    ' In TeachTeNaMode 2 with gintSIKO = 1, the slot recorded in
                                    ' TEACHTeNA for this day and period stops the scan before it
                                    ' is counted.
                                    If TENAOSI.TeachTeNaMode = 2 AndAlso Define.gintSIKO = 1 AndAlso TENAOSI.TEACHTeNA.intSDD = iDD AndAlso TENAOSI.TEACHTeNA.intSHH = kk Then
                                        Exit For
                                    End If
                                    If kk = iHH OrElse Define.Lesson(l).intNOCount = 0 Then
                                        If kk = iHH Then
                                            cnt = cnt + jLen '自講義数カウント
                                        ElseIf INMp(kk).Bol62 = False Then
                                            cnt = cnt + 1
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Else
                                    '■教師連続授業上限数（前）・空きは　カウントアップしない
                                    Exit For
                                End If
                                sHH = kk
                                If kk = Define.gintHiruyasumi + 1 AndAlso (bol = 0 OrElse Define.Teach(TT).optRENBRK = 0) Then
                                    Exit For
                                End If
                            Next kk
                        End If
                        If bol = 0 AndAlso iHH > Define.gintHiruyasumi AndAlso iHH + 1 = Define.gintHiruyasumi Then cnt = 0
                        ' When lunch splits runs and the block straddles lunch, the morning count
                        ' is checked against jkt here. cnt then restarts with the block's
                        ' afternoon part. Example: gintHiruyasumi = 4, iHH = 4 and jLen = 2 leave
                        ' cnt = 1 for period 5.
                        If bol = 0 AndAlso iHH <= Define.gintHiruyasumi AndAlso iHH + jLen > Define.gintHiruyasumi + 1 Then
                            If cnt > jkt AndAlso jkt > 0 Then
                                INMp(iHH).RType = -1 '     FCJ-EXIT
                                INMp(iHH).BolAR(33) = True
                            End If
                            If iHH <= Define.gintHiruyasumi AndAlso iHH - Define.gintHiruyasumi + jLen > 1 Then cnt = iHH + jLen - Define.gintHiruyasumi - 1
                        End If
                        ' A block ending exactly at lunch skips the forward scan when lunch splits
                        ' runs. Otherwise the scan from iHH + jLen adds 1 per counted occupied
                        ' slot. It stops at a gap, an uncounted or Bol62 slot, the TEACHTeNA slot,
                        ' or lunch for a morning start.
                        If Define.gintHiruyasumi > 0 AndAlso iHH <= Define.gintHiruyasumi AndAlso iHH + jLen = Define.gintHiruyasumi + 1 AndAlso bol = 0 Then
                        ElseIf iHH + jLen <= Define.gintHour Then
                            For kk = iHH + jLen To Define.gintHour
                                If TeachDDHH(kk).intNum(0) > 0 Then
                                    If bol = 0 AndAlso iHH <= Define.gintHiruyasumi AndAlso kk = Define.gintHiruyasumi + 1 Then
                                        Exit For
                                    End If
                                    If TeachDDHH(kk).intHOPT(1) < 29 Then
                                        l = Define.JUGYO(TeachDDHH(kk).intNum(1)).CRLT(0).intL
                                    Else
                                        SEN = TeachDDHH(kk).intNum(1)
                                        For i = 1 To Define.Sentaku(SEN).intCRLTMAX
                                            If Define.Sentaku(SEN).CRLT(i).intT = TT Then
                                                l = Define.Sentaku(SEN).CRLT(i).intL
                                                Exit For
                                            End If
                                        Next i
                                    End If
                                    If TENAOSI.TeachTeNaMode = 2 AndAlso Define.gintSIKO = 1 AndAlso TENAOSI.TEACHTeNA.intSDD = iDD AndAlso TENAOSI.TEACHTeNA.intSHH = kk Then
                                        Exit For
                                    End If
                                    If Define.Lesson(l).intNOCount = 0 Then '授業コマ数カウント可能
                                        If INMp(kk).Bol62 = False Then
                                            cnt = cnt + 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Else
                                    '■教師連続授業上限数（後ろ）・空きは　カウントアップしない
                                    Exit For
                                End If
                                sDD = kk
                            Next kk
                        End If
                        ' Example: jkt = 3, with one counted slot before and one after a 2-period
                        ' block, gives cnt = 4 > 3 and flag 33.
                        If cnt > jkt AndAlso jkt > 0 Then
                            INMp(iHH).RType = -1 '     FCJ-EXIT
                            INMp(iHH).BolAR(33) = True
                            Continue For
                        End If
                    Else
                        ' With gintOBIFLG above 0 the run may cross days. Each direction takes up
                        ' to jkt - jLen + 1 steps and skips calendar-blocked cells. A step wraps
                        ' from the last period to period 1 of the next day, and from the last day
                        ' back to day 1.
                        cnt = jLen
                        sHH = iHH + jLen - 1 : sDD = iDD
                        ' Example: jkt = 4 and jLen = 2 allow up to 3 forward steps, enough for
                        ' cnt to reach 5 and exceed the ceiling.
                        For kk = 1 To (jkt - jLen + 1)
                            sHH = sHH + 1
                            If sHH > Define.gintHour Then sHH = 1 : sDD = sDD + 1 : If sDD > Define.gintDay Then sDD = 1
                            Do While Define.gintKihon.iNM(sDD, sHH) = AIgogo.sBLK_ OrElse Define.gintKihon.iNM(sDD, sHH) = AIgogo.sKYUJITU_ OrElse Define.gintKihon.iNM(sDD, sHH) = AIgogo.sTOKU_Sys_
                                sHH = sHH + 1 : If sHH > Define.gintHour Then sHH = 1 : sDD = sDD + 1 : If sDD > Define.gintDay Then sDD = 1
                            Loop
                            ' An occupied slot, or the start slot met again after wrapping, is
                            ' resolved to its lesson as in the same-day scans. An empty slot ends
                            ' the walk.
                            If InTeach2020(TT).DDHH(sDD)(sHH).intNum(0) > 0 OrElse (sHH = iHH AndAlso sDD = iDD) Then
                                If InTeach2020(TT).DDHH(sDD)(sHH).intHOPT(1) < 29 Then
                                    l = Define.JUGYO(InTeach2020(TT).DDHH(sDD)(sHH).intNum(1)).CRLT(0).intL
                                Else
                                    SEN = InTeach2020(TT).DDHH(sDD)(sHH).intNum(1)
                                    For i = 1 To Define.Sentaku(SEN).intCRLTMAX
                                        If Define.Sentaku(SEN).CRLT(i).intT = TT Then
                                            l = Define.Sentaku(SEN).CRLT(i).intL
                                            Exit For
                                        End If
                                    Next i
                                End If
                                If Define.Lesson(l).intNOCount = 0 Then  '授業コマ数カウント可能
                                    ' A Bol62 slot counts when TenaLEVEL is above 1 or its
                                    ' intKnum(1) differs from knum; a slot matching knum ends the
                                    ' scan.
                                    If INM(sDD)(sHH).Bol62 = True Then
                                        If TENAOSI.TenaLEVEL > 1 Then
                                            cnt = cnt + 1
                                        ElseIf InTeach2020(TT).DDHH(sDD)(sHH).intKnum(1) <> knum Then
                                            cnt = cnt + 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        ' Meeting the start slot again after wrapping adds jLen;
                                        ' any other counted slot adds 1.
                                        If sHH = iHH AndAlso sDD = iDD Then
                                            cnt = cnt + jLen '自講義数カウント
                                        ElseIf INM(sDD)(sHH).Bol62 = False OrElse InTeach2020(TT).DDHH(sDD)(sHH).intNum(1) <> JJ Then
                                            cnt = cnt + 1
                                        Else
                                            Exit For
                                        End If
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                '■教師連続授業上限数（後ろ）・空きは　カウントアップしない
                                Exit For
                            End If
                        Next kk
                        ' The backward walk starts again from iHH and keeps adding to the forward
                        ' count, so cnt covers the whole run around the block.
                        sHH = iHH : sDD = iDD
                        For kk = 1 To (jkt - jLen + 1)
                            sHH = sHH - 1
                            If sHH < 1 Then sHH = Define.gintHour : sDD = sDD - 1 : If sDD < 1 Then sDD = Define.gintDay
                            Do While Define.gintKihon.iNM(sDD, sHH) = AIgogo.sBLK_ OrElse Define.gintKihon.iNM(sDD, sHH) = AIgogo.sKYUJITU_ OrElse Define.gintKihon.iNM(sDD, sHH) = AIgogo.sTOKU_Sys_
                                sHH = sHH - 1 : If sHH < 1 Then sHH = Define.gintHour : sDD = sDD - 1 : If sDD < 1 Then sDD = Define.gintDay
                            Loop
                            If InTeach2020(TT).DDHH(sDD)(sHH).intNum(0) > 0 OrElse (sHH = iHH AndAlso sDD = iDD) Then
                                If InTeach2020(TT).DDHH(sDD)(sHH).intHOPT(1) < 29 Then
                                    l = Define.JUGYO(InTeach2020(TT).DDHH(sDD)(sHH).intNum(1)).CRLT(0).intL
                                Else
                                    SEN = InTeach2020(TT).DDHH(sDD)(sHH).intNum(1)
                                    For i = 1 To Define.Sentaku(SEN).intCRLTMAX
                                        If Define.Sentaku(SEN).CRLT(i).intT = TT Then
                                            l = Define.Sentaku(SEN).CRLT(i).intL
                                            Exit For
                                        End If
                                    Next i
                                End If
                                If Define.Lesson(l).intNOCount = 0 Then  '授業コマ数カウント可能
                                    If INM(sDD)(sHH).Bol62 = True Then
                                        If TENAOSI.TenaLEVEL > 1 Then
                                            cnt = cnt + 1
                                        ElseIf InTeach2020(TT).DDHH(sDD)(sHH).intKnum(1) <> knum Then
                                            cnt = cnt + 1
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        If sHH = iHH AndAlso sDD = iDD Then
                                            cnt = cnt + jLen
                                        ElseIf INM(sDD)(sHH).Bol62 = False OrElse InTeach2020(TT).DDHH(sDD)(sHH).intNum(1) <> JJ Then
                                            cnt = cnt + 1
                                        Else
                                            Exit For
                                        End If
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                '■教師連続授業上限数（前）・空きは　カウントアップしない
                                Exit For
                            End If
                        Next kk
                        ' Same ceiling test as the same-day branch, applied to the cross-day
                        ' count.
                        If cnt > jkt AndAlso jkt > 0 Then
                            INMp(iHH).RType = -1 '     FCJ-EXIT
                            INMp(iHH).BolAR(33) = True
                            Continue For
                        End If
                    End If
                End If
                '-----------------------------------------------------------
                If ((Define.gintOPT1JKN > 0 AndAlso Define.Teach(TT).opt1JKN = 0) OrElse Define.Teach(TT).optNJKN > 0) AndAlso Define.Lesson(LL).intNOCount = 0 AndAlso int_OPT1JKN_ONOFF = -1 Then
                    cnt = 0
                    amCount = 0

                    For kk = 1 To Define.gintHour
                        ' Only blocks of up to three periods are excluded here; periods of a
                        ' longer block beyond the third stay in the tally.
                        If kk = iHH OrElse (kk = iHH + 1 AndAlso jLen = 2) OrElse (kk = iHH + 1 AndAlso jLen = 3) OrElse (kk = iHH + 2 AndAlso jLen = 3) Then Continue For
                        If kk <> iHH AndAlso INMp(kk).Bol62 = False Then
                            ' An empty slot counts when its Teach option is positive. An option of
                            ' 89 or more counts only if gintOPT1JKI or the Teach record's opt1JKin
                            ' is 1. An occupied slot not flagged Bol62 counts only if its lesson
                            ' has intNOCount = 1.
                            If TeachDDHH(kk).intNum(0) = 0 AndAlso Define.Teach(TT).iOPT.iNM(iDD, kk) > 0 Then
                                If Define.Teach(TT).iOPT.iNM(iDD, kk) >= 89 AndAlso Define.gintOPT1JKI <> 1 AndAlso Define.Teach(TT).opt1JKin <> 1 Then
                                Else
                                    cnt = cnt + 1
                                    If kk <= Define.gintHiruyasumi OrElse (kk <= 4 AndAlso Define.gintHiruyasumi <= 0) Then
                                        amCount = amCount + 1
                                    End If
                                End If
                            Else
                                If TeachDDHH(kk).intHOPT(1) < 29 Then '時間数計算は講座の時間数を優先
                                    l = Define.JUGYO(TeachDDHH(kk).intNum(1)).CRLT(0).intL
                                Else
                                    SEN = TeachDDHH(kk).intNum(1)
                                    For i = 1 To Define.Sentaku(SEN).intCRLTMAX
                                        If Define.Sentaku(SEN).CRLT(i).intT = TT Then
                                            l = Define.Sentaku(SEN).CRLT(i).intL
                                            Exit For
                                        End If
                                    Next i
                                End If
                                If Define.Lesson(l).intNOCount = 1 Then
                                    cnt = cnt + 1
                                    If kk <= Define.gintHiruyasumi OrElse (kk <= 4 AndAlso Define.gintHiruyasumi <= 0) Then
                                        amCount = amCount + 1
                                    End If
                                End If
                            End If
                        ElseIf TeachDDHH(kk).intNum(0) = 0 AndAlso INMp(kk).Bol62 = True Then
                            cnt = cnt + 1
                            If kk <= Define.gintHiruyasumi OrElse (kk <= 4 AndAlso Define.gintHiruyasumi <= 0) Then
                                amCount = amCount + 1
                            End If
                        ElseIf TENAOSI.TeachTeNaMode = 2 AndAlso INMp(kk).Bol62 = True Then
                            cnt = cnt + 1
                            If kk <= Define.gintHiruyasumi OrElse (kk <= 4 AndAlso Define.gintHiruyasumi <= 0) Then
                                amCount = amCount + 1
                            End If
                        End If
                    Next kk
                    ' The global minimum gintOPT1JKN applies when the Teach record sets neither
                    ' opt1JKN nor optNJKN; otherwise optNJKN is the minimum. Example: a minimum of
                    ' 2 with cnt = 1 gives 1 <= 1 and flag 35.
                    If Define.gintOPT1JKN > 0 AndAlso Define.Teach(TT).opt1JKN <= 0 AndAlso Define.Teach(TT).optNJKN <= 0 Then
                        If cnt <= (Define.gintOPT1JKN - 1) Then
                            INMp(iHH).RType = -1 '     FCJ-EXIT
                            INMp(iHH).BolAR(35) = True
                            Continue For
                        End If
                    ElseIf Define.Teach(TT).optNJKN > 0 Then
                        If cnt <= (Define.Teach(TT).optNJKN - 1) Then
                            INMp(iHH).RType = -1 '     FCJ-EXIT
                            INMp(iHH).BolAR(35) = True
                            Continue For
                        End If
                    End If
                    ' When a morning slot is required (gintOPTGOZEN or optGOZEN), an amCount of 0
                    ' also rejects the start with flag 35.
                    If Define.gintOPTGOZEN > 0 OrElse Define.Teach(TT).optGOZEN > 0 Then
                        If amCount = 0 AndAlso ((Define.gintOPT1JKN > 0 AndAlso Define.Teach(TT).opt1JKN <= 0) OrElse Define.Teach(TT).optNJKN > 0) Then
                            INMp(iHH).RType = -1 '     FCJ-EXIT
                            INMp(iHH).BolAR(35) = True
                            Continue For
                        End If
                    End If
                End If
            End If
            '-----------------------------------------------------------
            If Define.Teach(TT).optONAJ = 1 AndAlso Define.Lesson(LL).intNOCount = 0 Then
                ' With optONAJ = 1, another period of this Teach day already serving class CC
                ' rejects the start with flag 39. That is either a JUGYO of class CC whose lesson
                ' is counted, or a Sentaku whose jnum lists both CC and TT and has
                ' JOPT_NoCountOrnot other than 1. Bol62 slots are ignored unless TenaLEVEL exceeds
                ' 1.
                For kk = 1 To Define.gintHour
                    If kk <> iHH AndAlso TeachDDHH(kk).intNum(0) > 0 AndAlso (INMp(kk).Bol62 = False OrElse TENAOSI.TenaLEVEL > 1) Then
                        If TeachDDHH(kk).intHOPT(1) < 29 Then '講義（講座　群)により　判別
                            If CC = Define.JUGYO(TeachDDHH(kk).intNum(1)).CRLT(0).intC AndAlso
                                Define.Lesson(Define.JUGYO(TeachDDHH(kk).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then
                                INMp(iHH).RType = -1 '     FCJ-EXIT
                                INMp(iHH).BolAR(39) = True
                                Exit For
                            End If
                        Else '選択
                            SEN = TeachDDHH(kk).intNum(1) : sJnum = TeachDDHH(kk).intJnum(1)
                            If Define.Sentaku(SEN).JCCdict.ContainsKey(sJnum) AndAlso
                                Define.Sentaku(SEN).JTTdict.ContainsKey(sJnum) AndAlso
                                Define.Sentaku(SEN).JOPT_NoCountOrnot.ContainsKey(sJnum) AndAlso
                                Define.Sentaku(SEN).JOPT_NoCountOrnot(sJnum) <> 1 AndAlso
                                Array.Exists(Define.Sentaku(SEN).JCCdict(sJnum), Function(c) c = CC) AndAlso Array.Exists(Define.Sentaku(SEN).JTTdict(sJnum), Function(t) t = TT) Then
                                INMp(iHH).RType = -1 '     FCJ-EXIT
                                INMp(iHH).BolAR(39) = True
                                Exit For
                            End If
                        End If
                    End If
                Next kk
            End If
' Hard failures inside the kk loop jump here, moving straight on to the next start period.
FCJTHR2020SKIP:
        Next iHH
    End Sub
End Module

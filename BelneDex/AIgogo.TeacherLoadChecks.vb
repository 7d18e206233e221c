' Checks a timetable's teacher, class and room loads. fTJcheck compares one teacher's registered
' lesson slots with the periods that teacher can take, capped per day. It returns the excess and
' passes lesson counts back through its ByRef arguments. On the way it clears out-of-grid
' placements in JUGYO and Sentaku, so it writes shared data as well as reading it. fChkART runs
' fTJcheck for each teacher and fCJcheck and fRJcheck for each class and room, fills setTeach,
' appends the names of overloaded entries to the fmLOG text and calls the matching mdi2020 menu
' handler. fChkTeacher tests whether teacher TT may take the lesson at day iD, period iH, checking
' masks, the daily maximum, the consecutive-run limit and the one-period-day and morning rules,
' and returns one of the codes declared at the top.
Partial Module AIgogo

    ' fChkTeacher codes; the values stand beside their uses.
    Public Const STATE_NOTSET_SONZAI As Integer = 0, STATE_SET_SONOTA As Integer = 10, STATE_SET_JYUGYO As Integer = 22
    ''' <summary>
    ''' Codes 25-29 appear only as pass-through cases in the day-maximum Select of fChkTeacher,
    ''' where they lead to the 32 result just as 0 and 31 do.
    ''' </summary>
    Public Const STATE_TEACH_JIKAMAX As Integer = 25, STATE_TEACH_JIKAMIN1 As Integer = 26, STATE_TEACH_JIKAMIN2 As Integer = 27
    ''' <summary>
    ''' ERR_JIKANOVER_DAY (32) is returned at once when the other counted periods of the day plus
    ''' the new run exceed the teacher's daily maximum.
    ''' </summary>
    Public Const STATE_TEACH_JIKAMIN3 As Integer = 28, STATE_TEACH_JIKANMAX As Integer = 29, ERR_JIKANOVER_DAY As Integer = 32
    ''' <summary>
    ''' STATE_SET_RENGYO (33) marks a run longer than the limit without stopping the checks;
    ''' STATE_NTEACH_JIKATSUKIN (35) is returned by the one-period-day and morning rules;
    ''' STATE_SET_TOKU_KYOLO (62) selects separate branches in the cross-day run scan.
    ''' </summary>
    Public Const STATE_SET_RENGYO As Integer = 33, STATE_NTEACH_JIKATSUKIN As Integer = 35, STATE_SET_TOKU_KYOLO As Integer = 62
    ' No value is recorded for these three; any code outside 0, 10 and 22 (the only values errNUM holds where they are tested) behaves the same.
    Public Const ERR_JIKANOVER As Integer = 31, NOTSET_SENTAKUF As Integer = 60, NOTGAKKYUUSEN As Integer = 61
    ' intHOPT codes below this are regular lessons (10-13, 20-23), from it on electives (30-33, 40-43).
    Public Const ST_JYUYG As Integer = 30
    ' gintKihon codes that close a period: 0, 17 and 57.
    Public Const sBLK_ As Integer = 0, sKYUJITU_ As Integer = 17, sTOKU_Sys_ As Integer = 57

    ''' <summary>
    ''' Returns how many of teacher TT's lesson slots exceed the available periods, after letting
    ''' slots of lessons with positive intNOCount use periods cut by the daily cap. t0 receives the
    ''' capped available count, TTcnt all counted slots, Jcnt the regular ones and SJcnt the
    ''' elective ones; when gintLCNT is 1, the last three leave out positive-intNOCount slots. An
    ''' out-of-range TT returns 0 with t0 cleared and the other outputs unchanged.
    ''' </summary>
    Public Function fTJcheck(ByVal TT As Integer, ByRef Jcnt As Integer, ByRef SJcnt As Integer, ByRef TTcnt As Integer, ByRef t0 As Integer) As Integer
        Dim e, i, j, cnt As Integer
        Dim ts, cntA As Integer
        Dim x, cnt1 As Integer
        Dim ss1, ss2, ss3, ss4, ss5, ss6, i1, i2 As Integer
        Dim LCNT1(,), LCNT2(,) As Integer
        ' LCNT1 and LCNT2 count regular and elective slots of positive-intNOCount lessons by day
        ' and period; unplaced slots (day 0, period 0) land in cell (0,0).
        ReDim LCNT1(gintDay, gintHour), LCNT2(gintDay, gintHour)
        e = 0 : t0 = 0 : cnt = 0 : ss1 = 0 : ss2 = 0 : ss3 = 0 : ss4 = 0 : ss5 = 0 : ss6 = 0 : cnt1 = 0
        If TT > gintTeach Or TT <= 0 Then Exit Function
        ' tCNT is a shared grid, reallocated to at least 14 days by 16 periods so the tally loop
        ' can index every day and period up to gintDay and gintHour; ReDim clears it on each call.
        If gintDay <= 14 And gintHour <= 16 Then
            ReDim tCNT(14, 16)
        ElseIf gintHour <= 16 Then
            ReDim tCNT(gintDay, 16)
        ElseIf gintDay <= 14 Then
            ReDim tCNT(14, gintHour)
        Else
            ReDim tCNT(gintDay, gintHour)
        End If
        '授業時数
        For j = 1 To gintDay
            cntA = 0
            For i = 1 To gintHour
                ' Only cells with code 9, 57 or 1 count as available; every other code jumps past
                ' the increment.
                Select Case Teach(TT).iOPT.iNM(j, i)
                    Case 9, 57, 1
                    Case Else : GoTo skip1
                End Select

                cntA = cntA + 1
skip1:
            Next i
            ' cnt keeps the raw total, while t0 adds at most ts per day: a day with 7 available
            ' periods and optMAX 5 adds 7 to cnt and 5 to t0.
            cnt = cnt + cntA
            ts = Teach(TT).optMAX
            If ts <= 0 Then ts = gintOPTMAX
            ' If ts is still not positive after the gintOPTMAX fallback, the day is left uncapped.
            If cntA > ts And ts > 0 Then cntA = ts
            t0 = t0 + cntA
        Next j

        '登録済み授業時間数

        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                ' A regular lesson counts only when its first teacher entry, CRLT(0), is TT.
                If TT = JUGYO(j).CRLT(0).intT Then
                    For i1 = 1 To JUGYO(j).numMAX
                        ' Codes 10-13 and 20-23 each add one slot to ss1; other codes add nothing
                        ' but still reach the LCNT1 step.
                        Select Case JUGYO(j).intHOPT(i1)
                            Case 10, 11, 12, 13
                                ss1 = ss1 + 1
                                ' A placement beyond the current grid is reset to day 0, period 0
                                ' before LCNT1 is indexed, which keeps that index inside the
                                ' array.
                                If gintDay >= JUGYO(j).intDnum(i1) And gintHour >= JUGYO(j).intHnum(i1) Then
                                Else
                                    JUGYO(j).intDnum(i1) = 0 : JUGYO(j).intHnum(i1) = 0
                                End If
                            Case 20, 21, 22, 23
                                If gintDay >= JUGYO(j).intDnum(i1) And gintHour >= JUGYO(j).intHnum(i1) Then
                                    ss1 = ss1 + 1
                                Else
                                    ss1 = ss1 + 1
                                    ' An off-grid code in the 20s is also lowered to its 10s code
                                    ' (22 becomes 12), so this call rewrites JUGYO.
                                    JUGYO(j).intHOPT(i1) = JUGYO(j).intHOPT(i1) - 10
                                    JUGYO(j).intDnum(i1) = 0 : JUGYO(j).intHnum(i1) = 0
                                End If
                            Case Else
                        End Select
                        If JUGYO(j).CRLT(0).intL <= gintLesson And JUGYO(j).CRLT(0).intL > 0 Then
                            If Lesson(JUGYO(j).CRLT(0).intL).intNOCount > 0 Then
                                LCNT1(JUGYO(j).intDnum(i1), JUGYO(j).intHnum(i1)) += 1
                            End If
                        End If
                    Next i1
                End If
            Next j
        End If

        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                ' Elective groups with no member entries or no slots are skipped.
                If Sentaku(j).intCRLTMAX > 0 Then
                Else
                    Continue For
                End If
                If Sentaku(j).numMAX > 0 Then
                Else
                    Continue For
                End If
                For i1 = 1 To Sentaku(j).numMAX
                    For i2 = 1 To Sentaku(j).intCRLTMAX
                        If TT = Sentaku(j).CRLT(i2).intT Then
                        Else
                            Continue For
                        End If
                        ' A member counts for slot i1 only if the i1-th character of its jFlg is
                        ' "○".
                        If Mid(Sentaku(j).CRLT(i2).jFlg, i1, 1) = "○" Then
                        Else
                            Continue For
                        End If
                        ' Codes 30-33 and 40-43 add to ss4 and are clamped like regular lessons,
                        ' with 40s codes dropping to 30s when off the grid.
                        Select Case Sentaku(j).intHOPT(i1)
                            Case 30, 31, 32, 33
                                ss4 = ss4 + 1
                                If gintDay >= Sentaku(j).intDnum(i1) And gintHour >= Sentaku(j).intHnum(i1) Then
                                Else
                                    Sentaku(j).intDnum(i1) = 0 : Sentaku(j).intHnum(i1) = 0
                                End If
                            Case 40, 41, 42, 43
                                If gintDay >= Sentaku(j).intDnum(i1) And gintHour >= Sentaku(j).intHnum(i1) Then
                                    ss4 = ss4 + 1
                                Else
                                    ss4 = ss4 + 1
                                    Sentaku(j).intHOPT(i1) = Sentaku(j).intHOPT(i1) - 10
                                    Sentaku(j).intDnum(i1) = 0 : Sentaku(j).intHnum(i1) = 0
                                End If
                            Case Else
                        End Select
                        If Sentaku(j).CRLT(i2).intL <= gintLesson And Sentaku(j).CRLT(i2).intL > 0 Then
                            If Lesson(Sentaku(j).CRLT(i2).intL).intNOCount > 0 Then
                                LCNT2(Sentaku(j).intDnum(i1), Sentaku(j).intHnum(i1)) += 1
                            End If
                        End If

                        ' Leaving after the first matching member counts each slot once for TT,
                        ' even if TT appears in several members.
                        Exit For
                    Next i2
                Next i1
            Next j
        End If

        '登録済み講義時数
        For j = 0 To gintDay
            For i = 0 To gintHour
                If tCNT(j, i) = 1 Then tCNT(0, 0) += 1
                If LCNT1(j, i) >= 1 Then ss3 += LCNT1(j, i)
                If LCNT2(j, i) >= 1 Then ss6 += LCNT2(j, i)
            Next i
        Next j
        ' x is the smaller of the positive-intNOCount slots and the periods removed by the daily
        ' cap (cnt - t0).
        If ss3 + ss6 > cnt - t0 Then
            x = cnt - t0
        Else
            x = ss3 + ss6
        End If
        ' Example with tCNT(0,0) at 0: cnt 30, t0 25, ss1 24, ss4 4, ss3 2 and ss6 0 give x =
        ' min(2, 5) = 2 and e = 28 - 25 - 2 = 1, one slot too many.
        e = ss4 + ss1 + tCNT(0, 0) - t0 - x

        ' ss2 and ss5 stay 0 in this function, so Jcnt equals ss1 and SJcnt equals ss4.
        TTcnt = ss4 + ss1 + tCNT(0, 0) : Jcnt = ss1 + ss2 : SJcnt = ss4 + ss5
        If gintLCNT = 1 Then '講義を含むか
            TTcnt = ss4 + ss1 + tCNT(0, 0) - ss3 - ss6 : Jcnt = ss1 + ss2 - ss3 : SJcnt = ss4 + ss5 - ss6
        End If

        ' After tCNT is released, the ReDim at the top of the next call rebuilds it.
        tCNT = Nothing
        fTJcheck = e
    End Function


    ''' <summary>
    ''' Returns 99 after a message box when there are no regular or elective lessons, 1 when any
    ''' teacher, class or room check is positive, and 0 otherwise. All three groups are always
    ''' checked, so several log entries and views can result.
    ''' </summary>
    Public Function fChkART() As Integer
        Dim jC, j, s, ss, ss1, ss2, ss3 As Integer
        Dim e As Integer = 0
        Dim cnt As Integer = 0

        Dim jnameT As String = ""
        Dim jnameC As String = ""
        Dim jnameR As String
        Dim flagC, flagR As Integer
        '授業チェック
        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            e = 99
            MsgBox("授業が登録されていません", MsgBoxStyle.OkOnly, " 授業チェック")
            fChkART = e
            Exit Function
        End If
        ' setTeach rows: 0 teacher number, 1 fTJcheck result minus the elective count, 2 regular
        ' count, 3 elective count, 4 total count. setJugyo and setSentaku are only sized and
        ' cleared here.
        ReDim setTeach(4, gintTeach + 1)
        ReDim setJugyo(1, gintJyugyo + 1)
        ReDim setSentaku(1, gintSJyugyo + 1)

        For j = 1 To gintTeach
            ' jC receives Jcnt, s SJcnt, ss1 TTcnt and ss2 t0.
            setTeach(1, j) = fTJcheck(j, jC, s, ss1, ss2)
            setTeach(2, j) = jC : setTeach(3, j) = s
            setTeach(4, j) = ss1
            ' The teacher is flagged on the raw excess, before the elective count is subtracted
            ' below.
            If setTeach(1, j) > 0 Then
                cnt = 1
                If jnameT <> "" Then jnameT = jnameT & ","
                jnameT = jnameT & Trim(Teach(j).strName)
            End If
            ' Example: an excess of 1 with 4 elective slots is flagged but stored as -3.
            setTeach(1, j) = setTeach(1, j) - s
            setTeach(0, j) = j ' setTeachの番号保持用
        Next j
        If cnt > 0 Then
            e = 1
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業の多すぎる先生がいます。（" & jnameT & "）" _
                & vbCrLf & "[設定と表示]-[授業の確認]-[先生別授業確認]で授業時数をチェックしてください" & vbCrLf
            ' The handler is called directly, with the mdi2020 instance as sender, once for all
            ' flagged teachers.
            mdi2020.Instance.menuTJyugyo_Click(mdi2020.Instance, New System.EventArgs())
        End If

        For j = 1 To gintClass
            ' Only whether fCJcheck's result is positive is used; its ByRef outputs are
            ' overwritten for each class.
            If fCJcheck(j, jC, s, ss1, ss) > 0 Then
                flagC = 1
                If jnameC <> "" Then jnameC = jnameC & ","
                jnameC = jnameC & Trim(Class_Renamed(j).strName)
            End If
        Next j
        If flagC > 0 Then
            e = 1
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業の多すぎるクラスがあります。（" & jnameC & "）" _
                & vbCrLf & "[設定と表示]-[授業の確認]-[クラス別授業確認]で授業時数をチェックしてください" & vbCrLf
            mdi2020.Instance.menuCJyugyo_Click(mdi2020.Instance, New System.EventArgs())
        End If
        For j = 1 To gintRoom
            If fRJcheck(j, jC, s, ss1, ss3) > 0 Then
                flagR = 1
                ' jnameR starts as Nothing, which VB compares equal to an empty string, so the
                ' first room name gets no leading comma.
                If jnameR <> "" Then jnameR = jnameR & ","
                jnameR = jnameR & Trim(Room(j).strName)
            End If
        Next j
        If flagR > 0 Then
            e = 1
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業の多すぎる教室があります。（" & jnameR & "）" _
                & vbCrLf & "[設定と表示]-[教室]で該当の教室を開き、[教室の詳細設定]で同時収容数をチェックしてください" _
                & vbCrLf & "[設定と表示]-[授業の確認]-[教室別授業確認]で授業時数をチェックしてください" & vbCrLf & vbCrLf
            mdi2020.Instance.menuRJyugyo_Click(mdi2020.Instance, New System.EventArgs())
        End If
        fChkART = e
    End Function
    ''' <summary>
    ''' Tests day iD, period iH for teacher TT. Failures jump to Errup at once: 52 teacher mask, 53
    ''' or 54 mask on the slot's first lesson, 51 global mask, 10, 32 or 35. Otherwise the result is
    ''' 0, 22 when the slot already holds a lesson, or 33 when the run limit is exceeded.
    ''' </summary>
    Public Function fChkTeacher(ByRef TT As Integer, ByRef iD As Integer, ByRef iH As Integer) As Integer
        Dim j, cnt, jgn, s, cnt1, errNUM, cntT, x As Integer
        Dim intSC(100), intSC2(100) As Integer

        errNUM = 0
        'MASK指定か
        If gintTeachMASK > 0 AndAlso Teach(TT).optMASK > 0 Then
            errNUM = 52
            GoTo Errup
        End If
        ' fintMSKCls and fintMSKLsn receive the number, code and Jnum of the slot's first entry; a
        ' result of 1 stops the check.
        If InTeach2020(TT).DDHH(iD)(iH).intNum(0) > 0 Then
            If fintMSKCls(InTeach2020(TT).DDHH(iD)(iH).intNum(1), InTeach2020(TT).DDHH(iD)(iH).intHOPT(1), InTeach2020(TT).DDHH(iD)(iH).intJnum(1)) = 1 Then
                errNUM = 53
                GoTo Errup
            End If
            If fintMSKLsn(InTeach2020(TT).DDHH(iD)(iH).intNum(1), InTeach2020(TT).DDHH(iD)(iH).intHOPT(1), InTeach2020(TT).DDHH(iD)(iH).intJnum(1)) = 1 Then
                errNUM = 54
                GoTo Errup
            End If
        End If

        Dim strFLG1 As Integer
        Dim strFLG2 As Integer = 0
        Dim strFLG3 As Integer
        Dim iRen, cntA, ss, ss1, aS2 As Integer
        Dim iB1, iB2, i1, JS, iG, JS1, iP As Integer
        Dim LCNT(), LCNT2(,) As Integer
        Dim TTer() As Integer

        ReDim LCNT(100), LCNT2(gintDay, gintHour)
        ReDim TTer(100)
        errNUM = 0 : strFLG1 = 0 : cntA = 0 : iRen = 0 : cnt = 0 : ss = 0 : cnt1 = 0 : j = 0
        aS2 = 0 : strFLG2 = -99 : strFLG3 = 0

        '禁止科目
        If gintMASK.iNM(0, 0) > 0 And gintMASK.iNM(iD, iH) > 0 And iD > 0 And iH > 0 Then
            errNUM = 51
            GoTo Errup
        End If
        If errNUM > 0 Then GoTo Errup

        ' iRen is the length of the lesson being placed, fixed at 1; iH to iH+iRen-1 is the target
        ' run that the later scans use.
        iRen = 1 : cntA = iH
        ' A teacher code above 89 at the target ends the check with 10; an occupied target only
        ' records 22 and continues.
        If Teach(TT).iOPT.iNM(iD, cntA) > 89 Then
            errNUM = STATE_SET_SONOTA '10
            GoTo Errup
        ElseIf InTeach2020(TT).DDHH(iD)(cntA).intNum(0) >= 1 Then
            errNUM = STATE_SET_JYUGYO '22
        End If

        ss = Teach(TT).optMAX
        If ss <= 0 Then ss = gintOPTMAX

        '1日の最大授業時限数チェック 
        If Teach(TT).strZoku5 <> "非常勤" And ss > 0 Then
            s = 0 : ss1 = 0
            For i1 = 1 To gintHour
                ' Counts occupied periods of day iD outside the target run whose lesson has
                ' intNOCount 0.
                If InTeach2020(TT).DDHH(iD)(i1).intNum(0) > 0 And Not (i1 >= iH And i1 <= iH + iRen - 1) Then
                    ' Codes below ST_JYUYG look up the regular lesson's CRLT(0).intL; electives
                    ' take the intL of the member whose teacher is TT.
                    If InTeach2020(TT).DDHH(iD)(i1).intHOPT(1) < ST_JYUYG Then
                        j = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                        jgn = JUGYO(j).CRLT(0).intL
                    Else '38 40 42
                        JS = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                        For iG = 1 To Sentaku(JS).intCRLTMAX
                            If Sentaku(JS).CRLT(iG).intT = TT Then
                                jgn = Sentaku(JS).CRLT(iG).intL : Exit For
                            End If
                        Next iG
                    End If
                    If Lesson(jgn).intNOCount = 0 Then
                        s = s + 1 : ss1 = ss1 + 1
                    End If
                ElseIf InTeach2020(TT).DDHH(iD)(i1).intNum(0) > 0 And (i1 >= iH And i1 <= iH + iRen - 1) Then
                    j = 1 : j = j + 1
                End If
            Next i1
            ' Example: a maximum of 5 and five other counted periods give 5 + 1 > 5. errNUM is 0
            ' or 22 here: 0 falls through to ErrSet6 and returns 32, while 22 reaches Case Else
            ' and skips it.
            If s + iRen > ss Then
                If errNUM <= ERR_JIKANOVER Then
                    Select Case errNUM
                        Case STATE_TEACH_JIKAMAX '25
                        Case STATE_TEACH_JIKAMIN1 '26
                        Case STATE_TEACH_JIKAMIN2 '27
                        Case STATE_TEACH_JIKAMIN3 '28
                        Case STATE_TEACH_JIKANMAX '29
                        Case STATE_NOTSET_SONZAI ' 0
                        Case ERR_JIKANOVER
                        Case Else
                            GoTo skp1
                    End Select
                ElseIf errNUM = NOTSET_SENTAKUF Then
                ElseIf errNUM = NOTGAKKYUUSEN Then
                ElseIf errNUM = STATE_SET_TOKU_KYOLO Then '62
                Else
                    GoTo skp1
                End If
ErrSet6:
                errNUM = ERR_JIKANOVER_DAY '32
                GoTo Errup
            End If
skp1:
        End If

        ' cnt is the run limit, taken from optRENs or else gintOPTREN. cntT is non-zero only when
        ' both the global and the teacher break options are set; at zero, the lunch break ends a
        ' run.
        If Teach(TT).optRENs > 0 Then
            cnt = Teach(TT).optRENs
        Else
            cnt = gintOPTREN
        End If
        cntT = gintOPTRENBRK * Teach(TT).optRENBRK
        '「授業連」数チェック 
        If Teach(TT).optRENZOK = 0 And cnt > 0 Then
            ' With gintOBIFLG not positive, the run stays within day iD. The scan goes back from
            ' iH, then forward from past the target, adding 1 per adjacent intNOCount-0 lesson and
            ' iRen for the target. It stops at a gap, a lesson with non-zero intNOCount, or the
            ' break.
            If gintOBIFLG <= 0 Then
                s = 0
                iB1 = iH : iB2 = iH + iRen - 1
                '開始時限迄
                If iH > 1 Then
                    For i1 = iH To 1 Step -1
                        ' The break lies after period gintHiruyasumi: going back, reaching that
                        ' period stops the scan, and going forward, reaching the next one does.
                        ' With gintHiruyasumi 4, periods 4 and 5 never join one run.
                        If i1 <> iH And i1 = gintHiruyasumi And cntT = 0 Then Exit For
                        ' The target period is always entered, even when empty, so that it adds
                        ' iRen.
                        If InTeach2020(TT).DDHH(iD)(i1).intNum(0) > 0 Or i1 = iH Then
                            If InTeach2020(TT).DDHH(iD)(i1).intHOPT(1) < ST_JYUYG Then
                                j = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                                jgn = JUGYO(j).CRLT(0).intL
                            Else '38 40 42
                                JS = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                                For iG = 1 To Sentaku(JS).intCRLTMAX
                                    If Sentaku(JS).CRLT(iG).intT = TT Then
                                        jgn = Sentaku(JS).CRLT(iG).intL : Exit For
                                    End If
                                Next iG
                            End If
                            If Lesson(jgn).intNOCount = 0 Then
                                If i1 = iH Then
                                    s = s + iRen
                                Else
                                    s = s + 1
                                End If
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                        iB1 = i1
                    Next i1
                End If
                ' With iH = 1 the backward loop is skipped, so s is set to 1 for the target
                ' itself.
                If iH = 1 And s = 0 Then s = 1

                If iH + iRen <= gintHour Then
                    For i1 = iH + iRen To gintHour
                        If i1 <> iH And i1 = gintHiruyasumi + 1 And cntT = 0 Then Exit For
                        If InTeach2020(TT).DDHH(iD)(i1).intNum(0) > 0 Then
                            If InTeach2020(TT).DDHH(iD)(i1).intHOPT(1) < ST_JYUYG Then
                                j = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                                jgn = JUGYO(j).CRLT(0).intL
                            Else '38 40 42
                                JS = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                                For iG = 1 To Sentaku(JS).intCRLTMAX
                                    If Sentaku(JS).CRLT(iG).intT = TT Then
                                        jgn = Sentaku(JS).CRLT(iG).intL : Exit For
                                    End If
                                Next iG
                            End If
                            If Lesson(jgn).intNOCount = 0 Then
                                s = s + 1
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                        iB2 = i1
                    Next i1
                End If

                ' Example: a limit of 3, lessons at periods 2 and 3, the target at 4 and a lesson
                ' at 5 give s = 2 + 1 + 1 = 4 > 3, so 33 replaces 0 or 22.
                If s > cnt And cnt > 0 Then
                    errNUM = STATE_SET_RENGYO '33
                End If
            Else '時限目移動の場合
                '開始時限迄
                iB1 = iH : iB2 = iD
                ' With gintOBIFLG positive, the run may cross days. s starts at iRen, and each
                ' direction moves up to cnt - iRen + 1 cells, wrapping from the last period to
                ' period 1 of the next day and from the last day to day 1.
                s = iRen
                iB2 = iH + iRen - 1
                iG = iD : JS = iH
                ' This bound is just enough to exceed the limit from one side: a limit of 3 with
                ' iRen 1 allows 3 cells, which can bring s to 4.
                For i1 = 1 To cnt - iRen + 1
                    JS = JS + 1
                    If JS > gintHour Then
                        JS = 1
                        iG = iG + 1 : If iG > gintDay Then iG = 1
                    End If
                    GoTo skipEND_ICH
skipREP_ICH:
                    JS = JS + 1
                    If JS > gintHour Then
                        JS = 1
                        iG = iG + 1 : If iG > gintDay Then iG = 1
                    End If
skipEND_ICH:
                    ' Cells whose gintKihon code is 0, 17 or 57 are passed over by advancing
                    ' again; they use up no step and do not break the run.
                    If gintKihon.iNM(iG, JS) = sBLK_ Or gintKihon.iNM(iG, JS) = sKYUJITU_ Or gintKihon.iNM(iG, JS) = sTOKU_Sys_ Then GoTo skipREP_ICH
                    If InTeach2020(TT).DDHH(iG)(JS).intNum(0) > 0 Or (JS = iH And iG = iD) Then
                        If InTeach2020(TT).DDHH(iG)(JS).intHOPT(1) < ST_JYUYG Then
                            j = InTeach2020(TT).DDHH(iG)(JS).intNum(1)
                            jgn = JUGYO(j).CRLT(0).intL
                        Else '38 40 42
                            JS1 = InTeach2020(TT).DDHH(iG)(JS).intNum(1)
                            For iP = 1 To Sentaku(JS1).intCRLTMAX
                                If Sentaku(JS1).CRLT(iP).intT = TT Then
                                    jgn = Sentaku(JS1).CRLT(iP).intL : Exit For
                                End If
                            Next iP
                        End If
                        If Lesson(jgn).intNOCount = 0 Then
                            If JS = iH And iG = iD Then
                                ' When errNUM is 62, the target adds 1 only if TenaLEVEL exceeds
                                ' TENAOSI_1 or its first intKnum equals x, and any other counted
                                ' cell ends the scan; otherwise the target adds iRen and other
                                ' cells add 1.
                                If errNUM = STATE_SET_TOKU_KYOLO Then '62
                                    If TenaLEVEL > TENAOSI_1 Then
                                        s = s + 1
                                    ElseIf InTeach2020(TT).DDHH(iG)(JS).intKnum(1) = x Then
                                        s = s + 1
                                    Else
                                        Exit For
                                    End If
                                Else
                                    s = s + iRen
                                End If
                            Else
                                If errNUM <> STATE_SET_TOKU_KYOLO Then '62
                                    s = s + 1
                                Else
                                    Exit For
                                End If
                            End If
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                    iB1 = JS : iB2 = iG
                Next i1
                ' The backward scan restarts from the target and adds to the same s, so the whole
                ' run is counted across both directions.
                JS = iH : iG = iD

                For i1 = 1 To cnt - iRen + 1
                    JS = JS - 1
                    If JS < 1 Then
                        JS = gintHour
                        iG = iG - 1 : If iG < 1 Then iG = gintDay
                    End If
                    GoTo skipEND_ICH2
skipREP_ICH2:
                    JS = JS - 1
                    If JS < 1 Then
                        JS = gintHour
                        iG = iG - 1 : If iG < 1 Then iG = gintDay
                    End If
skipEND_ICH2:
                    If gintKihon.iNM(iG, JS) = sBLK_ Or gintKihon.iNM(iG, JS) = sKYUJITU_ Or gintKihon.iNM(iG, JS) = sTOKU_Sys_ Then GoTo skipREP_ICH2

                    If InTeach2020(TT).DDHH(iG)(JS).intNum(0) > 0 Or (JS = iH And iG = iD) Then
                        If InTeach2020(TT).DDHH(iG)(JS).intHOPT(1) < ST_JYUYG Then
                            j = InTeach2020(TT).DDHH(iG)(JS).intNum(1)
                            jgn = JUGYO(j).CRLT(0).intL
                        Else '38 40 42
                            JS1 = InTeach2020(TT).DDHH(iG)(JS).intNum(1)
                            For iP = 1 To Sentaku(JS1).intCRLTMAX
                                If Sentaku(JS1).CRLT(iP).intT = TT Then
                                    jgn = Sentaku(JS1).CRLT(iP).intL : Exit For
                                End If
                            Next iP
                        End If
                        If Lesson(jgn).intNOCount = 0 Then
                            If JS = iH And iG = iD Then
                                If errNUM = STATE_SET_TOKU_KYOLO Then '62
                                    If TenaLEVEL > TENAOSI_1 Then
                                        s = s + 1
                                    ElseIf InTeach2020(TT).DDHH(iG)(JS).intKnum(1) = x Then
                                        s = s + 1
                                    Else
                                        Exit For
                                    End If
                                Else
                                    s = s + iRen
                                End If
                            Else
                                If errNUM <> STATE_SET_TOKU_KYOLO Then '62
                                    s = s + 1
                                Else
                                    Exit For
                                End If
                            End If
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                    iB2 = JS : iB1 = iG
                Next i1

                If s > cnt And cnt > 0 Then
                    errNUM = STATE_SET_RENGYO '33
                End If
            End If

SKIP_KYORI:
        End If


        Dim ss10, ss11 As Integer
        '1日の授業が1時限のみの禁止 
        If gintOPT1JKN > 0 And Teach(TT).opt1JKN = 0 Or Teach(TT).optNJKN > 0 Then

            s = 0
            ss10 = 0
            For i1 = 1 To gintHour
                ' Looks at every period of day iD except the target: s counts empty periods and
                ' lessons with intNOCount 1, and aS2 counts those that fall in the morning.
                If i1 <> iH Then
                    If InTeach2020(TT).DDHH(iD)(i1).intNum(0) = 0 Then
                        '授業なし
                        If Teach(TT).iOPT.iNM(iD, i1) >= 89 And gintOPT1JKI <> 1 Then
                        ElseIf Teach(TT).opt1JKin = 1 Then
                        Else
                            ' An empty period counts unless the teacher's code there is 89 or more
                            ' while gintOPT1JKI is not 1, or the teacher's opt1JKin is 1.
                            s = s + 1 : ss10 = ss10 + 1
                            ' Morning means up to period gintHiruyasumi, or up to period 4 when no
                            ' break period is set.
                            If i1 <= gintHiruyasumi Or (i1 <= 4 And gintHiruyasumi <= 0) Then
                                aS2 = aS2 + 1
                            End If
                        End If
                    Else
                        If InTeach2020(TT).DDHH(iD)(i1).intHOPT(1) < ST_JYUYG Then
                            j = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                            jgn = JUGYO(j).CRLT(0).intL
                        Else
                            JS = InTeach2020(TT).DDHH(iD)(i1).intNum(1)
                            For iG = 1 To Sentaku(JS).intCRLTMAX
                                If Sentaku(JS).CRLT(iG).intT = TT Then
                                    jgn = Sentaku(JS).CRLT(iG).intL : Exit For
                                End If
                            Next iG
                        End If
                        ' Lessons with intNOCount 1 count like empty periods; other occupied
                        ' periods do not.
                        If Lesson(jgn).intNOCount = 1 Then
                            s = s + 1 : ss11 = ss11 + 1
                            If i1 <= gintHiruyasumi Or (i1 <= 4 And gintHiruyasumi <= 0) Then
                                aS2 = aS2 + 1
                            End If
                        End If
                    End If
                End If
            Next i1
            ' The global limit applies only when the teacher has no optNJKN; otherwise the
            ' teacher's value is used.
            If gintOPT1JKN > 0 And Teach(TT).opt1JKN = 0 And Teach(TT).optNJKN <= 0 Then '1日1時限禁
                ' s <= limit - 1 means fewer than the limit: a limit of 2 with s at 1 gives 35.
                ' errNUM can only be 0, 22 or 33 here, and all three are listed.
                If s <= gintOPT1JKN - 1 And (errNUM = STATE_NOTSET_SONZAI Or errNUM = STATE_SET_SONOTA Or errNUM = STATE_SET_JYUGYO Or errNUM = STATE_SET_RENGYO) Then
                    errNUM = STATE_NTEACH_JIKATSUKIN '35
                    GoTo Errup
                End If
            ElseIf Teach(TT).optNJKN > 0 Then '1日の指定時限まで連続禁
                If s <= Teach(TT).optNJKN - 1 And (errNUM = STATE_NOTSET_SONZAI Or errNUM = STATE_SET_SONOTA Or errNUM = STATE_SET_JYUGYO Or errNUM = STATE_SET_RENGYO) Then
                    errNUM = STATE_NTEACH_JIKATSUKIN '35
                    GoTo Errup
                End If

            End If

            ' aS2 starts at 0 and gains one for each counted morning period. With the morning
            ' option, at least one of them must fall before the break.
            If (gintOPTGOZEN > 0 Or Teach(TT).optGOZEN > 0) AndAlso aS2 = 0 Then
                errNUM = STATE_NTEACH_JIKATSUKIN '35
                GoTo Errup
            End If
        End If
' Every early exit lands here, and errNUM is returned unchanged.
Errup:
        fChkTeacher = errNUM
    End Function

End Module

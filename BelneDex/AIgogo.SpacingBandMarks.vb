' Spreads "buffer" marks across a day-by-hour availability grid (sTenaARI.iNM) around every slot
' where the proposed lesson, or a lesson sharing its course and class, is already placed. Placed
' slots get the value 62. Up to gintOBIFLG usable slots on each side get 34 if they still hold 0.
' Blocked, holiday and special slots in gintKihon are skipped, and the cursors wrap across hours
' and days. gintNIDOBI selects between two marking strategies, and both end in a common exit that
' counts the cells still 0. The caller's grid is changed in place through ByRef.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module AIgogo

    '―――――――――――――――――――――
    '  〓．予備の授業を配置できるかをチェックする。
    '―――――――――――――――――――――
    Function fChkObi(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As Define.tbl1416) As Integer
        ' Any runtime error, such as an out-of-range index into JUGYO, Sentaku, Lesson or the
        ' grid, is ignored and execution resumes at the next statement, so a failed step leaves
        ' the grid partly marked rather than stopping the count.
        On Error Resume Next
        ' jDnum/jHnum is the forward cursor and iDnum/iHnum the backward cursor; both start at a
        ' placed slot and are moved one usable slot per k step.
        Dim j, k, jL, ChkLEN, iNUM, iSNUM, iSelNUM, iJNUM, iKNUM, iDnum, iHnum, jDnum, jHnum As Integer
        Dim iLNUM, iCNUM, k1, k2 As Integer
        Dim iOBIcnt As Integer
        Dim RC As Integer

        ' iLNUM and iCNUM hold the course and class being matched in Step2. iOBIcnt is the number
        ' of buffer steps withheld from the first strategy.
        iLNUM = 0
        iCNUM = 0
        iOBIcnt = 0
        ' When no buffer is requested, nothing is marked and the function only counts the cells
        ' already at 0.
        If gintOBIFLG <= 0 Then GoTo ChkObi_Exit             '予備時間をどれだけ入れるか
        ' When gintNIDOBI is positive, the first strategy below runs: it only looks at the
        ' proposal's own lesson. Otherwise Step2 marks around every placed lesson of the same
        ' course and class.
        If gintNIDOBI <= 0 Then GoTo ChkObi_Step2

        '■■■　予備時間２日またがせる設定なら。
        If TenaTEIAN.intSJ = 1 Then

            ' intSJ = 1 means intNum indexes JUGYO; any other value means it indexes Sentaku.
            iNUM = TenaTEIAN.intNum                       '該当番号
            iJNUM = TenaTEIAN.intJnum            '授業(0),行事(1・2)
            iKNUM = TenaTEIAN.intKnum            '0 講座、1 全学年行事、2 行事
            ChkLEN = TenaTEIAN.intLEN                     '実施時間数

            '予備時間に必要な最大の数をあらかじめ決める。
            '講座が複数時間の場合、２コマ目からは予備時間を１でよい条件を作る。
            If Lesson(JUGYO(iNUM).CRLT(0).intL).int2PerDay = 1 Then
                ' The "/" yields a Double and CInt rounds halves to even. For gintOBIFLG = 4,
                ' (4+1)/2 = 2.5 becomes 2, so the loop below runs 4 - 2 = 2 steps. For gintOBIFLG
                ' = 3, 2.0 becomes 2, giving 1 step. For gintOBIFLG = 1 or 2 it gives 1 or 2 (1.5
                ' rounds to 2), so no buffer steps run.
                iOBIcnt = CInt((gintOBIFLG + 1) / 2)
            Else
                iOBIcnt = 0
            End If

            ' Entries 1..numMAX are the lesson's individual occurrences; an occurrence with a day
            ' or hour of 0 has not been placed and is skipped.
            If JUGYO(iNUM).numMAX >= 1 Then
                For j = 1 To JUGYO(iNUM).numMAX
                    ' Occurrences whose intJnum equals the proposal's are excluded, so the
                    ' proposal does not mark buffers around itself.
                    If JUGYO(iNUM).intJnum(j) <> iJNUM And JUGYO(iNUM).intDnum(j) > 0 And JUGYO(iNUM).intHnum(j) > 0 Then
                        jDnum = JUGYO(iNUM).intDnum(j)           '日
                        iDnum = jDnum
                        jHnum = JUGYO(iNUM).intHnum(j)           '時
                        iHnum = jHnum
                        ' The placed slot is set to 62 unconditionally, so it overwrites any 34
                        ' left by a neighbouring occurrence processed earlier.
                        sTenaARI.iNM(jDnum, jHnum) = 62
                        ' Each k step advances the forward cursor and retreats the backward cursor
                        ' by one usable slot. For example, with gintHour = 6 and a lesson at day 2
                        ' hour 5, two steps mark day 2 hour 6 and day 3 hour 1 forward, and hours
                        ' 4 and 3 backward.
                        For k = 1 To gintOBIFLG - iOBIcnt
                            jHnum = jHnum + 1
                            ' Past the last hour the cursor moves to hour 1 of the next day, and
                            ' past gintDay it wraps back to day 1, so buffers can cross day and
                            ' week boundaries.
                            If jHnum > gintHour Then
                                jHnum = 1 : jDnum = jDnum + 1
                                If jDnum > gintDay Then jDnum = 1
                            End If
                            ' Slots that the base timetable marks as blocked, holiday or special
                            ' do not count as buffer slots; the cursor keeps moving until it
                            ' reaches one that is not.
                            While gintKihon.iNM(jDnum, jHnum) = sBLK_ Or gintKihon.iNM(jDnum, jHnum) = sKYUJITU_ Or gintKihon.iNM(jDnum, jHnum) = sTOKU_Sys_
                                jHnum = jHnum + 1
                                If jHnum > gintHour Then
                                    jHnum = 1 : jDnum = jDnum + 1
                                    If jDnum > gintDay Then jDnum = 1
                                End If
                            End While
                            ' Only empty cells receive 34, so slots already holding 62 or any
                            ' other nonzero value keep it.
                            If sTenaARI.iNM(jDnum, jHnum) = 0 Then sTenaARI.iNM(jDnum, jHnum) = 34

                            ' The backward walk mirrors the forward one: below hour 1 it goes to
                            ' the last hour of the previous day, and below day 1 it wraps to
                            ' gintDay.
                            iHnum = iHnum - 1
                            If iHnum < 1 Then
                                iHnum = gintHour : iDnum = iDnum - 1
                                If iDnum < 1 Then iDnum = gintDay
                            End If
                            While gintKihon.iNM(iDnum, iHnum) = sBLK_ Or gintKihon.iNM(iDnum, iHnum) = sKYUJITU_ Or gintKihon.iNM(iDnum, iHnum) = sTOKU_Sys_
                                iHnum = iHnum - 1
                                If iHnum < 1 Then
                                    iHnum = gintHour : iDnum = iDnum - 1
                                    If iDnum < 1 Then iDnum = gintDay
                                End If
                            End While
                            If sTenaARI.iNM(iDnum, iHnum) = 0 Then sTenaARI.iNM(iDnum, iHnum) = 34
                        Next
                    End If
                Next
            End If

        Else

            iSNUM = TenaTEIAN.intNum
            iJNUM = TenaTEIAN.intJnum
            iKNUM = TenaTEIAN.intKnum
            ChkLEN = TenaTEIAN.intLEN
            ' For a Sentaku proposal the reduction applies only if every linked course in
            ' CRLT(1..intCRLTMAX) allows two per day. A single course with int2PerDay = 0 restores
            ' the full gintOBIFLG steps.
            iOBIcnt = CInt((gintOBIFLG + 1) / 2)
            For j = 1 To Sentaku(iSNUM).intCRLTMAX
                If Lesson(Sentaku(iSNUM).CRLT(j).intL).int2PerDay = 0 Then iOBIcnt = 0
            Next

            If Sentaku(iSNUM).numMAX >= 1 Then
                For j = 1 To Sentaku(iSNUM).numMAX
                    ' Same per-occurrence rule as the JUGYO branch: the occurrence must be placed
                    ' and must not be the proposal's own intJnum.
                    If Sentaku(iSNUM).intJnum(j) <> iJNUM And Sentaku(iSNUM).intDnum(j) > 0 And Sentaku(iSNUM).intHnum(j) > 0 Then
                        jDnum = Sentaku(iSNUM).intDnum(j)
                        iDnum = jDnum
                        jHnum = Sentaku(iSNUM).intHnum(j)
                        iHnum = jHnum
                        sTenaARI.iNM(jDnum, jHnum) = 62
                        For k = 1 To gintOBIFLG - iOBIcnt
                            jHnum = jHnum + 1
                            If jHnum > gintHour Then
                                jHnum = 1 : jDnum = jDnum + 1
                                If jDnum > gintDay Then jDnum = 1
                            End If
                            While gintKihon.iNM(jDnum, jHnum) = sBLK_ Or gintKihon.iNM(jDnum, jHnum) = sKYUJITU_ Or gintKihon.iNM(jDnum, jHnum) = sTOKU_Sys_
                                jHnum = jHnum + 1
                                If jHnum > gintHour Then
                                    jHnum = 1 : jDnum = jDnum + 1
                                    If jDnum > gintDay Then jDnum = 1
                                End If
                            End While
                            If sTenaARI.iNM(jDnum, jHnum) = 0 Then sTenaARI.iNM(jDnum, jHnum) = 34

                            iHnum = iHnum - 1
                            If iHnum < 1 Then
                                iHnum = gintHour : iDnum = iDnum - 1
                                If iDnum < 1 Then iDnum = gintDay
                            End If
                            While gintKihon.iNM(iDnum, iHnum) = sBLK_ Or gintKihon.iNM(iDnum, iHnum) = sKYUJITU_ Or gintKihon.iNM(iDnum, iHnum) = sTOKU_Sys_
                                iHnum = iHnum - 1
                                If iHnum < 1 Then
                                    iHnum = gintHour : iDnum = iDnum - 1
                                    If iDnum < 1 Then iDnum = gintDay
                                End If
                            End While
                            If sTenaARI.iNM(iDnum, iHnum) = 0 Then sTenaARI.iNM(iDnum, iHnum) = 34
                        Next
                    End If
                Next
            End If

        End If
        ' The first strategy skips Step2 entirely and goes straight to the counting.
        GoTo ChkObi_Exit

' In Step2 every buffer walk uses the full gintOBIFLG steps; there is no two-per-day reduction
' here.
ChkObi_Step2:
        '既に配置した授業の前後に配置
        If TenaTEIAN.intSJ = 1 Then

            iNUM = TenaTEIAN.intNum
            iSNUM = TenaTEIAN.intNum
            ' The course and class come from entry 0 of the proposal's CRLT, and every JUGYO whose
            ' entry 0 matches both is treated as the same course.
            iLNUM = JUGYO(iNUM).CRLT(0).intL
            iCNUM = JUGYO(iNUM).CRLT(0).intC
            iJNUM = TenaTEIAN.intJnum
            iKNUM = TenaTEIAN.intKnum
            ChkLEN = TenaTEIAN.intLEN

            ' iNUM is reused as the loop index here, so its value taken from the proposal above is
            ' no longer used after this point.
            For iNUM = 0 To gintJyugyo
                If JUGYO(iNUM).numMAX >= 1 And iLNUM = JUGYO(iNUM).CRLT(0).intL And iCNUM = JUGYO(iNUM).CRLT(0).intC Then
                    '同じ講座を履修する授業（１つ）を見つける。
                    For j = 1 To JUGYO(iNUM).numMAX
                        If JUGYO(iNUM).intDnum(j) > 0 And JUGYO(iNUM).intHnum(j) > 0 Then
                            ' Only the proposal itself is excluded, and only when both the lesson
                            ' index and the occurrence's intJnum match. Every other matching
                            ' lesson gets buffers around all of its placed occurrences.
                            If iNUM <> TenaTEIAN.intNum Or (iNUM = TenaTEIAN.intNum And _
JUGYO(iNUM).intJnum(j) <> iJNUM) Then
                                jDnum = JUGYO(iNUM).intDnum(j)
                                iDnum = jDnum
                                jHnum = JUGYO(iNUM).intHnum(j)
                                iHnum = jHnum

                                sTenaARI.iNM(jDnum, jHnum) = 62
                                ' Each of the gintOBIFLG steps marks one usable slot after and one
                                ' before the occurrence, exactly as in the first strategy.
                                For k = 1 To gintOBIFLG
                                    jHnum = jHnum + 1
                                    If jHnum > gintHour Then
                                        jHnum = 1 : jDnum = jDnum + 1
                                        If jDnum > gintDay Then jDnum = 1
                                    End If
                                    While gintKihon.iNM(jDnum, jHnum) = sBLK_ Or _
                                    gintKihon.iNM(jDnum, jHnum) = sKYUJITU_ Or gintKihon.iNM(jDnum, jHnum) = sTOKU_Sys_
                                        jHnum = jHnum + 1
                                        If jHnum > gintHour Then
                                            jHnum = 1 : jDnum = jDnum + 1
                                            If jDnum > gintDay Then jDnum = 1
                                        End If
                                    End While
                                    If sTenaARI.iNM(jDnum, jHnum) = 0 Then _
                                                sTenaARI.iNM(jDnum, jHnum) = 34

                                    iHnum = iHnum - 1
                                    If iHnum < 1 Then
                                        iHnum = gintHour : iDnum = iDnum - 1
                                        If iDnum < 1 Then iDnum = gintDay
                                    End If
                                    While gintKihon.iNM(iDnum, iHnum) = sBLK_ Or gintKihon.iNM(iDnum, iHnum) = sKYUJITU_ Or _
                                    gintKihon.iNM(iDnum, iHnum) = sTOKU_Sys_
                                        iHnum = iHnum - 1
                                        If iHnum < 1 Then
                                            iHnum = gintHour : iDnum = iDnum - 1
                                            If iDnum < 1 Then iDnum = gintDay
                                        End If
                                    End While
                                    If sTenaARI.iNM(iDnum, iHnum) = 0 Then _
                                            sTenaARI.iNM(iDnum, iHnum) = 34
                                Next
                            End If
                        End If
                    Next
                End If
            Next

            '複数のクラスに跨っている場合への対応である。

            For iSNUM = 0 To gintSJyugyo
                ' k1 and k2 are reset for each Sentaku entry and record whether any linked pair
                ' has the class and whether any has the course.
                k1 = 0
                k2 = 0
                For j = 0 To Sentaku(iSNUM).intCRLTMAX

                    ' The two checks are independent, so the class and the course may be found in
                    ' different CRLT entries of the same Sentaku. The scan starts at index 0,
                    ' unlike the loops over CRLT elsewhere, which start at 1.
                    If Sentaku(iSNUM).CRLT(j).intC = iCNUM Then k1 = 1
                    If Sentaku(iSNUM).CRLT(j).intL = iLNUM Then k2 = 1

                Next

                ' There is no self-exclusion here because the proposal is a JUGYO entry, so every
                ' placed occurrence of a matching Sentaku is buffered.
                If Sentaku(iSNUM).numMAX >= 1 And k1 = 1 And k2 = 1 Then
                    For j = 1 To Sentaku(iSNUM).numMAX
                        'あくまで同じ講座
                        If Sentaku(iSNUM).intDnum(j) > 0 And Sentaku(iSNUM).intHnum(j) > 0 Then
                            jDnum = Sentaku(iSNUM).intDnum(j)
                            iDnum = jDnum
                            jHnum = Sentaku(iSNUM).intHnum(j)
                            iHnum = jHnum
                            sTenaARI.iNM(jDnum, jHnum) = 62
                            For k = 1 To gintOBIFLG
                                jHnum = jHnum + 1
                                If jHnum > gintHour Then
                                    jHnum = 1 : jDnum = jDnum + 1
                                    If jDnum > gintDay Then jDnum = 1
                                End If
                                While gintKihon.iNM(jDnum, jHnum) = sBLK_ Or _
                                gintKihon.iNM(jDnum, jHnum) = sKYUJITU_ Or gintKihon.iNM(jDnum, jHnum) = sTOKU_Sys_
                                    jHnum = jHnum + 1
                                    If jHnum > gintHour Then
                                        jHnum = 1 : jDnum = jDnum + 1
                                        If jDnum > gintDay Then jDnum = 1
                                    End If
                                End While
                                If sTenaARI.iNM(jDnum, jHnum) = 0 Then _
                                sTenaARI.iNM(jDnum, jHnum) = 34

                                iHnum = iHnum - 1
                                If iHnum < 1 Then
                                    iHnum = gintHour : iDnum = iDnum - 1
                                    If iDnum < 1 Then iDnum = gintDay
                                End If
                                While gintKihon.iNM(iDnum, iHnum) = sBLK_ Or gintKihon.iNM(iDnum, iHnum) = sKYUJITU_ Or _
                                gintKihon.iNM(iDnum, iHnum) = sTOKU_Sys_
                                    iHnum = iHnum - 1
                                    If iHnum < 1 Then
                                        iHnum = gintHour : iDnum = iDnum - 1
                                        If iDnum < 1 Then iDnum = gintDay
                                    End If
                                End While
                                If sTenaARI.iNM(iDnum, iHnum) = 0 Then _
                                        sTenaARI.iNM(iDnum, iHnum) = 34
                            Next
                        End If
                    Next
                End If
            Next

        Else

            ' For a Sentaku proposal, the matching below is repeated once for each of its linked
            ' course and class pairs, so a slot can be reached from several pairs; the 0-only
            ' check keeps repeated 34 marks from overwriting other values.
            iSelNUM = TenaTEIAN.intNum
            iJNUM = TenaTEIAN.intJnum
            iKNUM = TenaTEIAN.intKnum
            ChkLEN = TenaTEIAN.intLEN

            ' Linked pairs are read from index 1 through intCRLTMAX; entry 0 is not used for a
            ' Sentaku proposal.
            For jL = 1 To Sentaku(iSelNUM).intCRLTMAX
                iLNUM = Sentaku(iSelNUM).CRLT(jL).intL
                iCNUM = Sentaku(iSelNUM).CRLT(jL).intC

                For iNUM = 0 To gintJyugyo
                    ' JUGYO matches here are never the proposal itself, so all of their placed
                    ' occurrences are buffered without exclusion.
                    If JUGYO(iNUM).numMAX >= 1 And iLNUM = JUGYO(iNUM).CRLT(0).intL And iCNUM = JUGYO(iNUM).CRLT(0).intC Then
                        '同じ講座を履修する授業（１つ）を見つける。
                        For j = 1 To JUGYO(iNUM).numMAX
                            If JUGYO(iNUM).intDnum(j) > 0 And JUGYO(iNUM).intHnum(j) > 0 Then
                                jDnum = JUGYO(iNUM).intDnum(j)
                                iDnum = jDnum
                                jHnum = JUGYO(iNUM).intHnum(j)
                                iHnum = jHnum

                                sTenaARI.iNM(jDnum, jHnum) = 62
                                For k = 1 To gintOBIFLG
                                    jHnum = jHnum + 1
                                    If jHnum > gintHour Then
                                        jHnum = 1 : jDnum = jDnum + 1
                                        If jDnum > gintDay Then jDnum = 1
                                    End If
                                    While gintKihon.iNM(jDnum, jHnum) = sBLK_ Or _
                                    gintKihon.iNM(jDnum, jHnum) = sKYUJITU_ Or gintKihon.iNM(jDnum, jHnum) = sTOKU_Sys_
                                        jHnum = jHnum + 1
                                        If jHnum > gintHour Then
                                            jHnum = 1 : jDnum = jDnum + 1
                                            If jDnum > gintDay Then jDnum = 1
                                        End If
                                    End While
                                    If sTenaARI.iNM(jDnum, jHnum) = 0 Then _
                                                sTenaARI.iNM(jDnum, jHnum) = 34

                                    iHnum = iHnum - 1
                                    If iHnum < 1 Then
                                        iHnum = gintHour : iDnum = iDnum - 1
                                        If iDnum < 1 Then iDnum = gintDay
                                    End If
                                    While gintKihon.iNM(iDnum, iHnum) = sBLK_ Or gintKihon.iNM(iDnum, iHnum) = sKYUJITU_ Or _
                                    gintKihon.iNM(iDnum, iHnum) = sTOKU_Sys_
                                        iHnum = iHnum - 1
                                        If iHnum < 1 Then
                                            iHnum = gintHour : iDnum = iDnum - 1
                                            If iDnum < 1 Then iDnum = gintDay
                                        End If
                                    End While
                                    If sTenaARI.iNM(iDnum, iHnum) = 0 Then _
                                            sTenaARI.iNM(iDnum, iHnum) = 34
                                Next
                            End If
                        Next
                    End If
                Next

                '複数のクラスに跨っている場合への対応である。

                For iSNUM = 0 To gintSJyugyo
                    k1 = 0
                    k2 = 0
                    For j = 0 To Sentaku(iSNUM).intCRLTMAX

                        If Sentaku(iSNUM).CRLT(j).intC = iCNUM Then k1 = 1
                        If Sentaku(iSNUM).CRLT(j).intL = iLNUM Then k2 = 1

                    Next

                    If Sentaku(iSNUM).numMAX >= 1 And k1 = 1 And k2 = 1 Then
                        For j = 1 To Sentaku(iSNUM).numMAX
                            'あくまで同じ講座
                            If Sentaku(iSNUM).intDnum(j) > 0 And Sentaku(iSNUM).intHnum(j) > 0 Then
                                ' Here the self-exclusion applies to the Sentaku side: the
                                ' proposal's own occurrence (same index and same intJnum) gets no
                                ' marks, while its other occurrences do.
                                If iSNUM <> TenaTEIAN.intNum Or (iSNUM = TenaTEIAN.intNum And _
Sentaku(iSNUM).intJnum(j) <> iJNUM) Then
                                    jDnum = Sentaku(iSNUM).intDnum(j)
                                    iDnum = jDnum
                                    jHnum = Sentaku(iSNUM).intHnum(j)
                                    iHnum = jHnum
                                    sTenaARI.iNM(jDnum, jHnum) = 62
                                    For k = 1 To gintOBIFLG
                                        jHnum = jHnum + 1
                                        If jHnum > gintHour Then
                                            jHnum = 1 : jDnum = jDnum + 1
                                            If jDnum > gintDay Then jDnum = 1
                                        End If
                                        While gintKihon.iNM(jDnum, jHnum) = sBLK_ Or _
                                        gintKihon.iNM(jDnum, jHnum) = sKYUJITU_ Or gintKihon.iNM(jDnum, jHnum) = sTOKU_Sys_
                                            jHnum = jHnum + 1
                                            If jHnum > gintHour Then
                                                jHnum = 1 : jDnum = jDnum + 1
                                                If jDnum > gintDay Then jDnum = 1
                                            End If
                                        End While
                                        If sTenaARI.iNM(jDnum, jHnum) = 0 Then _
                                        sTenaARI.iNM(jDnum, jHnum) = 34

                                        iHnum = iHnum - 1
                                        If iHnum < 1 Then
                                            iHnum = gintHour : iDnum = iDnum - 1
                                            If iDnum < 1 Then iDnum = gintDay
                                        End If
                                        While gintKihon.iNM(iDnum, iHnum) = sBLK_ Or gintKihon.iNM(iDnum, iHnum) = sKYUJITU_ Or _
                                        gintKihon.iNM(iDnum, iHnum) = sTOKU_Sys_
                                            iHnum = iHnum - 1
                                            If iHnum < 1 Then
                                                iHnum = gintHour : iDnum = iDnum - 1
                                                If iDnum < 1 Then iDnum = gintDay
                                            End If
                                        End While
                                        If sTenaARI.iNM(iDnum, iHnum) = 0 Then _
                                                sTenaARI.iNM(iDnum, iHnum) = 34
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            Next

        End If

ChkObi_Exit:

        ' The count covers the whole gintDay by gintHour grid, including cells that held 0 before
        ' this call and were not reached by any walk.
        RC = 0
        For jDnum = 1 To gintDay
            For jHnum = 1 To gintHour
                ' Cells holding 62, 34 or any other nonzero value are not counted.
                If sTenaARI.iNM(jDnum, jHnum) = 0 Then RC = RC + 1
            Next
        Next

        ' The result is the number of cells still 0 after marking. It is 0 when every cell is
        ' marked and it equals the grid size when nothing is marked.
        Return RC

    End Function

End Module

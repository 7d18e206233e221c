' Decides whether one slot of the Sentaku entry at TenaTEIAN.intNum may start on day iD at period
' iH and run for TenaTEIAN.intLEN periods. It returns 0 when nothing objects and a numeric code
' otherwise. After mask and fChkTObi pre-checks, each class-room-lesson-teacher entry marked for
' this slot is tested in turn: first period by period against the class, teacher and room grids,
' then against day-wide rules on repeated lessons, paired lessons, teacher load, consecutive
' teaching and minimum usable periods. Some codes end the call at once through GoTo; others are
' only recorded in fChkTS, and later stages read them to decide which checks still apply, so each
' entry runs with the code left by the earlier ones. Some refusals depend on Rnd, so repeated
' calls on the same grids can return different codes.
Option Strict Off
Option Explicit On
Partial Module AIgogo
   '                ＡＩタイムテーブル作成時　授業存在チェック()
   Function fChkTS(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef iD As Integer, ByRef iH As Integer) As Integer
      ' bSafe stays True and is used only as the Case value matched against HOPTsafe() in the room
      ' push-out step, so a True result there selects code 24.
      Dim bSafe As Boolean = True
      Dim i As Integer, j As Integer
      Dim k As Integer, lp As Integer, s As Integer, x As Integer, y As Integer
      Dim T As Integer, c As Integer, b As Integer, C2 As Integer, d As Integer, R As Integer, L As Integer
      Dim rrr As Integer, r2 As Integer, jd2 As Integer, pb As Integer
      Dim jc2 As Integer, iTimeA As Integer

      Dim cntL As Integer, flg As Integer, sRoom As Integer
      ' Partner lists built from gintOPTKam for lesson L when gintABC is 1; only entries 1 to flg
      ' are filled, and flg stops at 100, so index 0 is unused and the bound is never passed.
      Dim LessonBAN(100) As Integer, nLevel(100) As Integer
      Dim cnt As Integer, jKam As Integer
      Dim jJKN As Integer, jE As Integer, jBan As Integer, fm As Integer
      Dim iX As Integer, iY As Integer, iJ As Integer
      Dim na As Integer

      'UPGRADE_WARNING: テスト Sentaku(pb).intCRLTMAX の新しい動作が適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"' をクリックしてください。
      'UPGRADE_WARNING: テスト CRLT(i).jFlg の新しい動作が適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"' をクリックしてください。
      pb = TenaTEIAN.intNum 'Sentaku構造体の配列番号
      ' The call proceeds only when jc2 equals jKam, so the offset jc2 - jKam in the later
      ' neighbour index is always zero and iH + iTimeA + jc2 - jKam is simply the period right
      ' after the block.
      jc2 = TenaTEIAN.intJnum
      jKam = TenaTEIAN.intKnum  'Teian構造体の配列番号(1-100)
      ' iTimeA is the block length; periods iH through iH + iTimeA - 1 are tested, e.g. iH = 3 and
      ' iTimeA = 2 cover periods 3 and 4.
      iTimeA = TenaTEIAN.intLEN  '提案時間数を取得
L0:

      ' 98 is returned unchanged when the two slot numbers differ; otherwise the code is reset to
      ' 0 before any rule runs.
      fChkTS = 98

      If jc2 <> jKam Then GoTo L2

      fChkTS = 0

      'A-groupマスクチェック　iD,iH
      If gintMASK.iNM(0, 0) > 0 Then
         ' The day-period mask is consulted only when its (0,0) cell is positive, and here only
         ' for the start cell; the per-period loop repeats the test for every covered period, but
         ' there both cells must equal exactly 1.
         If gintMASK.iNM(iD, iH) > 0 AndAlso iD > 0 AndAlso iH > 0 Then
            fChkTS = 51
            GoTo L2
         End If
      End If

      ' When gintOBIFLG is set, the fChkTObi result replaces the 0, and any positive value from it
      ' ends the call, so no per-entry check runs.
      If gintOBIFLG > 0 Then
         fChkTS = fChkTObi(TenaTEIAN, iD, iH)
      End If
      If fChkTS > 0 Then
         GoTo L2
      End If

      ' An entry takes part only when the character at position jKam of its jFlg is the ○ mark;
      ' with no marked entries the call returns whatever the pre-checks left.
      For i = 1 To Sentaku(pb).intCRLTMAX
         If Mid(Sentaku(pb).CRLT(i).jFlg, jKam, 1) = "○" Then
            ' Each entry names a class (intC), room (intR), lesson (intL) and teacher (intT), held
            ' in T, R, L and C2 for every check below.
            T = Sentaku(pb).CRLT(i).intC
            R = Sentaku(pb).CRLT(i).intR
            L = Sentaku(pb).CRLT(i).intL
            C2 = Sentaku(pb).CRLT(i).intT

            'チェックマスクのＣ・Ｒ・Ｌ・Ｔが含まれる場合は、エラー
            'チェックマスクは、Ｇｏｇｏ実行禁止(CL=51以降)なので会議の禁止マスク時と
            'promesa時は　gintMASK.iNM(0, 0) は 0 となり、解除である。(0,0)に-1が入ると
            'TableIN(-1,-1)構造体（教科書マスク）がプレゼンテーションされる。
            If gintTeachMASK > 0 Then
               ' Teacher, class and lesson masks apply only when their global switch is positive;
               ' a masked member ends the whole call with 52, 53 or 54 respectively.
               If Teach(C2).optMASK > 0 Then
                  fChkTS = 52
                  GoTo L2
               End If
            End If

            If gintClassMASK > 0 Then
               If Class_Renamed(T).optMASK > 0 Then
                  fChkTS = 53
                  GoTo L2
               End If
            End If

            If gintLessonMASK > 0 Then
               If Lesson(L).optMASK > 0 Then
                  fChkTS = 54
                  GoTo L2
               End If
            End If
            ' sRoom is how many places this group needs in room R at once. Entries using room R
            ' are counted, except one whose class or teacher already appears in an earlier entry
            ' of any room. Example: entries 1 to 3 all use R, entry 2 has entry 1's class and
            ' entry 3 is distinct, giving 1 + 0 + 1 = 2. A result of 0 is raised to 1, so the
            ' capacity test always reserves at least one place.
            sRoom = 0
            For c = 1 To Sentaku(pb).intCRLTMAX
               If R = Sentaku(pb).CRLT(c).intR Then
                  fm = 1
                  If c > 1 Then
                     For d = 1 To c - 1
                        If Sentaku(pb).CRLT(c).intC = Sentaku(pb).CRLT(d).intC _
                        Or Sentaku(pb).CRLT(c).intT = Sentaku(pb).CRLT(d).intT _
                        Then
                           fm = 0
                           Exit For
                        End If
                     Next d
                  End If
                  sRoom = sRoom + fm
               End If
            Next c
            If sRoom = 0 Then
               sRoom = 1
            End If

            'ABC対応　2013年４月
            If gintABC = 1 Then
               ' Builds the partner list for lesson L. Each gintOPTKam column whose first row is
               ' positive and which holds L in any of its three rows adds one entry. The first
               ' other row in order becomes LessonBAN and the remaining row becomes nLevel, with 0
               ' where that row is not positive. Example: column (5, 8, 0) with L = 8 gives
               ' LessonBAN = 5 and nLevel = 0.
               flg = 0
               For j = 1 To gintOPTKamMAX

                  If gintOPTKam(1, j) > 0 Then
                     If gintOPTKam(1, j) = L Then
                        If gintOPTKam(2, j) > 0 Then
                           flg = flg + 1
                           LessonBAN(flg) = gintOPTKam(2, j)
                           If gintOPTKam(3, j) > 0 Then
                              nLevel(flg) = gintOPTKam(3, j)
                           Else
                              nLevel(flg) = 0
                           End If
                        ElseIf gintOPTKam(3, j) > 0 Then
                           flg = flg + 1
                           LessonBAN(flg) = gintOPTKam(3, j)
                           nLevel(flg) = 0
                        End If
                     ElseIf gintOPTKam(2, j) = L Then
                        If gintOPTKam(1, j) > 0 Then
                           flg = flg + 1
                           LessonBAN(flg) = gintOPTKam(1, j)
                           If gintOPTKam(3, j) > 0 Then
                              nLevel(flg) = gintOPTKam(3, j)
                           Else
                              nLevel(flg) = 0
                           End If
                        ElseIf gintOPTKam(2, j) > 0 Then
                           flg = flg + 1
                           LessonBAN(flg) = gintOPTKam(2, j)
                           nLevel(flg) = 0
                        End If
                     ElseIf gintOPTKam(3, j) = L Then
                        If gintOPTKam(1, j) > 0 Then
                           flg = flg + 1
                           LessonBAN(flg) = gintOPTKam(1, j)
                           If gintOPTKam(2, j) > 0 Then
                              nLevel(flg) = gintOPTKam(2, j)
                           Else
                              nLevel(flg) = 0
                           End If
                        ElseIf gintOPTKam(2, j) > 0 Then
                           flg = flg + 1
                           LessonBAN(flg) = gintOPTKam(2, j)
                           nLevel(flg) = 0
                        End If
                     End If
                     ' Stops at 100 entries to stay inside LessonBAN and nLevel.
                     If flg = 100 Then
                        Exit For
                     End If
                  End If
               Next j
            End If

L6:
            ' Per-period pass, where d is the absolute period under test. Codes that GoTo L3 end
            ' the call; other codes fall through to the L7 Select, which skips the room section
            ' for this period unless the code is still 0, 20, 22, 27 or 63.
            For lp = 1 To iTimeA
               d = iH + lp - 1

               'A-groupマスクチェック　
               If gintMASK.iNM(0, 0) = 1 Then
                  ' Setting 51 here leaves only the period loop, not the function, so the
                  ' post-loop rules still run and some of them can overwrite 51.
                  If gintMASK.iNM(iD, d) = 1 Then 'AI-go=51
                     fChkTS = 51
                     Exit For
                  End If
               End If

               ' A block running past the last period (gintHour) is refused with 99 before the
               ' grids are indexed with d; e.g. iH = 6, iTimeA = 2 and gintHour = 6 fail at d = 7.
               If d > gintHour Then  'OBI-FLG=99
                  fChkTS = 99
                  GoTo L3
               End If

               '追加　時限制約を科目開始時刻と重複させるためのチェック
               '            13-May-16
               If gintKihon.iNM(iD, d) = sBLK_ _
               Or gintKihon.iNM(iD, d) = sKYUJITU_ _
               Or gintKihon.iNM(iD, d) = sTOKU_Sys_ _
               Or Class_Renamed(T).iOPT.iNM(iD, d) = 0 _
               Then
                  ' Cells marked blocked, holiday or special in gintKihon, or closed for the class
                  ' (value 0 in its iOPT grid), also give 99.
                  fChkTS = 99
                  GoTo L3
               End If


               If d > gintHour Then  'OBI-FLG=99
                  fChkTS = 99
                  GoTo L3
               End If

               ' Option values above 89 refuse the period, with 11 for the lesson grid and 10 for
               ' the teacher grid; the lesson test runs first, so a cell closed in both returns
               ' 11.
               If Lesson(L).iOPT.iNM(iD, d) > 89 Then
                  fChkTS = 11
                  GoTo L3
               End If

               If Teach(C2).iOPT.iNM(iD, d) > 89 Then
                  fChkTS = 10
                  GoTo L3
               End If

               'NoTandem対応
               'jc2＝Jugyoのランダム（但し、この段階ではNULLである。それ故、教科書による重複を
               'チェックできない->

               If gintNoTndm > 0 Then
                  ' With gintNoTndm set and a non-blank strZoku2 on lesson L, the class's period
                  ' just before and just after the block is examined, and a placed lesson there
                  ' with the same strZoku2 gives 42. The before-slot is skipped when it is
                  ' gintHiruyasumi, and the after-slot when it directly follows it.
                  If Trim(Lesson(L).strZoku2) <> "" Then

                     '前ｺまードコピ●
                     If iH > 1 Then
                        If iH - 1 = gintHiruyasumi Then

                        ElseIf InClass2020(T).DDHH(iD)(iH - 1).intNum(0) > 0 Then

                           ' intHOPT(1) tells how intNum(1) is read: 10-13 and 20-23 index JUGYO,
                           ' whose CRLT(0) holds the lesson; 30-33 and 40-43 index Sentaku, whose
                           ' entries for class T are scanned. Other codes are not inspected.
                           Select Case InClass2020(T).DDHH(iD)(iH - 1).intHOPT(1)
                              Case 10 To 13, 20 To 23
                                 If Lesson(JUGYO(InClass2020(T).DDHH(iD)(iH - 1).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(L).strZoku2 Then
                                    fChkTS = 42
                                    GoTo L3
                                 End If

                              Case 30 To 33, 40 To 43
                                 r2 = InClass2020(T).DDHH(iD)(iH - 1).intNum(1)
                                 For rrr = 1 To Sentaku(r2).intCRLTMAX
                                    If Sentaku(r2).CRLT(rrr).intC = T Then
                                       If Lesson(Sentaku(r2).CRLT(rrr).intL).strZoku2 = Lesson(L).strZoku2 Then
                                          fChkTS = 42
                                          GoTo L3
                                       End If
                                    End If
                                 Next

                           End Select

                        End If

                     End If

                     '基本
                     If iH + iTimeA - 1 < gintHour Then
                        ' Runs only when the block ends before the last period, so iH + iTimeA is
                        ' a valid period.
                        If iH + iTimeA + jc2 - jKam = gintHiruyasumi + 1 Then
                        Else
                           If InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(0) > 0 Then

                              Select Case InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intHOPT(1)
                                 Case 10 To 13, 20 To 23
                                    If Lesson(JUGYO(InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(L).strZoku2 Then
                                       fChkTS = 42
                                       GoTo L3
                                    End If

                                 Case 30 To 33, 40 To 43
                                    r2 = InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(1)
                                    For rrr = 1 To Sentaku(r2).intCRLTMAX
                                       If Sentaku(r2).CRLT(rrr).intC = T Then
                                          If Lesson(Sentaku(r2).CRLT(rrr).intL).strZoku2 = Lesson(L).strZoku2 Then
                                             fChkTS = 42
                                             GoTo L3
                                          End If
                                       End If
                                    Next

                              End Select

                           End If
                        End If

                     End If

                  End If

               End If


L8:
               ' 上の番号ケースはＯＫ
               Select Case fChkTS
                  ' Teacher occupancy at period d. An empty cell changes nothing. A cell whose
                  ' INumFind(pb) is False gives 25 and ends the call for HOPT 20-23 or 40-43, or
                  ' records 27 for 30-33. A cell already holding pb gives 63 and ends the call
                  ' when its first item is coded below 29, unless the code is 62.
                  Case 0, 20, 22, 27, 62, 63
                     If InTeach2020(C2).DDHH(iD)(d).intNum(0) < 1 Then
                        '何も置かれていない時は、それぞれの上の番号ケースへのＧＯは無い
                     ElseIf InTeach2020(C2).DDHH(iD)(d).INumFind(pb) = False Then
                        '重複の時はこのルートは無い
                        Select Case InTeach2020(C2).DDHH(iD)(d).intHOPT(1)
                           Case 20 To 23
                              fChkTS = 25
                              GoTo L3
                           Case 30 To 33
                              fChkTS = 27
                           Case 40 To 43
                              fChkTS = 25
                              GoTo L3
                        End Select

                     Else
                        If InTeach2020(C2).DDHH(iD)(d).intHOPT(1) < 29 Then
                           If fChkTS <> 62 Then
                              fChkTS = 63
                              GoTo L3
                           Else
                              fChkTS = 62
                           End If

                        End If
                     End If
               End Select

               '追加
               '  Teachが１週間以内に、2日この科目を行う
               If iTimeA = 1 Then
                  ' One-period blocks only: iX counts the days on which the teacher already has
                  ' something at period d. With gintGOGOflg 0, a count of all days but one refuses
                  ' with 28 at probability 0.9, and all but two at 0.8. Example: gintDay = 5 and
                  ' the teacher busy at d on 4 days gives iX = 4 = gintDay - 1.
                  iX = 0
                  Select Case fChkTS
                     Case 0, 20, 22, 27
                        For b = 1 To gintDay
                           If InTeach2020(C2).DDHH(b)(d).intNum(0) >= 1 Then
                              iX = iX + 1
                           End If
                        Next
                        If iX = gintDay - 1 Then
                           If Rnd() > 0.1 Then
                              If gintGOGOflg = 0 Then
                                 fChkTS = 28
                                 GoTo L3
                              End If
                           End If
                        ElseIf iX = gintDay - 2 Then
                           If Rnd() > 0.2 Then
                              If gintGOGOflg = 0 Then
                                 fChkTS = 28
                                 GoTo L3
                              End If
                           End If
                        End If
                  End Select
               End If

               '追加　染み出し限定によるcheck
               '　　　　2014-Nov-06
               Select Case fChkTS
                  ' Class occupancy at d: a placed item coded 20-24 or 40-43 ends the call with
                  ' 25, while one coded 30-33 records 27 and checking continues.
                  Case 0, 20, 22, 27, 63
                     If InClass2020(T).DDHH(iD)(d).intNum(0) < 1 Then
                        '何もおかれていない時はない
                     Else
                        Select Case InClass2020(T).DDHH(iD)(d).intHOPT(1)
                           Case 20 To 24, 40 To 43
                              fChkTS = 25
                              GoTo L3
                           Case 30 To 33 ' 授業数１の時しかありえない
                              fChkTS = 27
                        End Select
                     End If
               End Select

               ' A second one-period rule, skipped when gintDay is 11 and jc2 is even. It counts
               ' days where this same pb is the teacher's first item at period d. With gintGOGOflg
               ' 0, one such day refuses with 29 at probability 0.8 and two at 0.9; three or more
               ' do not trigger it.
               If iTimeA = 1 Then

                  If gintDay = 11 AndAlso jc2 Mod 2 = 0 Then
                  Else

                     iX = 0
                     Select Case fChkTS
                        Case 0, 20, 22, 27
                           For b = 1 To gintDay
                              If InTeach2020(C2).DDHH(b)(d).intNum(1) = pb Then
                                 iX = iX + 1
                              End If
                           Next
                           If iX = 1 Then
                              If Rnd() > 0.2 Then
                                 If gintGOGOflg = 0 Then
                                    fChkTS = 29
                                    GoTo L3
                                 End If
                              End If
                           ElseIf iX = 2 Then
                              If Rnd() > 0.1 Then
                                 If gintGOGOflg = 0 Then
                                    fChkTS = 29
                                    GoTo L3
                                 End If
                              End If
                           End If
                     End Select
                  End If
               End If

               ' Teach連続チェック（プレゼンテーションするClassがTeachのとなり）
               If gintTCLSRen > 0 Then

                  '前ｺまードコピ●
                  If iH > 1 Then
                     ' With gintTCLSRen set, the teacher's periods just before and after the block
                     ' are examined. If one holds something other than this pb with jc2, and that
                     ' item is taught to class T, the call ends with 38. A neighbour at the
                     ' gintHiruyasumi boundary is skipped, as in the strZoku2 test.
                     If iH - 1 = gintHiruyasumi Then

                     ElseIf InTeach2020(C2).DDHH(iD)(iH - 1).intNum(0) > 0 AndAlso _
                     (InTeach2020(C2).DDHH(iD)(iH - 1).INumFind(pb) = False OrElse _
                     InTeach2020(C2).DDHH(iD)(iH - 1).JnumFind(jc2, 0) = False) _
                     AndAlso fChkTS <> 62 Then

                        Select Case InTeach2020(C2).DDHH(iD)(iH - 1).intHOPT(1)
                           Case 10 To 13, 20 To 23
                              If JUGYO(InTeach2020(C2).DDHH(iD)(iH - 1).intNum(1)).CRLT(0).intC = T Then
                                 fChkTS = 38
                                 GoTo L3
                              End If

                           Case 30 To 33, 40 To 43
                              r2 = InTeach2020(C2).DDHH(iD)(iH - 1).intNum(1)
                              For rrr = 1 To Sentaku(r2).intCRLTMAX
                                 If Sentaku(r2).CRLT(rrr).intT = C2 Then
                                    If Sentaku(r2).CRLT(rrr).intC = T Then
                                       fChkTS = 38
                                       GoTo L3
                                    End If
                                 End If
                              Next

                        End Select

                     End If

                  End If

                  '基本
                  If iH + iTimeA - 1 < gintHour Then
                     If iH + iTimeA + jc2 - jKam = gintHiruyasumi + 1 Then
                     Else
                        If InTeach2020(C2).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(0) > 0 AndAlso _
                        (InTeach2020(C2).DDHH(iD)(iH + iTimeA + jc2 - jKam).INumFind(pb) = False OrElse _
                        InTeach2020(C2).DDHH(iD)(iH + iTimeA + jc2 - jKam).JnumFind(jc2, 0) = False) Then

                           Select Case InTeach2020(C2).DDHH(iD)(iH + iTimeA + jc2 - jKam).intHOPT(1)
                              Case 10 To 13, 20 To 23
                                 If JUGYO(InTeach2020(C2).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(1)).CRLT(0).intC = T Then
                                    fChkTS = 38
                                    GoTo L3
                                 End If

                              Case 30 To 33, 40 To 43
                                 r2 = InTeach2020(C2).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(1)
                                 For rrr = 1 To Sentaku(r2).intCRLTMAX
                                    If Sentaku(r2).CRLT(rrr).intT = C2 Then
                                       If Sentaku(r2).CRLT(rrr).intC = T Then
                                          fChkTS = 38
                                          GoTo L3
                                       End If
                                    End If
                                 Next

                           End Select

                        End If
                     End If

                  End If
               End If

               ' Repeats the strZoku2 neighbour test without requiring a non-blank strZoku2, so
               ' two blank values also match, and it skips every step while the code is 62.
               If gintNoTndm > 0 Then

                  '前ｺまードコピ●
                  If iH > 1 Then
                     If iH - 1 = gintHiruyasumi Then

                     ElseIf InClass2020(T).DDHH(iD)(iH - 1).intNum(0) > 0 _
                     AndAlso fChkTS <> 62 Then

                        Select Case InClass2020(T).DDHH(iD)(iH - 1).intHOPT(1)
                           Case 10 To 13, 20 To 23
                              If Lesson(JUGYO(InClass2020(T).DDHH(iD)(iH - 1).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(L).strZoku2 _
                              AndAlso fChkTS <> 62 Then
                                 fChkTS = 42
                                 GoTo L3
                              End If

                           Case 30 To 33, 40 To 43
                              r2 = InClass2020(T).DDHH(iD)(iH - 1).intNum(1)
                              For rrr = 1 To Sentaku(r2).intCRLTMAX
                                 If Sentaku(r2).CRLT(rrr).intC = T Then
                                    If Lesson(Sentaku(r2).CRLT(rrr).intL).strZoku2 = Lesson(L).strZoku2 _
                                    AndAlso fChkTS <> 62 Then
                                       fChkTS = 42
                                       GoTo L3
                                    End If
                                 End If
                              Next

                        End Select

                     End If

                  End If

                  '基本
                  If iH + iTimeA - 1 < gintHour Then
                     If iH + iTimeA + jc2 - jKam = gintHiruyasumi + 1 Then
                     Else
                        If InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(0) > 0 _
                        AndAlso fChkTS <> 62 Then

                           Select Case InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intHOPT(1)
                              Case 10 To 13, 20 To 23
                                 If Lesson(JUGYO(InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(L).strZoku2 _
                                 AndAlso fChkTS <> 62 Then
                                    fChkTS = 42
                                    GoTo L3
                                 End If

                              Case 30 To 33, 40 To 43
                                 r2 = InClass2020(T).DDHH(iD)(iH + iTimeA + jc2 - jKam).intNum(1)
                                 For rrr = 1 To Sentaku(r2).intCRLTMAX
                                    If Sentaku(r2).CRLT(rrr).intC = T Then
                                       If Lesson(Sentaku(r2).CRLT(rrr).intL).strZoku2 = Lesson(L).strZoku2 _
                                       AndAlso fChkTS <> 62 Then
                                          fChkTS = 42
                                          GoTo L3
                                       End If
                                    End If
                                 Next

                           End Select

                        End If
                     End If

                  End If
               End If

L7:

               ' Only codes 0, 20, 22, 27 and 63 go on to the room test for this period; any other
               ' code moves to the next period and keeps its value.
               Select Case fChkTS

                  Case 0, 20, 22, 27, 63
                     ':時間帯をチェックする-------------------------------------------<
                     ':--------------------------------------->
                  Case Else  '=11-20-21-　中断
                     Continue For '他の場所でいれた　ChecK

               End Select

               ' Room test. There is no conflict when the room cell already holds the class's
               ' current item with the same HOPT, or when it is empty. Otherwise the code is 21
               ' when the room is full or adding sRoom places exceeds Room(R).intLEN. Example:
               ' capacity 3 with 2 places used and sRoom 2 gives 4 > 3, hence 21.
               If InRoom2020(R).DDHH(iD)(d).INumFind(InClass2020(T).DDHH(iD)(d).intNum(1)) = True AndAlso _
               InRoom2020(R).DDHH(iD)(d).HOPTFind(InClass2020(T).DDHH(iD)(d).intHOPT(1), 0) = True Then
                  '追加
               ElseIf InRoom2020(R).DDHH(iD)(d).intNum(0) = 0 Then
                  '空き部屋なので、OK
               ElseIf InRoom2020(R).DDHH(iD)(d).intNum(0) >= Room(R).intLEN Then
                  fChkTS = 21
               ElseIf InRoom2020(R).DDHH(iD)(d).intNum(0) + sRoom > Room(R).intLEN Then
                  fChkTS = 21

               End If

               If fChkTS = 21 Then


                  ' With gintOSIDASIRoom set, a full room is turned into 24 when HOPTsafe() is
                  ' True, or 25 when it is False.
                  If gintOSIDASIRoom = 1 Then
                     Select Case InRoom2020(R).DDHH(iD)(d).HOPTsafe()             '押出しが許される場合
                        Case False
                           fChkTS = 25
                        Case bSafe
                           fChkTS = 24
                     End Select
                  End If
               End If
               'ROOM=OFFの時
               If Room(R).iOPT.iNM(iD, d) = 0 Then
                  ' A room closed in its iOPT grid at this cell gives 21, replacing whatever code
                  ' the period left, including 24 or 25.
                  fChkTS = 21
               End If
            Next lp

            '２時間連続の場合　追加-------------------------------------<
            'Jugyoの配列番号はT(クラス)，R(先生数),L(科目数)
            If Sentaku(pb).numMAX = 2 Then
               ' For a group whose numMAX is 2, fLLDaysRun decides; only 37 ends the call, and
               ' other results leave the code unchanged.
               Select Case fLLDaysRun(L, T, iD, jc2, TenaTEIAN.intNum, TenaTEIAN.intSJ)
                  Case 0

                  Case 37
                     fChkTS = 37
                     GoTo L2
               End Select
            End If

            '-------------------------------------------------------------->

            'Penalty テスト中	 2012-Nov-21~

            'LL-同じ科目の連続チェック
            'PEN-隣どうしチェック

            '回答求める
            'time check
            If gintONAJI > 0 Then
               ' With gintONAJI set, repeated-lesson rules apply. For a lesson with int2PerDay 1
               ' in a slot with jc2 >= gintDay, fLLPerDaysS is asked instead; its 30 or 36 become
               ' 36 only from the listed codes, while 0 and 23 leave the code alone.
               If Lesson(L).int2PerDay = 1 AndAlso jc2 >= gintDay Then
                  Select Case fLLPerDaysS(pb, L, T, iD, iH, jc2, 0)
                     Case 0

                     Case 23

                     Case 30, 36
                        Select Case fChkTS
                           Case 0, 20, 21, 22, 27, 63
                              fChkTS = 36
                        End Select
                  End Select


               Else
                  ' Otherwise class T's whole day iD is scanned for lesson L. A single lesson
                  ' (HOPT below 29) teaching L ends the call with 30, but only when gintONAJIJS is
                  ' 0. For a Sentaku item, its entries marked at that item's own intKnum are
                  ' checked, and one teaching L that is not this same pb with jc2 gives 30. When
                  ' gintONAJIJSEN is 1, that Sentaku match counts only if it belongs to pb.
                  Select Case fChkTS
                     Case 0, 20, 21, 22, 24, 27
                        '同じ科目をチェック
                        For s = 1 To gintHour
                           If InClass2020(T).DDHH(iD)(s).intNum(0) > 0 Then
                              For x = 1 To InClass2020(T).DDHH(iD)(s).intNum(0)
                                 If InClass2020(T).DDHH(iD)(s).intHOPT(x) < 29 Then '授業でない

                                    If gintONAJIJS = 0 Then
                                       If JUGYO(InClass2020(T).DDHH(iD)(s).intNum(x)).CRLT(0).intL = L Then
                                          fChkTS = 30
                                          GoTo L2   'A-group=30}
                                       End If
                                    End If
                                 Else
                                    For y = 1 To Sentaku(InClass2020(T).DDHH(iD)(s).intNum(x)).intCRLTMAX
                                       If Mid(Sentaku(InClass2020(T).DDHH(iD)(s).intNum(x)).CRLT(y).jFlg, InClass2020(T).DDHH(iD)(s).intKnum(x), 1) = "○" Then
                                          If Sentaku(InClass2020(T).DDHH(iD)(s).intNum(x)).CRLT(y).intL = L AndAlso _
                                          (InClass2020(T).DDHH(iD)(s).intNum(x) <> pb OrElse InClass2020(T).DDHH(iD)(s).intJnum(x) <> jc2) Then
                                             If gintONAJIJSEN = 1 Then
                                                If InClass2020(T).DDHH(iD)(s).intNum(x) = pb Then
                                                   fChkTS = 30
                                                   GoTo L2   'A-group=30}
                                                End If
                                             Else
                                                fChkTS = 30
                                                GoTo L2   'A-group=30}

                                             End If
                                          End If
                                       End If
                                    Next

                                 End If
                              Next
                           Else

                              '何も置かれていない時は、それぞれの上の番号ケースへのＧＯは無い
                           End If
                        Next

                     ' Codes 23, 25 and 26 skip the same-lesson scan entirely.
                     Case 23

                     Case 25

                     Case 26
                  End Select


               End If


            End If

            ''Class　の科目は既にプレゼンテーションされている

            'ABC対応　Club対応（2014年4月Modifly)
            If gintABC = 1 Then

               ' Partner check over every entry of pb, marked or not, using the list built for
               ' lesson L. Each period of day iD in the entry's class is searched for a lesson
               ' equal to LessonBAN(k) or nLevel(k). A single lesson match ends the call with 31,
               ' while a match inside a Sentaku item only records 31 and scanning continues.
               For j = 1 To Sentaku(pb).intCRLTMAX
                  jJKN = Sentaku(pb).CRLT(j).intC

                  If flg > 0 Then
                     For s = 1 To gintHour
                        For k = 1 To flg
                           If InClass2020(jJKN).DDHH(iD)(s).intNum(0) > 0 Then
                              For x = 1 To InClass2020(jJKN).DDHH(iD)(s).intNum(0)
                                 jBan = InClass2020(jJKN).DDHH(iD)(s).intNum(x)
                                 'jJKNに科目がセットされている
                                 Select Case InClass2020(jJKN).DDHH(iD)(s).intHOPT(x)
                                    Case 10 To 13, 20 To 23
                                       jd2 = JUGYO(jBan).CRLT(0).intL
                                       If jd2 = LessonBAN(k) Or jd2 = nLevel(k) Then


                                          fChkTS = 31
                                          GoTo L2  'A-group=31}
                                       End If
                                    Case 30 To 33, 40 To 43
                                       For y = 1 To Sentaku(jBan).intCRLTMAX
                                          jd2 = Sentaku(jBan).CRLT(y).intL
                                          If jd2 = LessonBAN(k) Or jd2 = nLevel(k) Then
                                             fChkTS = 31

                                             Exit For
                                          End If
                                       Next y
                                 End Select
                              Next

                           End If
                        Next
                     Next
                  End If
               Next j
            End If

            'Teach　教科書マスターをチェック 	2012 Dec．01

            'Teachの授業数は教科書をチェックする
            jE = Teach(C2).optMAX
            ' The daily cap is the teacher's optMAX, or gintOPTMAX when that is not positive. A
            ' teacher whose strZoku5 equals the given literal is exempt, and the test runs only
            ' while the code is 0.
            If jE <= 0 Then jE = gintOPTMAX

            If Teach(C2).strZoku5 <> "非常勤" Then


               If jE > 0 AndAlso fChkTS = 0 Then

                  ' Counts the teacher's occupied periods on day iD outside the block whose lesson
                  ' has intNOCount 0. If that count plus iTimeA exceeds jE, the code becomes 32;
                  ' e.g. jE = 5 with four counted periods and iTimeA = 2 gives 6 > 5.
                  cnt = 0
                  For s = 1 To gintHour
                     If InTeach2020(C2).DDHH(iD)(s).intNum(0) > 0 Then
                        If s < iH OrElse s > iH + iTimeA - 1 Then
                           If InTeach2020(C2).DDHH(iD)(s).intHOPT(1) < 29 Then
                              na = JUGYO(InTeach2020(C2).DDHH(iD)(s).intNum(1)).CRLT(0).intL
                           Else
                              ' For a Sentaku item, the lesson is taken from the first entry whose
                              ' teacher is C2.
                              r2 = InTeach2020(C2).DDHH(iD)(s).intNum(1)
                              For y = 1 To Sentaku(r2).intCRLTMAX
                                 If Sentaku(r2).CRLT(y).intT = C2 Then
                                    na = Sentaku(r2).CRLT(y).intL
                                    Exit For
                                 End If
                              Next

                           End If
                           If Lesson(na).intNOCount = 0 Then cnt = cnt + 1
                        End If
                     End If
                  Next
                  If cnt + iTimeA > jE Then
                     Select Case fChkTS
                        Case 0, 20, 22, 24, 27, 63
                           fChkTS = 32
                     End Select
                  End If
               End If

            End If



            'Room==空き
            'Class==空き
            'Sentakuの時間帯を既にプレゼンしている
            'Teachもプレゼンしている
            If fChkTS = 0 Then
               ' Final capacity pass, run only while the code is 0. Each period compares the
               ' teacher, class and room counts with their intLEN limits, in that order, giving
               ' 22, 20 or 21. A later period without a conflict does not reset a code set by an
               ' earlier one.
               For lp = 1 To iTimeA
                  d = iH + lp - 1

                  If InTeach2020(C2).DDHH(iD)(d).intNum(0) >= Teach(C2).intLEN Then
                     fChkTS = 22

                  ElseIf InClass2020(T).DDHH(iD)(d).intNum(0) >= Class_Renamed(T).intLEN Then
                     fChkTS = 20

                  ElseIf InRoom2020(R).DDHH(iD)(d).intNum(0) >= Room(R).intLEN OrElse InRoom2020(R).DDHH(iD)(d).intNum(0) + sRoom > Room(R).intLEN Then

                     fChkTS = 21
                     If fChkTS = 21 Then
                        ' With push-out allowed, a full room becomes 24 as soon as any item in it
                        ' is coded 10-13, 30-33 or 62.
                        If gintOSIDASIRoom = 1 Then
                           For x = 1 To InRoom2020(R).DDHH(iD)(d).intNum(0)
                              Select Case InRoom2020(R).DDHH(iD)(d).intHOPT(x)
                                 Case 10 To 13, 30 To 33, 62
                                    fChkTS = 24
                                    Exit For
                              End Select
                           Next
                        End If
                     End If
                  End If
               Next

               'teaches 2TIGO WA muri da kara

            End If

            'Teachの各先生　連戦チェック
            If Teach(C2).optRENZOK = 0 Then '　(N..だと15としてれつろんが発生する
               '15 xxcus Renson
COUNT_teach_day:
               ' Consecutive-teaching limit, applied when the teacher's optRENZOK is 0 and
               ' gintOPTREN is positive. cnt measures the run of counted periods containing the
               ' block, and a run longer than gintOPTREN gives 33.
               If gintOPTREN > 0 Then
                  If gintOBIFLG > 0 = False Then
                     cnt = 0
                     iY = iH
                     iJ = iH + iTimeA - 1
                     ' Normal mode walks back from iH. It counts periods whose lesson has
                     ' intNOCount 0 and which do not already hold this pb with jc2, and iH itself
                     ' adds iTimeA. The walk stops at an empty or non-counted period, or right
                     ' after counting gintHiruyasumi unless gintOPTRENBRK is set.
                     If iH > 0 Then
                        For s = iH To 1 Step -1
                           If InTeach2020(C2).DDHH(iD)(s).intNum(0) > 0 _
                           Or s = iH Then
                              If InTeach2020(C2).DDHH(iD)(s).intHOPT(1) < 29 Then
                                 na = JUGYO(InTeach2020(C2).DDHH(iD)(s).intNum(1)).CRLT(0).intL
                              Else
                                 r2 = InTeach2020(C2).DDHH(iD)(s).intNum(1)
                                 For y = 1 To Sentaku(r2).intCRLTMAX
                                    If Sentaku(r2).CRLT(y).intT = C2 Then
                                       na = Sentaku(r2).CRLT(y).intL
                                       Exit For
                                    End If
                                 Next

                              End If
                              If Lesson(na).intNOCount = 0 AndAlso (InTeach2020(C2).DDHH(iD)(s).INumFind(pb) = False OrElse _
                              InTeach2020(C2).DDHH(iD)(s).JnumFind(jc2, 0) = False) Then

                                 If s = iH Then
                                    cnt = cnt + iTimeA
                                 Else
                                    cnt = cnt + 1
                                 End If
                              Else
                                 Exit For
                              End If
                           Else
                              Exit For
                           End If
                           iY = s
                           If s <> iH AndAlso _
                           s = gintHiruyasumi AndAlso gintOPTRENBRK = 0 Then
                              Exit For
                           End If
                        Next
                     End If


                     ' Then walks forward from the period after the block under the same rules,
                     ' stopping after gintHiruyasumi + iTimeA unless gintOPTRENBRK is set.
                     ' Example: gintOPTREN = 3 with one counted period before, iTimeA = 2 and one
                     ' after gives 1 + 2 + 1 = 4 > 3, hence 33.
                     If iH + iTimeA > gintHour Then
                     Else
                        For s = iH + iTimeA To gintHour
                           If InTeach2020(C2).DDHH(iD)(s).intNum(0) > 0 Then
                              If InTeach2020(C2).DDHH(iD)(s).intHOPT(1) < 29 Then
                                 na = JUGYO(InTeach2020(C2).DDHH(iD)(s).intNum(1)).CRLT(0).intL
                              Else
                                 r2 = InTeach2020(C2).DDHH(iD)(s).intNum(1)
                                 For y = 1 To Sentaku(r2).intCRLTMAX
                                    If Sentaku(r2).CRLT(y).intT = C2 Then
                                       na = Sentaku(r2).CRLT(y).intL
                                       Exit For
                                    End If
                                 Next

                              End If
                              If Lesson(na).intNOCount = 0 AndAlso (InTeach2020(C2).DDHH(iD)(s).INumFind(pb) = False OrElse _
                              InTeach2020(C2).DDHH(iD)(s).JnumFind(jc2, 0) = False) Then

                                 cnt = cnt + 1
                              Else
                                 Exit For
                              End If
                           Else
                              Exit For
                           End If
                           iJ = s
                           If s <> iH + iTimeA AndAlso _
                           s = gintHiruyasumi + iTimeA AndAlso gintOPTRENBRK = 0 Then
                              Exit For
                           End If
                        Next
                     End If

                     If cnt > gintOPTREN AndAlso gintOPTREN > 0 Then
                        fChkTS = 33
                     End If


                  Else
                     ' Band mode: cnt starts at iTimeA, and at most gintOPTREN - iTimeA + 1
                     ' further periods are visited forward. The walk wraps from the last period to
                     ' period 1 of the next day and from the last day to day 1, and it skips cells
                     ' gintKihon marks as blocked, holiday or special.
                     cnt = iTimeA
                     iY = iH + iTimeA - 1
                     iJ = iD

                     For s = 1 To gintOPTREN - iTimeA + 1
                        iY = iY + 1
                        If iY > gintHour Then  'OBI-Flgに影響してはまづい
                           iY = 1
                           iJ = iJ + 1
                           If iJ > gintDay Then
                              iJ = 1
                           End If
                        End If
KAKU01:


                        ' The While with GoTo KAKU01 steps past a run of closed cells until an
                        ' open one is reached, wrapping days the same way.
                        While gintKihon.iNM(iJ, iY) = sBLK_ OrElse _
                        gintKihon.iNM(iJ, iY) = sKYUJITU_ OrElse _
                        gintKihon.iNM(iJ, iY) = sTOKU_Sys_
                           iY = iY + 1
                           If iY > gintHour Then  'OBI-Flgに影響してはまづい

                              iY = 1
                              iJ = iJ + 1
                              If iJ > gintDay Then
                                 iJ = 1
                              End If
                           End If
                           GoTo KAKU01
                        End While

                        ' An occupied cell, or the block's own start cell, extends the run when
                        ' its lesson has intNOCount 0. While the code is 62, such a cell counts 1
                        ' if TenaLEVEL exceeds 1 or its first item's intKnum differs from jKam.
                        ' Otherwise the start cell adds iTimeA and other cells add 1. An empty
                        ' cell or a non-counted lesson ends the walk.
                        If InTeach2020(C2).DDHH(iJ)(iY).intNum(0) > 0 OrElse _
                        (iY = iH AndAlso iJ = iD) Then
                           If InTeach2020(C2).DDHH(iJ)(iY).intHOPT(1) < 29 Then
                              na = JUGYO(InTeach2020(C2).DDHH(iJ)(iY).intNum(1)).CRLT(0).intL
                           Else
                              r2 = InTeach2020(C2).DDHH(iJ)(iY).intNum(1)
                              For y = 1 To Sentaku(r2).intCRLTMAX
                                 If Sentaku(r2).CRLT(y).intT = C2 Then
                                    na = Sentaku(r2).CRLT(y).intL
                                    Exit For
                                 End If
                              Next

                           End If
                           If Lesson(na).intNOCount = 0 Then
                              If fChkTS = 62 Then

                                 If TenaLEVEL > 1 Then
                                    cnt = cnt + 1
                                 Else
                                    If InTeach2020(C2).DDHH(iJ)(iY).intKnum(1) <> jKam Then
                                       cnt = cnt + 1
                                    Else
                                       Exit For   'このせんたくのjKamは重複授業--continue
                                    End If

                                 End If

                              Else
                                 If iY = iH AndAlso iJ = iD Then 'Sentakuであるが得たばかりの時間帯はNo-Tandem
                                    cnt = cnt + iTimeA

                                 Else
                                    If fChkTS <> 62 Then
                                       cnt = cnt + 1

                                    Else
                                       Exit For   'このせんたくのjKamは重複授業--continue
                                    End If

                                 End If
                              End If


                           Else
                              Exit For '直下に　NO-TANDEM授業がある
                           End If

                        Else
                           Exit For  '直下に空き時間がある
                        End If

                     Next
                     ' かみだなは関係ない

                     'iH=下にあること-----------------------------------------------------------<<

                     iY = iH
                     ' The same walk runs backward from iH, wrapping from period 1 to the last
                     ' period of the previous day and from day 1 to the last day.
                     iJ = iD

                     For s = 1 To gintOPTREN - iTimeA + 1
                        iY = iY - 1
                        If iY < 1 Then  'OBI-Flgに影響してはまづい
                           iY = gintHour
                           iJ = iJ - 1
                           If iJ < 1 Then
                              iJ = gintDay
                           End If
                        End If
KAKU02:


                        While gintKihon.iNM(iJ, iY) = sBLK_ OrElse _
                        gintKihon.iNM(iJ, iY) = sKYUJITU_ OrElse _
                        gintKihon.iNM(iJ, iY) = sTOKU_Sys_
                           iY = iY - 1
                           If iY < 1 Then  'OBI-Flgに影響してはまづい
                              iY = gintHour
                              iJ = iJ - 1
                              If iJ < 1 Then
                                 iJ = gintDay
                              End If
                           End If
                           GoTo KAKU02
                        End While

                        If InTeach2020(C2).DDHH(iJ)(iY).intNum(0) > 0 OrElse _
                        (iY = iH AndAlso iJ = iD) Then
                           If InTeach2020(C2).DDHH(iJ)(iY).intHOPT(1) < 29 Then
                              na = JUGYO(InTeach2020(C2).DDHH(iJ)(iY).intNum(1)).CRLT(0).intL
                           Else
                              r2 = InTeach2020(C2).DDHH(iJ)(iY).intNum(1)
                              For y = 1 To Sentaku(r2).intCRLTMAX
                                 If Sentaku(r2).CRLT(y).intT = C2 Then
                                    na = Sentaku(r2).CRLT(y).intL
                                    Exit For
                                 End If
                              Next

                           End If
                           If Lesson(na).intNOCount = 0 Then
                              If fChkTS = 62 Then

                                 If TenaLEVEL > 1 Then
                                    cnt = cnt + 1
                                 Else
                                    If InTeach2020(C2).DDHH(iJ)(iY).intKnum(1) <> jKam Then
                                       cnt = cnt + 1
                                    Else
                                       Exit For   'このせんたくのjKamは重複授業--continue
                                    End If

                                 End If

                              Else

                                 If iY = iH AndAlso iJ = iD Then
                                    cnt = cnt + iTimeA

                                 Else
                                    If fChkTS <> 62 Then
                                       cnt = cnt + 1

                                    Else
                                       Exit For   'このせんたくのjKamは重複授業--continue
                                    End If

                                 End If
                              End If


                           Else
                              Exit For '.intNum(x) = Lesson-Bangou)--
                              '＝０＝のtypeの授業があれば、
                              ' これを次へ"NEXT"する
                           End If

                        Else
                           Exit For  ':上の段（-1)が空きである

                        End If

                     Next


SCAN:

                     ' Both directions have added into cnt, so the limit is tested once on the
                     ' total.
                     If cnt > gintOPTREN AndAlso gintOPTREN > 0 Then
                        fChkTS = 33
                     End If
                  End If
               End If
            End If
            '連戦チェック　にかん連戦の上限をセットする
            '						2012-Oct-16
            '3　連戦チェック-------------------------------------<<<<
            ';　時数：一日一授業の時　---------------------------<
            ';------------------------------------------------>
            ':7-チェック　同じ科目の連戦チェック　2012 oct -15～--<
            If Teach(C2).optONAJ = 1 Then

               ' When the teacher's optONAJ is 1 and lesson L is counted (intNOCount 0), any other
               ' period of day iD where the teacher already teaches class T a lesson with
               ' intNOCount other than 1 gives 39. Periods are skipped while the code is 62,
               ' unless TenaLEVEL exceeds 1.
               If Lesson(L).intNOCount = 0 Then
                  For s = 1 To gintHour
                     If s <> iH Then
                        If InTeach2020(C2).DDHH(iD)(s).intNum(0) > 0 Then
                           If fChkTS <> 62 Or TenaLEVEL > 1 Then
                              If InTeach2020(C2).DDHH(iD)(s).intHOPT(1) < 29 Then
                                 If T = JUGYO(InTeach2020(C2).DDHH(iD)(s).intNum(1)).CRLT(0).intC Then
                                    If Lesson(JUGYO(InTeach2020(C2).DDHH(iD)(s).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then  'Team-Teach対応
                                       fChkTS = 39
                                    End If

                                 End If
                              Else
                                 r2 = InTeach2020(C2).DDHH(iD)(s).intNum(1)
                                 For rrr = 1 To Sentaku(r2).intCRLTMAX
                                    If Sentaku(r2).CRLT(rrr).intT = C2 Then
                                       If T = Sentaku(r2).CRLT(rrr).intC Then
                                          If Lesson(Sentaku(r2).CRLT(rrr).intL).intNOCount <> 1 Then  'Team-Teach対応
                                             fChkTS = 39
                                             Exit For
                                          End If

                                       End If
                                    End If
                                 Next
                              End If

                           End If
                        End If
                     End If
                  Next
               End If
            End If
            ';-------------------------------------------------->
            ';連数：一日の授業数　--------------------------------<
            ';---------------------------------------------->
            ';--limitation----7/23-syudo--------<
            'n日連続でOK
            If (gintOPT1JKN > 0 And Teach(C2).opt1JKN = 0) Or Teach(C2).optNJKN > 0 Then
               ':1日n時間連続　が優先
               cnt = 0
               ' Usable-period rule, under the global gintOPT1JKN for a teacher whose opt1JKN is
               ' 0, or the teacher's own optNJKN. cnt counts periods of day iD outside the block
               ' that stay usable. These are free cells open in the teacher's iOPT grid (values of
               ' 89 or more count only when gintOPT1JKI or opt1JKin is 1) and cells holding
               ' lessons with intNOCount 1. cntL counts the morning ones: up to gintHiruyasumi, or
               ' periods 1-4 when gintHiruyasumi is not positive.
               cntL = 0
               For s = 1 To gintHour
                  If s <> iH Then
                     If s < iH OrElse s > iH + iTimeA - 1 Then
                        If InTeach2020(C2).DDHH(iD)(s).intNum(0) = 0 AndAlso _
                        Teach(C2).iOPT.iNM(iD, s) > 0 Then

                           If Teach(C2).iOPT.iNM(iD, s) < 89 _
                           OrElse gintOPT1JKI = 1 OrElse Teach(C2).opt1JKin = 1 Then
                              cnt = cnt + 1
                              If s <= gintHiruyasumi OrElse (s <= 4 AndAlso gintHiruyasumi <= 0) Then
                                 cntL = cntL + 1
                              End If
AM_go:

                           End If
                        Else
                           If InTeach2020(C2).DDHH(iD)(s).intHOPT(1) < 29 Then

                              na = JUGYO(InTeach2020(C2).DDHH(iD)(s).intNum(1)).CRLT(0).intL

                           Else
                              r2 = InTeach2020(C2).DDHH(iD)(s).intNum(1)
                              For y = 1 To Sentaku(r2).intCRLTMAX
                                 If Sentaku(r2).CRLT(y).intT = C2 Then
                                    na = Sentaku(r2).CRLT(y).intL
                                    Exit For
                                 End If
                              Next

                           End If

                           ' An occupied cell counts as usable only when its lesson is marked
                           ' intNOCount 1; other lessons add nothing to cnt or cntL.
                           If Lesson(na).intNOCount = 1 Then
                              cnt = cnt + 1
                              If s <= gintHiruyasumi OrElse (s <= 4 AndAlso gintHiruyasumi <= 0) Then
                                 cntL = cntL + 1
                              End If
PM_go:

                           End If

                        End If
                     Else

                     End If
                  Else
                  End If
               Next
               ' The teacher's optNJKN takes precedence over the global value. Having too few
               ' usable periods (cnt at most the limit minus 1) gives 35, but only from the listed
               ' codes; e.g. a limit of 2 with cnt = 1 gives 35.
               If gintOPT1JKN > 0 AndAlso Teach(C2).opt1JKN = 0 AndAlso Teach(C2).optNJKN <= 0 Then
                  If cnt <= gintOPT1JKN - 1 AndAlso ((fChkTS = 0) Or _
                  (fChkTS = 20) Or (fChkTS = 21) Or (fChkTS = 22) Or _
                  (fChkTS = 25) Or (fChkTS = 27) Or (fChkTS = 33)) Then
                     fChkTS = 35
                  End If
               Else
                  If Teach(C2).optNJKN > 0 Then
                     If cnt <= Teach(C2).optNJKN - 1 AndAlso ((fChkTS = 0) Or _
                     (fChkTS = 20) Or (fChkTS = 21) Or (fChkTS = 22) Or _
                     (fChkTS = 25) Or (fChkTS = 27) Or (fChkTS = 33)) Then
                        fChkTS = 35
                     End If
                  End If
               End If
               ' When a morning requirement is set globally or for the teacher, a day with no
               ' usable morning period also gives 35. This happens only under the global
               ' gintOPT1JKN for a teacher whose opt1JKN is not positive, and it replaces any
               ' current code.
               If gintOPTGOZEN > 0 OrElse Teach(C2).optGOZEN > 0 Then 'Shirt!
                  If cntL = 0 Then
                     If gintOPT1JKN > 0 AndAlso Teach(C2).opt1JKN > 0 = False Then
                        fChkTS = 35
                     End If
                  End If
               End If
            End If
            '連数チェック
            ';--------------------------->

         End If
      Next
' Both labels share one Exit Function, so a GoTo to either returns the code fChkTS holds at that
' moment.
L3:
L2:
      Exit Function

   End Function

End Module

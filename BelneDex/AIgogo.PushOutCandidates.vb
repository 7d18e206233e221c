Partial Module AIgogo

    ''' <summary>
    ''' Builds the push-out candidate list in the module-level TeOSI array for a target lesson
    ''' placed on day selDD, starting at period selHH. Slot 1 holds the target. Each later slot
    ''' holds a distinct lesson that occupies the target's InClass2020, InTeach2020 or InRoom2020
    ''' entry in one of the periods the target would cover. For each candidate the method counts its
    ''' remaining periods and finds its current start. When it returns, TeOSIMAX is the index of the
    ''' last candidate and selANN is 1.
    ''' </summary>
    Public Sub sOsiMAKE(ByRef sTeianO As tblTEIAN, selDD As Integer, selHH As Integer, Optional ByRef selANN As Integer = 0)
        '入力された授業を押し出し候補として、TeOSI配列を作る

        Dim ii As Integer
        ' Period index on day selDD being scanned. It runs from selHH to selHH + wWN - 1.
        Dim iii As Integer
        ' Slot index within a DDHH entry. Slot 0 of intNum holds the occupant count, and the
        ' occupants sit in slots 1 to that count.
        Dim xxx As Integer
        ' Row of the elective target's CRLT table. It is used only when sTeianO.intSJ is 2.
        Dim zzz As Integer

        ' Walks every earlier TeOSI entry, slot 1 included, for the duplicate check.
        Dim jjj As Integer
        ' Walks the candidate's own entries in JUGYO or Sentaku to count its periods and find its
        ' start.
        Dim aaa As Integer

        ' Start period of the candidate: the intHnum of its first entry whose intJnum matches, or
        ' 0 when none match.
        Dim pDHH As Integer
        ' The target's intKnum. Offset by the period, it selects which character of a row's jFlg
        ' string is tested.
        Dim pKnum As Integer

        ' Extra seats the elective target needs in the current row's room. It is 0 when
        ' DiciRR_Renamed has no entry for that room.
        Dim mchK As Integer
        ' Set to 1 when the new entry repeats an earlier one, which makes the append be undone.
        Dim mchF As Integer

        ' Index of the target in JUGYO when it is a timetable lesson, or in Sentaku when it is an
        ' elective.
        Dim lngG As Integer
        ' Index into InClass2020, taken from a CRLT row's intC.
        Dim lngP As Integer
        ' Index into Room and InRoom2020, taken from a CRLT row's intR.
        Dim lngR As Integer
        ' Index into InTeach2020, taken from a CRLT row's intT.
        Dim lngT As Integer

        ' Counts timetable candidates, found through InClass2020 or InTeach2020, whose first CRLT
        ' row uses the target's room. It is never reset between periods, so one match turns off
        ' the room scan for every later period of a timetable target. The elective branch never
        ' reads it.
        Dim wJG As Integer
        ' Number of periods to scan. It comes from the target's intLEN and is then capped.
        Dim wWN As Integer

        ' Keyed by room index. The value is the last occupant slot already taken in that room
        ' during the current period, so the next scan of that room starts after it.
        Dim dic1 As New Dictionary(Of Integer, Integer)

        ' This is replaced on every call so that vacancies recorded for an earlier target do not
        ' carry over.
        TENAOSI.OsiDicDHRNeededVacancy = New System.Collections.Concurrent.ConcurrentDictionary(Of Integer, System.Collections.Concurrent.ConcurrentDictionary(Of Tuple(Of Integer, Integer), Short))


        '対象授業を押し出し候補のTeOSI(1)に初期設定する。
        TeOSIMAX = 1
        ' TeOSI is always sized TeOSIMAX + 1, so one spare element follows the last entry. Index 0
        ' is unused, and candidates start at 2.
        ReDim TeOSI(TeOSIMAX + 1)
        ' Slot 1 holds the value returned by Clones. Its destination fields are then set to the
        ' requested day and period.
        TeOSI(1) = sTeianO.Clones
        ' Candidates keep intDDD and intDHH at 0, so after this call only slot 1 carries a
        ' destination.
        TeOSI(1).intDDD = selDD
        TeOSI(1).intDHH = selHH


        '対象授業の残コマ数を求める。
        wWN = sTeianO.intLEN
        ' Starting at 0 leaves the room scan enabled until a shared-room candidate is counted.
        wJG = 0

        ' At most gintHour periods are scanned. A lesson with intLEN 8 and gintHour 6 checks selHH
        ' to selHH + 5. selHH + wWN - 1 must still be a valid period index of DDHH(selDD).
        If wWN > gintHour Then wWN = gintHour

        ' intSJ 1 selects the timetable branch, which reads JUGYO, and 2 selects the elective
        ' branch, which reads Sentaku. Any other value scans nothing.
        If sTeianO.intSJ = 1 Then
            '対象授業が時間割授業の場合


            lngG = sTeianO.intNum
            ' A timetable target uses only its first CRLT row, so each period checks one class,
            ' one teacher and one room.
            lngP = JUGYO(lngG).CRLT(0).intC
            lngR = JUGYO(lngG).CRLT(0).intR
            lngT = JUGYO(lngG).CRLT(0).intT

            ' iii walks the target's consecutive periods starting at selHH.
            For ii = 1 To wWN

                ' With selHH 3 and wWN 2, the loop scans periods 3 and then 4.
                iii = selHH + ii - 1

                ' dic1 is per period, so occupants taken in one period do not shorten the room
                ' scan in the next.
                If dic1.Count > 0 Then dic1.Clear()

                '対象の時限にいる先生から、押し出し候補を調べる。
                If InClass2020(lngP).DDHH(selDD)(iii).intNum(0) > 0 Then
                    '対象の先生が授業している場合
                    For xxx = 1 To InClass2020(lngP).DDHH(selDD)(iii).intNum(0)

                        ' The entry is appended before it is checked, so the duplicate test can
                        ' compare it with slots 1 to TeOSIMAX - 1.
                        TeOSIMAX += 1
                        ' Preserve keeps every entry already collected. The array stays one
                        ' element longer than TeOSIMAX.
                        ReDim Preserve TeOSI(TeOSIMAX + 1)
                        ' intNum indexes JUGYO when intSJ is 1 and Sentaku when intSJ is 2. The
                        ' counting below picks its table on that basis.
                        TeOSI(TeOSIMAX).intNum = InClass2020(lngP).DDHH(selDD)(iii).intNum(xxx)
                        ' VB converts True to -1, so an HOPT above 29 gives 1 - (-1) = 2
                        ' (elective) and any other HOPT gives 1 - 0 = 1 (timetable lesson). This
                        ' 1/2 coding must match TeOSI(1).intSJ for the duplicate check to work.
                        TeOSI(TeOSIMAX).intSJ = 1 - CType(InClass2020(lngP).DDHH(selDD)(iii).intHOPT(xxx) > 29, Short)
                        ' intJnum selects which group of the lesson's entries this occupant
                        ' belongs to. Together with intSJ and intNum, it identifies a candidate
                        ' for deduplication.
                        TeOSI(TeOSIMAX).intJnum = InClass2020(lngP).DDHH(selDD)(iii).intJnum(xxx)

                        ' Reset for each occupant, because the previous one may have been a
                        ' duplicate.
                        mchF = 0
                        If TeOSIMAX > 1 Then
                            For jjj = 1 To TeOSIMAX - 1
                                ' The comparison includes TeOSI(1), so the target lesson never
                                ' becomes its own candidate. A lesson that spans several scanned
                                ' periods, or blocks through both class and teacher, is listed
                                ' only once.
                                If TeOSI(jjj).intSJ = TeOSI(TeOSIMAX).intSJ And TeOSI(jjj).intNum = TeOSI(TeOSIMAX).intNum And TeOSI(jjj).intJnum = TeOSI(TeOSIMAX).intJnum Then
                                    mchF = 1
                                    Exit For
                                End If
                            Next
                        End If

                        ' Only a new candidate gets its remaining fields. A duplicate's slot is
                        ' given back.
                        If mchF = 0 Then

                            ' intKnum is copied from the same slot's intJnum.
                            TeOSI(TeOSIMAX).intKnum = InClass2020(lngP).DDHH(selDD)(iii).intJnum(xxx)

                            ' Both start at 0 because the loop below builds up the count and the
                            ' start.
                            TeOSI(TeOSIMAX).intLEN = 0
                            pDHH = 0

                            If TeOSI(TeOSIMAX).intSJ = 1 Then
                                '押し出し候補が時間割授業の場合

                                '押し出し余力（残コマ数）を求める
                                For aaa = 1 To JUGYO(TeOSI(TeOSIMAX).intNum).numMAX
                                    ' intLEN counts the candidate's entries with the same intJnum,
                                    ' which are its remaining periods. pDHH takes the intHnum of
                                    ' the first such entry. If none match, both stay 0.
                                    If JUGYO(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                        ' Only the first match sets pDHH, in array order rather
                                        ' than by smallest period. With matching entries at
                                        ' intHnum 4 and then 2, pDHH is 4 and intLEN is 2.
                                        If pDHH = 0 Then
                                            pDHH = JUGYO(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                        End If
                                        TeOSI(TeOSIMAX).intLEN += 1
                                    End If
                                Next

                                ' Only the candidate's first CRLT row is compared with the
                                ' target's room. Elective candidates are never counted here.
                                If lngR = JUGYO(TeOSI(TeOSIMAX).intNum).CRLT(0).intR Then
                                    ' Only timetable candidates found through the class or teacher
                                    ' are counted here, and a match disables every later room scan
                                    ' in this call.
                                    wJG += 1
                                End If

                            Else
                                '押し出し候補が選択随意科目の場合

                                '押し出し余力（残コマ数）を求める
                                For aaa = 1 To Sentaku(TeOSI(TeOSIMAX).intNum).numMAX
                                    ' The same count and start search as for a timetable
                                    ' candidate, but over Sentaku. Elective candidates also skip
                                    ' the shared-room check.
                                    If Sentaku(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                        If pDHH = 0 Then
                                            pDHH = Sentaku(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                        End If
                                        TeOSI(TeOSIMAX).intLEN += 1
                                    End If

                                Next
                            End If

                            ' The candidate was found on selDD, so that is its current day and
                            ' pDHH is its current start. The destination and room fields are left
                            ' at 0 here.
                            TeOSI(TeOSIMAX).intSDD = selDD
                            ' pDHH of 0 means no entry matched, and intSHH then gives no start
                            ' period.
                            TeOSI(TeOSIMAX).intSHH = pDHH
                            TeOSI(TeOSIMAX).intDDD = 0
                            TeOSI(TeOSIMAX).intDHH = 0
                            TeOSI(TeOSIMAX).intRSel = 0
                            TeOSI(TeOSIMAX).intRR = 0

                        Else
                            ' This undoes the append. The overwritten fields of that slot now lie
                            ' past TeOSIMAX, and the next append overwrites them.
                            TeOSIMAX -= 1
                        End If

                    Next

                End If


                '対象の時限にいる片目から、押し出し候補を調べる。
                If InTeach2020(lngT).DDHH(selDD)(iii).intNum(0) > 0 Then
                    '片目の先生が授業している場合
                    For xxx = 1 To InTeach2020(lngT).DDHH(selDD)(iii).intNum(0)

                        ' The same append and duplicate check as in the InClass2020 scan, now for
                        ' occupants of the target's InTeach2020 entry. A lesson already taken from
                        ' InClass2020 in this period or an earlier one matches an existing slot
                        ' and is dropped.
                        TeOSIMAX += 1
                        ReDim Preserve TeOSI(TeOSIMAX + 1)
                        TeOSI(TeOSIMAX).intNum = InTeach2020(lngT).DDHH(selDD)(iii).intNum(xxx)
                        ' The same 1/2 coding from HOPT as in the InClass2020 scan.
                        TeOSI(TeOSIMAX).intSJ = 1 - CType(InTeach2020(lngT).DDHH(selDD)(iii).intHOPT(xxx) > 29, Short)
                        TeOSI(TeOSIMAX).intJnum = InTeach2020(lngT).DDHH(selDD)(iii).intJnum(xxx)

                        mchF = 0
                        If TeOSIMAX > 1 Then
                            For jjj = 1 To TeOSIMAX - 1
                                If TeOSI(jjj).intSJ = TeOSI(TeOSIMAX).intSJ And TeOSI(jjj).intNum = TeOSI(TeOSIMAX).intNum And TeOSI(jjj).intJnum = TeOSI(TeOSIMAX).intJnum Then
                                    mchF = 1
                                    Exit For
                                End If
                            Next
                        End If

                        If mchF = 0 Then
                            ' As before, intKnum takes the occupant's intJnum.
                            TeOSI(TeOSIMAX).intKnum = InTeach2020(lngT).DDHH(selDD)(iii).intJnum(xxx)

                            ' Reset for this candidate before its periods are counted.
                            TeOSI(TeOSIMAX).intLEN = 0
                            pDHH = 0

                            If TeOSI(TeOSIMAX).intSJ = 1 Then
                                '押し出し候補が時間割授業の場合

                                '押し出し余力（残コマ数）を求める
                                For aaa = 1 To JUGYO(TeOSI(TeOSIMAX).intNum).numMAX
                                    If JUGYO(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                        If pDHH = 0 Then
                                            pDHH = JUGYO(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                        End If
                                        TeOSI(TeOSIMAX).intLEN += 1
                                    End If
                                Next

                                ' The same shared-room count. A match from either scan in this
                                ' period already stops the room scan that follows.
                                If lngR = JUGYO(TeOSI(TeOSIMAX).intNum).CRLT(0).intR Then
                                    wJG += 1
                                End If

                            Else
                                '押し出し候補が選択随意科目の場合

                                '押し出し余力（残コマ数）を求める
                                For aaa = 1 To Sentaku(TeOSI(TeOSIMAX).intNum).numMAX
                                    If Sentaku(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                        If pDHH = 0 Then
                                            pDHH = Sentaku(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                        End If
                                        TeOSI(TeOSIMAX).intLEN += 1
                                    End If

                                Next
                            End If

                            ' Current day and start, with no destination and no room data, as for
                            ' candidates from InClass2020.
                            TeOSI(TeOSIMAX).intSDD = selDD
                            TeOSI(TeOSIMAX).intSHH = pDHH
                            TeOSI(TeOSIMAX).intDDD = 0
                            TeOSI(TeOSIMAX).intDHH = 0
                            TeOSI(TeOSIMAX).intRSel = 0
                            TeOSI(TeOSIMAX).intRR = 0

                        Else
                            TeOSIMAX -= 1
                        End If

                    Next

                End If

                '対象の時限にいる教室から、押し出し候補を調べる。
                If InRoom2020(lngR).DDHH(selDD)(iii).intNum(0) >= Room(lngR).intLEN And lngR > 0 And wJG = 0 Then
                    ' Reached only when the room holds at least as many occupants as its capacity,
                    ' for example three occupants in a room with intLEN 3, the room index is
                    ' positive, and no shared-room candidate has been counted. The map entry
                    ' starts at 0, so the first scan begins at slot 1.
                    If dic1.ContainsKey(lngR) = False Then
                        dic1.Add(lngR, 0)
                    End If

                    '教室にいる授業から、押し出し候補を調べる。
                    For xxx = 1 + dic1(lngR) To InRoom2020(lngR).DDHH(selDD)(iii).intNum(0)

                        ' Only occupants with an HOPT of 10 to 13 or 30 to 33 can be pushed out.
                        ' Others are passed over, and the loop moves to the next slot. Codes in
                        ' the 30s give intSJ 2.
                        If InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 10 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 11 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 12 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 13 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 30 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 31 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 32 Or
                            InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 33 Then

                            ' The same append and duplicate check as above. Because of the Exit
                            ' For below, at most one room occupant is tried per room per scan.
                            TeOSIMAX += 1
                            ReDim Preserve TeOSI(TeOSIMAX + 1)
                            TeOSI(TeOSIMAX).intNum = InRoom2020(lngR).DDHH(selDD)(iii).intNum(xxx)
                            TeOSI(TeOSIMAX).intSJ = 1 - CType(InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) > 29, Short)
                            ' intJnum again feeds both the duplicate test and the period count.
                            TeOSI(TeOSIMAX).intJnum = InRoom2020(lngR).DDHH(selDD)(iii).intJnum(xxx)

                            mchF = 0
                            If TeOSIMAX > 1 Then
                                For jjj = 1 To TeOSIMAX - 1
                                    If TeOSI(jjj).intSJ = TeOSI(TeOSIMAX).intSJ And TeOSI(jjj).intNum = TeOSI(TeOSIMAX).intNum And TeOSI(jjj).intJnum = TeOSI(TeOSIMAX).intJnum Then
                                        mchF = 1
                                        Exit For
                                    End If
                                Next
                            End If

                            If mchF = 0 Then

                                TeOSI(TeOSIMAX).intKnum = InRoom2020(lngR).DDHH(selDD)(iii).intJnum(xxx)

                                ' Reset because the count and start are recomputed for this room
                                ' occupant.
                                TeOSI(TeOSIMAX).intLEN = 0
                                pDHH = 0

                                ' Room candidates are counted the same way, but the shared-room
                                ' counter is not touched, because the room is already the one
                                ' being scanned.
                                If TeOSI(TeOSIMAX).intSJ = 1 Then
                                    '押し出し候補が時間割授業の場合

                                    '押し出し余力（残コマ数）を求める
                                    For aaa = 1 To JUGYO(TeOSI(TeOSIMAX).intNum).numMAX
                                        If JUGYO(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                            If pDHH = 0 Then
                                                pDHH = JUGYO(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                            End If

                                            TeOSI(TeOSIMAX).intLEN += 1
                                        End If
                                    Next

                                Else
                                    '押し出し候補が選択随意科目の場合

                                    '押し出し余力（残コマ数）を求める
                                    For aaa = 1 To Sentaku(TeOSI(TeOSIMAX).intNum).numMAX
                                        If Sentaku(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                            If pDHH = 0 Then
                                                pDHH = Sentaku(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                            End If

                                            TeOSI(TeOSIMAX).intLEN += 1
                                        End If
                                    Next
                                End If

                                ' Current day and start, with no destination yet.
                                TeOSI(TeOSIMAX).intSDD = selDD
                                TeOSI(TeOSIMAX).intSHH = pDHH
                                TeOSI(TeOSIMAX).intDDD = 0
                                TeOSI(TeOSIMAX).intDHH = 0

                                ' Room data is attached only when gintUsers is 5, gintIdoSel is
                                ' non-zero and the room's capacity is not 1. Otherwise intRSel and
                                ' intRR stay 0.
                                If Not (gintUsers = 5) Or gintIdoSel = 0 Or Room(lngR).intLEN = 1 Then
                                    ' Candidates from InClass2020 or InTeach2020 always keep
                                    ' intRSel and intRR at 0. Only room candidates can carry room
                                    ' data.
                                    TeOSI(TeOSIMAX).intRSel = 0
                                    TeOSI(TeOSIMAX).intRR = 0
                                Else
                                    ' intRSel takes the room capacity, and intRR takes the room
                                    ' index.
                                    TeOSI(TeOSIMAX).intRSel = Room(lngR).intLEN
                                    TeOSI(TeOSIMAX).intRR = lngR
                                End If

                            Else
                                ' This undoes the append of a duplicate. The slot is still
                                ' recorded in dic1 below.
                                TeOSIMAX -= 1
                            End If

                            ' This is recorded even when the occupant was a duplicate, so the next
                            ' scan of this room moves past it instead of stopping on it again.
                            dic1(lngR) = xxx
                            ' The scan stops after the first occupant with a listed HOPT, whether
                            ' that occupant was added or was a duplicate.
                            Exit For
                        End If

                    Next

                End If

            Next

        ElseIf sTeianO.intSJ = 2 Then
            '対象授業が選択授業の場合

            pKnum = sTeianO.intKnum
            ' For an elective target, lngG indexes Sentaku.
            lngG = sTeianO.intNum

            ' Each period is checked against every CRLT row of the elective.
            For ii = 1 To wWN

                ' dic1 is cleared per period, not per row, so rows that share a room in the same
                ' period continue from each other's position.
                If dic1.Count > 0 Then dic1.Clear()

                ' Elective rows are read from index 1. CRLT(0) is used only for timetable targets.
                For zzz = 1 To Sentaku(lngG).intCRLTMAX

                    ' Each row brings its own class, room and teacher indices, so one elective can
                    ' block several of each.
                    lngP = Sentaku(lngG).CRLT(zzz).intC
                    lngR = Sentaku(lngG).CRLT(zzz).intR
                    lngT = Sentaku(lngG).CRLT(zzz).intT

                    ' Reset for each row, so a room with no DiciRR_Renamed entry needs no extra
                    ' seats.
                    mchK = 0
                    If Sentaku(lngG).DiciRR_Renamed.ContainsKey(lngR) Then
                        ' mchK is the number of extra seats this elective needs in room lngR for
                        ' period intJnum + ii - 1. Rooms absent from DiciRR_Renamed need none.
                        mchK = Sentaku(lngG).DiciRR_Renamed(lngR)(sTeianO.intJnum + ii - 1)
                    End If
                    ' Mid is 1-based, so pKnum + ii - 1 must be at least 1 or Mid throws. A
                    ' position past the end of jFlg returns an empty string, which skips the row.
                    ' Only rows marked "○" for this period are checked.
                    If Mid(CType(Sentaku(lngG).CRLT(zzz).jFlg, String), pKnum + ii - 1, 1) = "○" Then
                        '対象の時限にいる先生から、押し出し候補を調べる。
                        iii = selHH + ii - 1

                        ' The same class scan as for a timetable target, repeated for each flagged
                        ' row and period. Nothing here updates wJG, so the room scan below always
                        ' follows.
                        If InClass2020(lngP).DDHH(selDD)(iii).intNum(0) > 0 Then
                            '対象の先生が授業している場合
                            For xxx = 1 To InClass2020(lngP).DDHH(selDD)(iii).intNum(0)

                                ' Append first, then check against slots 1 to TeOSIMAX - 1, as in
                                ' the timetable branch.
                                TeOSIMAX += 1
                                ReDim Preserve TeOSI(TeOSIMAX + 1)
                                TeOSI(TeOSIMAX).intNum = InClass2020(lngP).DDHH(selDD)(iii).intNum(xxx)
                                ' The same HOPT coding: above 29 gives 2, otherwise 1.
                                TeOSI(TeOSIMAX).intSJ = 1 - CType(InClass2020(lngP).DDHH(selDD)(iii).intHOPT(xxx) > 29, Short)
                                TeOSI(TeOSIMAX).intJnum = InClass2020(lngP).DDHH(selDD)(iii).intJnum(xxx)

                                mchF = 0
                                If TeOSIMAX > 1 Then
                                    For jjj = 1 To TeOSIMAX - 1
                                        If TeOSI(jjj).intSJ = TeOSI(TeOSIMAX).intSJ And TeOSI(jjj).intNum = TeOSI(TeOSIMAX).intNum And TeOSI(jjj).intJnum = TeOSI(TeOSIMAX).intJnum Then
                                            mchF = 1
                                            Exit For
                                        End If
                                    Next
                                End If

                                If mchF = 0 Then

                                    ' As in the other scans, intKnum takes the occupant's intJnum.
                                    TeOSI(TeOSIMAX).intKnum = InClass2020(lngP).DDHH(selDD)(iii).intJnum(xxx)
                                    TeOSI(TeOSIMAX).intLEN = 0
                                    pDHH = 0

                                    ' Counting works the same way, and no shared-room check is
                                    ' made in this branch.
                                    If TeOSI(TeOSIMAX).intSJ = 1 Then
                                        '押し出し候補が時間割授業の場合

                                        '押し出し余力（残コマ数）を求める
                                        For aaa = 1 To JUGYO(TeOSI(TeOSIMAX).intNum).numMAX
                                            If JUGYO(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                                If pDHH = 0 Then
                                                    pDHH = JUGYO(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                                End If

                                                TeOSI(TeOSIMAX).intLEN += 1
                                            End If
                                        Next

                                    Else
                                        '押し出し候補が選択随意科目の場合

                                        '押し出し余力（残コマ数）を求める
                                        For aaa = 1 To Sentaku(TeOSI(TeOSIMAX).intNum).numMAX
                                            If Sentaku(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                                If pDHH = 0 Then
                                                    pDHH = Sentaku(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                                End If

                                                TeOSI(TeOSIMAX).intLEN += 1
                                            End If
                                        Next
                                    End If

                                    ' Current day and start, with destination and room fields at
                                    ' 0.
                                    TeOSI(TeOSIMAX).intSDD = selDD
                                    TeOSI(TeOSIMAX).intSHH = pDHH
                                    TeOSI(TeOSIMAX).intDDD = 0
                                    TeOSI(TeOSIMAX).intDHH = 0
                                    TeOSI(TeOSIMAX).intRSel = 0
                                    TeOSI(TeOSIMAX).intRR = 0

                                Else
                                    ' This gives back the slot of a duplicate occupant.
                                    TeOSIMAX -= 1
                                End If

                            Next

                        End If

                        '対象の時限にいる片目から、押し出し候補を調べる。
                        If InTeach2020(lngT).DDHH(selDD)(iii).intNum(0) > 0 Then
                            '片目の先生が授業している場合
                            For xxx = 1 To InTeach2020(lngT).DDHH(selDD)(iii).intNum(0)

                                ' The teacher scan for this row, with the same append and
                                ' duplicate handling.
                                TeOSIMAX += 1
                                ReDim Preserve TeOSI(TeOSIMAX + 1)
                                TeOSI(TeOSIMAX).intNum = InTeach2020(lngT).DDHH(selDD)(iii).intNum(xxx)
                                ' The same HOPT coding as above.
                                TeOSI(TeOSIMAX).intSJ = 1 - CType(InTeach2020(lngT).DDHH(selDD)(iii).intHOPT(xxx) > 29, Short)
                                TeOSI(TeOSIMAX).intJnum = InTeach2020(lngT).DDHH(selDD)(iii).intJnum(xxx)

                                mchF = 0
                                If TeOSIMAX > 1 Then
                                    For jjj = 1 To TeOSIMAX - 1
                                        If TeOSI(jjj).intSJ = TeOSI(TeOSIMAX).intSJ And TeOSI(jjj).intNum = TeOSI(TeOSIMAX).intNum And TeOSI(jjj).intJnum = TeOSI(TeOSIMAX).intJnum Then
                                            mchF = 1
                                            Exit For
                                        End If
                                    Next
                                End If

                                If mchF = 0 Then
                                    ' intKnum is taken from the occupant's intJnum.
                                    TeOSI(TeOSIMAX).intKnum = InTeach2020(lngT).DDHH(selDD)(iii).intJnum(xxx)
                                    TeOSI(TeOSIMAX).intLEN = 0
                                    pDHH = 0

                                    ' The count and start search is the same as in every other
                                    ' scan.
                                    If TeOSI(TeOSIMAX).intSJ = 1 Then
                                        '押し出し候補が時間割授業の場合

                                        '押し出し余力（残コマ数）を求める
                                        For aaa = 1 To JUGYO(TeOSI(TeOSIMAX).intNum).numMAX
                                            If JUGYO(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                                If pDHH = 0 Then
                                                    pDHH = JUGYO(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                                End If

                                                TeOSI(TeOSIMAX).intLEN += 1
                                            End If
                                        Next

                                    Else
                                        '押し出し候補が選択随意科目の場合

                                        '押し出し余力（残コマ数）を求める
                                        For aaa = 1 To Sentaku(TeOSI(TeOSIMAX).intNum).numMAX
                                            If Sentaku(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                                If pDHH = 0 Then
                                                    pDHH = Sentaku(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                                End If

                                                TeOSI(TeOSIMAX).intLEN += 1
                                            End If
                                        Next
                                    End If

                                    ' Current day and start, with no destination and no room data.
                                    TeOSI(TeOSIMAX).intSDD = selDD
                                    TeOSI(TeOSIMAX).intSHH = pDHH
                                    TeOSI(TeOSIMAX).intDDD = 0
                                    TeOSI(TeOSIMAX).intDHH = 0
                                    TeOSI(TeOSIMAX).intRSel = 0
                                    TeOSI(TeOSIMAX).intRR = 0

                                Else
                                    ' This removes the duplicate entry.
                                    TeOSIMAX -= 1
                                End If

                            Next

                        End If

                        '対象の時限にいる教室から、押し出し候補を調べる。
                        If InRoom2020(lngR).DDHH(selDD)(iii).intNum(0) >= Room(lngR).intLEN OrElse InRoom2020(lngR).DDHH(selDD)(iii).intNum(0) + mchK > Room(lngR).intLEN Then

                            ' Unlike the timetable branch, this scan runs for room index 0 and
                            ' ignores wJG. It also runs when the room is not full but the extra
                            ' seats would overflow it: capacity 40, 38 present and mchK 3 give 41,
                            ' which is above 40.
                            If dic1.ContainsKey(lngR) = False Then
                                dic1.Add(lngR, 0)
                            End If

                            ' Several CRLT rows of the elective can share one room. dic1 resumes
                            ' after the occupant taken by the previous row, so each row that
                            ' shares the room picks a different occupant.
                            For xxx = 1 + dic1(lngR) To InRoom2020(lngR).DDHH(selDD)(iii).intNum(0)

                                If InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 10 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 11 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 12 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 13 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 30 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 31 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 32 Or
                                    InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) = 33 Then

                                    ' The same append as in the timetable room scan.
                                    TeOSIMAX += 1
                                    ReDim Preserve TeOSI(TeOSIMAX + 1)
                                    TeOSI(TeOSIMAX).intNum = InRoom2020(lngR).DDHH(selDD)(iii).intNum(xxx)
                                    ' HOPT 30 to 33 gives intSJ 2, and 10 to 13 gives 1.
                                    TeOSI(TeOSIMAX).intSJ = 1 - CType(InRoom2020(lngR).DDHH(selDD)(iii).intHOPT(xxx) > 29, Short)
                                    TeOSI(TeOSIMAX).intJnum = InRoom2020(lngR).DDHH(selDD)(iii).intJnum(xxx)

                                    mchF = 0
                                    If TeOSIMAX > 1 Then
                                        For jjj = 1 To TeOSIMAX - 1
                                            If TeOSI(jjj).intSJ = TeOSI(TeOSIMAX).intSJ And TeOSI(jjj).intNum = TeOSI(TeOSIMAX).intNum And TeOSI(jjj).intJnum = TeOSI(TeOSIMAX).intJnum Then
                                                mchF = 1
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If mchF = 0 Then

                                        ' intKnum is taken from the occupant's intJnum, as
                                        ' elsewhere.
                                        TeOSI(TeOSIMAX).intKnum = InRoom2020(lngR).DDHH(selDD)(iii).intJnum(xxx)
                                        TeOSI(TeOSIMAX).intLEN = 0
                                        pDHH = 0

                                        ' The count and start search is the same as in the other
                                        ' scans.
                                        If TeOSI(TeOSIMAX).intSJ = 1 Then
                                            '押し出し候補が時間割授業の場合

                                            '押し出し余力（残コマ数）を求める
                                            For aaa = 1 To JUGYO(TeOSI(TeOSIMAX).intNum).numMAX
                                                If JUGYO(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                                    If pDHH = 0 Then
                                                        pDHH = JUGYO(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                                    End If

                                                    TeOSI(TeOSIMAX).intLEN += 1
                                                End If
                                            Next

                                        Else
                                            '押し出し候補が選択随意科目の場合

                                            '押し出し余力（残コマ数）を求める
                                            For aaa = 1 To Sentaku(TeOSI(TeOSIMAX).intNum).numMAX
                                                ' Elective candidates take pDHH from the first
                                                ' matching Sentaku entry.
                                                If Sentaku(TeOSI(TeOSIMAX).intNum).intJnum(aaa) = TeOSI(TeOSIMAX).intJnum Then
                                                    If pDHH = 0 Then
                                                        pDHH = Sentaku(TeOSI(TeOSIMAX).intNum).intHnum(aaa)
                                                    End If
                                                    TeOSI(TeOSIMAX).intLEN += 1
                                                End If
                                            Next
                                        End If

                                        ' Current day and start. pDHH also becomes part of the
                                        ' vacancy key below.
                                        TeOSI(TeOSIMAX).intSDD = selDD
                                        TeOSI(TeOSIMAX).intSHH = pDHH
                                        TeOSI(TeOSIMAX).intDDD = 0
                                        TeOSI(TeOSIMAX).intDHH = 0

                                        ' This is the same rule as in the timetable case. Only in
                                        ' this branch is a needed vacancy also recorded for the
                                        ' room.
                                        If Not (gintUsers = 5) Or gintIdoSel = 0 Or Room(lngR).intLEN = 1 Then
                                            TeOSI(TeOSIMAX).intRSel = 0
                                            TeOSI(TeOSIMAX).intRR = 0
                                        Else
                                            ' Room data is set as in the timetable branch, and the
                                            ' vacancy record below is added to it.
                                            TeOSI(TeOSIMAX).intRSel = Room(lngR).intLEN
                                            TeOSI(TeOSIMAX).intRR = lngR

                                            '教室移動が使えない選択科目の組み込み
                                            If OsiDicDHRNeededVacancy Is Nothing Then
                                                OsiDicDHRNeededVacancy = New Concurrent.ConcurrentDictionary(Of Integer, Concurrent.ConcurrentDictionary(Of Tuple(Of Integer, Integer), Short))
                                            End If
                                            ' The inner dictionary for a room is created when it
                                            ' is first needed. It maps a (day, start period) pair
                                            ' to the number of seats that must be freed.
                                            If OsiDicDHRNeededVacancy.ContainsKey(lngR) = False Then
                                                ' TryAdd does not replace an existing key.
                                                OsiDicDHRNeededVacancy.TryAdd(lngR, New Concurrent.ConcurrentDictionary(Of Tuple(Of Integer, Integer), Short))
                                            End If
                                            ' The existence check plus TryAdd keeps the first
                                            ' value stored for each key in this call.
                                            If OsiDicDHRNeededVacancy(lngR).ContainsKey(New Tuple(Of Integer, Integer)(selDD, pDHH)) Then
                                            Else
                                                ' Needed vacancy = mchK + occupants - capacity. With
                                                ' 40 seats, 38 present and mchK 3 this stores 1. The
                                                ' key is the day and the candidate's starting period
                                                ' pDHH, not the scanned period, and the first value
                                                ' stored for a key is kept.
                                                OsiDicDHRNeededVacancy(lngR).TryAdd(New Tuple(Of Integer, Integer)(selDD, pDHH), (mchK + InRoom2020(lngR).DDHH(selDD)(iii).intNum(0)) - Room(lngR).intLEN)
                                            End If

                                        End If

                                    Else
                                        ' This removes the duplicate, as in the other scans.
                                        TeOSIMAX -= 1
                                    End If

                                    ' Recorded for duplicates too, so the next row that shares
                                    ' this room in this period starts at slot xxx + 1.
                                    dic1(lngR) = xxx
                                    ' Each row takes at most one occupant of a room per period.
                                    Exit For

                                End If

                            Next

                        End If

                    End If

                Next

            Next

        End If

        ' This is set only after the whole scan finishes. A target whose intSJ is neither 1 nor 2
        ' leaves TeOSI holding just the target and still sets 1.
        selANN = 1

    End Sub

End Module

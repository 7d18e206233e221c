Option Strict Off
Option Explicit On
Imports System.Math

Partial Module AI2020

    ''' <summary>
    ''' Marks the rearrangement grid sTenaARI around every slot where the moved item, or items
    ''' related to it, differ from gintKihon.iNM. Bol62 marks a start point, BolAR(34) marks the
    ''' band around it, and RType is set to -1 on each. Flags are only ever set, never cleared, so
    ''' stale marks stay unless the caller resets the grid first. intSJ 1 takes the lesson path and
    ''' any other value takes the elective path.
    ''' </summary>
    Friend Function fChkObi2020(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As AI2020.INMSet()()) As Integer
        ' A runtime error, such as an index outside sTenaARI or the tables, skips only the failing
        ' statement and execution carries on. A partial set of marks is therefore possible. No
        ' return value is ever assigned, so callers always receive 0.
        On Error Resume Next

        ' x and y visit every day and hour of the week. X2,Y2 is the back end, which walks toward
        ' earlier slots, and X1,Y1 is the front end, which walks toward later ones. Both ends
        ' restart on the scanned slot for each centre, so nothing carries over from one centre to
        ' the next. j counts the steps of one walk.
        Dim j, x, y, X1, Y1, X2, Y2 As Integer

        ' cLESSON and bcCLASS are the match keys of the gintNIDOBI 0 paths, where every lesson and
        ' elective is compared against them. The narrow paths leave them at 0 and never read them.
        Dim cLESSON, bcCLASS As Integer
        cLESSON = 0
        bcCLASS = 0
        ' NN indexes JUGYO or Sentaku depending on the path, and on the wide paths it also serves
        ' as a loop variable, so any value it held is overwritten. p is the block length of the
        ' moved item. dd, vv and oo index electives or CRLT entries.
        Dim dd, NN, p, JJ, KK, vv, oo As Integer
        Dim cLES, cCLA As Integer
        ' At 0, pp takes nothing off the band. Only the two gintNIDOBI paths give it a rounded
        ' value. The wide elective path reuses it as a loop index.
        Dim pp As Integer = 0
        ' gintOBIFLG sets the band width. At 0 or below nothing is marked.
        If gintOBIFLG > 0 Then
            ' With gintNIDOBI > 0 only the moved item itself is scanned. Otherwise every lesson
            ' and elective sharing its lesson and class is scanned as well.
            If gintNIDOBI > 0 Then
                ' intSJ chooses which table NN indexes: JUGYO when it is 1, Sentaku for any other
                ' value. The same number therefore reaches a different table depending on intSJ.
                If TenaTEIAN.intSJ = 1 Then '授業
                    ' NN stays fixed on this path, so only this one lesson's iOPT grid is compared
                    ' with gintKihon.iNM.
                    NN = TenaTEIAN.intNum
                    JJ = TenaTEIAN.intJnum
                    KK = TenaTEIAN.intKnum
                    ' p comes from the moved item, not from JUGYO(NN). At p 0 the preliminary walk
                    ' is skipped, as at p 1, but the band loop runs one step fewer. With
                    ' gintOBIFLG 3 and pp 2, p 1 gives 1 step and p 0 gives none.
                    p = TenaTEIAN.intLEN
                    ' Only the first CRLT entry decides the correction for a lesson.
                    If Define.Lesson(JUGYO(NN).CRLT(0).intL).int2PerDay = 1 Then
                        ' Assigning a Double to an Integer rounds half to even. gintOBIFLG 1 gives
                        ' pp 1, 3 gives 2, 4 gives 2 (from 2.5) and 6 gives 4 (from 3.5). pp
                        ' shortens the band walked below.
                        pp = (gintOBIFLG + 1) / 2 '移動禁止開始位置補正
                    Else
                        ' With int2PerDay anything but 1, the full gintOBIFLG + p - 1 steps are
                        ' walked on each side. gintOBIFLG 3 and p 2 give 4.
                        pp = 0
                    End If
                    ' With numMAX 0 or less nothing is flagged on this path, and the grid keeps
                    ' exactly what the caller passed in.
                    If JUGYO(NN).numMAX >= 1 Then
                        ' Days form the outer loop and hours the inner one, so centres are taken
                        ' in week order. Overlapping bands from two centres set the same flags
                        ' again, so the final grid does not depend on that order.
                        For x = 1 To gintDay
                            '2012.02.02 定数化
                            For y = 1 To gintHour
                                ' Every slot whose iOPT differs from the base value becomes the
                                ' centre of a band.
                                If JUGYO(NN).iOPT(x, y) <> gintKihon.iNM(x, y) Then
                                    ' intSJ = 1 always holds on this path, so the test reduces to
                                    ' the slot. The moved lesson's starting slot (intSDD, intSHH)
                                    ' gets no band; all its other differing slots do.
                                    If Not (TenaTEIAN.intSJ = 1 And NN = TenaTEIAN.intNum And x = TenaTEIAN.intSDD And y = TenaTEIAN.intSHH) Then
                                        '手動入れ替え不可設定
                                        X1 = x
                                        ' Both ends begin on the centre slot. The day and hour of
                                        ' each end then change independently as they wrap.
                                        X2 = X1
                                        Y1 = y
                                        Y2 = Y1
                                        ' In a 6-hour day with no skipped slots, centre (2,5) and
                                        ' p 3 leave the back end at (2,3) and the front end at
                                        ' (3,1). The second forward step wraps past hour 6.
                                        If p > 1 Then

                                            ' Moves the back end p-1 usable slots earlier and the
                                            ' front end p-1 usable slots later. The band then
                                            ' surrounds the whole p-period block rather than its
                                            ' first slot.
                                            For j = 1 To p - 1 '初期スロットより前へもたどる
                                                ' Each of the p-1 iterations moves the back end
                                                ' exactly one usable slot, and a run of skipped
                                                ' slots costs no extra iteration. If hours 2 and 3
                                                ' of day 1 are skipped values, one step back from
                                                ' (1,4) lands on (1,1).
                                                Y2 = Y2 - 1
                                                ' The week is walked as a ring. Stepping back from
                                                ' hour 1 of day x goes to hour gintHour of day x-1,
                                                ' and day 1 wraps to gintDay. With 5 days of 6
                                                ' hours, (1,1) steps back to (5,6).
                                                If Y2 < 1 Then
                                                    ' Moving to the previous day starts at its last
                                                    ' hour, so a day boundary does not stop the walk and
                                                    ' a band can spread over two days.
                                                    Y2 = gintHour
                                                    X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X2 < 1 Then
                                                        ' Day 1 wraps to the last day. A centre early on the
                                                        ' first day can therefore put its back band on the
                                                        ' last day of the week.
                                                        X2 = gintDay
                                                    End If
                                                End If
                                                ' Steps back past slots whose gintKihon.iNM is 0, 17
                                                ' or 57, so those slots are never flagged and every
                                                ' step lands on another value. At least one slot in
                                                ' the week must hold another value, or this loop
                                                ' keeps cycling the week.
                                                While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    ' Steps inside this loop use the same wrap rules as
                                                    ' the first step, so a run of skipped slots that
                                                    ' crosses a day boundary is passed as well.
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                End While
                                                ' The front end advances once per iteration, in step
                                                ' with the back end. The two ends skip
                                                ' independently, though, so afterwards they need not
                                                ' be the same number of raw slots from the centre.
                                                Y1 = Y1 + 1
                                                ' Forward wrapping mirrors the backward case: in a
                                                ' 5-by-6 week, (5,6) steps forward to (1,1).
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                                ' As on the back end, 0, 17 and 57 are passed over,
                                                ' so p-1 counts usable slots only.
                                                While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57
                                                    ' A front end that lands on a skipped value keeps
                                                    ' going. If (x, y+1) is skipped and (x, y+2) is
                                                    ' usable, one iteration moves the front end two raw
                                                    ' slots.
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                End While

                                            Next
                                        End If

                                        ' The start point is the front end after the p-1 steps,
                                        ' which is the last slot of the block. It equals (x, y)
                                        ' only when p is 1.
                                        sTenaARI(X1)(Y1).Bol62 = True '測定前1コマを起点とするため。
                                        ' RType -1 goes on the start point as well as on every
                                        ' band slot. Only Bol62 and BolAR(34) tell the start point
                                        ' and the band apart.
                                        sTenaARI(X1)(Y1).RType = -1

                                        ' Each step marks one slot ahead and one slot behind, so
                                        ' each side reaches gintOBIFLG - pp + p - 1 usable slots.
                                        ' With gintOBIFLG 3, pp 2 and p 2 that is 2 per side. With
                                        ' gintOBIFLG 1, pp 1 and p 1 the loop does not run and
                                        ' only the start point is marked.
                                        For j = 1 To gintOBIFLG - pp + p - 1
                                            ' Trace with 5 days of 6 hours, no skipped slots,
                                            ' centre (2,3), p 2, gintOBIFLG 3 and pp 2. The
                                            ' preliminary walk leaves the back end at (2,2) and
                                            ' the front end at (2,4), where Bol62 goes. The two
                                            ' band steps then flag (2,5) and (2,6) ahead, and
                                            ' (2,1) and (1,6) behind.
                                            Y1 = Y1 + 1
                                            If Y1 > gintHour Then
                                                Y1 = 1
                                                X1 = X1 + 1
                                                If X1 > gintDay Then
                                                    X1 = 1
                                                End If
                                            End If
                                            ' Skipped values get no flag. A band over a run of
                                            ' them reaches further in raw slots, but never flags
                                            ' more usable slots than the loop count.
                                            While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                            End While
                                            ' A slot marked again by a neighbouring band is
                                            ' unaffected, since the flags are only ever set to
                                            ' True.
                                            sTenaARI(X1)(Y1).BolAR(34) = True '表示用テーブルを設定する。枠表示用の空白
                                            ' RType is only ever set to -1 here, marking the slot
                                            ' as touched by a band whichever flag was set.
                                            sTenaARI(X1)(Y1).RType = -1
                                            ' The back end continues from where the preliminary
                                            ' steps left it, p-1 usable slots before (x, y).
                                            Y2 = Y2 - 1
                                            ' The back end wraps to the previous day's last hour
                                            ' exactly as in the preliminary walk.
                                            If Y2 < 1 Then
                                                Y2 = gintHour
                                                X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                If X2 < 1 Then
                                                    X2 = gintDay
                                                End If
                                            End If
                                            ' Like the front end, the back end flags a slot only
                                            ' after landing on a usable value.
                                            While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                            End While
                                            ' Back-side marks use the same BolAR(34) as front-side
                                            ' marks, so the grid does not record which side of the
                                            ' start point a slot lies on.
                                            sTenaARI(X2)(Y2).BolAR(34) = True '表示用teーぶるを設定する。枠表示用の空白
                                            sTenaARI(X2)(Y2).RType = -1
                                        Next
                                    End If
                                End If
                            Next
                        Next
                    End If
                Else
                    ' On the elective path NN, taken from intNum, indexes Sentaku for both the
                    ' grid and the CRLT entries.
                    NN = TenaTEIAN.intNum
                    JJ = TenaTEIAN.intJnum
                    KK = TenaTEIAN.intKnum
                    ' p again comes from the moved item and sizes both the preliminary walk and
                    ' the band.
                    p = TenaTEIAN.intLEN
                    ' pp starts at half of gintOBIFLG + 1, rounded. It drops to 0 when any linked
                    ' entry from CRLT(1) onward has int2PerDay 0. Entry 0 is not consulted in this
                    ' loop.
                    pp = (gintOBIFLG + 1) / 2
                    ' With intCRLTMAX 0 the loop does not run and pp keeps its rounded value. On
                    ' the lesson path only int2PerDay 1 keeps pp; here any value other than 0 on
                    ' every checked entry keeps it. gintOBIFLG 5 then gives pp 3 and, with p 1, 2
                    ' steps per side.
                    For vv = 1 To Sentaku(NN).intCRLTMAX
                        ' A single entry with int2PerDay 0 is enough. Later entries cannot raise
                        ' pp again, because the loop only ever sets it to 0.
                        If Define.Lesson(Sentaku(NN).CRLT(vv).intL).int2PerDay = 0 Then
                            pp = 0 '１コマのみなら移動補正しない。
                        End If
                    Next

                    ' With numMAX 0 or less the elective's grid is not scanned and nothing is
                    ' flagged.
                    If Sentaku(NN).numMAX >= 1 Then
                        For x = 1 To gintDay
                            For y = 1 To gintHour
                                ' Each slot is compared with the shared base grid, the same
                                ' gintKihon.iNM that the walks consult when skipping.
                                If Sentaku(NN).iOPT(x, y) <> gintKihon.iNM(x, y) Then
                                    ' Only the elective's own starting slot is left out. When
                                    ' intSJ is anything other than 2 on this path, no slot is left
                                    ' out.
                                    If Not (TenaTEIAN.intSJ = 2 And NN = TenaTEIAN.intNum And x = TenaTEIAN.intSDD And y = TenaTEIAN.intSHH) Then
                                        '手動入れ替え不可設定
                                        X1 = x
                                        ' Both ends restart on the centre for each differing slot
                                        ' of the elective.
                                        X2 = X1
                                        Y1 = y
                                        Y2 = Y1
                                        ' With p 1 or less the preliminary walk is skipped and the
                                        ' start point is the centre itself.
                                        If p > 1 Then

                                            ' This is the same ring walk as on the lesson path. In
                                            ' 5 days of 6 hours with centre (5,6) and p 2, the
                                            ' back end moves to (5,5) and the front end wraps to
                                            ' (1,1), where Bol62 is then set.
                                            For j = 1 To p - 1 '初期スロットより前へもたどる
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                                ' The back end passes over skipped values before the
                                                ' next iteration counts, so p-1 counts usable slots
                                                ' on this side too.
                                                While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                End While
                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                                ' The front end likewise ends each iteration on a
                                                ' usable value.
                                                While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                End While
                                            Next
                                        End If

                                        ' The start point can fall on the next day, or on day 1
                                        ' after the last day, when the block's later periods wrap.
                                        sTenaARI(X1)(Y1).Bol62 = True '測定前1コマを起点とするため。
                                        sTenaARI(X1)(Y1).RType = -1
                                        ' Same count as the lesson path, gintOBIFLG - pp + p - 1
                                        ' steps per side.
                                        For j = 1 To gintOBIFLG - pp + p - 1
                                            ' Continuing the centre (5,6), p 2 example with
                                            ' gintOBIFLG 3 and pp 0 gives 4 steps. They flag
                                            ' (1,2), (1,3), (1,4) and (1,5) ahead, and (5,4),
                                            ' (5,3), (5,2) and (5,1) behind.
                                            Y1 = Y1 + 1
                                            If Y1 > gintHour Then
                                                Y1 = 1
                                                X1 = X1 + 1
                                                If X1 > gintDay Then
                                                    X1 = 1
                                                End If
                                            End If
                                            While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                            End While
                                            ' This is the front-side flag for one step. Its
                                            ' back-side partner follows below in the same
                                            ' iteration.
                                            sTenaARI(X1)(Y1).BolAR(34) = True '表示用テーブルを設定する。枠表示用の空白
                                            sTenaARI(X1)(Y1).RType = -1
                                            ' The back end resumes from where the preliminary walk
                                            ' left it, p-1 usable slots before the centre.
                                            Y2 = Y2 - 1
                                            If Y2 < 1 Then
                                                Y2 = gintHour
                                                X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                If X2 < 1 Then
                                                    X2 = gintDay
                                                End If
                                            End If
                                            While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                            End While
                                            ' Back-side flag, the same BolAR(34) as on the front
                                            ' side.
                                            sTenaARI(X2)(Y2).BolAR(34) = True '表示用teーぶるを設定する。枠表示用の空白
                                            sTenaARI(X2)(Y2).RType = -1
                                        Next
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Else
                ' Without gintNIDOBI the pp correction is not applied, so bands reach gintOBIFLG +
                ' p - 1 slots on each side.
                If TenaTEIAN.intSJ = 1 Then
                    ' NN is set here only so that JUGYO(NN).CRLT(0) can be read just below. The
                    ' lesson loop that follows reuses NN as its index.
                    NN = TenaTEIAN.intNum '自身がSJのとき
                    ' dd holds the moved lesson's number only until the elective loop further down
                    ' takes it over as its own index.
                    dd = TenaTEIAN.intNum
                    ' The moved lesson's lesson and class, taken from CRLT(0), select which other
                    ' lessons and electives get bands.
                    cLESSON = JUGYO(NN).CRLT(0).intL
                    ' Only entry 0 of the moved lesson's CRLT is used, so a lesson with several
                    ' entries is matched through its first entry alone.
                    bcCLASS = JUGYO(NN).CRLT(0).intC
                    JJ = TenaTEIAN.intJnum
                    KK = TenaTEIAN.intKnum
                    ' The moved item's length is applied to every matched lesson and elective,
                    ' whatever their own lengths.
                    p = TenaTEIAN.intLEN

                    ' The loop includes the moved lesson itself. Its own CRLT(0) supplies both
                    ' keys, so it always matches whenever its numMAX is 1 or more.
                    For NN = 1 To gintJyugyo
                        ' Lessons with numMAX below 1 are never banded, even when lesson and class
                        ' match.
                        If JUGYO(NN).numMAX >= 1 And cLESSON = JUGYO(NN).CRLT(0).intL And bcCLASS = JUGYO(NN).CRLT(0).intC Then
                            ' Each matched lesson's whole week is scanned afresh, so a lesson with
                            ' many differing slots yields many overlapping bands.
                            For x = 1 To gintDay
                                For y = 1 To gintHour
                                    ' Not (a = b) is the same test as the a <> b used on the
                                    ' narrow paths.
                                    If Not (JUGYO(NN).iOPT(x, y) = gintKihon.iNM(x, y)) Then
                                        ' For any other lesson every differing slot is used. For
                                        ' the moved lesson itself, its starting slot is left out.
                                        If Not (NN = TenaTEIAN.intNum) Or Not (TenaTEIAN.intSJ = 1 And NN = TenaTEIAN.intNum And x = TenaTEIAN.intSDD And y = TenaTEIAN.intSHH) Then
                                            ' Both ends restart on the centre for each differing
                                            ' slot of each matched lesson.
                                            X1 = x
                                            X2 = X1
                                            Y1 = y
                                            Y2 = Y1
                                            ' With p 1 or less the walk is skipped and Bol62 lands
                                            ' on the centre.
                                            If p > 1 Then
                                                For j = 1 To p - 1 '初期スロットより前へもたどる
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                    While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                        Y2 = Y2 - 1
                                                        If Y2 < 1 Then
                                                            Y2 = gintHour
                                                            X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                            If X2 < 1 Then
                                                                X2 = gintDay
                                                            End If
                                                        End If
                                                    End While
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                    While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                        Y1 = Y1 + 1
                                                        If Y1 > gintHour Then
                                                            Y1 = 1
                                                            X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                            If X1 > gintDay Then
                                                                X1 = 1
                                                            End If
                                                        End If
                                                    End While
                                                Next
                                            End If
                                            ' As on the other paths, the start point is the front
                                            ' end after the p-1 steps, the block's last slot.
                                            sTenaARI(X1)(Y1).Bol62 = True
                                            ' The start point is marked in the same way as on the
                                            ' narrow paths.
                                            sTenaARI(X1)(Y1).RType = -1
                                            ' No pp here. With gintOBIFLG 3 and p 2, each side
                                            ' gets 4 slots.
                                            For j = 1 To gintOBIFLG + p - 1
                                                ' The front end walks gintOBIFLG + p - 1 usable
                                                ' slots from the start point, flagging each one it
                                                ' reaches.
                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                                While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                End While
                                                ' This is the front-side flag, set only after any
                                                ' skipped values have been passed.
                                                sTenaARI(X1)(Y1).BolAR(34) = True
                                                sTenaARI(X1)(Y1).RType = -1

                                                ' The back end continues from its preliminary
                                                ' position, so the back side of the band begins
                                                ' before the block rather than at the centre.
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                                While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                End While
                                                ' Back-side flag for this step.
                                                sTenaARI(X2)(Y2).BolAR(34) = True
                                                sTenaARI(X2)(Y2).RType = -1

                                            Next
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    Next
                    '選択科目の場合
                    For dd = 1 To gintSJyugyo
                        ' Both flags restart at 0 for each elective, so a match found on one
                        ' elective never qualifies the next.
                        cLES = 0
                        cCLA = 0
                        ' An elective qualifies when some CRLT entry from 0 up has the moved
                        ' lesson's class and some entry has its lesson. These need not be the same
                        ' entry. cLES records the class match and cCLA the lesson match.
                        For oo = 0 To Sentaku(dd).intCRLTMAX
                            ' An elective whose entry 0 has the moved lesson's class and whose
                            ' entry 2 has its lesson qualifies, even though no single entry holds
                            ' both.
                            If Sentaku(dd).CRLT(oo).intC = bcCLASS Then cLES = 1
                            If Sentaku(dd).CRLT(oo).intL = cLESSON Then cCLA = 1
                        Next
                        ' No slot of a qualifying elective is left out here, because on this path
                        ' the moved item is a lesson, not an elective.
                        If Sentaku(dd).numMAX >= 1 And cLES = 1 And cCLA = 1 Then
                            For x = 1 To gintDay
                                For y = 1 To gintHour
                                    '<<授業可能

                                    If Not (Sentaku(dd).iOPT(x, y) = gintKihon.iNM(x, y)) Then

                                        ' Each differing slot of the elective becomes a centre,
                                        ' with both ends starting on it.
                                        X1 = x
                                        X2 = X1
                                        Y1 = y
                                        Y2 = Y1

                                        ' The walk uses the moved lesson's p, not any length
                                        ' belonging to the elective.
                                        If p > 1 Then
                                            For j = 1 To p - 1
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                                While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                End While

                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                                While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                End While

                                            Next
                                        End If

                                        ' The start point is flagged after the preliminary walk,
                                        ' exactly as for the lessons above.
                                        sTenaARI(X1)(Y1).Bol62 = True
                                        sTenaARI(X1)(Y1).RType = -1

                                        ' gintOBIFLG 2 and p 1 give 2 steps. In a week with enough
                                        ' usable slots, the start point and two slots on each side
                                        ' are flagged, five usable slots in all.
                                        For j = 1 To gintOBIFLG + p - 1
                                            Y1 = Y1 + 1
                                            If Y1 > gintHour Then
                                                Y1 = 1
                                                X1 = X1 + 1
                                                If X1 > gintDay Then
                                                    X1 = 1
                                                End If
                                            End If
                                            While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                            End While
                                            ' Front-side flag for the elective's band.
                                            sTenaARI(X1)(Y1).BolAR(34) = True
                                            sTenaARI(X1)(Y1).RType = -1

                                            ' The back end steps one usable slot earlier each
                                            ' iteration, continuing from its preliminary position.
                                            Y2 = Y2 - 1
                                            If Y2 < 1 Then
                                                Y2 = gintHour
                                                X2 = X2 - 1
                                                If X2 < 1 Then
                                                    X2 = gintDay
                                                End If
                                            End If
                                            While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                            End While
                                            ' Back-side flag for the elective's band.
                                            sTenaARI(X2)(Y2).BolAR(34) = True
                                            sTenaARI(X2)(Y2).RType = -1
                                        Next

                                    End If
                                Next
                            Next
                        End If
                    Next

                Else
                    '選択科目の場合

                    '１組の授業に対し、一通りの関連教科で授業停止移動後の教師配置禁則同事性を確保する。
                    dd = TenaTEIAN.intNum
                    ' dd, set just above, stays fixed on this path as the Sentaku index of the
                    ' moved elective, while NN serves as a loop index.
                    JJ = TenaTEIAN.intJnum
                    KK = TenaTEIAN.intKnum
                    ' p, the moved elective's length, sizes every band drawn on this path.
                    p = TenaTEIAN.intLEN

                    ' For each of the moved elective's CRLT entries from 1 up, that entry's lesson
                    ' and class select the matching lessons and electives. An item matched by
                    ' several entries is banded again, which only sets the same flags once more.
                    For oo = 1 To Sentaku(dd).intCRLTMAX
                        ' Each oo replaces both match keys, so matching is done entry by entry.
                        ' Entry 0 of the moved elective is never used, and with intCRLTMAX 0
                        ' nothing at all is flagged on this path.
                        cLESSON = Sentaku(dd).CRLT(oo).intL
                        bcCLASS = Sentaku(dd).CRLT(oo).intC
                        ' Lessons matched through entry oo get bands on every differing slot,
                        ' since the moved item here is an elective and none of its slots belong to
                        ' a lesson.
                        For NN = 1 To gintJyugyo
                            ' A lesson is matched only through its own CRLT(0), the same rule as
                            ' on the wide lesson path.
                            If JUGYO(NN).numMAX >= 1 And cLESSON = JUGYO(NN).CRLT(0).intL And bcCLASS = JUGYO(NN).CRLT(0).intC Then
                                For x = 1 To gintDay
                                    For y = 1 To gintHour

                                        ' Every slot where the matched lesson's iOPT departs from
                                        ' the base becomes a centre.
                                        If Not (JUGYO(NN).iOPT(x, y) = gintKihon.iNM(x, y)) Then

                                            ' Both ends restart on the centre.
                                            X1 = x
                                            X2 = X1
                                            Y1 = y
                                            Y2 = Y1
                                            ' With p 1 or less the preliminary walk is skipped.
                                            If p > 1 Then
                                                For j = 1 To p - 1 '初期スロットより前へもたどる
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                    While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                        Y2 = Y2 - 1
                                                        If Y2 < 1 Then
                                                            Y2 = gintHour
                                                            X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                            If X2 < 1 Then
                                                                X2 = gintDay
                                                            End If
                                                        End If
                                                    End While
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                    While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                        Y1 = Y1 + 1
                                                        If Y1 > gintHour Then
                                                            Y1 = 1
                                                            X1 = X1 + 1 '←X1,Y1はfalse
                                                            If X1 > gintDay Then
                                                                X1 = 1
                                                            End If
                                                        End If
                                                    End While
                                                Next
                                            End If

                                            ' The start point is the front end after the
                                            ' preliminary walk.
                                            sTenaARI(X1)(Y1).Bol62 = True
                                            sTenaARI(X1)(Y1).RType = -1
                                            ' The same gintOBIFLG + p - 1 length as the wide
                                            ' lesson path.
                                            For j = 1 To gintOBIFLG + p - 1
                                                ' The front end takes one usable slot per step, with
                                                ' wrapping as elsewhere.
                                                Y1 = Y1 + 1
                                                If Y1 > gintHour Then
                                                    Y1 = 1
                                                    X1 = X1 + 1
                                                    If X1 > gintDay Then
                                                        X1 = 1
                                                    End If
                                                End If
                                                While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                End While

                                                ' Front-side flag.
                                                sTenaARI(X1)(Y1).BolAR(34) = True
                                                sTenaARI(X1)(Y1).RType = -1

                                                ' The back end resumes from p-1 usable slots before
                                                ' the centre.
                                                Y2 = Y2 - 1
                                                If Y2 < 1 Then
                                                    Y2 = gintHour
                                                    X2 = X2 - 1 '←X1,Y1はfalse
                                                    If X2 < 1 Then
                                                        X2 = gintDay
                                                    End If
                                                End If
                                                While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1 '←X1,Y1はfalse
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                End While
                                                ' Back-side flag.
                                                sTenaARI(X2)(Y2).BolAR(34) = True
                                                sTenaARI(X2)(Y2).RType = -1
                                            Next
                                        End If
                                    Next
                                Next
                            End If
                        Next

                        ' The elective scan runs inside the oo loop, so every elective is checked
                        ' once per entry of the moved elective. The moved elective itself always
                        ' qualifies when its numMAX is 1 or more, because its own entry oo
                        ' supplies both keys.
                        For NN = 1 To gintSJyugyo
                            ' Both flags are reset for each elective on each pass of oo.
                            cLES = 0
                            cCLA = 0
                            ' pp is only a loop index in this path. No band length here subtracts
                            ' it, so overwriting it does not change the walks.
                            For pp = 0 To Sentaku(NN).intCRLTMAX
                                ' Electives are checked from entry 0 here, while the moved
                                ' elective's keys come from entries 1 onward.
                                If Sentaku(NN).CRLT(pp).intC = bcCLASS Then cLES = 1
                                If Sentaku(NN).CRLT(pp).intL = cLESSON Then cCLA = 1
                            Next
                            ' Both a class match and a lesson match are needed, and numMAX must be
                            ' 1 or more.
                            If Sentaku(NN).numMAX >= 1 And cLES = 1 And cCLA = 1 Then
                                For x = 1 To gintDay
                                    For y = 1 To gintHour

                                        ' Every slot where the elective's iOPT departs from the
                                        ' base is a candidate centre.
                                        If Not (Sentaku(NN).iOPT(x, y) = gintKihon.iNM(x, y)) Then

                                            ' For other electives every differing slot is used.
                                            ' For the moved elective, its starting slot is left
                                            ' out, but only when intSJ is 2.
                                            If Not (NN = TenaTEIAN.intNum) Or Not (TenaTEIAN.intSJ = 2 And NN = TenaTEIAN.intNum And x = TenaTEIAN.intSDD And y = TenaTEIAN.intSHH) Then

                                                ' Both ends start on the centre slot.
                                                X1 = x
                                                X2 = X1
                                                Y1 = y
                                                Y2 = Y1
                                                ' With p 1 or less the start point is the centre.
                                                If p > 1 Then
                                                    For j = 1 To p - 1 '初期スロットより前へもたどる
                                                        Y2 = Y2 - 1
                                                        If Y2 < 1 Then
                                                            Y2 = gintHour
                                                            X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                            If X2 < 1 Then
                                                                X2 = gintDay
                                                            End If
                                                        End If
                                                        While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                            Y2 = Y2 - 1
                                                            If Y2 < 1 Then
                                                                Y2 = gintHour
                                                                X2 = X2 - 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                                If X2 < 1 Then
                                                                    X2 = gintDay
                                                                End If
                                                            End If
                                                        End While
                                                        Y1 = Y1 + 1
                                                        If Y1 > gintHour Then
                                                            Y1 = 1
                                                            X1 = X1 + 1 '←X1,Y1はfalse なるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                            If X1 > gintDay Then
                                                                X1 = 1
                                                            End If
                                                        End If
                                                        While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                            Y1 = Y1 + 1
                                                            If Y1 > gintHour Then
                                                                Y1 = 1
                                                                X1 = X1 + 1 '←X1,Y1はfalse となるべくX1,X2あたりで０が多い曜日を選ぶ必要あり
                                                                If X1 > gintDay Then
                                                                    X1 = 1
                                                                End If
                                                            End If
                                                        End While
                                                    Next
                                                End If
                                                ' The start point is flagged after the preliminary
                                                ' walk.
                                                sTenaARI(X1)(Y1).Bol62 = True
                                                sTenaARI(X1)(Y1).RType = -1
                                                ' gintOBIFLG 1 and p 3 give 3 steps per side. The
                                                ' front side counts from the block's last slot; the
                                                ' back side counts from two usable slots before the
                                                ' centre.
                                                For j = 1 To gintOBIFLG + p - 1
                                                    Y1 = Y1 + 1
                                                    If Y1 > gintHour Then
                                                        Y1 = 1
                                                        X1 = X1 + 1
                                                        If X1 > gintDay Then
                                                            X1 = 1
                                                        End If
                                                    End If
                                                    While gintKihon.iNM(X1, Y1) = 0 Or gintKihon.iNM(X1, Y1) = 17 Or gintKihon.iNM(X1, Y1) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                        Y1 = Y1 + 1
                                                        If Y1 > gintHour Then
                                                            Y1 = 1
                                                            X1 = X1 + 1
                                                            If X1 > gintDay Then
                                                                X1 = 1
                                                            End If
                                                        End If
                                                    End While
                                                    ' Front-side flag.
                                                    sTenaARI(X1)(Y1).BolAR(34) = True
                                                    sTenaARI(X1)(Y1).RType = -1

                                                    ' The back end steps earlier, continuing from its
                                                    ' preliminary position.
                                                    Y2 = Y2 - 1
                                                    If Y2 < 1 Then
                                                        Y2 = gintHour
                                                        X2 = X2 - 1
                                                        If X2 < 1 Then
                                                            X2 = gintDay
                                                        End If
                                                    End If
                                                    While gintKihon.iNM(X2, Y2) = 0 Or gintKihon.iNM(X2, Y2) = 17 Or gintKihon.iNM(X2, Y2) = 57 '2014/02/14 講師会議はブロックできないようにした。
                                                        Y2 = Y2 - 1
                                                        If Y2 < 1 Then
                                                            Y2 = gintHour
                                                            X2 = X2 - 1
                                                            If X2 < 1 Then
                                                                X2 = gintDay
                                                            End If
                                                        End If
                                                    End While
                                                    ' Back-side flag, the same BolAR(34) used on the
                                                    ' front side.
                                                    sTenaARI(X2)(Y2).BolAR(34) = True
                                                    sTenaARI(X2)(Y2).RType = -1
                                                Next
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        Next
                    Next oo
                End If
            End If
        End If
    End Function


    Friend Sub DicTopSenTRY()

    End Sub

    ''' <summary>
    ''' Empties both priority stores. The dictionaries themselves stay assigned and can be refilled.
    ''' </summary>
    Friend Sub StackClear()
        ' SenDoSTK and JyuDoSTK are emptied in turn. The sub reads nothing else and changes no
        ' other state.
        SenDoSTK.Clear()
        JyuDoSTK.Clear()
    End Sub

End Module

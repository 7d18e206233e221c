' Narrows a day-by-period availability grid for one proposed lesson placement, closing cells
' (RType = -1) where the lesson may not start. Every function here returns 0 on every path, so
' callers read the outcome from the grid. The J functions take one class, room, lesson and teacher
' from JUGYO(ri).CRLT(0); the S functions take per-block lists from the Sentaku dictionaries. Each
' applies whole-grid exits for masks and lengths, then marks or closes the lesson's current
' periods and calls fChkObi2020 when gintOBIFLG > 0. Last comes a per-day parallel pass that tests
' each start with LvlTFTCheck, run one day at a time when gintOBIFLG > 0. The Next variants also
' set a BolAR flag showing which whole-grid exit fired.
Imports System.Runtime.CompilerServices

Partial Module AI2020

    'J2021専用

    '重複してはいけないものを調査する
    '空き時間データは完全に上書きされているものとする
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Friend Function fChkJ2020Next(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As INMSet()()) As Integer

        Static bolFLGMulti As Boolean = True
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim wkJNum As Integer
        Dim wkKNum As Integer
        Dim wkLEN As Integer       '授業時間数
        Dim C As Integer
        Dim R As Integer
        Dim L As Integer
        Dim T As Integer

        If (Define.gintCores <= Define.gintDay AndAlso bolFLGMulti = True) _
           OrElse prin.gintOBIFLG > 0 Then
            bolFLGMulti = False

        Else
            bolFLGMulti = True

        End If

        ' wkARI refers to the same array object as sTenaARI, so every RType, BolAR and Bol62 write
        ' below changes the caller's grid directly.
        Dim wkARI As INMSet()() = sTenaARI
        Dim Results As Integer = 0        '戻り値を準備 多分 0
        Dim ri As Integer
        ri = TenaTEIAN.intNum
        wkJNum = TenaTEIAN.intJnum
        wkKNum = TenaTEIAN.intKnum
        wkLEN = TenaTEIAN.intLEN

        ' C, L and T index the teacher, class and lesson mask tables just below; all four numbers
        ' come from the first CRLT entry of the lesson.
        C = Define.JUGYO(ri).CRLT(0).intC
        R = Define.JUGYO(ri).CRLT(0).intR
        L = Define.JUGYO(ri).CRLT(0).intL
        T = Define.JUGYO(ri).CRLT(0).intT

        '該当の先生の空き時間が無ければリターン
        If Define.gintTeachMASK > 0 Then
            ' Each whole-grid exit works the same way. It closes every cell of days 1..gintDay and
            ' periods 1..gintHour, sets its own BolAR flag on each cell, and jumps to the end,
            ' skipping the per-day checks. An item's optMASK is read only when the matching global
            ' count is positive.
            If Define.Teach(T).optMASK > 0 Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(52) = True
                    Next
                Next
                GoTo Continue20
            End If
        End If
        If Define.gintClassMASK > 0 Then
            If Define.Class_Renamed(C).optMASK > 0 Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(53) = True
                    Next
                Next
                GoTo Continue20
            End If
        End If

        If Define.gintLessonMASK > 0 Then
            If Define.Lesson(L).optMASK > 0 Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(54) = True
                    Next
                Next
                GoTo Continue20
            End If
        End If

        ' A proposal whose intJnum and intKnum differ is refused outright, with flag 98 on every
        ' cell.
        If wkJNum <> wkKNum Then
            Results = 0
            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    wkARI(k)(m).RType = -1
                    wkARI(k)(m).BolAR(98) = True
                Next
            Next
            GoTo Continue20
        End If

        ' iNM(0, 0) is the switch for the grid mask: only when it is positive are the per-cell
        ' entries read, and each masked cell is closed with flag 51.
        If Define.gintMASK.iNM(0, 0) > 0 Then

            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    If Define.gintMASK.iNM(k, m) > 0 Then
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(51) = True

                    End If

                Next
            Next

            '最初の一回だけ実行
            If TENAOSI.TeachTeNaMode = 1 AndAlso Define.gintSMASK > 1 AndAlso
                TenaTEIAN.intSDD > 0 AndAlso TenaTEIAN.intSHH > 0 _
                AndAlso Define.gintMASK.iNM(TenaTEIAN.intSDD, TenaTEIAN.intSHH) > 0 Then
                ' When the proposal's own start cell is masked, under TeachTeNaMode 1 with
                ' gintSMASK > 1, the whole grid is closed and the per-day checks are skipped.
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour

                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(51) = True

                    Next
                Next

                GoTo Continue20
            End If
        End If


        ' With no length in the proposal, the length is the number of entries 1..numMAX in
        ' JUGYO(ri).intJnum equal to wkJNum. For example, entries 3, 3, 5 with wkJNum = 3 give
        ' wkLEN = 2. A block with no match is treated as one period.
        If wkLEN = 0 Then
            For i = 1 To Define.JUGYO(ri).numMAX
                If wkJNum = Define.JUGYO(ri).intJnum(i) Then wkLEN += 1

            Next
        End If

        If wkLEN = 0 Then wkLEN = 1

        ' Placement is tried only when the block fits in one day and both the class and lesson
        ' numbers are non-zero. Otherwise the Else branch closes every cell with flag 99; for
        ' example, gintHour = 6 and wkLEN = 7 lands there.
        If wkLEN <= Define.gintHour AndAlso Define.JUGYO(ri).CRLT(0).intC <> 0 _
            AndAlso Define.JUGYO(ri).CRLT(0).intL <> 0 Then

            '今回の授業を余白に入れる
            For i = 1 To wkLEN
                ' A negative start day or period skips the marking. Otherwise Bol62 is set on the
                ' wkLEN periods from the proposal's start; intSDD = 2, intSHH = 3 and wkLEN = 2
                ' mark day 2, periods 3 and 4.
                If TenaTEIAN.intSDD >= 0 AndAlso TenaTEIAN.intSHH >= 0 Then
                    wkARI(TenaTEIAN.intSDD)(TenaTEIAN.intSHH + i - 1).Bol62 = True
                End If
            Next

            ' fChkObi2020 gets the proposal and the caller's grid before any day worker starts.
            If prin.gintOBIFLG > 0 Then
                fChkObi2020(TenaTEIAN, sTenaARI)

            End If
            '1日ずつこの授業をしてもよいか検査

            Dim wkTEIAN As TENAOSI.tblTEIAN = TenaTEIAN
            Dim po As New ParallelOptions()
            If prin.gintOBIFLG > 0 Then po.MaxDegreeOfParallelism = 1  '片割れモード強制

            ' The lambda captures wkTEIAN, not TenaTEIAN, because Visual Basic does not allow a
            ' ByRef parameter inside a lambda. Iterations run for days 1..gintDay, and each one
            ' writes only row w of the grid, reading other rows at most.
            Parallel.For(1, Define.gintDay + 1, po, Sub(w)

                    ' Each day works on its own copy, so the days running side by side do not
                    ' overwrite each other's day and period.
                    Dim wkTenai As TENAOSI.tblTEIAN = wkTEIAN
                    Dim ii As Integer
                    Dim kk As Integer
                    Dim mm As Integer
                    Dim bolFLGChk As Boolean
                    Dim intC As Integer
                    Dim intR As Integer
                    Dim intL As Integer
                    Dim intT As Integer

                    bolFLGChk = False
                    kk = 0
                    intC = Define.JUGYO(ri).CRLT(0).intC
                    intR = Define.JUGYO(ri).CRLT(0).intR
                    intL = Define.JUGYO(ri).CRLT(0).intL
                    intT = Define.JUGYO(ri).CRLT(0).intT


                    ' When NGFlg is set, each Exit Sub below leaves day w with none of the start
                    ' checks applied.
                    If NGFlg = True Then '3日連続は除かれる
                        If w >= 3 AndAlso
                            wkARI(w - 2)(mm).BolAR(4) = True AndAlso
                            wkARI(w - 1)(mm).BolAR(4) = True Then

                            Exit Sub

                        End If

                        If w >= 2 AndAlso w < Define.gintDay AndAlso
                            wkARI(w - 1)(mm).BolAR(4) = True AndAlso
                            wkARI(w + 1)(mm).BolAR(4) = True Then

                            Exit Sub

                        End If

                        If w <= Define.gintDay - 2 AndAlso
                            wkARI(w + 1)(mm).BolAR(4) = True AndAlso
                            wkARI(w + 2)(mm).BolAR(4) = True Then

                            Exit Sub

                        End If

                    End If

                    ' Starts run from 1 to gintHour - wkLEN + 1 so the block fits in the day; for
                    ' example gintHour = 6 and wkLEN = 2 gives starts 1 to 5, the last covering
                    ' periods 5 and 6. The later starts would run past the day and are closed.
                    For ii = Define.gintHour - wkLEN + 2 To Define.gintHour
                        wkARI(w)(ii).RType = -1
                    Next
                    ii = 1           '時間
                    ' ii is the candidate start period. It is advanced by hand because a closed
                    ' start moves it by kk.
                    While ii <= Define.gintHour - wkLEN + 1
                        ' When this day holds the lesson's own periods (Bol62) and fChkS2020
                        ' passes, those wkLEN periods are unmarked, so the lesson may stay there;
                        ' the day's starts are still examined below.
                        If wkARI(w)(ii).Bol62 AndAlso
                            fChkS2020(wkTenai) = True Then

                            wkARI(w)(ii).Bol62 = False
                            For mm = 0 To wkLEN - 1
                                wkARI(w)(ii + mm).Bol62 = False '時間

                            Next
                        End If


                        For mm = 0 To wkLEN - 1
                            ' The copy is refilled for each period, so LvlTFTCheck sees this
                            ' lesson's numbers with day w and period ii + mm; ii = 3 and mm = 1
                            ' test day w, period 4.
                            wkTenai.intJnum = wkJNum
                            wkTenai.intKnum = wkKNum
                            wkTenai.intNum = ri

                            wkTenai.intCNum = intC
                            wkTenai.intRNum = intR
                            wkTenai.intLNum = intL
                            wkTenai.intTNum = intT

                            wkTenai.intSDD = w '時間
                            wkTenai.intSHH = ii + mm

                            bolFLGChk = True

                            ' A period that fails LvlTFTCheck closes this start (RType -1, shown
                            ' as 99); a start whose periods all pass stays open.
                            If LvlTFTCheck(wkTenai) = False Then '不適合の場合抜ける
                                kk += 1

                                Exit For

                            End If
                        Next


                        ' kk is at most 1, since Exit For follows its first increment, so both a
                        ' closed and an open start move ii on by one. With wkLEN = 2, a failure at
                        ' ii = 3 closes only period 3, and period 4 is tested next as a start.
                        If kk > 0 Then
                            wkARI(w)(ii).RType = -1
                            ii += kk
                            bolFLGChk = False

                            kk = 0
                        Else
                            ii += 1
                        End If

                    End While

                End Sub)


        Else
            ' Reached when the block is longer than the day or the class or lesson number is zero.
            Results = 0
            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    wkARI(k)(m).RType = -1
                    wkARI(k)(m).BolAR(99) = True
                Next
            Next

        End If
Continue20:

        fChkJ2020Next = Results

    End Function

    'J2021専用

    '重複してはいけないものを調査する
    '空き時間データは完全に上書きされているものとする
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Friend Function fChkJ2020Auto(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As INMSet()()) As Integer

        Static bolFLGMulti As Boolean = True
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim wkJNum As Integer
        Dim wkKNum As Integer
        Dim wkLEN As Integer       '授業時間数
        Dim C As Integer
        Dim R As Integer
        Dim L As Integer
        Dim T As Integer

        If (Define.gintCores <= Define.gintDay AndAlso bolFLGMulti = True) _
           OrElse prin.gintOBIFLG > 0 Then
            bolFLGMulti = False

        Else
            bolFLGMulti = True

        End If

        ' The grid is shared as in fChkJ2020Next, but the whole-grid exits here close cells
        ' without setting any BolAR flag.
        Dim wkARI As INMSet()() = sTenaARI
        Dim Results As Integer = 0        '戻り値を準備 多分 0
        Dim ri As Integer
        ri = TenaTEIAN.intNum
        wkJNum = TenaTEIAN.intJnum
        wkKNum = TenaTEIAN.intKnum
        wkLEN = TenaTEIAN.intLEN

        C = Define.JUGYO(ri).CRLT(0).intC
        R = Define.JUGYO(ri).CRLT(0).intR
        L = Define.JUGYO(ri).CRLT(0).intL
        T = Define.JUGYO(ri).CRLT(0).intT

        '該当の先生の空き時間が無ければリターン
        If Define.gintTeachMASK > 0 Then
            If Define.Teach(T).optMASK > 0 Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                    Next
                Next

                GoTo Continue10
            End If
        End If
        If Define.gintClassMASK > 0 Then
            If Define.Class_Renamed(C).optMASK > 0 Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                    Next
                Next

                GoTo Continue10
            End If
        End If

        If Define.gintLessonMASK > 0 Then
            If Define.Lesson(L).optMASK > 0 Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                    Next
                Next

                GoTo Continue10
            End If
        End If

        If wkJNum <> wkKNum Then
            Results = 0
            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    wkARI(k)(m).RType = -1
                Next
            Next

            GoTo Continue10
        End If

        ' Masked cells are closed, but there is no early exit for a masked start cell.
        If Define.gintMASK.iNM(0, 0) > 0 Then

            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    If Define.gintMASK.iNM(k, m) > 0 Then
                        wkARI(k)(m).RType = -1
                    End If
                Next
            Next

        End If


        If wkLEN = 0 Then
            For i = 1 To Define.JUGYO(ri).numMAX
                If wkJNum = Define.JUGYO(ri).intJnum(i) Then wkLEN += 1

            Next
        End If

        ' The length is derived from JUGYO(ri) as in fChkJ2020Next, with the same fallback to one
        ' period.
        If wkLEN = 0 Then wkLEN = 1

        For i = 1 To wkLEN
            ' The lesson's current periods are closed outright, so its present start is not left
            ' open; Bol62 is set on them only when gintOBIFLG > 0.
            If TenaTEIAN.intSDD >= 0 AndAlso TenaTEIAN.intSHH >= 0 Then
                If prin.gintOBIFLG > 0 Then wkARI(TenaTEIAN.intSDD)(TenaTEIAN.intSHH + i - 1).Bol62 = True
                wkARI(TenaTEIAN.intSDD)(TenaTEIAN.intSHH + i - 1).RType = -1
            End If
        Next

        If prin.gintOBIFLG > 0 Then
            fChkObi2020(TenaTEIAN, sTenaARI)

        End If
        '1日ずつこの授業をしてもよいか検査

        Dim wkTEIAN As TENAOSI.tblTEIAN = TenaTEIAN
        Dim po As New ParallelOptions()
        If prin.gintOBIFLG > 0 Then po.MaxDegreeOfParallelism = 1  '片割れモード強制

        ' A lesson with a zero class or lesson number gets a fully closed grid. There is no
        ' separate length test; an over-long block is handled by the day loop's range instead.
        If Define.JUGYO(ri).CRLT(0).intC = 0 OrElse Define.JUGYO(ri).CRLT(0).intL = 0 Then
            For k = 1 To Define.gintDay
                For j = 1 To Define.gintHour
                    wkARI(k)(j).RType = -1
                Next
            Next
        Else
            Parallel.For(1, Define.gintDay + 1, po, Sub(w)

                    ' Each day works on its own copy, as in fChkJ2020Next.
                    Dim wkTenai As TENAOSI.tblTEIAN = wkTEIAN
                    Dim ii As Integer
                    Dim kk As Integer
                    Dim mm As Integer
                    Dim bolFLGChk As Boolean
                    Dim intC As Integer
                    Dim intR As Integer
                    Dim intL As Integer
                    Dim intT As Integer

                    bolFLGChk = False
                    kk = 0
                    intC = Define.JUGYO(ri).CRLT(0).intC
                    intR = Define.JUGYO(ri).CRLT(0).intR
                    intL = Define.JUGYO(ri).CRLT(0).intL
                    intT = Define.JUGYO(ri).CRLT(0).intT


                    ' Starts that would run past the day are closed.
                    For ii = Math.Max(1, Define.gintHour - wkLEN + 2) To Define.gintHour
                        wkARI(w)(ii).RType = -1
                    Next
                    ii = 1           '時間
                    While ii <= Define.gintHour - wkLEN + 1
                        ' There is no NGFlg or Bol62 step here; each period of the block is
                        ' tested, and ii moves on by one as in fChkJ2020Next.
                        For mm = 0 To wkLEN - 1
                            wkTenai.intJnum = wkJNum
                            wkTenai.intKnum = wkKNum
                            wkTenai.intNum = ri

                            wkTenai.intCNum = intC
                            wkTenai.intRNum = intR
                            wkTenai.intLNum = intL
                            wkTenai.intTNum = intT

                            wkTenai.intSDD = w '時間
                            wkTenai.intSHH = ii + mm

                            bolFLGChk = True

                            If LvlTFTCheck(wkTenai) = False Then '不適合の場合抜ける
                                kk += 1

                                Exit For

                            End If
                        Next

                        ' A period that fails LvlTFTCheck closes this start.
                        If kk > 0 Then
                            wkARI(w)(ii).RType = -1
                            ii += kk
                            bolFLGChk = False
                            kk = 0
                        Else
                            ii += 1
                        End If

                    End While

                End Sub)
        End If

Continue10:

        fChkJ2020Auto = Results

    End Function

    '重複してはいけないものを調査する
    '空き時間データは完全に上書きされているものとする
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Friend Function fChkS2020Next(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As INMSet()()) As Integer

        Dim bolFLGMulti As Boolean = False
        Dim wkTEIAN As TENAOSI.tblTEIAN = TenaTEIAN
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim wkJNum As Integer
        Dim wkKNum As Integer
        Dim wkLEN As Integer       '授業時間数


        If (Define.gintCores <= 4 AndAlso Define.gintCores < Define.gintDay) _
           OrElse prin.gintOBIFLG > 0 Then
            bolFLGMulti = True

        End If

        ' Here the grid mask runs first. The teacher, class and lesson masks are tested later,
        ' over every member of block wkJNum rather than one CRLT entry.
        Dim wkARI As INMSet()() = sTenaARI
        Dim Results As Integer = 0        '戻り値を準備 多分 0
        Dim ri As Integer
        ri = TenaTEIAN.intNum
        wkJNum = TenaTEIAN.intJnum
        wkKNum = TenaTEIAN.intKnum
        wkLEN = TenaTEIAN.intLEN

        If Define.gintMASK.iNM(0, 0) > 0 Then
            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    If Define.gintMASK.iNM(k, m) > 0 Then
                        wkARI(k)(m).RType = -1
                    End If

                Next
            Next

            '最初の一回だけ実行
            If TENAOSI.TeachTeNaMode = 1 AndAlso Define.gintSMASK > 1 AndAlso
                TenaTEIAN.intSDD > 0 AndAlso TenaTEIAN.intSHH > 0 _
                AndAlso Define.gintMASK.iNM(TenaTEIAN.intSDD, TenaTEIAN.intSHH) > 0 Then
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour

                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(51) = True

                    Next
                Next

                GoTo Continue40
            End If
        End If

        ' The length is counted from Sentaku(ri).intJnum, with no fallback to one period.
        If wkLEN = 0 Then
            For i = 1 To Define.Sentaku(ri).numMAX
                If wkJNum = Define.Sentaku(ri).intJnum(i) Then wkLEN += 1

            Next
        End If

        ' A block longer than the day closes every cell with flag 99, and the masks and the day
        ' checks are skipped.
        If wkLEN > Define.gintHour Then
            For k = 1 To Define.gintDay
                For m = 1 To Define.gintHour
                    wkARI(k)(m).RType = -1
                    wkARI(k)(m).BolAR(99) = True
                Next
            Next
        Else
            '今回の授業を余白に入れる
            For j = 1 To wkLEN
                If TenaTEIAN.intSDD >= 0 AndAlso TenaTEIAN.intSHH >= 0 Then
                    wkARI(TenaTEIAN.intSDD)(TenaTEIAN.intSHH - 1 + j).Bol62 = True
                End If
            Next

            If prin.gintOBIFLG > 0 Then fChkObi2020(TenaTEIAN, sTenaARI)

            Dim po As New ParallelOptions()
            If prin.gintOBIFLG > 0 Then po.MaxDegreeOfParallelism = 1  '片割れモード強制

            ' The three mask tests form one ElseIf chain, so at most one of flags 52, 53 and 54 is
            ' set. Array.Exists is true when any listed member of the block has its optMASK set.
            If Define.gintTeachMASK > 0 AndAlso Array.Exists(Define.Sentaku(ri).JTTdict(wkJNum), Function(wkinside As Integer) Define.Teach(wkinside).optMASK > 0) Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(52) = True
                    Next
                Next
            ElseIf Define.gintClassMASK > 0 AndAlso Array.Exists(Define.Sentaku(ri).JCCdict(wkJNum), Function(wkinside As Integer) Define.Class_Renamed(wkinside).optMASK > 0) Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(53) = True
                    Next
                Next
            ElseIf Define.gintLessonMASK > 0 AndAlso Array.Exists(Define.Sentaku(ri).JLLdict(wkJNum), Function(wkinside As Integer) Define.Lesson(wkinside).optMASK > 0) Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                        wkARI(k)(m).BolAR(54) = True
                    Next
                Next
            Else
                ' The block's four lists are fetched once, before the workers start, and shared
                ' read-only among them.
                Dim vJCCD As Integer() = Define.Sentaku(ri).JCCdict(wkJNum)
                Dim vJRRD As Integer() = Define.Sentaku(ri).JRRdict(wkJNum)
                Dim vJLLD As Integer() = Define.Sentaku(ri).JLLdict(wkJNum)
                Dim vJTTD As Integer() = Define.Sentaku(ri).JTTdict(wkJNum)
                Parallel.For(1, Define.gintDay + 1, po, Sub(w)

                        Dim mm As Integer

                        ' The same start range as the J checks: the last start leaves exactly
                        ' wkLEN periods to the end of the day. The later starts are closed.
                        For mm = Define.gintHour - wkLEN + 2 To Define.gintHour
                            wkARI(w)(mm).RType = -1
                        Next
                        ' mm is the start period and Time the offset inside the block. Unlike the
                        ' J checks, there is no skip counter; every start from 1 to gintHour -
                        ' wkLEN + 1 is visited.
                        For mm = 1 To Define.gintHour - wkLEN + 1
                            For Time As Integer = 0 To wkLEN - 1
                                Dim wkTenai As TENAOSI.tblTEIAN = wkTEIAN
                                wkTenai.intJnum = wkJNum
                                wkTenai.intKnum = wkKNum
                                wkTenai.intNum = ri

                                ' A block may hold several classes, rooms, lessons and teachers;
                                ' LvlTFTCheck reads them all from the J dictionaries, so these
                                ' fields carry the first of each.
                                wkTenai.intCNum = vJCCD(0)
                                wkTenai.intRNum = vJRRD(0)
                                wkTenai.intLNum = vJLLD(0)
                                wkTenai.intTNum = vJTTD(0)
                                wkTenai.intSDD = w
                                wkTenai.intSHH = mm + Time

                                ' The first failing period closes this start; the day's later
                                ' starts are still examined.
                                If LvlTFTCheck(wkTenai) = False Then '不適合の場合抜ける
                                    wkARI(w)(mm).RType = -1
                                    Exit For

                                End If

                            Next

                        Next

                    End Sub)

                ' This assigns back the same array object that wkARI already refers to.
                sTenaARI = wkARI

            End If

        End If

Continue40:

        fChkS2020Next = Results

    End Function

    '重複してはいけないものを調査する
    '空き時間データは完全に上書きされているものとする
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Friend Function fChkS2020AutoNext(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As INMSet()()) As Integer

        Dim bolFLGMulti As Boolean = False
        Dim wkTEIAN As TENAOSI.tblTEIAN
        Dim wkARI As INMSet()()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim wkJNum As Integer
        Dim wkKNum As Integer
        Dim wkLEN As Integer       '授業時間数

        Dim Results As Short = 0        '戻り値を準備 多分 0
        Dim ri As Integer

        ' An exception inside the Try ends the function with 0, leaving the grid with whatever
        ' cells were closed up to that point.
        Try
            wkTEIAN = TenaTEIAN

            If (Define.gintCores <= 4 AndAlso Define.gintCores < Define.gintDay) _
            OrElse prin.gintOBIFLG > 0 Then
                bolFLGMulti = True

            End If

            wkARI = sTenaARI
            ri = TenaTEIAN.intNum
            wkJNum = TenaTEIAN.intJnum
            wkKNum = TenaTEIAN.intKnum
            wkLEN = TenaTEIAN.intLEN

            ' Grid-mask cells are closed without a flag and without an early exit.
            If Define.gintMASK.iNM(0, 0) > 0 Then
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        If Define.gintMASK.iNM(k, m) > 0 Then
                            wkARI(k)(m).RType = -1
                        End If

                    Next
                Next

            End If

            If wkLEN = 0 Then
                For i = 1 To Define.Sentaku(ri).numMAX
                    If wkJNum = Define.Sentaku(ri).intJnum(i) Then wkLEN += 1

                Next
            End If

            '今回の授業を余白に入れる
            For j = 1 To wkLEN
                ' The lesson's current periods are closed, and additionally marked Bol62 when
                ' gintOBIFLG > 0.
                If TenaTEIAN.intSDD >= 0 AndAlso TenaTEIAN.intSHH >= 0 Then
                    If prin.gintOBIFLG > 0 Then wkARI(TenaTEIAN.intSDD)(TenaTEIAN.intSHH - 1 + j).Bol62 = True
                    wkARI(TenaTEIAN.intSDD)(TenaTEIAN.intSHH - 1 + j).RType = -1
                End If
            Next


            Dim po As New ParallelOptions()
            If prin.gintOBIFLG > 0 Then po.MaxDegreeOfParallelism = 1  '片割れモード強制

            If prin.gintOBIFLG > 0 Then fChkObi2020(TenaTEIAN, sTenaARI)

            Dim wkRExists As Boolean
            Dim vJCCD As Integer() = Define.Sentaku(ri).JCCdict(wkJNum)
            Dim vJRRD As Integer() = Define.Sentaku(ri).JRRdict(wkJNum)
            Dim vJLLD As Integer() = Define.Sentaku(ri).JLLdict(wkJNum)
            Dim vJTTD As Integer() = Define.Sentaku(ri).JTTdict(wkJNum)

            ' wkRExists is true only when teacher masks exist and some teacher of the block has
            ' one. Like the class and lesson tests below, it closes the whole grid without flags
            ' and skips the day checks.
            If Define.gintTeachMASK > 0 Then
                wkRExists = Array.Exists(vJTTD, Function(wkinside As Integer) Define.Teach(wkinside).optMASK > 0)
            Else
                wkRExists = False
            End If

            If wkRExists Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                    Next
                Next

                GoTo Continue50

            End If
            If Define.gintClassMASK > 0 AndAlso Array.Exists(vJCCD, Function(wkinside As Integer) Define.Class_Renamed(wkinside).optMASK > 0) Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                    Next
                Next

                GoTo Continue50

            End If
            If Define.gintLessonMASK > 0 AndAlso Array.Exists(vJLLD, Function(wkinside As Integer) Define.Lesson(wkinside).optMASK > 0) Then
                Results = 0
                For k = 1 To Define.gintDay
                    For m = 1 To Define.gintHour
                        wkARI(k)(m).RType = -1
                    Next
                Next

                GoTo Continue50

            End If

            ' Days missing from AvailableDays(wkJNum) are closed whole. Only the listed days reach
            ' the ForEach below.
            For w As Integer = 1 To Define.gintDay
                If Not Define.Sentaku(ri).AvailableDays(wkJNum).ContainsKey(w) Then
                    For m = 1 To Define.gintHour
                        wkARI(w)(m).RType = -1

                    Next

                End If

            Next

            If prin.gintOBIFLG <= 0 Then
                ' The workers run over the dictionary's day keys, each writing only its own row.
                Parallel.ForEach(Define.Sentaku(ri).AvailableDays(wkJNum).Keys, po, Sub(w)

                        Dim mm As Integer

                        ' Math.Max bounds the range as in fChkJ2020Auto. For example, gintHour = 6
                        ' and wkLEN = 2 close period 6 only, and starts 1..5 are then tested.
                        For mm = Math.Max(1, Define.gintHour - wkLEN + 2) To Define.gintHour
                            wkARI(w)(mm).RType = -1
                        Next
                        For mm = 1 To Define.gintHour - wkLEN + 1
                            Dim wkTenai As TENAOSI.tblTEIAN = wkTEIAN
                            wkTenai.intJnum = wkJNum
                            wkTenai.intKnum = wkKNum
                            wkTenai.intNum = ri

                            ' As in fChkS2020Next, these carry the first of each list.
                            wkTenai.intCNum = vJCCD(0)
                            wkTenai.intRNum = vJRRD(0)
                            wkTenai.intLNum = vJLLD(0)
                            wkTenai.intTNum = vJTTD(0)
                            wkTenai.intSDD = w
                            wkTenai.intSHH = mm

                            ' Only the start period is checked here; a failing start is closed and
                            ' the day's later starts are still examined.
                            If LvlTFTCheck(wkTenai) = False Then '不適合の場合抜ける
                                wkARI(w)(mm).RType = -1

                            End If

                        Next

                    End Sub)


            Else
                Parallel.For(1, Define.gintDay + 1, po, Sub(w)

                        Dim mm As Integer

                        For mm = 1 To Define.gintHour - wkLEN + 1
                            Dim wkTenai As TENAOSI.tblTEIAN = wkTEIAN
                            wkTenai.intJnum = wkJNum
                            wkTenai.intKnum = wkKNum
                            wkTenai.intNum = ri

                            wkTenai.intCNum = vJCCD(0)
                            wkTenai.intRNum = vJRRD(0)
                            wkTenai.intLNum = vJLLD(0)
                            wkTenai.intTNum = vJTTD(0)
                            wkTenai.intSDD = w
                            wkTenai.intSHH = mm

                        Next

                    End Sub)

            End If

            sTenaARI = wkARI

        Catch ex As Exception
            Results = 0

        End Try

Continue50:

        ' Results is a Short, widened to the Integer return value.
        fChkS2020AutoNext = Results

    End Function

End Module

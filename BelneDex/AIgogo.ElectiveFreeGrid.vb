' Builds a day-by-period availability grid for one placement proposal and steps scores up within
' bands. fChkS resets the grid from the global mask and applies fChkObi. It then marks the
' proposal's own slot and finds every CRLT row of the Sentaku entry whose jFlg has ○ in the
' proposal's span. For each such row it gathers class, subject, lesson and teacher plus linked
' classes from gintOPTKam, and calls FCSTHR once per day. It returns the count of cells left at 0,
' or 99 for a bad row; fHyoukaADD stands apart from it.
Imports BelneDex.Define
Imports BelneDex.Word
Imports BelneDex.prin
Imports BelneDex.MAIN
Imports System.Runtime.CompilerServices

Partial Module AIgogo
   '=====checksub=====複数時限●●●●●
    Public Function fChkS(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef sTenaARI As tbl1416) As Integer
        Dim Knum As Integer '座標
        Dim CRLTnum As Integer
        Dim LENnum As Integer
        Dim T As Integer '教師
        Dim C As Integer 'クラス
        Dim L As Integer '科目
        Dim x As Integer '曜日
        Dim s As Integer '時限
        Dim GC As Integer  'クラス
   '拘束情報
        Dim FullFlg As Integer
        ' Kr and Gs hold linked classes at indexes 1..SAM; index 0 is unused, and SAM is capped at
        ' 100 so writes stay within bounds.
        Dim Kr(100) As Integer,  Gs(100) As Integer
        Dim JCnum As Integer
        ' FTTO remembers the GC for which Kr and Gs were last built; it starts at 0, which never
        ' equals an accepted GC, since GC <= 0 ends the check.
        Dim FTTO As Integer  'サブクラスでの複数時数科目用
        Dim SAM As Integer '先に入れた数値

        Knum = TenaTEIAN.intNum
        JCnum = TenaTEIAN.intJnum
        CRLTnum = TenaTEIAN.intKnum
        LENnum = TenaTEIAN.intLEN


        For x = 1 To gintDay  '      'チェック
            For s = 1 To gintHour
                ' Masked cells start as 51 and all others as 0; only cells still 0 count as free
                ' at the end.
                If gintMASK.iNM(0, 0) > 0 And gintMASK.iNM(x, s) > 0 And x > 0 And s > 0 Then
                    sTenaARI.iNM(x, s) = 51
                Else
                    sTenaARI.iNM(x, s) = 0
                End If
            Next s
        Next x
        If gintOBIFLG > 0 Then Call fChkObi(TenaTEIAN, sTenaARI)

        ' With no length given, the span is the number of Sentaku rows sharing this intJnum; e.g.
        ' three such rows give LENnum 3.
        If LENnum = 0 Then
            For gyo = 1 To Sentaku(Knum).numMAX
                If JCnum = Sentaku(Knum).intJnum(gyo) Then LENnum = LENnum + 1
            Next gyo
        End If

        For gyo = 1 To LENnum
            If TenaTEIAN.intSDD >= 0 And TenaTEIAN.intSHH >= 0 Then
                ' Marks the proposal's own consecutive periods as 62 on day intSDD, starting at
                ' period intSHH; a negative day or start period leaves nothing marked.
                sTenaARI.iNM(TenaTEIAN.intSDD, TenaTEIAN.intSHH - 1 + gyo) = 62
            End If
        Next gyo

        For i = 1 To Sentaku(Knum).intCRLTMAX
            Dim jstop As Integer = 0
            For gyo = 1 To LENnum
                ' jFlg is read as text, one character per period, starting at CRLTnum; a ○
                ' anywhere among the LENnum characters makes this row take part.
                If Mid$(CStr(Sentaku(Knum).CRLT(i).jFlg), (CRLTnum + gyo - 1), 1) = "○" Then jstop = 1
            Next gyo
        If jstop = 1 Then
            C = Sentaku(Knum).CRLT(i).intC
            L = Sentaku(Knum).CRLT(i).intR
            GC = Sentaku(Knum).CRLT(i).intL
            T = Sentaku(Knum).CRLT(i).intT
            ' A non-positive class or lesson, or a negative subject or teacher, ends the check at
            ' once with 99, leaving the grid partly filled.
            If C <= 0 Or L < 0 Or GC <= 0 Or T < 0 Then
            fChkS = 99
            GoTo chkbye
            End If
            ' With the matching mask option on, the whole grid becomes 52 (teacher), 53 (class) or
            ' 54 (lesson) and 0 is returned, so no cell is free and later rows are not examined.
            If gintTeachMASK > 0 AndAlso Teach(T).optMASK > 0 Then
                fChkS = 0
                For x = 1 To gintDay
                    For s = 1 To gintHour
                        sTenaARI.iNM(x, s) = 52
                    Next s
                Next x
                GoTo chkbye
            End If
            
            If gintClassMASK > 0 AndAlso Class_Renamed(C).optMASK > 0 Then
                fChkS = 0
                For x = 1 To gintDay
                    For s = 1 To gintHour
                        sTenaARI.iNM(x, s) = 53
                    Next s
                Next x
                GoTo chkbye
            End If
            If gintLessonMASK > 0 AndAlso Lesson(GC).optMASK > 0 Then
                fChkS = 0
                For x = 1 To gintDay
                    For s = 1 To gintHour
                        sTenaARI.iNM(x, s) = 54
                    Next s
                Next x
                GoTo chkbye
            End If
            '=====check start
            FullFlg = 0

            '----単一書き込み状況調査--------

            For gyo = 1 To Sentaku(Knum).intCRLTMAX
                ' Counts rows with this subject whose class and teacher both differ from every
                ' earlier row of any subject; e.g. rows 1 and 2 with subject L and a shared
                ' teacher give FullFlg 1.
                If L = Sentaku(Knum).CRLT(gyo).intR Then
                    Dim fflg As Integer = 1
                    If gyo > 1 Then
                        For li = 1 To gyo - 1
                            If Sentaku(Knum).CRLT(gyo).intC = Sentaku(Knum).CRLT(li).intC Or Sentaku(Knum).CRLT(gyo).intT = Sentaku(Knum).CRLT(li).intT Then
                                fflg = 0
                                Exit For
                            End If
                        Next li
                    End If
                    FullFlg = FullFlg + fflg
                End If
            Next gyo

            ' Runs only when GC differs from the previous row's. Each gintOPTKam row naming GC
            ' adds its other positive column to Kr and the remaining column, or 0, to Gs. Rows
            ' whose first column is not positive are skipped.
            If gintABC = 1 AndAlso GC <> FTTO Then '   複数時数クラス
                SAM = 0
                FTTO = GC
                For gyo = 1 To gintOPTKamMAX
                    If gintOPTKam(1, gyo) > 0 Then
                        If gintOPTKam(1, gyo) = GC Then
                            If gintOPTKam(2, gyo) > 0 Then
                                SAM = SAM + 1
                                Kr(SAM) = gintOPTKam(2, gyo)
                                If gintOPTKam(3, gyo) > 0 Then
                                    Gs(SAM) = gintOPTKam(3, gyo)
                                Else
                                    Gs(SAM) = 0
                                End If
                            ElseIf gintOPTKam(3, gyo) > 0 Then
                                SAM = SAM + 1
                                Kr(SAM) = gintOPTKam(3, gyo)
                                Gs(SAM) = 0
                            End If
                        ElseIf gintOPTKam(2, gyo) = GC Then
                            If gintOPTKam(1, gyo) > 0 Then
                                SAM = SAM + 1
                                Kr(SAM) = gintOPTKam(1, gyo)
                                If gintOPTKam(3, gyo) > 0 Then
                                    Gs(SAM) = gintOPTKam(3, gyo)
                                Else
                                    Gs(SAM) = 0
                                End If
                            ElseIf gintOPTKam(2, gyo) > 0 Then
                                SAM = SAM + 1
                                Kr(SAM) = gintOPTKam(2, gyo)
                                Gs(SAM) = 0
                            End If
                        Else
                            If gintOPTKam(3, gyo) = GC Then
                                If gintOPTKam(1, gyo) > 0 Then
                                    SAM = SAM + 1
                                    Kr(SAM) = gintOPTKam(1, gyo)
                                    If gintOPTKam(2, gyo) > 0 Then
                                        Gs(SAM) = gintOPTKam(2, gyo)
                                    Else
                                        Gs(SAM) = 0
                                    End If
                                ElseIf gintOPTKam(2, gyo) > 0 Then
                                    SAM = SAM + 1
                                    Kr(SAM) = gintOPTKam(2, gyo)
                                    Gs(SAM) = 0
                                End If
                            End If
                        End If
                    End If
                    ' 100 is the top index of Kr and Gs.
                    If SAM = 100 Then Exit For
                Next gyo
            End If

            For x = 1 To gintDay
                ' The grid array and this row's data are passed once per day, before the final
                ' count of cells still 0.
                FCSTHR(TenaTEIAN, x, LENnum, sTenaARI.iNM, Knum, i, FullFlg, C, L, GC, T,
                                       JCnum, CRLTnum, SAM, Kr, Gs)
            Next x
        End If
        Next i
        ' The result is the number of cells still 0; masked cells are set back to 51 here, even if
        ' a day call wrote over them.
        fChkS = 0
        For x = 1 To gintDay  '      'チェック
            For s = 1 To gintHour
                If gintMASK.iNM(0, 0) = 1 Then
                    If gintMASK.iNM(x, s) = 1 Then
                        sTenaARI.iNM(x, s) = 51
                        ' Continue For skips only this period, so the later periods of that day
                        ' are still checked and counted when free.
                        Continue For
                    End If
                End If
                If sTenaARI.iNM(x, s) = 0 Then
                    fChkS = fChkS + 1
                End If
            Next s
        Next x
' Both early exits jump here and skip the final count, so their return values stand.
chkbye:
    End Function
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Function fHyoukaADD(iHyouka As Integer, iADD As Integer) As Integer
        ' iADD values other than 1, 4 and 7, and scores outside a case's bands, return the score
        ' unchanged.
        fHyoukaADD = iHyouka
        Select Case iADD
            Case 1
                Select Case iHyouka
                    ' Raises 0..2 by one, so this step tops out at 3.
                    Case 0, 1, 2
                        fHyoukaADD = iHyouka + 1
                End Select
            ' Lifts anything below 3 straight to 4 and raises 3..5 by one; e.g. 2 gives 4, 5 gives
            ' 6, and 6 stays 6.
            Case 4
                Select Case iHyouka
                    Case 3, 4, 5
                        fHyoukaADD = iHyouka + 1
                    Case 0, 1, 2
                        fHyoukaADD = 4
                End Select
            ' Lifts 0..5 to 7 and raises 6..8 by one, so 9 and above stay as they are.
            Case 7
                Select Case iHyouka
                    Case 6, 7, 8
                        fHyoukaADD = iHyouka + 1
                    Case 0, 1, 2, 3, 4, 5
                        fHyoukaADD = 7
                End Select

        End Select
    End Function
End Module

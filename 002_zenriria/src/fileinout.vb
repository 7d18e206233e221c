Option Strict Off
Option Explicit On
Imports System.IO

Partial Module MainAndSub

    Public Sub sJSSETALL(Optional ByVal bFLG As Boolean = False)

        On Error Resume Next
        Dim h, i, O2, s, x, y, flgA, j, k, p As Short
        Dim jCR As Integer
        j = 0
        gintNOKORI = 0

        ' The class, room, subject and teacher tables (In*2020) are rebuilt from the placed pieces,
        ' as MsJSSETALL does for the merge tables: emptied here, each placed block is booked again
        ' below (sJSetKakutei/sJSetTujyo, sJSetKakutei2/sJSetTujyo2), so pieces taken off or fixed
        ' by setting JUGYO/Sentaku alone leave no stale entry.
        sInEmpty(InClass2020) : sInEmpty(InRoom2020) : sInEmpty(InLesson2020) : sInEmpty(InTeach2020)

        '# 通常授業
        If gintJyugyo > 0 Then
            For h = 1 To gintJyugyo
                ' This replaces the option grid read from the file with a clone of the gintKihon
                ' template. The clone lets per-lesson edits leave the template unchanged. Each
                ' placed row then writes its intHOPT at its day and hour.
                JUGYO(h).iOPT = gintKihon.iNM.Clone '全曜日時限不可７でテンプレート設定
                ' Only lessons with class, lesson, room and teacher all nonzero are counted. The
                ' loader sets those to 0 when they are out of range.
                If JUGYO(h).CRLT(0).intC <> 0 And JUGYO(h).CRLT(0).intR <> 0 And JUGYO(h).CRLT(0).intL <> 0 And JUGYO(h).CRLT(0).intT <> 0 Then

                    If JUGYO(h).numMAX > 0 Then
                        y = 0
                        jCR = 0
                        For i = 1 To JUGYO(h).numMAX
                            If JUGYO(h).intDnum(i) > 0 And JUGYO(h).intHnum(i) > 0 And jCR <> JUGYO(h).intJnum(i) Then
                                If JUGYO(h).intHOPT(i) > 19 Then
                                    sJSetKakutei(h, i, 0, JUGYO(h).intDnum(i), JUGYO(h).intHnum(i))
                                Else
                                    sJSetTujyo(h, i, 0, JUGYO(h).intDnum(i), JUGYO(h).intHnum(i), JUGYO(h).intKnum(i))
                                End If
                            End If
                            jCR = JUGYO(h).intJnum(i)
                            If JUGYO(h).intDnum(i) > 0 And JUGYO(h).intHnum(i) > 0 Then
                                JUGYO(h).iOPT(JUGYO(h).intDnum(i), JUGYO(h).intHnum(i)) = JUGYO(h).intHOPT(i)
                            End If
                            If JUGYO(h).intHOPT(i) > 19 Then '合わせ
                                k = JUGYO(h).intDnum(i)
                                O2 = JUGYO(h).intHnum(i)
                                flgA = 0
                                For p = 1 To JUGYO(h).numMAX
                                    If JUGYO(h).intJnum(i) = JUGYO(h).intJnum(p) Then flgA += 1
                                Next p
                                y = JUGYO(h).intJnum(i)
                                ' j counts every placement row of a complete lesson, and the total
                                ' becomes gintKOMA.
                                j += 1
                            Else
                                y = JUGYO(h).intJnum(i)
                                j += 1
                                ' A row without a day and an hour counts as unplaced in
                                ' gintNOKORI. Rows with intHOPT above 19 are not counted there.
                                If JUGYO(h).intDnum(i) = 0 And JUGYO(h).intHnum(i) = 0 Then
                                    gintNOKORI += 1
                                End If
                            End If
                        Next i
                    End If
                End If
            Next h
        End If

        '# 選択授業
        If gintSJyugyo > 0 Then
            For O2 = 1 To gintSJyugyo
                Sentaku(O2).iOPT = gintKihon.iNM.Clone '全曜日時限不可７でテンプレート設定
                flgA = 0
                If Sentaku(O2).intCRLTMAX > 0 Then
                    For h = 1 To Sentaku(O2).intCRLTMAX
                        ' Each incomplete CRLT row adds one to errSJUGYO. This procedure only ever
                        ' adds to that count.
                        If Sentaku(O2).CRLT(h).intC = 0 Or Sentaku(O2).CRLT(h).intR = 0 Or Sentaku(O2).CRLT(h).intL = 0 Or Sentaku(O2).CRLT(h).intT = 0 Then
                            errSJUGYO += 1
                            flgA = 1
                        End If
                    Next h

                    If flgA = 0 Then

                        ' A complete elective with no placement rows also counts in errSJUGYO.
                        If Sentaku(O2).numMAX = 0 Then
                            errSJUGYO += 1
                        Else

                            y = 0
                            jCR = 0
                            For i = 1 To Sentaku(O2).numMAX
                                If Sentaku(O2).intDnum(i) > 0 And Sentaku(O2).intHnum(i) > 0 And jCR <> Sentaku(O2).intJnum(i) Then
                                    If Sentaku(O2).intHOPT(i) > 39 Then
                                        sJSetKakutei2(O2, i, 0, Sentaku(O2).intDnum(i), Sentaku(O2).intHnum(i))
                                    Else
                                        sJSetTujyo2(O2, i, 0, Sentaku(O2).intDnum(i), Sentaku(O2).intHnum(i))
                                    End If
                                End If
                                jCR = Sentaku(O2).intJnum(i)

                                If Sentaku(O2).intDnum(i) > 0 And Sentaku(O2).intHnum(i) > 0 Then
                                    Sentaku(O2).iOPT(Sentaku(O2).intDnum(i), Sentaku(O2).intHnum(i)) = Sentaku(O2).intHOPT(i)
                                End If

                                ' Electives use a threshold of 39 here, while regular lessons use
                                ' 19.
                                If Sentaku(O2).intHOPT(i) > 39 Then '合わせ
                                    k = Sentaku(O2).intDnum(i)
                                    h = Sentaku(O2).intHnum(i)
                                    flgA = 0
                                    For p = 1 To Sentaku(O2).numMAX
                                        If Sentaku(O2).intJnum(i) = Sentaku(O2).intJnum(p) Then flgA += 1
                                    Next p
                                    y = Sentaku(O2).intJnum(i)
                                    j += 1
                                Else
                                    y = Sentaku(O2).intJnum(i)
                                    j += 1

                                    If Sentaku(O2).intDnum(i) = 0 And Sentaku(O2).intHnum(i) = 0 Then
                                        gintNOKORI += 1
                                    End If
                                End If
                            Next i
                        End If
                    End If
                End If
            Next O2
        End If
        Application.DoEvents()
        gintKOMA = j
    End Sub

    ' Empties every cell of one of the In*2020 tables (the count in intNum(0)).
    Private Sub sInEmpty(ByVal tbl() As TblIN2020)
        If tbl Is Nothing Then Exit Sub
        For Each t As TblIN2020 In tbl
            If t.DDHH Is Nothing Then Continue For
            For Each dd As tblINDH2020() In t.DDHH
                If dd Is Nothing Then Continue For
                For Each c As tblINDH2020 In dd
                    If c.intNum IsNot Nothing Then c.intNum(0) = 0
                Next
            Next
        Next
    End Sub

End Module

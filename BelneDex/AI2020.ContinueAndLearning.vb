' Runs the repeated automatic placement passes that continue a timetable, and keeps the ranked
' "learning" tallies used between runs. fTuduki2020 drives the loop: before each phase it rebuilds
' working tables with TENAOSI.TenaTBLMake and MainAndSub.sJSSETALL, sets TENAOSINEXT.PhaseOfTeian,
' and then calls fJYUDO2020 or fSenDO2020. It stops when the sweeps report no more work, a stop
' flag is set, the limit is cleared or progress stalls. AlwaysThis turns whatever the CountOf*
' collections hold into Top* lists and DicTop* lookups, and may first save results to a file.
' LearningClear and AnDictionaryClear reset these module-level collections, and DicSenIsDone and
' DicJyuIsDone test whether the top-ranked entries are fully filled.
Option Explicit On
Option Strict On

Imports System.Collections.Generic
Imports System.IO

Partial Module AI2020

    ''' <summary>
    ''' The result comes from the exit path taken. -1 is returned when the selection dialog leaves
    ''' gintKamokuLL at 0, and -2 when the start check fails. -10 is returned when gintCHUDAN ends
    ''' at 10. Otherwise the result is gintNOKORI, or 0 once a full pass reports no work left.
    ''' </summary>
    Friend Function fTuduki2020(ByVal KamokuFLG As Integer, Optional ByVal AllFlg As Boolean = False,
                                Optional ByRef notendedmes As Boolean = False) As Integer '続ける場合の処理
        '戻り値　－2:二重起動,　－1:終わり　0:中断　n:講座n残る
        Dim FirstFlg As Boolean = True
        Dim sisaku2 As Boolean = False
        ' The loop switches gintSIKO to 3 or 6 between phases, so the caller's value is kept here
        ' and restored for selected steps.
        Dim gintSIKO2020 As Integer = gintSIKO '複数回の思考用
        ' This counts consecutive passes in which gintNOKORI did not change. The loop ends when it
        ' reaches GintOptLearnStand.
        wkOptLearnStand = 0

        Dim mi As Boolean = mdi2020.Instance.menuView.Checked

        gintLoopCounts += 1 '<v1220d
        TENAOSI.gintTeianCNT2 = 0 '部屋の提案数最大回数のカウント数用
        TENAOSI.wkTeianCNT = 0 '同時提案を防ぐ

        gintDAME = 1
        gintCHUDAN = 0

        ' On the -1 exit nothing has been saved or disabled yet, so it can jump straight to the
        ' end.
        If KamokuFLG > 0 Then
            frmMLessonSEL.Instance.ShowDialog(mdi2020.Instance)
            If AIgogo.gintKamokuLL = 0 Then
                gintDAME = 0
                fTuduki2020 = -1
                KamokuFLG = 0 : GoTo fTuduki2020End
            End If
        Else
            AIgogo.gintKamokuLL = 0
        End If

        ' gintKamokuLLres(0) is seeded with 3 here. The loop ends as soon as it reads 0.
        If AIgogo.gintKamokuLL <> 0 Or gintShiteFLG > 0 Then
            AIgogo.gintKamokuLLres(0) = 3
            AIgogo.gintKamokuLLres(1) = 1
            AIgogo.gintKamokuLLres(2) = 1
            AIgogo.gintKamokuLLres(3) = 1
        End If

        Dim i As Integer = 1, j As Integer = 1, k As Integer = 1
        Dim tmpTeachMASK As Integer
        Dim tmpClassMASK As Integer
        Dim tmpLessonMASK As Integer
        ' The masks are saved before being cleared, and they are restored on both the -2 exit and
        ' the normal exit.
        tmpTeachMASK = gintTeachMASK
        tmpClassMASK = gintClassMASK
        tmpLessonMASK = gintLessonMASK

        ' When gintSMASK is 0, every mask is cleared so the passes run without masking.
        If gintSMASK = 0 Then
            gintTeachMASK = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            gintMASK.iNM(0, 0) = 0
        End If

        mdi2020.Instance.MainMenu1.Enabled = False

        ' Because of AndAlso, fChkSRT runs only while gintLIMIT is positive. The -2 path undoes
        ' the timers, message form, menu state, stop flag and masks before leaving.
        If AIgogo.gintLIMIT > 0 AndAlso (fChkSRT(notendedmes) = 2 Or gintCHUDAN > 0) Then
            fTuduki2020 = -2
            frmTenall2.Instance.Timer1.Enabled = False
            AIgogo.gintLIMIT = 0
            frmMsg.Instance.Timer2.Enabled = False '1.9h
            frmMsg.Instance.Close() '1.9h
            mdi2020.Instance.MainMenu1.Enabled = True
            mdi2020.Instance.Enabled = True
            gintCHUDAN = 0
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
            gintTeachMASK = tmpTeachMASK
            gintClassMASK = tmpClassMASK
            gintLessonMASK = tmpLessonMASK
            GoTo fTuduki2020End
        End If
        notendedmes = False

        Dim AA As Integer = 21
        komaCHK.sAllFlgSET(AA, "")

        MainAndSub.sJSSETALL(False) '1.9t

        ' e is assigned only when AllFlg is True, so otherwise it stays 0 and never affects the
        ' stop tests.
        j = 0 : k = 0 : i = 0 '1.4y
        gintSIKO = 3
        Dim ix As Integer = 0
        Dim e As Integer '1.4w
        Dim Nzan_Bak As Short '1.9z
        ' ix is never changed inside the loop, so the exit comes from the limit, the stop flag, i,
        ' sisaku2 or the stall counter.
        Do While AIgogo.gintLIMIT > 0 And gintCHUDAN = 0 And i = 0 And ix = 0 And Not sisaku2 And wkOptLearnStand < GintOptLearnStand 'qqJ
            ' Below 2 the passes lead with fJYUDO2020 and use fSenDO2020 only when AllFlg is set.
            ' At 2 or more, fSenDO2020 drives j and fJYUDO2020 drives k.
            Select Case gintShiteFLG
                Case Is < 2

                    If FirstFlg Then
                        TENAOSINEXT.PhaseOfTeian = 0
                        gintSIKO = gintSIKO2020 '複数回の思考用

                        ' The first pass runs the first-argument-8 sweep with third arguments
                        ' rising from 0.1 to 0.5. Each later call overwrites j, so only the last
                        ' result in the chain counts.
                        j = fJYUDO2020(8, False, 0.1) : If AllFlg Then fSenDO2020(4, True, 0.1)
                        j = fJYUDO2020(8, False, 0.1)
                        j = fJYUDO2020(8, False, 0.2) : If AllFlg Then fSenDO2020(4, True, 0.1)
                        ' The second 0.2 sweep runs only if the previous one returned a positive
                        ' value.
                        If j > 0 Then j = fJYUDO2020(8, False, 0.2)
                        j = fJYUDO2020(8, False, 0.3)
                        j = fJYUDO2020(8, True, 0.3)
                        j = fJYUDO2020(8, False, 0.3)
                        j = fJYUDO2020(8, False, 0.4)
                        j = fJYUDO2020(8, False, 0.5)
                        j = fJYUDO2020(6, False, 0.1) '1.4n
                        k = fJYUDO2020(5, False, 0.1)
                        gintSIKO = gintSIKO2020
                        k = fJYUDO2020(7, False, 0.1)
                        gintSIKO = 3
                        If AllFlg Then e = fSenDO2020(0, False, 0.1)
                    End If

                    '選択->講座 
                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    TENAOSINEXT.PhaseOfTeian = 0
                    ' From here on, each sweep repeats only while its own previous call returned
                    ' nonzero. On the first pass all of them run regardless.
                    If j <> 0 Or FirstFlg Then j = fJYUDO2020(4, False, 0.1)
                    If k <> 0 Or FirstFlg Then k = fJYUDO2020(2, False, 0.1)
                    If (e <> 0 Or FirstFlg) Then If AllFlg Then e = fSenDO2020(4, False, 0.1)

                    gintSIKO = 6 : TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    '授業->教師 
                    TENAOSINEXT.PhaseOfTeian = 2
                    If j <> 0 Then j = fJYUDO2020(4, False, 0.1)
                    If k <> 0 Then k = fJYUDO2020(3, False, 0.1)
                    If (e <> 0 Or FirstFlg) Then If AllFlg Then e = fSenDO2020(4, False, 0.1)


                    '授業->クラス 
                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    TENAOSINEXT.PhaseOfTeian = 2
                    If j <> 0 Then j = fJYUDO2020(4, False, 0.1)
                    If k <> 0 Then k = fJYUDO2020(0, False, 0.1)
                    fSenDO2020(0, True, 0.1)

                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    TENAOSINEXT.PhaseOfTeian = 0
                    If j <> 0 Then j = fJYUDO2020(4, False, 0.1)
                    If k <> 0 Then k = fJYUDO2020(0, False, 0.1)

                    ' CInt(True) is -1, so with AllFlg the test is j + k + e = 0, and without it j
                    ' + k = 0. For example, with AllFlg, j=0, k=0 and e=2 gives 2, so the loop
                    ' goes on.
                    sisaku2 = (j + k - e * CInt(AllFlg) = 0) 'qqH
                    FirstFlg = False
                    gintSIKO = gintSIKO2020 '複数回の思考用
                Case Is >= 2

                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False) '<1.9q
                    ' The first-pass sweeps run at gintSIKO 3 (set before the loop), except
                    ' fSenDO2020(7), which uses the caller's value.
                    If FirstFlg Then
                        TENAOSINEXT.PhaseOfTeian = 0
                        fSenDO2020(8, False, 0.1)
                        fSenDO2020(8, False, 0.1)
                        fSenDO2020(8, False, 0.2)
                        fSenDO2020(8, False, 0.3)
                        fSenDO2020(8, False, 0.4)
                        fSenDO2020(8, False, 0.5)

                        k = fJYUDO2020(6, False, 0.1)
                        j = fSenDO2020(5, False, 0.1)
                        gintSIKO = gintSIKO2020
                        j = fSenDO2020(7, False, 0.1)

                        gintSIKO = 3
                    End If
                    TENAOSINEXT.PhaseOfTeian = 0
                    If j <> 0 Or FirstFlg Then j = fSenDO2020(2, False, 0.1)
                    If k <> 0 Or FirstFlg Then k = fJYUDO2020(4, False, 0.1)


                    '先生→クラス
                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    TENAOSINEXT.PhaseOfTeian = 3
                    ' In this phase both sweeps run unconditionally, so j and k are refreshed even
                    ' if they were already 0.
                    j = fSenDO2020(2, False, 0.1)
                    k = fJYUDO2020(4, False, 0.1)


                    'クラス->授業
                    '先生->授業
                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    TENAOSINEXT.PhaseOfTeian = 4
                    If j <> 0 Then j = fSenDO2020(2, False, 0.1)
                    If k <> 0 Then k = fJYUDO2020(4, False, 0.1)

                    ' The caller's gintSIKO is kept for the last two steps and stays in effect
                    ' into the next pass.
                    gintSIKO = gintSIKO2020

                    TENAOSINEXT.PhaseOfTeian = 4
                    If j <> 0 Then j = fSenDO2020(4, False, 0.1)
                    If k <> 0 Then k = fJYUDO2020(4, False, 0.1)

                    TENAOSI.TenaTBLMake() : MainAndSub.sJSSETALL(False)
                    TENAOSINEXT.PhaseOfTeian = 0
                    If j <> 0 Then j = fSenDO2020(4, False, 0.1)
                    If k <> 0 Then k = fJYUDO2020(4, False, 0.1)

                    ' e is never set in this branch, so only j and k decide.
                    sisaku2 = (j + k = 0)
                    FirstFlg = False
            End Select
            MainAndSub.sJSSETALL(False)

            ' Nzan_Bak starts at 0, so a first pass ending with gintNOKORI of 0 already counts as
            ' a stall. For example, with GintOptLearnStand 3, gintNOKORI staying at 12 for three
            ' passes after a change ends the loop.
            If Nzan_Bak = gintNOKORI Then
                wkOptLearnStand += 1S 'qqJ
            Else
                Nzan_Bak = CShort(gintNOKORI)
                wkOptLearnStand = 0 'qqJ
            End If

            If j = 0 AndAlso k = 0 AndAlso e = 0 Then
                i = 1
            End If

            'qqA
            If (AIgogo.gintKamokuLL > 0 Or gintShiteFLG > 0) And AIgogo.gintKamokuLLres(0) = 0 Then
                i = 1
            End If
        Loop
        If gintCHUDAN = 10 Then
            fTuduki2020 = -10
        Else
            ' Not sisaku2 gives -1 when False, so gintNOKORI=5 returns 5*-1*-1=5. When sisaku2 is
            ' True the product is 0.
            fTuduki2020 = gintNOKORI * -1 * CInt(Not sisaku2)
        End If

        gintCHUDAN = 0

        ' The masks are restored from the values saved before the loop, so the run leaves no
        ' masking changes behind.
        gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
        gintTeachMASK = tmpTeachMASK
        gintClassMASK = tmpClassMASK
        gintLessonMASK = tmpLessonMASK

fTuduki2020End:
        Exit Function
    End Function

    '制作の残り講座数を調べる
    Friend Function NokoriExamine(ByVal Shitei As Integer) As Boolean 'qqH
        ' The outcome depends only on whether the scan throws: True when it completes, False on an
        ' exception. Return inside the Sub lambda ends only the callback for that one entry.
        Try
            Dim NOKCHU As Integer = 0
            Array.ForEach(AIgogo.NOKORI, Sub(Entry_)
                                             If Entry_.Jikanwari Then
                                                 If Entry_.KobuZan > 0 Then
                                                     NOKCHU += 1
                                                     If NOKCHU = Shitei AndAlso Shitei > 0 Then
                                                         Return
                                                     End If
                                                 End If
                                             End If
                                         End Sub)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The collections are cleared in order. If one throws (for example because it is Nothing), the
    ''' earlier ones stay cleared, the rest keep their contents, and the result is False.
    ''' </summary>
    Friend Function LearningClear() As Boolean
        Try
            TopofSentaku.Clear()
            TopofJUGYO.Clear()
            TopOfClass.Clear()
            TopOfTeach.Clear()
            TopofCRLT.Clear()
            TopOfGakunen.Clear()
            DicTopofSentaku.Clear()
            DicTopofJUGYO.Clear()
            DicTopofClass.Clear()
            DicTopofTeach.Clear()
            DicTopofCRLT.Clear()
            DicTopofGakunen.Clear()
            AlwaysCRLT.Clear()
            AlwaysJUGYO.Clear()
            AlwaysSentaku.Clear()
            CountOfClass.Clear()
            CountOfCRLT.Clear()
            CountOfJUGYO.Clear()
            CountOfSentaku.Clear()
            CountOfTeach.Clear()
            CountOfGakunen.Clear()
            JyuDoSTK.Clear()
            SenDoSTK.Clear()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The result is True when there are no top entries, or when every intDnum slot from 1 to
    ''' numMAX of each ranked Sentaku is nonzero. The first zero slot gives False.
    ''' </summary>
    Private Function DicSenIsDone() As Boolean
        Dim idx As Integer
        If TopofSentaku.Count = 0 Then
            Return True
        Else
            For Each kv As KeyValuePair(Of Integer, Integer) In TopofSentaku
                idx = kv.Key
                For n As Integer = 1 To Sentaku(idx).numMAX
                    If Sentaku(idx).intDnum(n) = 0 Then Return False
                Next
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' This mirrors DicSenIsDone for the JUGYO entries ranked in TopofJUGYO.
    ''' </summary>
    Private Function DicJyuIsDone() As Boolean
        Dim idx As Integer
        If TopofJUGYO.Count = 0 Then
            Return True
        Else
            For Each kv As KeyValuePair(Of Integer, Integer) In TopofJUGYO
                idx = kv.Key
                For n As Integer = 1 To JUGYO(idx).numMAX
                    If JUGYO(idx).intDnum(n) = 0 Then Return False
                Next
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' There is no Try here, so a failure in any Clear reaches the caller.
    ''' </summary>
    Friend Sub AnDictionaryClear()
        AnCountOfClass.Clear()
        AnCountOfRoom.Clear()
        AnCountOfLesson.Clear()
        AnCountOfTeach.Clear()
        AnCountOfCRLT.Clear()
        AnCountOfGakunen.Clear()
        AnCountOfJUGYO.Clear()
        AnCountOfSentaku.Clear()
        AnCountOfYohbi.Clear()
    End Sub

    ''' <summary>
    ''' The ranked lists are rebuilt from the current tallies. Any exception, including a repeated
    ''' key in a Dic Add, returns False.
    ''' </summary>
    Friend Function AlwaysThis(ByVal Shitei As Short) As Boolean
        Try
            Dim NKCount As Integer = 0
            Dim NKRate As Integer = 0
            Dim NKDic As New Dictionary(Of Integer, HashSet(Of Integer))
            Array.ForEach(AIgogo.NOKORI, Sub(Entry_)
                                         End Sub)
            ' The save runs when LearnedNKRate is 0, exceeds NKRate, or NKRate is 0. For example,
            ' stored 5 against 3 saves, while stored 2 against 3 skips. A zero rate is stored as
            ' -1.
            If GintLearnedSave = 1 AndAlso (Not (LearnedNKRate <= NKRate AndAlso LearnedNKRate <> 0) OrElse NKRate = 0) Then
                LearnedNKRate = CShort(NKRate)
                If NKRate = 0 Then LearnedNKRate = -1
                ' An already set LearnedSavePath is reused. Otherwise the default folder is
                ' created, and the file goes into LearnedSaveDirectory when it exists, falling
                ' back to the default folder.
                If LearnedSavePath = "" Then
                    If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Local\TorriRel\サンプルのＡＩ時間割 2021 Pro 体験版　\") Then Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Local\TorriRel\サンプルのＡＩ時間割 2021 Pro 体験版　\")
                    If LearnedSaveDirectory = "" OrElse Not Directory.Exists(LearnedSaveDirectory) Then
                        LearnedSavePath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Local\TorriRel\サンプルのＡＩ時間割 2021 Pro 体験版　\駒入れ結果" & gstrDataFileName
                    Else
                        LearnedSavePath = Path.Combine(LearnedSaveDirectory, "駒入れ結果" & gstrDataFileName)
                    End If
                End If
                DefinitionOfL.funPutIdeFile(LearnedSavePath)
                BolLearnSaved = True
            End If

            ' Each ranking copies its tallies into a list, sorts it by count in descending order,
            ' and trims it.
            TopofJUGYO = New List(Of KeyValuePair(Of Integer, Integer))
            For Each kv As KeyValuePair(Of Integer, Integer) In CountOfJUGYO
                TopofJUGYO.Add(New KeyValuePair(Of Integer, Integer)(kv.Key, kv.Value))
            Next
            TopofJUGYO.Sort(Function(left, right) right.Value - left.Value)
            ' Lists of 4 or fewer are kept whole. Longer ones keep CInt(Count/2) entries, which
            ' rounds half to even: 5 keeps 2, 7 keeps 4, 9 keeps 4.
            If TopofJUGYO.Count > 4 Then
                TopofJUGYO.RemoveRange(CInt(TopofJUGYO.Count / 2), TopofJUGYO.Count - CInt(TopofJUGYO.Count / 2))
            End If
            ' The dictionary is rebuilt from the trimmed list, so lookups see only the top
            ' entries.
            DicTopofJUGYO = New Dictionary(Of Integer, Integer)
            For Each kv As KeyValuePair(Of Integer, Integer) In TopofJUGYO
                DicTopofJUGYO.Add(kv.Key, kv.Value)
            Next

            TopofSentaku = New List(Of KeyValuePair(Of Integer, Integer))
            For Each kv As KeyValuePair(Of Integer, Integer) In CountOfSentaku
                TopofSentaku.Add(New KeyValuePair(Of Integer, Integer)(kv.Key, kv.Value))
            Next
            TopofSentaku.Sort(Function(left, right) right.Value - left.Value)
            If TopofSentaku.Count > 4 Then
                TopofSentaku.RemoveRange(CInt(TopofSentaku.Count / 2), TopofSentaku.Count - CInt(TopofSentaku.Count / 2))
            End If
            DicTopofSentaku = New Dictionary(Of Integer, Integer)
            For Each kv As KeyValuePair(Of Integer, Integer) In TopofSentaku
                DicTopofSentaku.Add(kv.Key, kv.Value)
            Next

            TopOfClass = New List(Of KeyValuePair(Of Integer, Integer))
            For Each kv As KeyValuePair(Of Integer, Integer) In CountOfClass
                TopOfClass.Add(New KeyValuePair(Of Integer, Integer)(kv.Key, kv.Value))
            Next
            TopOfClass.Sort(Function(left, right) right.Value - left.Value)
            If TopOfClass.Count > 4 Then
                TopOfClass.RemoveRange(CInt(TopOfClass.Count / 2), TopOfClass.Count - CInt(TopOfClass.Count / 2))
            End If
            DicTopofClass = New Dictionary(Of Integer, Integer)
            For Each kv As KeyValuePair(Of Integer, Integer) In TopOfClass
                DicTopofClass.Add(kv.Key, kv.Value)
            Next

            TopOfTeach = New List(Of KeyValuePair(Of Integer, Integer))
            For Each kv As KeyValuePair(Of Integer, Integer) In CountOfTeach
                TopOfTeach.Add(New KeyValuePair(Of Integer, Integer)(kv.Key, kv.Value))
            Next
            TopOfTeach.Sort(Function(left, right) right.Value - left.Value)
            If TopOfTeach.Count > 4 Then
                TopOfTeach.RemoveRange(CInt(TopOfTeach.Count / 2), TopOfTeach.Count - CInt(TopOfTeach.Count / 2))
            End If
            DicTopofTeach = New Dictionary(Of Integer, Integer)
            For Each kv As KeyValuePair(Of Integer, Integer) In TopOfTeach
                DicTopofTeach.Add(kv.Key, kv.Value)
            Next

            TopofCRLT = New List(Of KeyValuePair(Of Define2.tblCRLT, Integer))
            For Each kv As KeyValuePair(Of Define2.tblCRLT, Integer) In CountOfCRLT
                TopofCRLT.Add(New KeyValuePair(Of Define2.tblCRLT, Integer)(kv.Key, kv.Value))
            Next
            TopofCRLT.Sort(Function(left, right) right.Value - left.Value)
            If TopofCRLT.Count > 4 Then
                TopofCRLT.RemoveRange(CInt(TopofCRLT.Count / 2), TopofCRLT.Count - CInt(TopofCRLT.Count / 2))
            End If
            DicTopofCRLT = New Dictionary(Of Define2.tblCRLT, Integer)
            For Each kv As KeyValuePair(Of Define2.tblCRLT, Integer) In TopofCRLT
                DicTopofCRLT.Add(kv.Key, kv.Value)
            Next

            TopOfGakunen = New List(Of KeyValuePair(Of String, Integer))
            For Each kv As KeyValuePair(Of String, Integer) In CountOfGakunen
                TopOfGakunen.Add(New KeyValuePair(Of String, Integer)(kv.Key, kv.Value))
            Next
            TopOfGakunen.Sort(Function(left, right) right.Value - left.Value)
            ' Gakunen uses its own cut: 3 entries keep 2, exactly 4 keep all 4, and 5 or more keep
            ' 3.
            If TopOfGakunen.Count > 2 Then
                If Not (CountOfGakunen.Count > 3) Then
                    TopOfGakunen.RemoveRange(2, TopOfGakunen.Count - 2)
                ElseIf CountOfGakunen.Count >= 4 AndAlso TopOfGakunen.Count > 4 Then
                    TopOfGakunen.RemoveRange(3, TopOfGakunen.Count - 3)
                End If
            End If
            DicTopofGakunen = New Dictionary(Of String, Integer)
            For Each kv As KeyValuePair(Of String, Integer) In TopOfGakunen
                DicTopofGakunen.Add(kv.Key, kv.Value)
            Next

            ' For classes whose strZoku1 is a top Gakunen key, the loop counts per day the slots
            ' where iOPT is 1 and intNum(0) is 0.
            For c As Integer = 1 To gintClass
                If DicTopofGakunen IsNot Nothing AndAlso Class_Renamed(c).strZoku1 IsNot Nothing AndAlso Class_Renamed(c).strZoku1 <> "" AndAlso DicTopofGakunen.ContainsKey(Class_Renamed(c).strZoku1) Then
                    For d As Integer = 1 To gintDay
                        For h As Integer = 1 To gintHour
                            If Class_Renamed(c).iOPT.iNM(d, h) = 1 AndAlso Define2.InClass2020(c).DDHH(d)(h).intNum(0) = 0 Then
                                If Not CountOfYohbi.ContainsKey(CShort(d)) Then
                                    CountOfYohbi.Add(CShort(d), 1)
                                Else
                                    CountOfYohbi(CShort(d)) += 1
                                End If
                            End If
                        Next
                    Next
                End If
            Next

            ' Only the single day with the highest count is kept. List.Sort is not stable, so on a
            ' tie which day survives is not fixed. When nothing was counted, the previous
            ' TopOfYohbi and DicTopOfYohbi stay as they were.
            If CountOfYohbi.Count > 0 Then
                TopOfYohbi = New List(Of KeyValuePair(Of Short, Integer))
                For Each kv As KeyValuePair(Of Short, Integer) In CountOfYohbi
                    TopOfYohbi.Add(New KeyValuePair(Of Short, Integer)(kv.Key, kv.Value))
                Next
                TopOfYohbi.Sort(Function(left, right) right.Value - left.Value)
                If TopOfYohbi.Count > 1 Then TopOfYohbi.RemoveRange(1, TopOfYohbi.Count - 1)
                DicTopOfYohbi = New Dictionary(Of Short, Integer)
                For Each kv As KeyValuePair(Of Short, Integer) In TopOfYohbi
                    DicTopOfYohbi.Add(kv.Key, kv.Value)
                Next
                ' Clearing the day tally here means the next call counts from zero.
                CountOfYohbi.Clear()
            End If

            ' The JyuDoSTK and SenDoSTK stacks are emptied after each ranking, while the CountOf*
            ' tallies are left for later calls.
            JyuDoSTK.Clear()
            SenDoSTK.Clear()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module

' Searches for a way to place one proposed timetable piece (a tblTEIAN) by lifting the pieces that
' occupy its candidate cells and trying to relocate them recursively, and drives repeated learning
' passes over the timetable. MenuLearnClick shows the learning dialog and sets up the message and
' log windows. It then loops: each pass releases eligible placements with AllOut and calls
' TenaTBLMake, fTuduki2020, NokoriExamine and AlwaysThis, until passes, remaining pieces or the
' time limit run out. STeianGONext is the top level of the search for one proposal, and
' STeianGoNext2 is its recursive step. Both share module-level state: TenaLEVEL for the depth,
' iSTKCNT with STKTEIAN for the pending displaced pieces, TELVL, the TeNAMAX, TeAnnMAX and
' TeAnnEDA counters, and gintSIKO for the depth limit. Changes made to that state before a
' recursive call are undone after it in reverse order.
Imports BelneDex.TENAOSI
Imports BelneDex.Define
Imports BelneDex.Define2
Imports BelneDex.MainAndSub
Imports BelneDex.AIgogo
Imports BelneDex.komaCHK
Imports BelneDex.AI2020
Imports System.IO
Imports System.Runtime.CompilerServices


Module TENAOSINEXT
    ''' <summary>
    ''' Stack of displaced candidates waiting to be relocated: slots 1 to iSTKCNT hold pending
    ''' entries and slot 0's intNum mirrors the current count, so pushes write to iSTKCNT + i with i
    ''' starting at 1.
    ''' </summary>
    Friend STKTEIAN(10000) As tblTEIAN
    ''' <summary>
    ''' Number of pending STKTEIAN entries. STeianGONext zeroes it for every cell; STeianGoNext2
    ''' pops by decrementing it before a recursive call and restores the saved value afterwards.
    ''' </summary>
    Friend iSTKCNT As Integer
    ''' <summary>
    ''' Limit on how many displaced candidates one cell may produce before it is expanded; 0 or less
    ''' switches the limit off. MenuLearnClick sets it to 1 before a subject phase, and
    ''' STeianGoNext2 uses 1 instead once the depth exceeds 7.
    ''' </summary>
    Friend PhaseOfTeian As Integer
    Friend HS_NG_Teians As Concurrent.ConcurrentDictionary(Of tblTEIAN, Boolean)
    Friend Function TryCleanThisDDHH(DD As Integer, _
                                     CC As Integer, _
                                     RR As Integer, _
                                     TT As Integer, _
                                     strictLL As Integer) As Boolean
        Return Nothing
    End Function
    ''' <summary>
    ''' Releases placements that may be moved again. For groups (Sentaku, when intsentaku) and
    ''' single lessons (JUGYO, when intjyugyo), each placed entry that no mask blocks gets intDnum
    ''' and intHnum set back to 0. An entry is blocked when the room mask is active and marks its
    ''' cell, or when the teacher, class or lesson switch is on and the related record has optMASK =
    ''' 1. Any exception is swallowed, so a failure leaves the arrays partly reset.
    ''' </summary>
    Friend Sub AllOut(ByVal intsentaku As Boolean,
                      ByVal intjyugyo As Boolean,
                      ByVal Three As Boolean)
        '使えない授業を完全にはずす。
        Try
            ' Set to 1 by any mask test below; the entry is released only when every test leaves
            ' it at 0.
            Dim BOLout As Integer
            If intsentaku = True Then

                '*****************************
                '選択科目
                '*****************************
                For SS As Integer = 0 To gintSJyugyo

                    ' Entries are numbered from 1, while the group index SS starts at 0 and runs
                    ' through gintSJyugyo inclusive.
                    For a3 As Integer = 1 To Sentaku(SS).numMAX

                        BOLout = 0
                        ' The room mask applies only when its element (0,0) is nonzero, which acts
                        ' as the on switch; the entry's own day and hour then index the mask. And
                        ' evaluates both operands, so the lookup by day and hour runs even when
                        ' the switch is off.
                        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(Sentaku(SS).intDnum(a3), Sentaku(SS).intHnum(a3)) > 0 Then
                            BOLout = 1 '教室のマスク処理
                        End If

                        ' In a group, a member's teacher, class or lesson blocks entry a3 only
                        ' when the a3-th character of that member's jFlg is the circle mark;
                        ' members without the mark at that position never block it.
                        For CC As Integer = 1 To Sentaku(SS).intCRLTMAX

                            If gintTeachMASK = 1 Then
                                If Teach(Sentaku(SS).CRLT(CC).intT).optMASK = 1 And
                                Mid(Sentaku(SS).CRLT(CC).jFlg, a3, 1) = "○" Then
                                    BOLout = 1 'この授業で入っている先生が時間数の不足している先生？
                                End If
                            End If

                            If gintClassMASK = 1 Then
                                If Class_Renamed(Sentaku(SS).CRLT(CC).intC).optMASK = 1 And
                                Mid(Sentaku(SS).CRLT(CC).jFlg, a3, 1) = "○" Then
                                    BOLout = 1 'この授業に入っているクラスが時間数の不足しているクラス？
                                End If
                            End If

                            If gintLessonMASK = 1 Then
                                If Lesson(Sentaku(SS).CRLT(CC).intL).optMASK = 1 And
                                Mid(Sentaku(SS).CRLT(CC).jFlg, a3, 1) = "○" Then
                                    BOLout = 1 'この授業に入っている教科、授業が時間数の不足している教科？
                                End If
                            End If

                        Next


                        ' Unblocked group entries are released only while intHOPT is below 39; 39
                        ' or more keeps the placement.
                        If BOLout = 0 Then

                            If Sentaku(SS).intHOPT(a3) < 39 Then
                                Sentaku(SS).intDnum(a3) = 0 : Sentaku(SS).intHnum(a3) = 0
                            Else
                                '休めない
                            End If

                        Else
                            '使用禁止の対象
                        End If

                    Next    '評価項目

                Next '科目

            End If

            If intjyugyo = True Then
                '*****************************
                '授業単独
                '*****************************
                For SS As Integer = 0 To gintJyugyo
                    For a3 As Integer = 1 To JUGYO(SS).numMAX

                        BOLout = 0
                        ' Single lessons check the teacher, class and lesson of the first member
                        ' CRLT(0) only, whereas groups check every member.
                        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(JUGYO(SS).intDnum(a3), JUGYO(SS).intHnum(a3)) > 0 Then
                            BOLout = 1 '教室のマスク処理
                        End If

                        If gintTeachMASK = 1 Then
                            If Teach(JUGYO(SS).CRLT(0).intT).optMASK = 1 Then
                                BOLout = 1 'この授業で入っている先生が時間数の不足している先生？
                            End If
                        End If

                        If gintClassMASK = 1 Then
                            If Class_Renamed(JUGYO(SS).CRLT(0).intC).optMASK = 1 Then
                                BOLout = 1 'この授業に入っているクラスが時間数の不足しているクラス？
                            End If
                        End If

                        If gintLessonMASK = 1 Then
                            If Lesson(JUGYO(SS).CRLT(0).intL).optMASK = 1 Then
                                BOLout = 1 'この授業に入っている教科、授業が時間数の不足している教科？
                            End If
                        End If

                        If BOLout = 0 Then

                            ' With Three set, only entries whose intHOPT is exactly 10 are
                            ' released; without it, any intHOPT below 19 is. Example: intHOPT 12
                            ' is released when Three is False and kept when it is True, and
                            ' intHOPT 19 is kept either way.
                            If JUGYO(SS).intHOPT(a3) < 19 Then
                                If Not Three OrElse JUGYO(SS).intHOPT(a3) = 10 Then
                                    JUGYO(SS).intDnum(a3) = 0 : JUGYO(SS).intHnum(a3) = 0
                                End If

                            Else
                                '休めない

                            End If
                        Else

                        End If
                        '***************************

                    Next        '評価項目

                Next        '科目

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs a learning session. After the dialog it prepares the windows and timers and sets
    ''' gintLIMIT from gintSEIGEN. It then repeats passes of release, placement and examination
    ''' while passes remain in wkOptLearns, the remaining count for the chosen type is nonzero and
    ''' gintLIMIT stays positive. Afterwards it restores gintSIKO and gintCheckCHK and records
    ''' whether Timer2 had already stopped. It then repaints, and may open the assist window or the
    ''' folder of the saved result.
    ''' </summary>
    Friend Sub MenuLearnClick()

        Dim wkSIKO As Integer = gintSIKO '低下錯誤のための退避
        ' gintCheckCHK is zeroed inside the loop, so its entry value is kept here and put back
        ' once the loop ends.
        Dim wktstlim As Integer = gintCheckCHK

        ' Modal dialog over the main window; only Cancel is inspected. A Cancel while gintLIMIT is
        ' still nonzero does not return, so the run then continues as for any other result.
        Dim AnSubYouhiKodeSTeg = frmLearnGo.Instance.ShowDialog(mdi2020.Instance)
        Dim bolBreakOff As Boolean
        bolBreakOff = True
        ' Cancel sets gintLIMIT to 0 (frmCName), and the run returns.
        If AnSubYouhiKodeSTeg = Windows.Forms.DialogResult.Cancel Then

            frmTenall2.Instance.TimerP = False

            If gintLIMIT = 0 Then
                Return
            End If
        End If

        ' The unload routine depends on gintSINTYOK, which also decides further down whether
        ' frmTenall2 is shown.
        If gintSINTYOK > 0 Then
            subUNLoadAllWithOutAI()
        Else
            subUNLoadAll()
        End If
        ' wkOptLearns is the pass budget the loop counts down; GintOptLearns keeps the starting
        ' value so the loop can tell whether a pass has already been spent.
        wkOptLearns = GintOptLearns
        gbolLearning = True

        ' These counters and the sItteS/sItteJ calls advance once per session, not once per pass.
        TesuCNT += 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        sItteS(0)
        sItteJ(0)
        '-----------------------------


        Dim loopSAIGO As Integer
        loopSAIGO = 1


        '画面の表示
        frmMsg.Instance.Show()
        fmLOG.Instance.Show()


        '必要なデータが作られているかどうか確認。
        '足りないデータは作る
        fiLCCheck()
        fiLTCCheck()

        '枠の幅と高さが変なことになっていたら、とりあえず戻す 2018/03/07
        fmLOG.Instance.WindowState = FormWindowState.Normal

        ' Stacks the log window 6 pixels below the message window, after forcing it back to the
        ' Normal state.
        fmLOG.Instance.Top = frmMsg.Instance.Bottom + 6

        frmMsg.Instance.Text = "時間割作成（学習）"
        fmLOG.Instance.Text = "時間割作成処理のログ"

        frmMsg.Instance.lblMessage.Text = "時間割の作成を続けます（準備中）"
        fmLOG.Instance.Text1.Text = "時間割の作成（続き）を始めました" & vbNewLine


        '-------------------


        frmMsg.Instance.comCHUDAN.Visible = True

        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()

        frmMsg.Instance.lblMessage.Text = "授業の評価をしています"
        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業の評価をしています" & vbNewLine
        ' Timer2 ticks every second and Timer1 every two seconds; Timer2's Enabled state is read
        ' after the loop to tell a time-out from a normal finish.
        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000

        ' gintLIMIT is the budget for this session; the loop stops, and skips AlwaysThis, once it
        ' is 0 or less.
        gintLIMIT = gintSEIGEN

        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True
        frmMsg.Instance.picBox.Visible = True
        If gintSINTYOK > 0 Then
            frmTenall2.Instance.Show()
            ' gintSINTYOK 1 checks option button 1; any other positive value checks option button
            ' 0.
            If gintSINTYOK = 1 Then
                frmTenall2.Instance.Option1(1).Checked = True
            Else
                frmTenall2.Instance.Option1(0).Checked = True
            End If
            frmTenall2.Instance.Timer1.Enabled = True


        End If

        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()
        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True

        ' Argument mapping by GintOptLearnType: 1 and 2 release both groups and single lessons
        ' with Three False. 3 releases single lessons only, with Three True, so only entries with
        ' intHOPT 10 move. Any other type releases nothing. The same call opens every pass of the
        ' loop.
        AllOut(GintOptLearnType = 1 OrElse GintOptLearnType = 2,
               Not (GintOptLearnType <> 1 AndAlso GintOptLearnType <> 2) OrElse GintOptLearnType = 3,
               GintOptLearnType = 3)
        sJSSETALL(False)
        sJSLHRsetALL()

        ' With nothing left to place, gintCHUDAN becomes 10. For type 1 the loop condition is then
        ' already false, while types 2 and 3 still depend on their own remaining counts.
        If gintNOKORI = 0 Then

            frmMsg.Instance.lblMessage.Text = "残り駒がありません。駒入れを終了します"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "残り駒がありません。駒入れを終了します" & vbNewLine

            gintCHUDAN = 10
        Else
            frmMsg.Instance.lblMessage.Text = "駒の再評価と残り駒の再試行を繰り返しています"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "駒の再評価と残り駒の再試行を繰り返しています" & vbNewLine
        End If


        ' BolLearnSaved starts False. At the end of the session it decides between opening the
        ' folder of the saved result and logging that no better result was found.
        AnIntOptLearns = GintOptLearns
        AnDictionaryClear()
        BolLearnSaved = False

        ' Each type stops on its own remaining count: type 1 on gintNOKORI, type 2 on
        ' gintNOKORISentaku and type 3 on gintNOKORIJugyo. loopSAIGO holds the result of the most
        ' recent fTuduki2020 call and ends the loop at 0 or below.
        Do While loopSAIGO > 0 AndAlso wkOptLearns > 0 _
            AndAlso (gintNOKORI <> 0 Or GintOptLearnType <> 1) _
            AndAlso (gintNOKORISentaku <> 0 Or GintOptLearnType <> 2) _
            AndAlso (gintNOKORIJugyo <> 0 Or GintOptLearnType <> 3) _
            AndAlso gintLIMIT > 0
            AllOut(GintOptLearnType = 1 OrElse GintOptLearnType = 2,
                   Not (GintOptLearnType <> 1 AndAlso GintOptLearnType <> 2) OrElse GintOptLearnType = 3,
                   GintOptLearnType = 3)


            ' The stack and the set state are reset before TenaTBLMake rebuilds the table of
            ' proposals for this pass.
            StackClear()
            sJSSETALL(False)


            ' Subject phase for types 1 and 2, with gintShiteFLG 3 and PhaseOfTeian 1, so the
            ' search expands a cell only when few candidates are displaced. A zero gintLIMIT after
            ' the call leaves the loop before the lesson phase.
            If GintOptLearnType = 1 OrElse GintOptLearnType = 2 Then
                gintShiteFLG = 3
                TenaTBLMake() '全てのパターンを作る（試行済みも含め）

                gintCHUDAN = 0
                PhaseOfTeian = 1
                '最初は選択科目から
                loopSAIGO = fTuduki2020(0, False, bolBreakOff)
                sJSSETALL(True)
                If GintOptLearnType = 2 Then
                    ' Type 2 spends its pass here, and type 1 spends its pass in the lesson phase
                    ' below, so each loop iteration costs one pass for types 1, 2 and 3.
                    wkOptLearns -= 1S
                End If
                If gintLIMIT <> 0 Then
                    NokoriExamine(gintShiteFLG)
                Else
                    Exit Do
                End If

            End If

            ' On the first pass of type 1 nothing has been spent at this point, so gintCheckCHK
            ' keeps its value for that lesson phase; the end of every pass clears it anyway.
            If wkOptLearns <> GintOptLearns Then
                gintCheckCHK = 0
            End If


            ' Lesson phase for types 1 and 3, with gintShiteFLG 0; the second argument of
            ' fTuduki2020 is True only for type 1, and its loopSAIGO replaces the subject phase's
            ' value. PhaseOfTeian is not set here, so type 3 keeps its current value.
            If GintOptLearnType = 3 OrElse GintOptLearnType = 1 Then
                '授業単独
                gintShiteFLG = 0
                TenaTBLMake() '全てのパターンを作る（試行済みも含め）

                gintCHUDAN = 0
                frmTenall2.Instance.TimerP = False
                loopSAIGO = fTuduki2020(0, GintOptLearnType = 1, bolBreakOff)
                sJSSETALL(True)
                wkOptLearns -= 1S
                If gintLIMIT <> 0 Then
                    NokoriExamine(gintShiteFLG)
                End If
            End If


            ' A limit of 0 or less ends the session before AlwaysThis. Otherwise AlwaysThis
            ' receives the last phase's gintShiteFLG: 0 after a lesson phase, 3 after a pass with
            ' only a subject phase.
            If Not gintLIMIT <= 0 Then
                Call AlwaysThis(CShort(gintShiteFLG))
            Else
                Exit Do 'flgQuit
            End If

            gintCheckCHK = 0

            '住型の重複排除中のフラグをクリア
            JyuDoSTK.Clear()
            SenDoSTK.Clear()


        Loop

        '処理を終わります
        gintCheckCHK = wktstlim
        gintSIKO = wkSIKO
        ' Captured before the next line disables Timer2; read afterwards, gTimeUp would be 1 after
        ' every run.
        Dim bolTimer2On As Boolean = frmMsg.Instance.Timer2.Enabled
        frmMsg.Instance.Timer2.Enabled = False
        frmMsg.Instance.Timer1.Enabled = False


        gintDAME = 0
        ' 1 is the value at which STeianGoNext2 returns at once; gintCHUDAN stays 1 until the
        ' final message box has been closed.
        gintCHUDAN = 1


        If frmTenall2.Instance.Timer1.Enabled = True Then
            frmTenall2.Instance.Timer1.Enabled = False
        End If


        '時間切れかどうかをチェックする
        If bolTimer2On = False Then
            'True : 時間切れ
            gTimeUp = 1

        Else
            gTimeUp = 0

        End If


        sJSSETALL(False)
        frmTenall2.Instance.Timer1.Enabled = True

        frmMsg.Instance.Close()

        sfrmPaintALL()

        subEnabledAll(True)

        If gintNOKORI > 0 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbNewLine & "残り駒が、" & gintNOKORI & "駒あります" & vbNewLine
        End If

        sJSSETALL(False)

        MsgBox("駒入れを終了しました。", , "サンプルのＡＩ時間割 2021 Pro 体験版　")


        '最終確認をする。
        subEnabledAll(True)
        gintCHUDAN = 0
        gbolLearning = False

        ' The assist window opens only when the analysis is enabled, time remained, pieces are
        ' still unplaced and at least one of the An counting collections holds entries; a spent
        ' limit instead logs that the analysis was skipped.
        If GintLearnAnNOKORI = 1 _
            AndAlso gintLIMIT > 0 _
            AndAlso gintNOKORI > 0 _
            AndAlso (AnCountOfClass.Count <> 0 _
                     OrElse AnCountOfCRLT.Count <> 0 _
                     OrElse AnCountOfGakunen.Count <> 0 _
                     OrElse AnCountOfJUGYO.Count <> 0 _
                     OrElse AnCountOfSentaku.Count <> 0 _
                     OrElse AnCountOfTeach.Count <> 0 _
                     OrElse AnCountOfYohbi.Count <> 0) _
            Then
            FrmAssistAI.Instance.Show()
        ElseIf gintLIMIT <= 0 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text &
               vbNewLine &
               "中断されたため、残り駒の解析は行われませんでした。" &
               vbNewLine
        End If

        Try

            mdi2020.Instance.MainMenuStrip.Enabled = True

            ' With saving enabled, an existing LearnedSavePath plus a saved result opens the
            ' file's directory through the shell. An existing path without a saved result logs
            ' that nothing better was found. When File.Exists is false, the folder-not-found
            ' message is logged. Exceptions here are swallowed.
            If GintLearnedSave > 0 Then
                If System.IO.File.Exists(LearnedSavePath) Then

                    If BolLearnSaved Then

                        System.Diagnostics.Process.Start(Path.GetDirectoryName(LearnedSavePath))
                    Else

                        fmLOG.Instance.Text1.Text &= (vbNewLine &
                                             "今回の学習駒入れでは、よりよい駒入れ結果が得られませんでした。")
                    End If

                Else
                    fmLOG.Instance.Text1.Text &= (vbNewLine &
                                         "保存先のフォルダが見つかりませんでした。")
                End If

            End If
        Catch EX As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Top level of the relocation search for the proposal Tteian. It builds the cell map INMS,
    ''' then visits every cell. Free cells (RType 0) count as direct options. An occupied cell
    ''' (RType 1) whose displaced candidates pass the phase and depth limits is tried by lifting
    ''' them, placing the proposal and calling STeianGoNext2 on the first candidate. On return
    ''' Tteian is unchanged, anAri holds a code per cell, ANN counts cells coded 0, and ANN2 counts
    ''' particular codes in modes 2 and 5.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)> Friend Sub STeianGONext(ByRef Tteian As tblTEIAN, _
                                              ByRef anAri As tbl1416, _
                                              ByRef ANN As Integer, _
                                              ByRef ANN2 As Integer, _
                                              Optional AutoMode As Boolean = False)
        '-------------------------------------------
        Dim Teian3 As tblTEIAN
        Dim Tteian2 As tblTEIAN
        Dim Teians() As tblTEIAN
        Dim JUGYOMAX As Integer
        Dim DD As Integer, CC As Integer

        ' Per-call map indexed (day)(hour) from 1; every cell is created with New INMSet(True),
        ' and column 0 of each row gets RType -1, so it never matches the 0 or 1 cases below.
        Dim INMS(gintDay)() As INMSet
        INMS = Array.ConvertAll(INMS,
            Function(wkAR)
                Array.Resize(wkAR, gintHour + 1)
                wkAR = Array.ConvertAll(wkAR, _
                    Function(chNH) New INMSet(True))
                wkAR(0).RType = -1S
                Return wkAR
            End Function)

        ' Anns rows are only resized, so apart from column 0 their cells keep default values; the
        ' array is passed ByRef to STeianGoNext2, which replaces it with the map built at the
        ' level below.
        Dim Anns(gintDay)() As INMSet
        Anns = Array.ConvertAll(Anns,
            Function(wkAR)
                Array.Resize(wkAR, gintHour + 1)
                wkAR(0).RType = -1S
                Return wkAR
            End Function)

        Dim Annb3 As Integer

        Dim JugyoSv As TblAllJYUGYO

        Dim SiKo As Integer
        Dim TUZUKI As Integer
        Dim wkDAME As Short
        Dim k As Integer
        Dim STKCNT As Integer

        ' Working copy; the caller's Tteian is reassigned from it at the end, so the search hands
        ' back the proposal as it came in.
        Teian3 = Tteian
        wkDAME = 0
        ' Fresh search state for a new proposal: depth starts at 1, the stack is empty and its
        ' count in slot 0 is zeroed.
        TeNAMAX = 0
        TeAnnMAX = 0
        TenaLEVEL = 1
        iSTKCNT = 0
        STKTEIAN(0).intNum = 0
        ' gintSIKO is kept twice: SiKo restores it for every cell and at the end, while giSikoBAK
        ' is the base that STeianGoNext2 compares with when it raises or adjusts the limit.
        SiKo = gintSIKO

        giSikoBAK = gintSIKO
        ' TELVL holds the proposal of each depth; STeianGoNext2 rejects a cell whose displaced
        ' candidates include any TELVL entry of a shallower depth.
        TELVL(TenaLEVEL) = Teian3

        ' In mode 1 the proposal is first lifted out of the timetable. A clone is kept in JugyoSv,
        ' every entry with the proposal's intJnum loses its day and hour, and sJOutTujyo or
        ' sJOutTujyo2 take it out at its start cell. The end of the method puts back the clone and
        ' sets the piece again.
        If TeachTeNaMode = 1 Then
            If Tteian.intSJ = 1 Then
                JugyoSv = tJYUGYOClones(JUGYO(Tteian.intNum))

                For B1 As Integer = 1 To JUGYO(Tteian.intNum).numMAX
                    If JUGYO(Tteian.intNum).intJnum(B1) = Tteian.intJnum Then
                        JUGYO(Tteian.intNum).intDnum(B1) = 0
                        JUGYO(Tteian.intNum).intHnum(B1) = 0
                    End If
                Next

                TUZUKI = Tteian.intSHH
                Call sJOutTujyo(Tteian.intNum,
                    Tteian.intJnum, Tteian.intLEN, Tteian.intSDD, TUZUKI)


            ElseIf Tteian.intSJ = 2 Then
                JugyoSv = tblGoudoClones(Sentaku(Tteian.intNum))

                For B1 As Integer = 1 To Sentaku(Tteian.intNum).numMAX
                    If Sentaku(Tteian.intNum).intJnum(B1) = Tteian.intJnum Then
                        Sentaku(Tteian.intNum).intDnum(B1) = 0
                        Sentaku(Tteian.intNum).intHnum(B1) = 0
                    End If
                Next

                TUZUKI = Tteian.intSHH
                Call sJOutTujyo2(Tteian.intNum,
                    Tteian.intJnum, Tteian.intLEN, Tteian.intSDD, TUZUKI)

            End If

        End If

        ' intSJ 1 selects a single-lesson record (JUGYO), any other value a group record
        ' (Sentaku). INMS is read after this call for each cell's RType and Goteians, and ANN is
        ' used below only by the mode 5 AutoMode test.
        If Teian3.intSJ = 1 Then
            ANN = fChkJ2020Next(Teian3, INMS)
        Else
            ANN = fChkS2020Next(Teian3, INMS)
        End If


        If TenaLEVEL <= 1 Then
            TeiNow = Teian3
        End If


        Dim TeianCNT As Integer
        TeianCNT = 0
        gintTeianCNT2 = 0
        wkTeianCNT = 0

        '-----------------------------
        If gintSIKO > 1 Then
            gintSIKO = gintSIKO
        End If


        ' Each cell starts with zeroed per-cell counters, an empty stack and gintSIKO back at
        ' SiKo, because STeianGoNext2 may have changed the limit while the previous cell was
        ' handled.
        For DD = 1 To gintDay
            gintDD = DD
            For CC = 1 To gintHour

                iTeianCNT = 0
                gintTeianCNT = 0
                iSTKCNT = 0

                gintSIKO = SiKo

                Select Case INMS(DD)(CC).RType
                    ' Free cell: it is recorded with sTeianINC as a direct option and counted in
                    ' wkDAME and TeianCNT, with no recursion.
                    Case 0

                        iTeianCNT += 1
                        wkTeianCNT += 1

                        TeAnnMAX += 1
                        TeAnnEDA = 0

                        sTeianINC(Teian3, DD, CC)
                        wkDAME += 1S

                        TeianCNT = TeianCNT + 1
                    ' Occupied cell: the pieces in Goteians would have to move. It is skipped once
                    ' TeNAMAX reaches 32000, in mode 5 with AutoMode after the checker reported
                    ' ANN > 0, and in mode 2 at the proposal's own start cell.
                    Case 1

                        If TeNAMAX >= 32000 Then
                            Continue For
                        End If

                        If TeachTeNaMode = 5 AndAlso ANN > 0 AndAlso AutoMode Then
                            Continue For
                        End If

                        If TeachTeNaMode <> 2 OrElse DD <> Teian3.intSDD OrElse CC <> Teian3.intSHH Then
                            'OK
                        Else
                            Continue For
                        End If

                        TeAnnMAX += 1
                        TeAnnEDA = 0

                        sTeianINC(Teian3, DD, CC)

                        Dim wkTeNAMAX As Integer
                        Dim wkTeAnnMax As Integer
                        ' Values before recursion: if TeNAMAX still equals wkTeNAMAX afterwards,
                        ' nothing deeper was recorded and this cell's entry is withdrawn.
                        wkTeNAMAX = TeNAMAX
                        wkTeAnnMax = TeAnnMAX


                        Dim BOLRoko As Integer

                        Dim FF As Integer

                        BOLRoko = 0

                        '合体モードの時のために、同じレベルに同じ授業があったらおいとく
                        If TenaLEVEL > 1 Then
                            For FF = 1 To TenaLEVEL - 1
                                If TELVL(FF).intSJ = TELVL(TenaLEVEL).intSJ AndAlso
                                    TELVL(FF).intNum = TELVL(TenaLEVEL).intNum Then

                                    BOLRoko = 1
                                    Exit For
                                End If
                            Next

                        End If


                        ' Expansion needs fewer than 22000 recorded entries. With PhaseOfTeian
                        ' above 0, a one-hour single lesson may displace at most PhaseOfTeian
                        ' candidates, any other proposal at most twice that, and never more than
                        ' gintSIKO. Example with PhaseOfTeian 1: a one-hour lesson passes with 1
                        ' candidate, a one-hour group with up to 2.
                        If TeNAMAX < 22000 Then
                            Teians = INMS(DD)(CC).Goteians
                            If Teians IsNot Nothing Then JUGYOMAX = Teians.Length Else JUGYOMAX = 0
                            'JUGYOMAXは１授業の候補のTEIANの数
                            If Teians IsNot Nothing AndAlso JUGYOMAX > 0 _
                                AndAlso (PhaseOfTeian <= 0 _
                                    OrElse (Teian3.intSJ <> 1 OrElse Teian3.intLEN <> 1 OrElse JUGYOMAX <= PhaseOfTeian) _
                                    AndAlso (Teian3.intSJ <> 2 AndAlso Teian3.intLEN <= 1 OrElse JUGYOMAX <= PhaseOfTeian * 2) _
                                    AndAlso JUGYOMAX <= gintSIKO) Then

                                If JUGYOMAX > 0 Then
                                    '授業が入れられる

                                    If JUGYOMAX > 1 Then
                                        ' Sorted so that the candidate with the highest
                                        ' intDifficulty2 comes first, since the comparison returns
                                        ' right minus left. That first candidate becomes Tteian2
                                        ' and is relocated by the recursive call; the rest go onto
                                        ' the stack.
                                        Array.Sort(Teians, Function(left As tblTEIAN, right As tblTEIAN) As Short
                                                               If left.intSJ = 2 Then
                                                                   If right.intSJ = 2 Then
                                                                       Return CShort(Sentaku(right.intNum).intDifficulty2 - Sentaku(left.intNum).intDifficulty2)
                                                                   Else
                                                                       Return CShort(JUGYO(right.intNum).intDifficulty2 - Sentaku(left.intNum).intDifficulty2)
                                                                   End If
                                                               Else
                                                                   If right.intSJ = 2 Then
                                                                       Return CShort(Sentaku(right.intNum).intDifficulty2 - JUGYO(left.intNum).intDifficulty2)
                                                                   Else
                                                                       Return CShort(JUGYO(right.intNum).intDifficulty2 - JUGYO(left.intNum).intDifficulty2)
                                                                   End If
                                                               End If
                                                           End Function)
                                    End If



                                    TeianCNT = TeianCNT + 1

                                    'ここからSTKに格納する。
                                    STKCNT = CC + Tteian2.intJnum - Tteian2.intKnum

                                    ' Each candidate is lifted from day DD at its own start hour.
                                    ' Teians(0) goes to Tteian2, and Teians(i) for i from 1 goes
                                    ' to STKTEIAN(iSTKCNT + i). More than 3 candidates are handled
                                    ' with Parallel.For, each iteration writing its own stack
                                    ' slot.
                                    If JUGYOMAX > 3 Then
                                        Parallel.For(0, JUGYOMAX,
                                            Sub(wkGtei)
                                                '重要！！
                                                If wkGtei = 0 Then
                                                    Tteian2 = Teians(wkGtei)
                                                Else
                                                    STKTEIAN(iSTKCNT + wkGtei) = Teians(wkGtei)
                                                End If
                                                Dim wkK As Integer = Teians(wkGtei).intSHH
                                                If Teians(wkGtei).intSJ = 1 Then
                                                    Call sJOutTujyo(Teians(wkGtei).intNum, Teians(wkGtei).intJnum, Teians(wkGtei).intLEN, DD, wkK)
                                                Else
                                                    Call sJOutTujyo2(Teians(wkGtei).intNum, Teians(wkGtei).intJnum, Teians(wkGtei).intLEN, DD, wkK)
                                                End If

                                            End Sub)

                                    Else
                                        For i As Integer = 0 To JUGYOMAX - 1
                                            '重要！！
                                            If i = 0 Then
                                                Tteian2 = Teians(i)
                                            Else
                                                STKTEIAN(iSTKCNT + i) = Teians(i)
                                            End If

                                            k = Teians(i).intSHH
                                            If Teians(i).intSJ = 1 Then
                                                Call sJOutTujyo(Teians(i).intNum, Teians(i).intJnum, Teians(i).intLEN, DD, k)
                                            Else
                                                Call sJOutTujyo2(Teians(i).intNum, Teians(i).intJnum, Teians(i).intLEN, DD, k)
                                            End If

                                        Next
                                    End If

                                    ' The stack grows by JUGYOMAX - 1, and slot 0 mirrors the new
                                    ' count. Example: with an empty stack, 3 candidates put
                                    ' Teians(1) and Teians(2) in slots 1 and 2, and iSTKCNT
                                    ' becomes 2.
                                    iSTKCNT = iSTKCNT + JUGYOMAX - 1
                                    STKTEIAN(0).intNum = iSTKCNT

                                    '最初の授業を入れる
                                    sTeiIN_Next(Teian3, DD, CC)


                                    ' The depth is raised only around the recursive call;
                                    ' STeianGoNext2 reads TenaLEVEL for its limits and for the
                                    ' TELVL check.
                                    TenaLEVEL += 1
                                    STeianGoNext2(Tteian2, Anns, Annb3, 0, AutoMode)
                                    TenaLEVEL -= 1

                                    '戻す
                                    sTeiOUT_Next(Teian3, Tteian2, DD, CC)

                                    ' Only candidates 1 onward are set back here with sJSetTujyo
                                    ' or sJSetTujyo2; candidate 0 was passed to sTeiOUT_Next
                                    ' together with the proposal.
                                    If JUGYOMAX > 1 Then
                                        For AA As Integer = 1 To JUGYOMAX - 1
                                            k = Teians(AA).intSHH
                                            If Teians(AA).intSJ = 1 Then
                                                Call sJSetTujyo(Teians(AA).intNum, Teians(AA).intJnum, Teians(AA).intLEN, DD, k, Teians(AA).intKnum)
                                            Else
                                                Call sJSetTujyo2(Teians(AA).intNum, Teians(AA).intJnum, Teians(AA).intLEN, DD, k)

                                            End If

                                        Next
                                    End If

                                    ' The stack is emptied rather than restored, because at this
                                    ' level it was empty before the candidates were pushed.
                                    iSTKCNT = 0

                                    STKTEIAN(0).intNum = iSTKCNT

                                    '複数駒を入れた試行を行い、どれかで空きが無くなれば、ここに来る
                                    '処理が終わったら。削除する
                                    If wkTeNAMAX = TeNAMAX Then

                                        ' No deeper entry was recorded, so this cell's entry is
                                        ' dropped: TeNAMAX goes back by one, and TeAnnMAX returns
                                        ' to its value before this cell's increment.
                                        TeNAMAX = TeNAMAX - 1
                                        TeAnnMAX = wkTeAnnMax - 1
                                    Else

                                        ' A recorded relocation clears this cell of INMS, so the
                                        ' code map below is built from the cleared cell; it also
                                        ' counts toward wkDAME.
                                        If iSTKCNT = 0 Then
                                            INMS(DD)(CC) = Nothing
                                            '日時表でクリア
                                            wkDAME += 1S
                                        End If

                                    End If

                                Else
                                    '授業が入らないのなら、これは状態空間にない

                                    TeNAMAX = TeNAMAX - 1
                                    TeAnnMAX = wkTeAnnMax - 1
                                End If
                            Else
                                ' When candidates are missing or exceed the limits, the entry made
                                ' for this cell is withdrawn in the same way.
                                TeNAMAX = TeNAMAX - 1
                                TeAnnMAX = wkTeAnnMax - 1
                            End If
                        Else
                            '複数の駒が入れられたときに、時間制限を超える場合
                            TeNAMAX = TeNAMAX - 1
                            ' At 22000 entries or more, the cell is recorded and at once
                            ' withdrawn, so no new branch starts.
                            TeAnnMAX = wkTeAnnMax - 1

                        End If
                End Select
            Next
        Next
        '----------------------------------------------------------------
        Tteian = Teian3

        If Teian3.intSJ = 1 Then
            JUGYO(Teian3.intNum).WK_Dnum(Teian3.intJnum) = JUGYO(Teian3.intNum).intDnum(Teian3.intJnum)
            JUGYO(Teian3.intNum).WK_Hnum(Teian3.intJnum) = JUGYO(Teian3.intNum).intHnum(Teian3.intJnum)
        Else
            Sentaku(Teian3.intNum).WK_Dnum(Teian3.intJnum) = Sentaku(Teian3.intNum).intDnum(Teian3.intJnum)
            Sentaku(Teian3.intNum).WK_Hnum(Teian3.intJnum) = Sentaku(Teian3.intNum).intHnum(Teian3.intJnum)
        End If
        '------------------

        '------------------
        '戻り値を初期化する
        ANN = 0
        ANN2 = 0

        For DD = 1 To gintDay
            For CC = 1 To gintHour
                ' In AutoMode, cells with RType -1 are coded 99; every other cell takes
                ' ToIntegerAI of its INMSet.
                If AutoMode AndAlso INMS(DD)(CC).RType = -1 Then
                    anAri.iNM(DD, CC) = 99
                Else
                    anAri.iNM(DD, CC) = INMS(DD)(CC).ToIntegerAI
                End If
            Next
        Next

        ' ANN counts cells coded 0. In modes 2 and 5, ANN2 counts cells coded 20 or 22, plus cells
        ' coded 27 when gintOSIDASI is 0.
        For DD = 1 To gintDay
            For CC = 1 To gintHour
                If anAri.iNM(DD, CC) = 0 Then
                    ANN += 1
                End If

                If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                    If anAri.iNM(DD, CC) = 20 Or anAri.iNM(DD, CC) = 22 Then
                        ANN2 += 1
                    ElseIf anAri.iNM(DD, CC) = 27 AndAlso gintOSIDASI = 0 Then
                        ANN2 += 1
                    End If
                End If
            Next
        Next

        'ANNが空きコマの数

        If gintCHUDAN = 0 AndAlso ANN = 0 Then

            ' With no cell coded 0 and no interruption, the proposal's difficulty is the number of
            ' cells not counted as options. Example: 5 days of 6 hours with TeianCNT 1 gives 29,
            ' so intDifficulty2 rises to 29 if it was lower. Since 29 is at least 30 - 2,
            ' intPRjnum is set to the proposal's intJnum.
            TeianCNT = gintDay * gintHour - TeianCNT

            If Tteian.intSJ = 1 Then
                If TeianCNT > JUGYO(Tteian.intNum).intDifficulty2 Then
                    JUGYO(Tteian.intNum).intDifficulty2 = TeianCNT
                End If
                If TeianCNT >= gintDay * gintHour - 2 Then
                    JUGYO(Tteian.intNum).intPRjnum = Tteian.intJnum
                End If
            ElseIf Tteian.intSJ = 2 Then
                If TeianCNT > Sentaku(Tteian.intNum).intDifficulty2 Then
                    Sentaku(Tteian.intNum).intDifficulty2 = TeianCNT
                End If
                If TeianCNT >= gintDay * gintHour - 2 Then
                    Sentaku(Tteian.intNum).intPRjnum = Tteian.intJnum
                End If
            End If
        End If


        ' Mode 1 puts back the clone taken at the start and sets the proposal again at its own
        ' start day and hour, undoing the lift made before the search.
        If TeachTeNaMode = 1 Then
            If Tteian.intSJ = 1 Then
                JUGYO(Tteian.intNum) = tJYUGYOClones(JugyoSv)

                k = Tteian.intSHH
                Call sJSetTujyo(Tteian.intNum,
                               Tteian.intJnum, Tteian.intLEN, Tteian.intSDD, k, Tteian.intKnum)


            ElseIf Tteian.intSJ = 2 Then
                Sentaku(Tteian.intNum) = tblGoudoClones(JugyoSv)

                k = Tteian.intSHH
                Call sJSetTujyo2(Tteian.intNum,
                               Tteian.intJnum, Tteian.intLEN, Tteian.intSDD, k)

            End If

        End If
        ' Final restore of the limit that STeianGoNext2 may have changed.
        gintSIKO = SiKo

        '一つのフェイズが終了するので、下のデータをゼロに戻す
        If TenaLEVEL <= 1 Then
            ' TeiNow was set from the proposal at depth 1; its identifying fields are zeroed when
            ' the top-level search ends.
            TeiNow.intNum = 0
            TeiNow.intJnum = 0
            TeiNow.intKnum = 0
        End If

    End Sub
    ''' <summary>
    ''' Recursive step: relocates Tteian, either a displaced candidate or a popped stack entry, at
    ''' depth TenaLEVEL. After a series of pruning tests it builds this level's map Anns2. A free
    ''' cell then either places the proposal and recurses on the top stack entry or, with an empty
    ''' stack, records a finished chain. An occupied cell lifts its candidates, pushes all but the
    ''' first and recurses on that first one. This level's map is returned through anAri.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)> Friend Function STeianGoNext2(ByRef Tteian As tblTEIAN, _
                                                   ByRef anAri As INMSet()(), _
                                                   ByRef ANN As Integer, _
                                                   WithOutDD As Integer, _
                                                   Automode As Boolean, _
                                                   Optional IsItSTK As Boolean = False) As Boolean

        Dim bolLOOP As Boolean
        '-------------------------------------------

        Dim MaxTeianCNT As Integer
        Dim Teian3 As tblTEIAN
        Dim Tteian2 As tblTEIAN
        Dim Anns2 As INMSet()()
        Dim Anns3 As INMSet()()
        Dim Iann As Integer
        Dim Iann2 As Integer

        Dim wkDAME As Short
        Dim k As Integer, A As Integer, Annc As Integer


        wkDAME = 0

        Teian3 = Tteian


        ' At depth 2, outside mode 2, the depth limit is tuned by the remaining count.
        ' CShort(True) is -1, so for gintSIKO of 6 or more the first rule gives 5 when gintSIKO is
        ' exactly 6 and 6 otherwise. 4 to 9 remaining pieces restore giSikoBAK, and 1 to 3 allow
        ' giSikoBAK + 2.
        If TenaLEVEL = 2 Then
            If TeachTeNaMode <> 2 Then
                If gintLIMIT < gintNOKORI * 2 AndAlso gintLIMIT < 120 AndAlso gintSIKO >= 6 AndAlso gintNOKORI > 20 Then
                    gintSIKO = 6 + CShort(gintSIKO <= 3) + CShort(gintSIKO <= 4) + CShort(gintSIKO <= 5) + CShort(gintSIKO <= 6)
                ElseIf gintNOKORI < 10 AndAlso gintNOKORI > 3 Then
                    gintSIKO = giSikoBAK
                ElseIf gintNOKORI < 4 AndAlso gintNOKORI > 0 Then
                    gintSIKO = giSikoBAK + 2S

                End If
            End If
        End If

        ' An interruption (gintCHUDAN 1) ends every level at once with ANN 0.
        If gintCHUDAN = 1 Then
            ANN = 0
            Return bolLOOP
        End If

        ' Depth plus pending entries is compared with gintSIKO plus an allowance that shrinks as
        ' counters grow: each true test adds -3 or -2, and each gintTeianCNT takes off 4. The
        ' factor -CShort(mode <> 5) is 1 outside mode 5 and 0 inside it. Example: gintSIKO 8,
        ' iTeianCNT 6, gintOPTCHO 0 and gintTeianCNT 0 give 8 - 6 = 2, so depth 2 with one stacked
        ' entry passes and two stop.
        If TenaLEVEL + iSTKCNT - 1 > gintSIKO + (CShort(iTeianCNT > 3 AndAlso gintOPTCHO <= 0) * 3 _
                                              + CShort(iTeianCNT > 5) * 3 _
                                              + CShort(iTeianCNT > 10 AndAlso gintTEIAN = 0) * 3 _
                                              + CShort(iTeianCNT > 20 AndAlso gintTEIAN = 0) * 3 _
                                              + CShort(iTeianCNT > 30) * 2 _
                                              + CShort(iTeianCNT > 40) * 2 _
                                              - gintTeianCNT * 4 _
                                              + gintTeianCNT / 4 * CShort(iTeianCNT < 3) _
                                              + CShort(gintTeianCNT > gintDD) * 3) _
                                              * -CShort(TeachTeNaMode <> 5) Then
            ANN = 0
            Return bolLOOP
        End If
        'ANN = 戻り値  = 空きコマ数
        Dim TeianOK As Integer = fTeianCHK(Teian3)
        ' A positive fTeianCHK result rejects this proposal, and more than 170 pending stack
        ' entries also end the branch.
        If TeianOK > 0 OrElse iSTKCNT > 170 Then
            ANN = 0
            Return bolLOOP
        End If

        ' Outside mode 5 the depth itself may not exceed gintSIKO.
        If TeachTeNaMode <> 5 AndAlso TenaLEVEL > gintSIKO Then
            ANN = 0
            Return bolLOOP
        End If


        ' Unless in mode 5 without shuffle, a gintTeianCNT of at least gintSIKO / 16 + 1 ends the
        ' branch when gintOPTCHO is below 1. Example: gintSIKO 8 gives 1.5, so a count of 2 or
        ' more stops.
        If (TeachTeNaMode <> 5 OrElse BolShuffleMode) AndAlso gintTeianCNT >= gintSIKO / 16 + 1 Then
            If gintOPTCHO < 1 Then
                ANN = 0
                Return bolLOOP
            End If
        End If

        ' The product of iTeianCNT and gintTeianCNT is capped at 10 + gintSIKO once gintTeianCNT
        ' exceeds 1 + gintOPTCHO; And evaluates both operands.
        If ((TeachTeNaMode <> 5 OrElse BolShuffleMode) AndAlso iTeianCNT * gintTeianCNT > 10 + gintSIKO) And gintTeianCNT > 1 + gintOPTCHO Then
            ANN = 0
            Return bolLOOP
        End If


        ' gintTeianCNT2 may reach gintSIKO + 10, or 30 more when gintOPTCHO is 1, because
        ' CShort(True) * 30 is subtracted. Example: gintSIKO 8 stops above 18, or above 48 with
        ' gintOPTCHO 1. In mode 5 without shuffle the test applies only while wkTeianCNT is
        ' positive.
        If (wkTeianCNT > 0 OrElse TeachTeNaMode <> 5 OrElse BolShuffleMode) AndAlso gintTeianCNT2 > gintSIKO + 10 - CShort(gintOPTCHO = 1) * 30 Then
            ANN = 0
            Return bolLOOP
        End If


        ' Fresh map for this level, indexed from 1 by day and hour, with column 0 at RType -1.
        ' Cells are built with New INMSet(True) only when prin.gintOBIFLG is positive; otherwise
        ' they keep default values.
        Array.Resize(Anns2, gintDay + 1)

        If prin.gintOBIFLG > 0 Then
            Anns2 = Array.ConvertAll(Anns2,
                Function(wkAR)
                    Array.Resize(wkAR, gintHour + 1)
                    wkAR = Array.ConvertAll(wkAR, _
                        Function(chNH) New INMSet(True))
                    wkAR(0).RType = -1S
                    Return wkAR
                End Function)
        Else
            Anns2 = Array.ConvertAll(Anns2,
                Function(wkAR)
                    Array.Resize(wkAR, gintHour + 1)
                    wkAR(0).RType = -1S
                    Return wkAR
                End Function)
        End If

        ' Same split as in STeianGONext, but using the Auto checkers; Anns2 is read afterwards for
        ' RType and Goteians.
        If Teian3.intSJ = 1 Then
            ANN = fChkJ2020Auto(Teian3, Anns2)
        Else
            ANN = fChkS2020AutoNext(Teian3, Anns2)
        End If

        ' Lets pending window messages, including ticks of the form timers started in
        ' MenuLearnClick, run during the recursion.
        If gintCHUDAN = 0 Then
            Application.DoEvents()
        End If

        ' Near the depth limit, a result of ANN 0 ends the branch before the difficulty update
        ' below.
        If TenaLEVEL + iSTKCNT >= gintSIKO AndAlso ANN = 0 Then
            ANN = 0
            Return bolLOOP
        End If

        Dim Iann3 As Integer
        Dim Anncount As Integer


        ' At shallower depth, ANN 0 updates the proposal's difficulty from the cells not of RType
        ' 1, as in STeianGONext. Example: 30 cells with 4 of RType 1 give 26.
        If gintCHUDAN = 0 AndAlso ANN = 0 Then
            'ANN = 戻り値  = 空きコマ数

            For DD As Integer = 1 To gintDay
                For CC As Integer = 1 To gintHour
                    If Anns2(DD)(CC).RType = 1 Then
                        Anncount += 1
                    End If
                Next
            Next

            Anncount = gintDay * gintHour - Anncount

            If Tteian.intSJ = 1 Then
                If Anncount > JUGYO(Tteian.intNum).intDifficulty2 Then
                    JUGYO(Tteian.intNum).intDifficulty2 = Anncount
                End If
                If Anncount >= gintDay * gintHour - 2 Then
                    JUGYO(Tteian.intNum).intPRjnum = Tteian.intJnum
                End If
            ElseIf Tteian.intSJ = 2 Then
                If Anncount > Sentaku(Tteian.intNum).intDifficulty2 Then
                    Sentaku(Tteian.intNum).intDifficulty2 = Anncount
                End If
                If Anncount >= gintDay * gintHour - 2 Then
                    Sentaku(Tteian.intNum).intPRjnum = Tteian.intJnum
                End If
            End If
        End If


        Dim wkTeian0STK As tblTEIAN


        Dim wkIDO As Short = 0
        Dim wkPhaseOfTeian As Integer
        ' Down to depth 7 the configured phase limit applies; deeper levels allow 1 candidate for
        ' a one-hour proposal and 2 for longer ones.
        If TenaLEVEL > 7 Then
            wkPhaseOfTeian = 1
        Else
            wkPhaseOfTeian = PhaseOfTeian
        End If

        '特定の曜日は除外
        For wkDD1 As Integer = 1 To gintDay
            ' WithOutDD names a day to skip; the calls in this module pass 0, which matches no
            ' day, since days start at 1.
            If wkDD1 = WithOutDD Then Continue For

            Iann = 0

            For wkCC1 As Integer = 1 To gintHour
                ' wkTeianCNT is zeroed per cell only at depth 2, so deeper levels add to the count
                ' of their depth-2 cell.
                If TenaLEVEL = 2 Then
                    wkTeianCNT = 0
                End If
                wkIDO = 0

                Select Case Anns2(wkDD1)(wkCC1).RType
                    Case 0

                        ' The top of the stack is the next displaced piece waiting to be
                        ' relocated.
                        If iSTKCNT > 0 Then
                            wkTeian0STK = STKTEIAN(iSTKCNT)

                        End If


                        ' Free cell with pending entries: the proposal is set into this cell, the
                        ' top entry is popped and relocated recursively with IsItSTK True, and
                        ' afterwards the proposal is lifted again and the entry written back to
                        ' its slot. If the top entry is the proposal itself, the branch ends
                        ' instead.
                        If iSTKCNT > 0 _
                            AndAlso (Teian3.intNum <> wkTeian0STK.intNum _
                                     OrElse Teian3.intSJ <> wkTeian0STK.intSJ _
                                     OrElse Teian3.intJnum <> wkTeian0STK.intJnum) Then


                            TeAnnEDA += 1
                            sTeianINC(Teian3, wkDD1, wkCC1)

                            MaxTeianCNT = TeNAMAX
                            Annc = TeAnnEDA
                            k = wkCC1

                            If Teian3.intSJ = 1 Then
                                Call sJSetTujyo(Teian3.intNum, Teian3.intJnum, Teian3.intLEN, wkDD1, k, Teian3.intKnum)
                            Else
                                Call sJSetTujyo2(Teian3.intNum, Teian3.intJnum, Teian3.intLEN, wkDD1, k)
                            End If

                            A = iSTKCNT
                            TenaLEVEL += 1
                            iSTKCNT -= 1
                            ' When this pop empties the stack at the depth limit and the limit is
                            ' still at its base, gintSIKO is raised by 3 (CShort(True) is -1,
                            ' subtracted three times), giving the last entry room. Example: base 8
                            ' at depth 8 gives 11 for the call.
                            Dim bolSikoUp As Boolean = iSTKCNT = 0 AndAlso TenaLEVEL >= gintSIKO AndAlso gintSIKO = giSikoBAK
                            If iSTKCNT = 0 AndAlso TenaLEVEL >= gintSIKO Then gintSIKO -= CShort(gintSIKO = giSikoBAK) * 3

                            STeianGoNext2(wkTeian0STK, Anns3, Iann3, 0, Automode, True)

                            ' This undoes the raise above, only when it was made: gintSIKO above
                            ' giSikoBAK gives -3, and 11 goes back to 8. The two lines must stay
                            ' paired, or the limit carries over to later cells.
                            If bolSikoUp Then gintSIKO += CShort(gintSIKO <> giSikoBAK) * 3
                            iSTKCNT = A
                            TenaLEVEL -= 1


                            k = wkCC1
                            If Teian3.intSJ = 1 Then
                                Call sJOutTujyo(Teian3.intNum, Teian3.intJnum, Teian3.intLEN, wkDD1, k)
                            Else
                                Call sJOutTujyo2(Teian3.intNum, Teian3.intJnum, Teian3.intLEN, wkDD1, k)
                            End If


                            STKTEIAN(A) = wkTeian0STK

                            ' TeNAMAX unchanged means the popped entry found no place, so the
                            ' entry made for this cell is withdrawn and TeAnnEDA returns to its
                            ' value before this cell.
                            If TeNAMAX = MaxTeianCNT Then
                                STKTEIAN(A) = wkTeian0STK
                                '駒入れ試行をキャンセル
                                TeNAMAX -= 1
                                TeAnnEDA = Annc - 1
                            Else
                                '駒入れ成功
                            End If


                        ElseIf iSTKCNT = 0 Then
                            ' Free cell with an empty stack: every displaced piece now has a
                            ' place, so the chain is recorded as a complete option and counted in
                            ' iTeianCNT, wkTeianCNT and wkDAME.
                            iTeianCNT += 1
                            wkTeianCNT += 1

                            TeAnnEDA += 1
                            sTeianINC(Teian3, wkDD1, wkCC1)

                            Iann2 = 0

                            If Iann2 = 0 Then
                                wkDAME += 1S
                            Else
                                TeNAMAX -= 1
                                TeAnnEDA = Annc - 1
                                ANN = 0
                                Return bolLOOP
                            End If
                        Else
                            'stkに入っている状態
                            ANN = 0
                            Return bolLOOP
                        End If
                    Case 1
                        ' Occupied cell: skipped at 22000 entries or more and, in Automode, once
                        ' the checker reported ANN > 0.
                        If TeNAMAX >= 22000 Then
                            Continue For
                        End If
                        If Automode AndAlso ANN > 0 Then
                            Continue For
                        End If

                        TeAnnEDA += 1
                        sTeianINC(Teian3, wkDD1, wkCC1)

                        MaxTeianCNT = TeNAMAX
                        Annc = TeAnnEDA

                        Dim JUGYOMAX As Integer
                        Dim Teians() As tblTEIAN
                        Dim LenTni As Integer
                        Dim BDifOne As Boolean

                        wkIDO = 0

                        ' wkDAME counts options already found at this level, and expansion stops
                        ' once it exceeds gintSIKO / TenaLEVEL². Example: gintSIKO 8 at depth 2
                        ' allows expansions while wkDAME is 2 or less.
                        If wkIDO = 0 AndAlso Not wkDAME > gintSIKO / (TenaLEVEL * TenaLEVEL) Then
                            Teians = Anns2(wkDD1)(wkCC1).Goteians
                            If Teians IsNot Nothing Then
                                JUGYOMAX = Teians.Length
                                'JUGYOMAXは１授業の候補のTEIANの数
                                If JUGYOMAX > 0 AndAlso
                                            Array.TrueForAll(Teians,
                                                             Function(wkwkteian As tblTEIAN) As Boolean
                                                                 ' One candidate equal to the proposal of any
                                                                 ' shallower depth rejects the whole cell, so no
                                                                 ' piece already on the current chain is displaced
                                                                 ' again.
                                                                 For i As Integer = 1 To TenaLEVEL - 1
                                                                     If TELVL(i) = wkwkteian Then Return False
                                                                 Next
                                                                 Return True
                                                             End Function) Then

                                    ' Candidates, pending entries and depth together may not
                                    ' exceed gintSIKO. The phase limit then allows wkPhaseOfTeian
                                    ' candidates for a one-hour proposal and twice that for longer
                                    ' ones. Example: gintSIKO 8, depth 3 and one pending entry
                                    ' leave room for 4 candidates.
                                    If wkIDO = 0 _
                                        AndAlso (JUGYOMAX + iSTKCNT + TenaLEVEL) <= gintSIKO _
                                        AndAlso (wkPhaseOfTeian <= 0 _
                                            OrElse ((Teian3.intLEN <> 1 OrElse JUGYOMAX <= wkPhaseOfTeian) _
                                                    AndAlso (Teian3.intLEN <= 1 OrElse JUGYOMAX <= wkPhaseOfTeian * 2))) Then
                                        '授業が入れられる
                                        BDifOne = JUGYOMAX > 1
                                        If BDifOne Then
                                            ' Same ordering as at the top level: highest
                                            ' intDifficulty2 first, so the hardest piece is the
                                            ' one relocated by the direct recursive call.
                                            Array.Sort(Teians, Function(left As tblTEIAN, right As tblTEIAN) As Short
                                                                   If left.intSJ = 2 Then
                                                                       If right.intSJ = 2 Then
                                                                           Return CShort(Sentaku(right.intNum).intDifficulty2 - Sentaku(left.intNum).intDifficulty2)
                                                                       Else
                                                                           Return CShort(JUGYO(right.intNum).intDifficulty2 - Sentaku(left.intNum).intDifficulty2)
                                                                       End If
                                                                   Else
                                                                       If right.intSJ = 2 Then
                                                                           Return CShort(Sentaku(right.intNum).intDifficulty2 - JUGYO(left.intNum).intDifficulty2)
                                                                       Else
                                                                           Return CShort(JUGYO(right.intNum).intDifficulty2 - JUGYO(left.intNum).intDifficulty2)
                                                                       End If
                                                                   End If
                                                               End Function)
                                        End If

                                        'ここからSTKに格納する。

                                        LenTni = wkCC1

                                        Dim Ii5 As Integer
                                        ' Saved stack count, restored after the extra candidates
                                        ' are set back; with a single candidate the count never
                                        ' moves.
                                        Ii5 = iSTKCNT
                                        If JUGYOMAX > 3 Then
                                            ' As at the top level, Teians(0) becomes Tteian2 and
                                            ' the others fill STKTEIAN(iSTKCNT + 1) upward, each
                                            ' lifted from this day at its own start hour.
                                            Parallel.For(0, JUGYOMAX,
                                                Sub(wkGtei)
                                                    '重要！！
                                                    If wkGtei = 0 Then
                                                        Tteian2 = Teians(wkGtei)
                                                    Else
                                                        STKTEIAN(iSTKCNT + wkGtei) = Teians(wkGtei)
                                                    End If
                                                    Dim wkLen As Integer = Teians(wkGtei).intSHH
                                                    If Teians(wkGtei).intSJ = 1 Then
                                                        Call sJOutTujyo(Teians(wkGtei).intNum, _
                                                                        Teians(wkGtei).intJnum, _
                                                                        Teians(wkGtei).intLEN, wkDD1, wkLen)
                                                    Else
                                                        Call sJOutTujyo2(Teians(wkGtei).intNum, _
                                                                         Teians(wkGtei).intJnum, _
                                                                         Teians(wkGtei).intLEN, wkDD1, wkLen)
                                                    End If

                                                End Sub)
                                        Else

                                            For i As Integer = 0 To JUGYOMAX - 1
                                                '重要！！
                                                If i = 0 Then
                                                    Tteian2 = Teians(i)
                                                Else
                                                    STKTEIAN(iSTKCNT + i) = Teians(i)
                                                End If

                                                LenTni = Teians(i).intSHH
                                                If Teians(i).intSJ = 1 Then
                                                    Call sJOutTujyo(Teians(i).intNum, _
                                                                Teians(i).intJnum, Teians(i).intLEN, _
                                                                wkDD1, LenTni)
                                                Else
                                                    Call sJOutTujyo2(Teians(i).intNum, _
                                                                 Teians(i).intJnum, Teians(i).intLEN, _
                                                                 wkDD1, LenTni)
                                                End If

                                            Next
                                        End If

                                        iSTKCNT = iSTKCNT + JUGYOMAX - 1
                                        STKTEIAN(0).intNum = iSTKCNT

                                        '複数種の授業を入れる。
                                        sTeiIN_Next(Teian3, wkDD1, wkCC1)

                                        '最初の授業を入れる
                                        TenaLEVEL += 1
                                        STeianGoNext2(Tteian2, Anns3, Iann3, 0, Automode)

                                        TenaLEVEL -= 1

                                        '戻す
                                        sTeiOUT_Next(Teian3, Tteian2, wkDD1, wkCC1)

                                        If BDifOne Then
                                            For AA As Integer = 1 To JUGYOMAX - 1
                                                LenTni = Teians(AA).intSHH
                                                If Teians(AA).intSJ = 1 Then
                                                    Call sJSetTujyo(Teians(AA).intNum, _
                                                                Teians(AA).intJnum, _
                                                                Teians(AA).intLEN, _
                                                                wkDD1, LenTni, Teians(AA).intKnum)
                                                Else
                                                    Call sJSetTujyo2(Teians(AA).intNum, _
                                                                 Teians(AA).intJnum, _
                                                                 Teians(AA).intLEN, _
                                                                 wkDD1, LenTni)

                                                End If
                                            Next
                                            iSTKCNT = Ii5
                                        End If

                                        '複数駒を入れた試行を行い、どれかで空きが無くなれば、ここに来る
                                        '処理が終わったら。削除する

                                        If MaxTeianCNT = TeNAMAX Then
                                            '駒入れ試行をキャンセル

                                            TeNAMAX -= 1
                                            TeAnnEDA = Annc - 1
                                        Else
                                            '駒入れ成功
                                            Anns2(wkDD1)(wkCC1) = Nothing
                                            ' A successful expansion clears this cell in Anns2,
                                            ' which reaches the caller through anAri, and uses up
                                            ' one unit of the wkDAME budget.
                                            wkDAME += 1S

                                        End If
                                    Else
                                        '複数の駒が入れられた時に、時間制限を超える場合

                                        TeNAMAX -= 1
                                        TeAnnEDA = Annc - 1

                                    End If
                                Else
                                    '授業が入らないのなら、これは状態空間にない

                                    TeNAMAX -= 1
                                    TeAnnEDA = Annc - 1

                                End If
                            Else
                                ' Without candidates, the entry made for this cell is withdrawn
                                ' and TeAnnEDA returns to its value before the cell.
                                TeNAMAX -= 1
                                TeAnnEDA = Annc - 1
                            End If
                        Else
                            ' Past the wkDAME budget, the cell's entry is withdrawn without any
                            ' expansion.
                            TeNAMAX -= 1
                            TeAnnEDA = Annc - 1

                        End If
                End Select

            Next
            If Iann = 1 Then Exit For
        Next
        ' Tteian goes back as it came in, and the caller receives this level's map in place of the
        ' array it passed.
        Tteian = Teian3
        anAri = Anns2

        Return bolLOOP

    End Function

End Module

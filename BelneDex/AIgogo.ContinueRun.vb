' Continues a timetable build from the current placement state, and separately registers LHR
' lessons on the reserved slots of the base grid. fTuduki and fTudukiAK share one shape. Each
' resets the run counters and may ask for electives. It saves the teacher, class and lesson masks,
' shows the message and log forms and starts the frmMsg timers. It then repeats the placement
' routines until they report no change, the run is stopped or the elective quota runs out. Every
' exit after the masks are saved puts them back. sJSLHRsetALL gathers the reserved slots, finds or
' creates the LHR lesson and the 担任 teacher, then fixes one LHR entry per class onto those slots.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module AIgogo
    ''' <summary>
    ''' Return codes: -1 when the dialog is cancelled with gintLIMIT at 0 or no elective is picked,
    ''' and -2 when the check-column shift stops the run. It is -10 when gintNOKORI was 0 at the
    ''' start. Otherwise the mapping near the end yields 0, -1 or gintNOKORI.
    ''' </summary>
    Public Function fTuduki(ByVal KamokuFLG As Integer) As Integer
        '科目選択制の続きボタンがクリックされた時の処理
        Dim i As Integer
        Dim rtn As Integer
        Dim jFLG As Integer, kFLG As Integer
        Dim TeTu As Integer
        Dim SikoMAXTmp As Integer
        Dim intTeachMASKwk As Integer
        Dim intClassMASKwk As Integer
        Dim intLESSONMASKwk As Integer
        Dim flgAutoLOG As Boolean

        ' The menu state is read before the run, so the report shown at the end follows the
        ' setting as it was when the run began.
        flgAutoLOG = mdi2020.Instance.menuView.Checked
        ''''''''''残り駒の試行 20040914
        rtn = frmCName.Instance.ShowDialog(mdi2020.Instance)
        ' Cancel by itself does not end the run; the run returns only when gintLIMIT is also 0
        ' after the dialog.
        If rtn = System.Windows.Forms.DialogResult.Cancel Then
            ' Cancel sets gintLIMIT to 0 (frmCName), and the run returns.
            frmTenall2.Instance.TimerP = False
            If gintLIMIT = 0 Then
                fTuduki = -1
                GoTo fTudukiEXIT
            End If
        End If
        gintTeianCNT2 = 0
        wkTeianCNT = 0
        gintDAME = 1
        gintCHUDAN = 0
        ''選択科目(状態制約)を優先する。
        If KamokuFLG > 0 Then
            frmMLessonSEL.Instance.ShowDialog(mdi2020.Instance)
            If gintKamokuLL = 0 Then
                gintDAME = 0
                fTuduki = -1
                KamokuFLG = 0
                GoTo fTudukiEXIT
            End If
        Else
            gintKamokuLL = 0
        End If
        ' The quota 3,1,1,1 is loaded whenever electives are chosen or gintShiteFLG > 0. The loop
        ' below watches only element 0.
        If gintKamokuLL <> 0 Or gintShiteFLG > 0 Then
            gintKamokuLLres(0) = 3
            gintKamokuLLres(1) = 1
            gintKamokuLLres(2) = 1
            gintKamokuLLres(3) = 1
        End If
        '''''ここまで科目の選択制
        jFLG = 1
        TeTu = 1
        kFLG = 1
        ' Masks are saved before they may be zeroed. Both later exit paths, the -2 abort and
        ' Kaizen_Pt1, write these copies back.
        intTeachMASKwk = gintTeachMASK
        intClassMASKwk = gintClassMASK
        intLESSONMASKwk = gintLessonMASK
        ' gintSMASK = 0 runs the build with all masks off. iNM(0,0) is zeroed too and later
        ' refilled from iNM(0,1).
        If gintSMASK = 0 Then
            gintTeachMASK = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            gintMASK.iNM(0, 0) = 0
        End If
        ' The main menu stays disabled while the run works; nothing in this method enables it
        ' again.
        mdi2020.Instance.MainMenu1.Enabled = False
        frmMsg.Instance.Show()
        fmLOG.Instance.Show()
        fmLOG.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
        fmLOG.Instance.Top = frmMsg.Instance.Bottom + 6

        frmMsg.Instance.Text = "時間割作成（続き）"
        fmLOG.Instance.Text = "時間割作成処理のログ"
        frmMsg.Instance.lblMessage.Text = "時間割の作成を続けます（準備中）"
        fmLOG.Instance.Text1.Text = "時間割の作成（続き）を始めました" & vbCrLf
        frmMsg.Instance.comCHUDAN.Visible = True
        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()
        frmMsg.Instance.lblMessage.Text = "授業の評価をしています"
        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業の評価をしています" & vbCrLf
        ''リクエストを評価する
        komaCHK.fiLCCheck()
        komaCHK.fiLTCCheck()
        ' gintCHUDAN was set to 0 just above, so a value > 0 here can only come from the check
        ' calls or a UI event in between. This path stops Timer2, closes the message form and
        ' restores the masks before returning -2.
        If fChkSRT(True) = 2 Or gintCHUDAN > 0 Then     'チェックコラのシフト処理
            fTuduki = -2
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            gintCHUDAN = 0
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
            gintTeachMASK = intTeachMASKwk
            gintClassMASK = intClassMASKwk
            gintLessonMASK = intLESSONMASKwk
            GoTo fTudukiEXIT
        End If
        ' Flags, history and the full piece state (sJSSETALL True) are reset before the timers
        ' start. Inside the loop only the lighter sJSSETALL(False) reset is used.
        Call sAllFlgSET(21, "")
        '履歴クリア
        Call StackClear()
        '駒の状態を初期化
        Call sJSSETALL(True)
        ''フォームの一括処理を行う
        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000
        gintLIMIT = gintSEIGEN
        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True

        ' 開始時と再開時でタイミングが違う様に表示
        ' 開始時はここで表示
        frmMsg.Instance.picBox.Visible = True

        ' With no pieces left, gintCHUDAN = 10 makes the Do Until condition true before the first
        ' pass, so the loop is skipped and the result becomes -10.
        If gintNOKORI = 0 Then
            frmMsg.Instance.lblMessage.Text = "残り駒がありません。駒入れを終了します"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "残り駒がありません。駒入れを終了します" & vbCrLf
            gintCHUDAN = 10
        Else
            frmMsg.Instance.lblMessage.Text = "駒の再評価と残り駒の再試行を繰り返しています"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "駒の再評価と残り駒の再試行を繰り返しています" & vbCrLf
        End If

        ' The progress form shows only when gintSINTYOK > 0. A value of 1 selects Option1(1), and
        ' any other positive value selects Option1(0).
        If gintSINTYOK > 0 Then
            frmTenall2.Instance.Show()
            If gintSINTYOK = 1 Then
                frmTenall2.Instance.Option1(1).Checked = True
            Else
                frmTenall2.Instance.Option1(0).Checked = True
            End If
            frmTenall2.Instance.Timer1.Enabled = True
        End If

        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()
        ' The flags were 1 from the setup; TeTu = 1 would end the loop before its first pass, so
        ' all three are cleared here.
        jFLG = 0
        kFLG = 0
        TeTu = 0
        Dim KaiCNT As Integer
        KaiCNT = 0

        Do Until gintCHUDAN <> 0 Or TeTu <> 0 Or i <> 0
            ' gintSIKO is forced to 3 for the first round and written back only inside the
            ' gintShiteFLG < 2 branch. With gintShiteFLG >= 2 it keeps 3, and the next pass reads
            ' 3 into SikoMAXTmp.
            SikoMAXTmp = gintSIKO
            gintSIKO = 3
            Call fSenDO2020(2, False, 0.1)
            jFLG = fSenDO(2)
            ' kFLG is overwritten by each call, so only the last routine's result counts. With
            ' gintShiteFLG >= 2, kFLG keeps 0 from before the loop or a value from earlier passes,
            ' and jFLG alone can end the loop.
            If gintShiteFLG < 2 Then
                kFLG = fJYURGo(2)
                kFLG = fJYUDO(2)
                kFLG = fJYUDO(3)
                gintSIKO = SikoMAXTmp
            End If
            jFLG = fSenDO(2)
            If gintShiteFLG < 2 Then
                kFLG = fJYURGo(2)
                kFLG = fJYUDO(2)
                kFLG = fJYUGo(2)
            End If
SkipSentakuAuto1:
            '駒の状態を初期化
            Call sJSSETALL(False)
            ' A pass in which the last fSenDO and the last kFLG routine both return 0 ends the
            ' loop. For example, jFLG = 0 and kFLG = 2 runs another pass.
            If jFLG = 0 And kFLG = 0 Then
                TeTu = 1
            End If
TimeUp:
            ' gintKamokuLLres(0) starts at 3 from the setup, so this exit fires only after
            ' something during the loop brings it to 0.
            If gintKamokuLL > 0 Or gintShiteFLG > 0 Then
                If gintKamokuLLres(0) = 0 Then
                    TeTu = 1
                End If
            End If
        Loop

        ' Timer2 was enabled before the loop. Finding it disabled is read as the time limit having
        ' run out, so gTimeUp = 1.
        If frmMsg.Instance.Timer2.Enabled = False Then
            gTimeUp = 1
        Else
            gTimeUp = 0
        End If
        frmMsg.Instance.Timer2.Enabled = False
        frmMsg.Instance.Close()

TukutteHeikin:      '駒造り終了

        ' -10 is kept through the mapping below: -10 is neither 0 nor > 0, so the flow falls to
        ' Kaizen_Pt1 unchanged.
        If gintCHUDAN = 10 Then
            fTuduki = -10
        Else
            fTuduki = gintNOKORI
        End If

        If gintNOKORI > 0 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "残り駒が、" & CStr(gintNOKORI) & "駒あります" & vbCrLf
        End If

        ' And binds tighter than Or, so this reads (gTimeUp = 0 And TeTu = 1) Or fTuduki = 0. For
        ' example, 5 pieces left with the loop ended by TeTu and the timer running returns 0. A
        ' stop with the timer running returns -1, and a time-up returns 5.
        If gTimeUp = 0 And TeTu = 1 Or fTuduki = 0 Then
            fTuduki = 0
            GoTo Kaizen_Pt1
        ElseIf gTimeUp = 0 And fTuduki > 0 Then
            fTuduki = -1
            GoTo Kaizen_Pt1
        ElseIf gintCHUDAN > 0 Then
        Else
            GoTo Kaizen_Pt1
        End If
Kaizen_Pt1:
        ' Every branch above ends here. The stop flag is cleared and the masks saved at the start
        ' are written back.
        gintCHUDAN = 0
        ' 初期の最適保持は本来は蛍光ペンの最適であるべき！！
        ' iNM(0,0) is restored from iNM(0,1), not from a copy saved in this method.
        gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
        gintTeachMASK = intTeachMASKwk
        gintClassMASK = intClassMASKwk
        gintLessonMASK = intLESSONMASKwk

        ''''ここは暫定的に再開では評価しないことにしている
        If flgAutoLOG = True Then
            frmAutoReport.Instance.Show()
        End If

        ' TeNaDIM and TeNA are cleared at the end of every run that reaches this point.
        TeNaDIM = 0
        TeNA = Nothing

        GoTo fTudukiEXIT

fTudukiEXIT:
    End Function
    ''' <summary>
    ''' A variant of fTuduki without the limit dialog, request evaluation, flag and history reset,
    ''' fSenDO2020, fJYUDO(3), fJYUGo and the per-pass state reset. It uses the same return codes
    ''' and mask handling.
    ''' </summary>
    Public Function fTudukiAK(ByVal KamokuFLG As Integer) As Integer
        '科目選択制の続きボタンがクリックされた時の処理
        Dim i As Integer
        Dim jFLG As Integer, kFLG As Integer
        Dim TeTu As Integer
        Dim SikoMAXTmp As Integer
        Dim intTeachMASKwk As Integer
        Dim intClassMASKwk As Integer
        Dim intLESSONMASKwk As Integer
        Dim flgAutoLOG As Boolean

        ' BolAKorNot stays True for the whole run. Each of the three exits, the no-elective
        ' return, the -2 abort and the end of the loop, sets it back to False.
        BolAKorNot = True
        flgAutoLOG = mdi2020.Instance.menuView.Checked
        gintTeianCNT2 = 0
        wkTeianCNT = 0
        gintDAME = 1
        gintCHUDAN = 0
        ''選択科目(状態制約)を優先する。
        If KamokuFLG > 0 Then
            frmMLessonSEL.Instance.ShowDialog(mdi2020.Instance)
            If gintKamokuLL = 0 Then
                gintDAME = 0
                fTudukiAK = -1
                KamokuFLG = 0
                BolAKorNot = False
                GoTo fTudukiEXIT
            End If
        Else
            gintKamokuLL = 0
        End If
        If gintKamokuLL <> 0 Or gintShiteFLG > 0 Then
            gintKamokuLLres(0) = 3
            gintKamokuLLres(1) = 1
            gintKamokuLLres(2) = 1
            gintKamokuLLres(3) = 1
        End If
        '''''ここまで科目の選択制
        jFLG = 1
        TeTu = 1
        kFLG = 1
        intTeachMASKwk = gintTeachMASK
        intClassMASKwk = gintClassMASK
        intLESSONMASKwk = gintLessonMASK
        If gintSMASK = 0 Then
            gintTeachMASK = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            gintMASK.iNM(0, 0) = 0
        End If
        mdi2020.Instance.MainMenu1.Enabled = False
        frmMsg.Instance.Show()
        fmLOG.Instance.Show()
        fmLOG.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
        fmLOG.Instance.Top = frmMsg.Instance.Height + 100
        frmMsg.Instance.Text = "時間割作成（続き　赤駒の自動振替）"
        fmLOG.Instance.Text = "時間割作成処理のログ"
        frmMsg.Instance.lblMessage.Text = "時間割の作成を続けます（準備中）"
        fmLOG.Instance.Text1.Text = "時間割の作成（続き　赤駒の自動振替）を始めました" & vbCrLf
        frmMsg.Instance.comCHUDAN.Visible = True
        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()
        ''''''''''''''これらの処理は愚策の気がする
        If fChkSRT(True) = 2 Or gintCHUDAN > 0 Then     'チェックコラのシフト処理
            fTudukiAK = -2
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            gintCHUDAN = 0
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
            gintTeachMASK = intTeachMASKwk
            gintClassMASK = intClassMASKwk
            gintLessonMASK = intLESSONMASKwk
            BolAKorNot = False
            GoTo fTudukiEXIT
        End If
        '駒の状態を初期化
        Call sJSSETALL(True)
        ' DoEvents lets the message and log forms paint after the full reset, before the timers
        ' start.
        System.Windows.Forms.Application.DoEvents()
        ''フォームの一括処理を行う
        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000
        gintLIMIT = gintSEIGEN
        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True
        frmMsg.Instance.picBox.Visible = True
        frmMsg.Instance.lblMessage.Text = "駒の再評価と赤駒の振替の試行を繰り返しています"
        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "駒の再評価と赤駒の振替の試行を繰り返しています" & vbCrLf

        If gintSINTYOK > 0 Then
            frmTenall2.Instance.Show()
            If gintSINTYOK = 1 Then
                frmTenall2.Instance.Option1(1).Checked = True
            Else
                frmTenall2.Instance.Option1(0).Checked = True
            End If
            frmTenall2.Instance.Timer1.Enabled = True
        End If

        jFLG = 0
        kFLG = 0
        TeTu = 0
        Dim KaiCNT As Integer
        KaiCNT = 0

        ' There is no gintNOKORI = 0 check before this loop, so -10 comes only if gintCHUDAN
        ' becomes 10 while it runs. Termination follows the same jFLG/kFLG and quota rules as
        ' fTuduki.
        Do Until gintCHUDAN <> 0 Or TeTu <> 0 Or i <> 0
            SikoMAXTmp = gintSIKO
            gintSIKO = 3
            jFLG = fSenDO(2)
            If gintShiteFLG < 2 Then
                kFLG = fJYURGo(2)
                kFLG = fJYUDO(2)
                gintSIKO = SikoMAXTmp
            End If
            jFLG = fSenDO(2)
            If gintShiteFLG < 2 Then
                kFLG = fJYURGo(2)
                kFLG = fJYUDO(2)
            End If
SkipSentakuAuto1:
            If jFLG = 0 And kFLG = 0 Then
                TeTu = 1
            End If
TimeUp:
            If gintKamokuLL > 0 Or gintShiteFLG > 0 Then
                If gintKamokuLLres(0) = 0 Then
                    TeTu = 1
                End If
            End If
        Loop

        If frmMsg.Instance.Timer2.Enabled = False Then
            gTimeUp = 1
        Else
            gTimeUp = 0
        End If
        frmMsg.Instance.Timer2.Enabled = False
        frmMsg.Instance.Close()
        BolAKorNot = False
TukutteHeikin:      '駒造り終了
        If gintCHUDAN = 10 Then
            fTudukiAK = -10
        Else
            fTudukiAK = gintNOKORI
        End If

        If gintNOKORI > 0 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "残り駒が、" & CStr(gintNOKORI) & "駒あります" & vbCrLf
        End If

        ' Same precedence and outcomes as in fTuduki: (gTimeUp = 0 And TeTu = 1) Or result = 0
        ' gives 0, a stop with the timer running gives -1, and a time-up keeps gintNOKORI.
        If gTimeUp = 0 And TeTu = 1 Or fTudukiAK = 0 Then
            fTudukiAK = 0
            GoTo Kaizen_Pt1
        ElseIf gTimeUp = 0 And fTudukiAK > 0 Then
            fTudukiAK = -1
            GoTo Kaizen_Pt1
        ElseIf gintCHUDAN > 0 Then
        Else
            GoTo Kaizen_Pt1
        End If
Kaizen_Pt1:
        gintCHUDAN = 0

        gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
        gintTeachMASK = intTeachMASKwk
        gintClassMASK = intClassMASKwk
        gintLessonMASK = intLESSONMASKwk

        If flgAutoLOG = True Then
            frmAutoReport.Instance.Show()
        End If

        TeNaDIM = 0
        TeNA = Nothing

        ' Lets the forms opened or closed during the run repaint before control returns.
        System.Windows.Forms.Application.DoEvents()

        GoTo fTudukiEXIT

fTudukiEXIT:
    End Function

    ''' <summary>
    ''' Marks every base-grid slot equal to sTOKU_Sys_ as an LHR slot. For each class it then
    ''' re-fixes an existing elective LHR entry, or an ordinary one, or creates a new one on exactly
    ''' those slots.
    ''' </summary>
    Sub sJSLHRsetALL()
        ' 授業(LHR)を登録する
        ' 使わない? このコードが呼ばれた記録がない!! (2023/07/30)
        Dim iAC As Integer
        Dim intWKC As Integer
        Dim iAT As Integer
        Dim iDay As Integer, iClass As Integer
        Dim intRecCNT As Integer
        Dim i As Integer
        Dim aDay(32) As Integer, aHour(32) As Integer
        Dim intNewLHR As Integer
        Dim intTEACHLHR As Integer

        ' Any zero count among days, hours, classes, rooms or teachers leaves everything
        ' untouched.
        If gintDay = 0 Or gintHour = 0 Or gintClass = 0 Or gintRoom = 0 Or gintTeach = 0 Then
            Exit Sub
        End If

        ' Any exception ends the sub through the empty Catch; arrays already changed keep those
        ' changes.
        Try
            intRecCNT = 0
            Array.Clear(aDay, 0, aDay.Length)
            Array.Clear(aHour, 0, aHour.Length)

            Dim intWK As Integer
            intWK = 0
            ' Days are scanned outer and hours inner, and index 0 stays unused. Marks at day 5
            ' hour 6 and day 3 hour 1 give aDay(1)=3, aHour(1)=1, aDay(2)=5, aHour(2)=6 and
            ' intRecCNT = 2.
            For iDay = 1 To gintDay
                For iClass = 1 To gintHour
                    If gintKihon.iNM(iDay, iClass) = sTOKU_Sys_ Then
                        intRecCNT = intRecCNT + 1
                        aDay(intRecCNT) = iDay
                        aHour(intRecCNT) = iClass
                    End If
                Next iClass
            Next iDay

            If intRecCNT = 0 Then
                Exit Sub
            End If

            ' gintUpdateFlg is set only once at least one LHR slot exists, before any array is
            ' changed.
            gintUpdateFlg = 1
            intNewLHR = 0
            ' The first lesson whose trimmed name is LHR, 学活, がっかつ or GSTRLHRname wins. Because of
            ' the narrowing and UCase, ＬＨＲ or lhr also match.
            For i = 1 To gintLesson
                If Not (UCase(StrConv(Trim(Lesson(i).strName), vbNarrow)) <> "LHR" _
                    AndAlso Trim(Lesson(i).strName) <> "学活" _
                    AndAlso Trim(Lesson(i).strName) <> "がっかつ") _
                    OrElse Trim(Lesson(i).strName) = GSTRLHRname Then
                    intNewLHR = i
                    Exit For
                End If
            Next

            ' With no match, a one-period lesson is appended under GSTRLHRname, using ＬＨＲ when
            ' that name is empty. Its option grid is a copy of the base grid.
            If intNewLHR = 0 Then
                If GSTRLHRname = "" Then
                    GSTRLHRname = "ＬＨＲ"
                End If
                gintLesson = gintLesson + 1
                ReDim Preserve Lesson(gintLesson)
                Lesson(gintLesson).intNum = gintLesson
                Lesson(gintLesson).strName = GSTRLHRname
                Lesson(gintLesson).strName1 = GSTRLHRname
                Lesson(gintLesson).strName2 = GSTRLHRname
                Lesson(gintLesson).strZoku1 = ""
                Lesson(gintLesson).strZoku2 = ""
                Lesson(gintLesson).strZoku3 = ""
                Lesson(gintLesson).intLEN = 1
                Lesson(gintLesson).intRoom = 0
                Lesson(gintLesson).strsCHOOL = gstrGakkoFLG
                Lesson(gintLesson).iOPT.iNM = gintKihon.iNM.Clone()
                intNewLHR = gintLesson
                intWK = 1 ' Resizeしたと言う事
            End If
            intTEACHLHR = 0
            ' The first teacher named 担任 is reused. If none exists, one is created later, but only
            ' when a class needs a new entry.
            If gintTeach > 0 Then
                For iAC = 1 To gintTeach
                    If Trim(Teach(iAC).strName) = "担任" Then
                        intTEACHLHR = iAC
                        Exit For
                    End If
                Next iAC

            End If
            ' Classes above the room count are skipped. New entries use the class number as the
            ' room number (intR = iClass).
            For iClass = 1 To gintClass
RESELECT:
                If iClass > gintRoom Then
                    Exit For
                End If
                intWKC = 0
                ' The first elective entry with any class/lesson pair matching this class and the
                ' LHR lesson is taken, and the search stops there.
                If gintSJyugyo > 0 Then
                    For iAC = 1 To gintSJyugyo
                        If Sentaku(iAC).intCRLTMAX > 0 Then
                            For iAT = 1 To Sentaku(iAC).intCRLTMAX
                                If Sentaku(iAC).CRLT(iAT).intC = iClass And Sentaku(iAC).CRLT(iAT).intL = intNewLHR Then
                                    intWKC = 1

                                    ' Current placements are removed first through the intJnum
                                    ' indirection, so the refill below starts from empty slots.
                                    For i = 1 To Sentaku(iAC).numMAX
                                        If Sentaku(iAC).intDnum(i) > 0 And Sentaku(iAC).intHnum(i) > 0 Then
                                            sJOutTujyo2(iAC, Sentaku(iAC).intJnum(i), 1, Sentaku(iAC).intDnum(Sentaku(iAC).intJnum(i)), Sentaku(iAC).intHnum(Sentaku(iAC).intJnum(i)))
                                        End If
                                    Next i
                                    ' Slots 1..intRecCNT get priority 40, the collected day and
                                    ' hour, ○ in every pair's jFlg and a fixed placement. Slots up
                                    ' to 32 are cleared with a full-width space.
                                    Sentaku(iAC).numMAX = intRecCNT
                                    For i = 1 To 32
                                        Sentaku(iAC).intKnum(i) = i
                                        Sentaku(iAC).intJnum(i) = i
                                        If i <= Sentaku(iAC).numMAX Then
                                            Sentaku(iAC).intHOPT(i) = 40
                                            Sentaku(iAC).intDnum(i) = aDay(i)
                                            Sentaku(iAC).intHnum(i) = aHour(i)
                                            For intWK = 1 To Sentaku(iAC).intCRLTMAX
                                                Mid(Sentaku(iAC).CRLT(intWK).jFlg, i, 1) = "○"
                                            Next intWK
                                            sJSetKakutei2(iAC, i, 1, Sentaku(iAC).intDnum(i), Sentaku(iAC).intHnum(i))
                                        Else
                                            Sentaku(iAC).intHOPT(i) = 0
                                            Sentaku(iAC).intDnum(i) = 0
                                            Sentaku(iAC).intHnum(i) = 0

                                            For intWK = 1 To Sentaku(iAC).intCRLTMAX
                                                Mid(Sentaku(iAC).CRLT(intWK).jFlg, i, 1) = "　"
                                            Next intWK
                                        End If
                                    Next i
                                    Exit For
                                End If
                            Next iAT
                        End If
                        If intWKC = 1 Then
                            Exit For
                        End If

                    Next iAC
                    ' Runs after every class scan whenever elective entries exist, even when no
                    ' match was found.
                    Call SentakuPrepareAI()
                End If
                ''登録処理分岐
                If intWKC = 0 Then
                    If gintJyugyo > 0 Then
                        For iAC = 1 To gintJyugyo
                            If JUGYO(iAC).CRLT(0).intC = iClass And JUGYO(iAC).CRLT(0).intL = intNewLHR Then
                                intWKC = 1
                                For i = 1 To JUGYO(iAC).numMAX
                                    If JUGYO(iAC).intDnum(i) > 0 And JUGYO(iAC).intHnum(i) > 0 Then
                                        sJOutTujyo(iAC, JUGYO(iAC).intJnum(i), 1, JUGYO(iAC).intDnum(JUGYO(iAC).intJnum(i)), JUGYO(iAC).intHnum(JUGYO(iAC).intJnum(i)))
                                    End If
                                Next i
                                JUGYO(iAC).numMAX = intRecCNT
                                For i = 1 To 32
                                    JUGYO(iAC).intKnum(i) = i
                                    JUGYO(iAC).intJnum(i) = i
                                    If i <= JUGYO(iAC).numMAX Then
                                        JUGYO(iAC).intHOPT(i) = 20
                                        JUGYO(iAC).intDnum(i) = aDay(i)
                                        JUGYO(iAC).intHnum(i) = aHour(i)
                                        Mid(JUGYO(iAC).CRLT(0).jFlg, i, 1) = "○"
                                        sJSetKakutei(iAC, i, 1, JUGYO(iAC).intDnum(i), JUGYO(iAC).intHnum(i))
                                    Else
                                        JUGYO(iAC).intHOPT(i) = 0
                                        JUGYO(iAC).intDnum(i) = 0
                                        JUGYO(iAC).intHnum(i) = 0
                                        Mid(JUGYO(iAC).CRLT(0).jFlg, i, 1) = "　"
                                    End If
                                Next i

                                Exit For
                            End If
                        Next iAC
                    End If
                End If
                ' With no existing entry, a new one is created for this class with the LHR lesson
                ' and the 担任 teacher.
                If intWKC = 0 Then
                    If intTEACHLHR = 0 Then
                        gintTeach = gintTeach + 1
                        ReDim Preserve Teach(gintTeach)
                        Teach(gintTeach).Initialize()

                        intTEACHLHR = gintTeach
                        Teach(gintTeach).intNum = gintTeach
                        Teach(gintTeach).strName = "担任"
                        Teach(gintTeach).strName1 = "担任"
                        Teach(gintTeach).strName2 = "担任"
                        Teach(gintTeach).strZoku1 = ""
                        Teach(gintTeach).strZoku2 = ""
                        Teach(gintTeach).strZoku3 = ""
                        Teach(gintTeach).strZoku4 = ""
                        Teach(gintTeach).strZoku5 = ""
                        Teach(gintTeach).intLEN = 1
                        Teach(gintTeach).intRoom = 0
                        Teach(gintTeach).strsCHOOL = gstrGakkoFLG
                        Teach(gintTeach).iOPT.iNM = gintKihon.iNM.Clone()
                    End If
                    gintJyugyo = gintJyugyo + 1

                    ' The array is sized one slot past the new count, and that extra slot is
                    ' initialized while the entry at gintJyugyo is filled.
                    ReDim Preserve JUGYO(gintJyugyo + 1)
                    JUGYO(gintJyugyo + 1).Initialize()
                    iAC = gintJyugyo
                    ' The slot is replaced by a fresh entry before any field is set, so values
                    ' left from earlier use do not carry over.
                    JUGYO(iAC) = New TblAllJYUGYO(True)
                    JUGYO(iAC).iOPT = gintKihon.iNM.Clone()
                    JUGYO(iAC).strName = Trim(Lesson(intNewLHR).strName)
                    JUGYO(iAC).strName1 = Trim(Lesson(intNewLHR).strName1)
                    JUGYO(iAC).strName2 = Trim(Lesson(intNewLHR).strName2)
                    JUGYO(iAC).numMAX = intRecCNT
                    JUGYO(iAC).CRLT(0).intC = iClass
                    JUGYO(iAC).CRLT(0).intR = iClass
                    JUGYO(iAC).CRLT(0).intL = intNewLHR
                    JUGYO(iAC).CRLT(0).intT = intTEACHLHR

                    JUGYO(iAC).numMAX = intRecCNT
                    For i = 1 To 32
                        JUGYO(iAC).intKnum(i) = i
                        JUGYO(iAC).intJnum(i) = i
                        If i <= JUGYO(iAC).numMAX Then
                            JUGYO(iAC).intHOPT(i) = 20
                            JUGYO(iAC).intDnum(i) = aDay(i)
                            JUGYO(iAC).intHnum(i) = aHour(i)
                            Mid(JUGYO(iAC).CRLT(0).jFlg, i, 1) = "○"
                            sJSetKakutei(iAC, i, 1, JUGYO(iAC).intDnum(i), JUGYO(iAC).intHnum(i))
                        Else
                            JUGYO(iAC).intHOPT(i) = 0
                            JUGYO(iAC).intDnum(i) = 0
                            JUGYO(iAC).intHnum(i) = 0
                            Mid(JUGYO(iAC).CRLT(0).jFlg, i, 1) = "　"
                        End If
                    Next i

                End If
            Next iClass

        Catch ex As Exception

        End Try
    End Sub

End Module

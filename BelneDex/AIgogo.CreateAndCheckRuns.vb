' Drives automatic timetable building and the lesson-only check from the UI. fSakusei saves the
' masks and clears the earlier placements. It then places elective lessons through repeated
' fSenDO2020 and fSenDO passes, linked basic lessons through fJYURGo and ordinary basic lessons
' through fJYUGo, and it restores the saved masks at every exit. The global gintSIKO is raised or
' lowered around single passes and put back afterwards, and gintCHUDAN is polled between stages so
' that a stop request ends the run early. FSenDOAK2020 moves one elective run by asking
' STeianGONext for a proposal chain and replaying the first branch of it from TeNA.
Option Strict Off
Option Explicit On
Partial Module AIgogo

    ''' <summary>
    ''' Tries to move slot JJ of Sentaku(SS) to a better free cell and returns 1 when a target was
    ''' found and the chain replayed, otherwise 0, including after any exception; gintSIKO and
    ''' TeachTeNaMode are saved up front and put back at lblExit1.
    ''' </summary>
    Public Function FSenDOAK2020(ByVal sGoFlg As Integer, ByVal SS As Integer, ByVal JJ As Integer) As Integer
        Dim i, j, ss0Cnt, ssCnt, s, u, LLL, k, k0 As Integer
        Dim wI, wJ, D, H, ww, waIint As Integer
        Dim iNOKCHK As Integer
        Dim iKOMACHK As Integer
        ' Indexed by proposal level, so it holds at most one proposal per level of the chain being
        ' replayed.
        Dim stblTEIAN(50) As tblTEIAN
        Static gintNOKORI As Integer = Define.gintNOKORI
        Dim stblSENTAKU As tblTEIAN
        Dim pTNum As Integer

        Dim ModeBackup As Integer
        Dim SikoBackup As Integer

        pTNum = TENAOSINEXT.PhaseOfTeian

        SikoBackup = gintSIKO
        ModeBackup = TeachTeNaMode

        Try

            If gintSJyugyo = 0 Then '選択授業の授業数=0 なら処理しなくてよい
                FSenDOAK2020 = 0 ' もう選択授業駒選択作成の候補がない事にする。
                Exit Function
            End If
            FSenDOAK2020 = 0

            TeachTeNaMode = 5 '教師全て。組み合わせなのでクラスも全て
            j = 1 : s = 1
            Select Case sGoFlg
                Case 3
                    ' Each True comparison counts as -1 under Option Strict Off, so a larger
                    ' gintSIKO is cut harder: 5 becomes 5-1-1 = 3 and 20 becomes 20-1-1-3 = 15,
                    ' while 2 or less is unchanged.
                    If gintLIMIT < 50 Then gintSIKO = gintSIKO + (gintSIKO > 2) + (gintSIKO > 4) + (gintSIKO > 16) * 3
                Case 2
                    If gintLIMIT < 30 Then gintSIKO = gintSIKO + (gintSIKO > 2) + (gintSIKO > 4) + (gintSIKO > 16) * 3
            End Select

            ' When a filter or designation mode is active, the result counters are cleared (all of
            ' them in mode 2), and lblExit1 later sums entries 1 to 3 into entry 0.
            If gintKamokuLL > 0 Or gintShiteFLG > 0 Then
                gintKamokuLLres(1) = 0
                If gintShiteFLG = 2 Then gintKamokuLLres(0) = 0 : gintKamokuLLres(2) = 0 : gintKamokuLLres(3) = 0
            End If
            If gintCHUDAN > 0 Then TeachTeNaMode = ModeBackup : gintSIKO = SikoBackup : Exit Function 'フリーズ防止策で、DoEventsした後で中止してあったら何もしないで。

            '2021/06/25保留
            If gintKamokuLL > 0 Then
                ' With a filter value set, u stays nonzero and the lesson is skipped unless one of
                ' its CRLT entries carries that value.
                u = gintKamokuLL
                For i = 1 To Sentaku(SS).intCRLTMAX
                    If gintKamokuLL = Sentaku(SS).CRLT(i).intL Then u = 0 : Exit For
                Next i
            Else
                u = 0
            End If
            '=================
            If gintShiteFLG = 1 Then '無視の場合
                ' Designation mode 1 skips lessons for which fSMatch returns 0, and mode 2 skips
                ' those whose gintPrnOptSen entry has FLG 0.
                If fSMatch(SS) = 0 Then u = 1 '"置けるところがある授業"を除く運用
            ElseIf gintShiteFLG = 2 Then
                If gintPrnOptSen(SS).FLG = 0 Then u = 1
            End If
            If gintCHUDAN <> 0 Then GoTo lblExit1 'フリーズ防止策で、DoEventsした後で中止してあったら何もしないで。
            If u <> 0 Then GoTo lblExit1 '2021/06/25保留
            If Sentaku(SS).CannotIn Then GoTo lblExit1
            ' Only a slot with hour option 30 or 31 and a nonzero day number is moved; any other
            ' slot falls through to lblExit1 with result 0.
            If (Sentaku(SS).intHOPT(JJ) = 30 Or Sentaku(SS).intHOPT(JJ) = 31) And Sentaku(SS).intDnum(JJ) <> 0 Then
                TeachTeNaMode = 5 '教師全て。組み合わせなのでクラスも全て
                k = 0

                ' k counts the slots that share slot JJ's intJnum, giving the run length; a
                ' two-hour run held in slots 3 and 4, both with intJnum 3, gives k = 2.
                wI = Sentaku(SS).intJnum(JJ)
                For wJ = 1 To Sentaku(SS).numMAX
                    If wI = Sentaku(SS).intJnum(wJ) Then k = k + 1
                Next
                ' BolShuffleMode is on only for the duration of the STeianGONext call.
                BolShuffleMode = True
                With stblSENTAKU
                    ' intSJ 2 marks an elective (Sentaku) proposal and 1 a basic (JUGYO) one in
                    ' the replay below; destination 0,0 leaves the target open.
                    .intSJ = 2
                    .intNum = SS
                    .intJnum = wI : .intKnum = wI
                    .intLEN = k
                    .intSDD = Sentaku(SS).intDnum(wI) : .intSHH = Sentaku(SS).intHnum(wI)
                    .intDDD = 0 : .intDHH = 0
                End With


                ' s must start at 0, because a nonzero s after the search is the only signal that
                ' a move will be replayed.
                LLL = 0 : ww = 0 : s = 0

                '正念場
                STeianGONext(stblSENTAKU, TenaARI, LLL, ww, True)
                '正念場 終わり

                BolShuffleMode = False '2021/06/30 ランダムを解除
                ' A positive LLL means a candidate exists; a one-hour run scans TenaTBL1 and a
                ' longer run scans TenaTBL2, both holding the entry count in DDx of entry 0, and
                ' the first cell that TenaARI marks 0 is taken.
                If LLL > 0 Then '授業に入る最適の時間が見つかった
                    If k = 1 Then
                        For j = 1 To TenaTBL1(0).DDx
                            D = TenaTBL1(j).DDx : H = TenaTBL1(j).HHx
                            If TenaARI.iNM(D, H) = 0 Then s = j : Exit For
                        Next
                    Else
                        For j = 1 To TenaTBL2(0).DDx
                            D = TenaTBL2(j).DDx : H = TenaTBL2(j).HHx
                            If TenaARI.iNM(D, H) = 0 Then s = j : Exit For
                        Next
                    End If
                End If
                If s > 0 Then
                    FSenDOAK2020 = 1
                    ssCnt = 0
                    ss0Cnt = 0
                    k0 = 0
                    ' ss0Cnt becomes the first level-1 entry aimed at (D, H) and k0 the entry just
                    ' before the next level-1 entry, so ss0Cnt..k0 is that proposal's chain; if no
                    ' further level-1 entry exists, k0 falls back to TeNAMAX.
                    For i = 1 To TeNAMAX
                        If TeNA(i).intLeveL = 1 Then
                            If ss0Cnt = 0 Then
                                If TeNA(i).intDDD = D And TeNA(i).intDHH = H Then
                                    ss0Cnt = i
                                End If
                            Else
                                k0 = i - 1
                                Exit For
                            End If
                        End If
                    Next i

                    waIint = 0 : iNOKCHK = 0 : iKOMACHK = 0

                    If k0 = 0 Then k0 = TeNAMAX
                    If ss0Cnt <> 0 And k0 <> 0 Then
                        ' While levels rise, each entry is cloned into stblTEIAN at its level;
                        ' with ssCnt at 0, the first entry whose level does not rise ends the
                        ' walk, so levels 1,2,3,2 keep three proposals.
                        For i = ss0Cnt To k0
                            If TeNA(i).intLeveL > waIint Then ' TeNAのレベルがあらたに上がっている場合の処理
                                waIint = TeNA(i).intLeveL
                                stblTEIAN(waIint) = TeNA(i).Clones
                            Else

                                If iKOMACHK = ssCnt Then
                                    iNOKCHK = waIint
                                    Exit For
                                Else
                                    iKOMACHK = iKOMACHK + 1
                                    waIint = TeNA(i).intLeveL
                                    stblTEIAN(waIint) = TeNA(i).Clones
                                End If
                            End If
                        Next i
                    End If

                    ' If the level never dropped, the depth is the last level reached.
                    If iNOKCHK = 0 Then iNOKCHK = waIint

                    ' Replays the kept proposals from level 1 upward: each is taken out of its
                    ' source cell if it has one, its run slots are rewritten, and then it is set
                    ' at its destination if it has one.
                    For i = 1 To iNOKCHK
                        If stblTEIAN(i).intSDD > 0 And stblTEIAN(i).intSHH > 0 Then
                            pTNum = stblTEIAN(i).intSHH
                            If stblTEIAN(i).intSJ = 1 Then
                                sJOutTujyo(stblTEIAN(i).intNum, stblTEIAN(i).intJnum, stblTEIAN(i).intLEN, stblTEIAN(i).intSDD, stblTEIAN(i).intSHH)
                            Else
                                sJOutTujyo2(stblTEIAN(i).intNum, stblTEIAN(i).intJnum, stblTEIAN(i).intLEN, stblTEIAN(i).intSDD, stblTEIAN(i).intSHH)
                            End If
                        End If
                        ' Every slot of the run gets the destination day and consecutive hours;
                        ' intJnum 3, intLEN 2, intDDD 4 and intDHH 2 give slots 3 and 4 day 4,
                        ' hours 2 and 3.
                        For wJ = stblTEIAN(i).intJnum To stblTEIAN(i).intJnum + stblTEIAN(i).intLEN - 1
                            If stblTEIAN(i).intSJ = 1 Then
                                JUGYO(stblTEIAN(i).intNum).intDnum(wJ) = stblTEIAN(i).intDDD
                                JUGYO(stblTEIAN(i).intNum).intHnum(wJ) = stblTEIAN(i).intDHH + wJ - stblTEIAN(i).intJnum
                            Else
                                Sentaku(stblTEIAN(i).intNum).intDnum(wJ) = stblTEIAN(i).intDDD
                                Sentaku(stblTEIAN(i).intNum).intHnum(wJ) = stblTEIAN(i).intDHH + wJ - stblTEIAN(i).intJnum
                            End If
                        Next

                        If stblTEIAN(i).intDDD > 0 And stblTEIAN(i).intDHH > 0 Then
                            pTNum = stblTEIAN(i).intDHH + stblTEIAN(i).intJnum - stblTEIAN(i).intKnum
                            If stblTEIAN(i).intSJ = 1 Then
                                sJSetTujyo(stblTEIAN(i).intNum, stblTEIAN(i).intJnum, stblTEIAN(i).intLEN, stblTEIAN(i).intDDD, stblTEIAN(i).intDHH, stblTEIAN(i).intKnum)
                            Else
                                sJSetTujyo2(stblTEIAN(i).intNum, stblTEIAN(i).intJnum, stblTEIAN(i).intLEN, stblTEIAN(i).intDDD, stblTEIAN(i).intDHH)
                            End If
                        End If
                    Next
                End If
            End If
lblExit1:
            ' Reached by skipped and completed attempts alike.
            gintKamokuLLres(0) = gintKamokuLLres(1) + gintKamokuLLres(2) + gintKamokuLLres(3)
            TeachTeNaMode = ModeBackup
            gintSIKO = SikoBackup
        Catch ex As Exception
            '2021/06/25 変更なしにする
            FSenDOAK2020 = 0
        End Try

    End Function


    ''' <summary>
    ''' Runs basic pass sGoFlg through fJYUDO2020 with the other arguments fixed at False and 0.1;
    ''' fSakusei reads the result as a count of pieces still unplaced.
    ''' </summary>
    Public Function fJYUGo(ByVal sGoFlg As Integer) As Integer
        Return fJYUDO2020(sGoFlg, False, 0.1) '正規にはるまでのしのぎ
    End Function

    Public Function fJYURGo(ByVal sGoFlg As Integer) As Integer
        ' Always passes 4 (the linked lessons' pass), whatever sGoFlg holds.
        Return fJYUDO2020(4, False, 0.1) '正規にはるまでのしのぎ
    End Function


    ''' <summary>
    ''' sakuseiFLG 1 only prepares the placements and returns 0, 2 stops after the electives, 3 and
    ''' 4 stop after the linked lessons, and any other value runs every stage; 4 also skips
    ''' stripping the existing pieces and adds extra elective passes.
    ''' </summary>
    Public Function fSakusei(ByVal sakuseiFLG As Integer) As Integer
        Dim kk, jj As Integer
        Dim intNNNNN As Integer
        GBolLearning = False
        Dim blnReport As Boolean
        ' Read once; when checked, the report window opens at each exit after the preparation
        ' stage.
        blnReport = (mdi2020.Instance.menuView.Checked)


        Dim bkupTM As Integer
        Dim bkupCM As Integer
        Dim bkupLM As Integer

        ' Restored at every exit; when gintSMASK is 0 they are zeroed for the run.
        bkupTM = gintTeachMASK
        bkupCM = gintClassMASK
        bkupLM = gintLessonMASK

        '2011/09/17ここから
        If gintSMASK = 0 Then
            gintTeachMASK = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            gintMASK.iNM(0, 0) = 0
        End If
        '2011/09/17ここまで

        gintKamokuLL = 0
        iCHUDAN = 3

        Dim o As Integer
        o = 1
        Dim w As Integer
        Dim s As Integer

        jj = 1
        w = 1
        If sakuseiFLG = 1 Then

            ' This mode takes the limit from gintSEIGEN, which defaults to 300 when not positive;
            ' other modes show the frmCName dialog first, and a gintLIMIT of 0 afterwards returns
            ' -1.
            If gintSEIGEN <= 0 Then gintSEIGEN = 300
            gintLIMIT = gintSEIGEN
            gintUpdateFlg = 1 '時間割作成中
        Else
            frmCName.Instance.ShowDialog(mdi2020.Instance)
        End If
        If gintLIMIT = 0 Then
            fSakusei = -1
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
            gintTeachMASK = bkupTM
            gintClassMASK = bkupCM
            gintLessonMASK = bkupLM
            Exit Function
        End If

        gintTeianCNT2 = 0 'あたらしいアルゴリズムの 提案数カウンター。最終は、最長手数
        wkTeianCNT = 0
        gintDAME = 1
        gintCHUDAN = 0
        mdi2020.Instance.MainMenu1.Enabled = False ' メニューの編集の一部の機能を凍結

        frmMsg.Instance.Show()
        fmLOG.Instance.Show() '詳細窓をアクテイブにする
        fmLOG.Instance.WindowState = FormWindowState.Normal '動作部分が動く時に緑字を必ず表示するため
        fmLOG.Instance.Top = frmMsg.Instance.Height + 100
        frmMsg.Instance.Text = "時間割作成"
        fmLOG.Instance.Text = "時間割作成処理のログ"
        frmMsg.Instance.lblMessage.Text = "時間割の作成を始めました（準備中）"
        fmLOG.Instance.Text1.Text = "時間割の作成を始めました" & vbCrLf
        frmMsg.Instance.comCHUDAN.Visible = True

        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()

        frmMsg.Instance.lblMessage.Text = "授業のチェックと評価をしています"
        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業のチェックと評価をしています" & vbCrLf
        ' A check result of 2, or a stop request during the check, returns -2 before the pieces
        ' are stripped.
        If fChkSRT(True) = 2 Or gintCHUDAN > 0 Then '2011/11/04
            fSakusei = -2
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            gintCHUDAN = 0
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)

            gintTeachMASK = bkupTM
            gintClassMASK = bkupCM
            gintLessonMASK = bkupLM

            Exit Function
        End If
        '2016/11/18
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

        '仮置き処理をクリアする 2011/01/16
        Call komaCHK.sAllFlgSET(&H15, "")

        '第０段階 授業をすべて下ろし仮置き処理をしている
        If sakuseiFLG <> 4 Then
            frmMsg.Instance.lblMessage.Text = "駒を外して駒入れの準備をしています"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "駒を外して駒入れの準備をしています" & vbCrLf
            Call sJSoutALL()
        End If

        '2005/11/04
        Call StackClear()
        Call sJSSETALL(False)

        If sakuseiFLG = 1 Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            gintCHUDAN = 0
            fSakusei = 0
            If blnReport Then
                frmAutoReport.Instance.Show()
            End If
            TeNaDIM = 0

            ' TeNA is erased and TeNaDIM zeroed at each exit after preparation, so no proposal
            ' chain carries into a later run.
            Erase TeNA
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)

            gintTeachMASK = bkupTM
            gintClassMASK = bkupCM
            gintLessonMASK = bkupLM
            Exit Function
        End If

        ' Error counts are drawn and logged but do not stop the run.
        If errJUGYO > 0 Or errSJUGYO > 0 Then '2006/01/25 あたらしいエラー
            Call ClsP(frmMsg.Instance.picBox)
            Using gPic As Graphics = Graphics.FromImage(frmMsg.Instance.picBox.Image)
                Call PSTRMaker(0, 0, frmMsg.Instance.picBox.Font, frmMsg.Instance.picBox.ForeColor, gPic, "基本授業エラー：" & errJUGYO & " 件、選択授業エラー" & errSJUGYO & " 件")
            End Using
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "基本授業エラー：" & errJUGYO & " 件、選択授業エラー" & errSJUGYO & " 件" & vbCrLf
        End If
        If gintCHUDAN > 0 Then
            fSakusei = -3
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()

            gintCHUDAN = 0
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)

            gintTeachMASK = bkupTM
            gintClassMASK = bkupCM
            gintLessonMASK = bkupLM

            Exit Function
        End If


        ' gintLIMIT is reset from gintSEIGEN, and Timer2 (1 s) and Timer1 (2 s) start; at the end,
        ' a disabled Timer2 is read as the time limit having expired.
        Call komaCHK.fiLCCheck()
        Call komaCHK.fiLTCCheck()
        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000
        gintLIMIT = gintSEIGEN
        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True '2004/12/07
        frmMsg.Instance.picBox.Visible = True

        If gintCHUDAN = 0 Then
            frmMsg.Instance.lblMessage.Text = "選択授業の駒入れ中です"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "選択授業の駒入れ中です" & vbCrLf
        End If

        jj = 0
        ' intNNNNN saves gintSIKO, which is held at 2 for the first elective pass only.
        intNNNNN = gintSIKO
        gintSIKO = 2
        jj = fSenDO2020(0, False, 0.1) '作成の時は10%でしのぐ
        fSenDO(0)
        gintSIKO = intNNNNN

        ' Passes 2, 1 and 2 run in turn while elective pieces remain, stopping on a zero result or
        ' a stop request.
        If fSenDO2020(0, False, 0.1) > 0 Then
            iCHUDAN = 2
            If fSenDO2020(2, False, 0.1) > 0 And gintCHUDAN = 0 Then
                jj = fSenDO2020(1, False, 0.1)
                If jj > 0 Then
                    jj = fSenDO2020(2, False, 0.1)
                    fSenDO(2)
                End If
            End If
        End If
        '新しい終了条件 2006/07/23

        If jj > 0 Then

            ' kk is set to differ from the reset jj so the loop runs at least once; it ends when a
            ' pass leaves the count unchanged, so the counts 5, 3, 3 stop after the third round.
            kk = jj + 1
            gintGOGOflg = 1

            jj = 0
            Do While Not jj = kk And gintCHUDAN = 0


                kk = jj
                jj = fSenDO2020(2, False, 0.1)
                fSenDO(3)
                ' While pieces remain and the saved value is above 4, kk is raised and intNNNNN
                ' falls by one, which usually forces another round; a saved 7 allows three such
                ' rounds.
                If sakuseiFLG = 4 Then
                    fSenDO(1)
                    jj = fSenDO2020(1, False, 0.1)
                    If jj > 0 And intNNNNN > 4 Then
                        kk = kk + intNNNNN
                        intNNNNN = intNNNNN - 1
                    End If

                End If
            Loop
            jj = fSenDO2020(0, False, 0.1)
            gintGOGOflg = 0
        End If

        If jj > 0 Then
            frmMsg.Instance.lblMessage.Text = "選択授業に残り駒があります"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "選択授業に残り駒が、" & jj & "駒あります" & vbCrLf
        End If

        If sakuseiFLG = 2 Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            gintCHUDAN = 0
            fSakusei = jj
            If blnReport Then
                frmAutoReport.Instance.Show()
            End If
            TeNaDIM = 0
            Erase TeNA
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
            gintTeachMASK = bkupTM
            gintClassMASK = bkupCM
            gintLessonMASK = bkupLM
            Exit Function
        End If

        If gintCHUDAN = 0 Then
            frmMsg.Instance.lblMessage.Text = "基本授業(連駒）の駒入れ中です"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "基本授業(連駒）の駒入れ中です" & vbCrLf
        End If

        ' Linked lessons get one pass under gintSIKO 3 and then passes at the restored value, with
        ' w holding the remainder.
        intNNNNN = gintSIKO
        gintSIKO = 3
        w = fJYURGo(0) '作成の時は10%でしのぐ
        gintSIKO = intNNNNN
        w = fJYURGo(0) '作成の時は10%でしのぐ
        w = fJYURGo(2)

        ' A limit below 5 alternates elective and linked passes until both report zero or a stop
        ' is requested; every later return replaces the -5 set here.
        If gintSEIGEN < 5 Then
            fSakusei = -5
            Do While (jj <> 0 Or w <> 0) And gintCHUDAN = 0
                jj = fSenDO2020(0, False, 0.1)
                w = fJYURGo(0)
            Loop
        End If
        If jj > 0 Then
            gintGOGOflg = 1
            jj = fSenDO2020(0, False, 0.1)
            gintGOGOflg = 0
        End If
        If w > 0 Then
            w = fJYURGo(0)
        End If
        If w > 0 Then
            frmMsg.Instance.lblMessage.Text = "基本授業(連駒）に残り駒があります"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "基本授業(連駒）に残り駒が、" & w & "駒あります" & vbCrLf
        End If
        ' Modes 3 and 4 return the elective and linked remainders added together.
        If sakuseiFLG = 3 Or sakuseiFLG = 4 Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            gintCHUDAN = 0
            fSakusei = jj + w
            If blnReport Then
                frmAutoReport.Instance.Show()
            End If
            TeNaDIM = 0
            Erase TeNA
            gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)
            gintTeachMASK = bkupTM
            gintClassMASK = bkupCM
            gintLessonMASK = bkupLM
            Exit Function
        End If

        If gintCHUDAN = 0 Then
            frmMsg.Instance.lblMessage.Text = "基本授業の駒入れ中です"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "基本授業の駒入れ中です" & vbCrLf
        End If

        ' A pass 2 under gintSIKO 4 follows if more than 10 remain, and one under 6 if more than 6
        ' still remain; 12 then 8 runs both, while 12 then 5 runs only the first.
        intNNNNN = gintSIKO
        gintSIKO = 3
        o = fJYUGo(0) '作成の時は10%でしのぐ

        Call sJSSETALL(False)

        If o > 10 Then
            gintSIKO = 4
            o = fJYUGo(2) '作成の時は10%でしのぐ
        End If


        If o > 6 Then
            gintSIKO = 6

            o = fJYUGo(2) '作成の時は10%でしのぐ

        End If
        gintSIKO = intNNNNN
        Call sJSSETALL(False)
        fJYUDO(0)
        ' Passes 1 and 2 run only while pieces remain, no stop is requested and gintLIMIT exceeds
        ' 60.
        If fJYUGo(0) > 0 And gintCHUDAN = 0 Then
            frmMsg.Instance.lblMessage.Text = "基本授業の駒入れ中です"
            If fJYUGo(1) > 0 And gintCHUDAN = 0 And gintLIMIT > 60 Then
                frmMsg.Instance.lblMessage.Text = "基本授業の駒入れ中です"
                fJYUDO(3)
                o = fJYUGo(2)
            End If
        End If
        ' o keeps the earlier remainder, which decides the last basic pass and the return code.
        If o > 0 Then
            gintGOGOflg = 1
            jj = fJYUGo(0)
            gintGOGOflg = 0
        End If

        If gintCHUDAN = 0 Then
            frmMsg.Instance.lblMessage.Text = "駒の再評価と残り駒の再試行を繰り返しています"
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "駒の再評価と残り駒の再試行を繰り返しています" & vbCrLf
        End If

        '基本授業および残り駒がすべて終了するか、候補がなくなるまで繰り返す。
        jj = fSenDO(3)
        ' Repeats until the elective and basic remainders and NOKORI(0).intNum are all 0, which
        ' sets s, or until a stop is requested.
        Do While gintCHUDAN = 0 And s = 0
            jj = fSenDO(3)
            intNNNNN = gintSIKO
            gintSIKO = 4
            o = fJYUGo(0)
            ' Each True counts as -1, so a saved 5 gives 4, 9 gives 6 and 20 gives 8.
            gintSIKO = 4 - (intNNNNN > 6) - (intNNNNN > 8) - (intNNNNN > 10) - (intNNNNN > 16)
            w = fJYUDO(2)
            gintSIKO = intNNNNN
            If w > 0 Then w = fJYUDO(2)
            If jj = 0 And w = 0 And NOKORI(0).intNum = 0 Then s = 1

        Loop

        If jj > 0 Then jj = fSenDO2020(0, False, 0.1)

        If w > 0 Then
            jj = fJYURGo(0)

        End If


        If o > 0 Then
            o = fJYUGo(0)
        End If
        If frmMsg.Instance.Timer2.Enabled = False Then
            gTimeUp = 1
        Else
            gTimeUp = 0
        End If

        frmMsg.Instance.Timer2.Enabled = False ' は早いうちに止める
        frmMsg.Instance.Close()
        ' The return starts as the module-level remaining count gintNOKORI.
        fSakusei = gintNOKORI
        If gintNOKORI > 0 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "残り駒が、" & gintNOKORI & "駒あります" & vbCrLf

        End If

        '最終戻り値編集
        If gTimeUp = 0 And o = 0 Or fSakusei = 0 Then
            fSakusei = 0
        ElseIf gTimeUp = 0 Then
            fSakusei = -1
        ElseIf gintCHUDAN > 0 Then
        End If
        gintCHUDAN = 0


        gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)

        '2013/04/09追加
        gintTeachMASK = bkupTM
        gintClassMASK = bkupCM
        gintLessonMASK = bkupLM
        '2013/04/09追加終わり
        If blnReport Then
            frmAutoReport.Instance.Show()
        End If

        TeNaDIM = 0
        Erase TeNA

    End Function

    ''' <summary>
    ''' Runs only the checks, with gintCheckCHK at 1 while they run; because no result is assigned,
    ''' it returns 0.
    ''' </summary>
    Public Function fCheckSJ() As Integer
        Dim blnReport As Boolean
        Dim intOK As Integer

        blnReport = (mdi2020.Instance.menuView.Checked)

        gintCheckCHK = 1


        frmMsg.Instance.Show()

        fmLOG.Instance.Show() '詳細窓をアクテイブにする

        fmLOG.Instance.WindowState = FormWindowState.Normal '動作部分が動く時に緑字を必ず表示するため

        fmLOG.Instance.Top = frmMsg.Instance.Height + 100
        frmMsg.Instance.Text = "授業のチェック"
        fmLOG.Instance.Text = "授業のチェックメッセージ"
        frmMsg.Instance.lblMessage.Text = "登録済み授業のチェックを始めました"
        fmLOG.Instance.Text1.Text = "登録済み授業のチェックを始めました" & vbCrLf
        frmMsg.Instance.comCHUDAN.Visible = True

        fmLOG.Instance.BringToFront()
        frmMsg.Instance.BringToFront()


        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業のチェックをしています" & vbCrLf

        ' A result of 99 closes the window at once; otherwise fChkART runs again, and the detailed
        ' fiLCCheck and fiLTCCheck follow.
        intOK = fChkART()
        If intOK = 99 Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
        Else
            If fChkART() = 0 Then
                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "登録済み授業が多すぎるクラスや先生は見つかりませんでした" & vbCrLf &
                    "引き続き詳細なチェックを行います" & vbCrLf
            End If

            Call komaCHK.fiLCCheck()
            Call komaCHK.fiLTCCheck()

            gintCheckCHK = 0

            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業のチェックを終了しました" & vbCrLf
            ' Here time-up comes from Timer2.Interval being 0, not from the enabled state that
            ' fSakusei reads.
            If frmMsg.Instance.Timer2.Interval = 0 Then
                gTimeUp = 1
            Else
                gTimeUp = 0
            End If
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
        End If
    End Function
End Module

' Button handlers for the timetable grid form: two long batch runs, plus view and undo commands.
' Command12 walks every class, day and hour cell, retries entries flagged by fWatchJ or fWatchS,
' and compares fAKCNT counts taken before and after. Command4 runs the fSenDO and fJYUDO passes
' and reports gintNOKORI. Both disable the main menu, show progress in frmMsg with its cancel
' button, start timers, and clear gintCHUDAN and gintDAME when done. Every KeyPress handler here
' turns Esc into a cancel request (gintCHUDAN = 1) while gintDAME is 1. The view buttons change
' XMAX, Xstart and Hiritu, save BSFLG and iYOKOFLG with SaveSetting, then re-run
' frmTenall2_Resize.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Retries each flagged entry in place: sJOutTujyo runs, fJyuDOAK2020 or fSenDOAK2020 is tried,
    ''' and only a 0 result is followed by the matching set call at the same day and hour. ii2
    ''' counts flagged cells whether or not the retry runs, so a cancel still lets the walk finish
    ''' and the closing message appear.
    ''' </summary>
    Private Sub Command12_Click(eventSender As Object, eventArgs As EventArgs) Handles Command12.Click
        Dim iRet As Integer
        Dim iAK As Integer, iKR As Integer
        ' The main menu stays disabled until the end of this method, where it is re-enabled and
        ' subEnabledAll(True) is called.
        mdi2020.Instance.MainMenu1.Enabled = False
        subSaveAuto()
        frmMsg.Instance.Show()
        frmMsg.Instance.Enabled = True
        With frmMsg.Instance
            .Text = "時間割作成（赤駒の自動振替）"
            .LblMessage.Text = "赤駒の処理（準備中）"
            .comCHUDAN.Visible = True
        End With
        ' The counters and update flag are bumped, and sItteS(0) and sItteJ(0) are called, before
        ' anything is moved, in the same order Command4 uses.
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        sItteS(0)
        sItteJ(0)
        ' A settings error does not stop the run. It only sets gintCHUDAN to 1, so below every
        ' flagged cell is counted but skipped, and the result message still appears.
        If fChkSRT(True) = 2 Or gintCHUDAN > 0 Then
            gintCHUDAN = 1
            MsgBox("授業の設定にエラーがあります", MsgBoxStyle.OkOnly, "赤駒処理")
        End If
        TenaTBLMake()
        ' Each selection array grows to one slot past its count and keeps its contents. Indices 0
        ' through count + 1 are then valid; with gintClass = 8, gintSELClass ends at index 9.
        ReDim Preserve gintSELClass(gintClass + 1)
        ReDim Preserve gintSELRoom(gintRoom + 1)
        ReDim Preserve gintSELLesson(gintLesson + 1)
        ReDim Preserve gintSELTeach(gintTeach + 1)
        sJSSETALL(1)
        ' iRet holds the starting count that the closing message compares against.
        iRet = fAKCNT(iAK, iKR)
        frmMsg.Instance.Timer4.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000
        ' gintLIMIT defaults to 600 and is replaced by gintTryLIMIT only when that is 5 or more.
        ' The loop skips retries once gintLIMIT is not above 0.
        gintLIMIT = 600
        If gintTryLIMIT >= 5 Then gintLIMIT = gintTryLIMIT
        frmMsg.Instance.Timer4.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True
        frmMsg.Instance.picBox.Visible = True
        Timer1.Enabled = True
        frmMsg.Instance.LblMessage.Text = "赤駒の自動振替の試行中です。" _
             & vbCr & "処理開始時の赤駒数＝" + CStr(iRet)
        gintKamokuLL = 0
        Dim ii2 As Integer
        Dim i As Integer, C As Integer, J As Integer, cRet As Integer, L As Integer
        Dim iOptNo As Integer
        ii2 = 0
        ' Every class, day and hour is visited. gintAkCCnt is set to the class being scanned
        ' before its cells are read.
        For C = 1 To gintClass
            gintAkCCnt = C
            For J = 1 To gintDay
                For L = 1 To gintHour
                    iOptNo = Class_Renamed(C).iOPT.iNM(J, L)
                    ' Only cells whose class option code is 1, 9 or 57 and whose intHOPT slot 1 is
                    ' positive are considered. iOptNo is then reused for that slot's own code.
                    If iOptNo = 1 Or iOptNo = 9 Or iOptNo = 57 Then
                        If InClass2020(C).DDHH(J)(L).intHOPT(1) > 0 Then
                            Dim DGO As tblTEIAN
                            Dim DAK As tblHYOUKA
                            iOptNo = InClass2020(C).DDHH(J)(L).intHOPT(1)
                            ' DGO describes the slot-1 entry at this cell. intLEN starts at 0
                            ' before DGO is passed to sTeiLenSet.
                            DGO.intDDD = J
                            DGO.intDHH = L
                            DGO.intJnum = InClass2020(C).DDHH(J)(L).intJnum(1)
                            DGO.intKnum = InClass2020(C).DDHH(J)(L).intKnum(1)
                            DGO.intNum = InClass2020(C).DDHH(J)(L).intNum(1)
                            DGO.intLEN = 0
                            ' Only entries whose intJnum equals intKnum and whose intNum is
                            ' positive are retried; the rest fall through to KAISYA untouched.
                            If DGO.intJnum = DGO.intKnum AndAlso iOptNo > 0 AndAlso DGO.intNum > 0 Then
                                ' Codes 10 and 11 take the JUGYO path (iSJ = 1) and codes 30 and
                                ' 31 the Sentaku path (iSJ = 2). Any other code jumps to KAISYA
                                ' and is left alone.
                                If iOptNo = 10 Or iOptNo = 11 Then
                                    ' The shared iSJ, iSS, iJJ, iCC, iRR_Renamed, iLL and iTT
                                    ' variables are filled from JUGYO(iJJ).CRLT(0) before
                                    ' sTeiLenSet and fWatchJ are called.
                                    iSJ = 1
                                    iSS = 0
                                    iJJ = InClass2020(C).DDHH(J)(L).intNum(1)
                                    iCC = JUGYO(iJJ).CRLT(0).intC
                                    iRR_Renamed = JUGYO(iJJ).CRLT(0).intR
                                    iLL = JUGYO(iJJ).CRLT(0).intL
                                    iTT = JUGYO(iJJ).CRLT(0).intT
                                    DGO.intSJ = iSJ
                                    sTeiLenSet(DGO)
                                    cRet = fWatchJ(DGO, DAK)
                                    ' A StatFLG of 7 or more marks the entry for retry. It is
                                    ' counted even when gintCHUDAN is 1 or gintLIMIT has run out;
                                    ' only the out, retry and set steps are skipped.
                                    If DAK.StatFLG >= 7 Then
                                        ii2 = ii2 + 1
                                        If gintCHUDAN <> 1 AndAlso gintLIMIT > 0 Then
                                            If DGO.intDDD > 0 And DGO.intDHH > 0 Then
                                                If iSJ = 1 Then
                                                    sJOutTujyo(DGO.intNum, DGO.intJnum, DGO.intLEN, J, L)
                                                End If
                                            End If
                                            cRet = fJyuDOAK2020(1, DGO.intNum, DGO.intJnum)
                                            If cRet = 0 Then
                                                sJSetTujyo(DGO.intNum, DGO.intJnum, DGO.intLEN, J, L, DGO.intKnum)
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The empty If branch lets codes 30 and 31 continue, while
                                    ' every other code jumps past the Sentaku handling.
                                    If iOptNo = 30 Or iOptNo = 31 Then
                                    Else
                                        GoTo KAISYA
                                    End If
                                    iSJ = 2
                                    iJJ = 0
                                    iSS = InClass2020(C).DDHH(J)(L).intNum(1)
                                    ' Finds the first CRLT entry for this class whose jFlg has "○"
                                    ' at the character position given by slot 1's intKnum; for
                                    ' intKnum = 3, the third character is tested. That entry's C,
                                    ' R, L and T values fill the shared variables below.
                                    For i = 1 To Sentaku(iSS).intCRLTMAX
                                        If C = Sentaku(iSS).CRLT(i).intC And Mid(Sentaku(iSS).CRLT(i).jFlg, InClass2020(C).DDHH(J)(L).intKnum(1), 1) = "○" Then
                                            Exit For
                                        End If
                                    Next
                                    iCC = Sentaku(iSS).CRLT(i).intC
                                    iRR_Renamed = Sentaku(iSS).CRLT(i).intR
                                    iLL = Sentaku(iSS).CRLT(i).intL
                                    iTT = Sentaku(iSS).CRLT(i).intT
                                    DGO.intSJ = 2
                                    sTeiLenSet(DGO)
                                    cRet = fWatchS(DGO, DAK)
                                    ' This follows the same rule as the JUGYO path. StatFLG 7 or
                                    ' more is counted, and only when not cancelled and gintLIMIT
                                    ' is positive does the code run sJOutTujyo2, try fSenDOAK2020,
                                    ' and call sJSetTujyo2 on a 0 result.
                                    If DAK.StatFLG >= 7 Then
                                        ii2 = ii2 + 1
                                        If gintCHUDAN <> 1 AndAlso gintLIMIT > 0 Then
                                            If DGO.intDDD > 0 And DGO.intDHH > 0 Then
                                                sJOutTujyo2(DGO.intNum, DGO.intJnum, DGO.intLEN, J, L)
                                            End If
                                            cRet = fSenDOAK2020(1, DGO.intNum, DGO.intJnum)
                                            If cRet = 0 Then
                                                sJSetTujyo2(DGO.intNum, DGO.intJnum, DGO.intLEN, J, L)
                                            End If
                                        End If
                                    End If
                                End If
KAISYA:
                            End If
                        End If
                    End If
                Next L
            Next J
        Next C
LOOPSTOP:
        ' sJSSETALL(1) runs again before the recount. SS then reports either an unchanged count or
        ' the change; for example, 12 then 9 gives a message that the count went from 12 to 9.
        sJSSETALL(1)
        Dim iRet2 As Integer
        iRet2 = fAKCNT(iAK, iKR)
        Dim SS As String
        If iRet2 = iRet Then
            SS = "赤駒の数は変わりませんでした（" + CStr(iRet2) + "駒）"
        Else
            SS = "赤駒は" + CStr(iRet) + "駒から" + CStr(iRet2) + "駒になりました"
        End If
        GC.Collect()
        ' Timer4 being off here is read as a time-out. Otherwise, ii2 = 0 with a starting count of
        ' 0 reports that nothing was found, and anything else reports one full pass with the
        ' counts. Each branch closes frmMsg before its message box.
        If Not frmMsg.Instance.Timer4.Enabled Then
            frmMsg.Instance.Timer4.Enabled = False
            frmMsg.Instance.Close()
            MsgBox("タイムオーバーで、処理を中断しました" + vbCr + SS, MsgBoxStyle.OkOnly, "赤駒自動振替")
        Else
            If ii2 = 0 And iRet = 0 Then
                frmMsg.Instance.Timer4.Enabled = False
                frmMsg.Instance.Timer4.Enabled = False
                frmMsg.Instance.Close()
                MsgBox("対象の赤駒がありませんでした", MsgBoxStyle.OkOnly, "赤駒自動振替")
            Else
                frmMsg.Instance.Timer4.Enabled = False
                frmMsg.Instance.Timer4.Enabled = False
                frmMsg.Instance.Close()
                MsgBox("赤駒自動振替を一巡しました" + vbCr + SS, MsgBoxStyle.OkOnly, "赤駒自動振替")
            End If
        End If
        ' The cancel and busy flags, Timer1 and TimerP are reset so later Esc presses and buttons
        ' act normally. The form is then re-enabled and everything is repainted.
        gintCHUDAN = 0
        gintDAME = 0
        Timer1.Enabled = False
        TimerP = False
        Me.Enabled = True
        mdi2020.Instance.MainMenu1.Enabled = True
        Call subEnabledAll(True)
        sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Index comes from the clicked button's Tag. Index 1 lowers XMAX by one, but once Xdiff/Ydiff
    ''' exceeds 20 it disables itself instead. Index 0 raises XMAX by one and disables itself once
    ''' XMAX reaches Narabi. Pressing either button re-enables the other.
    ''' </summary>
    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles _Command2_1.Click, _Command2_0.Click
        Dim Index As Integer = eventSender.Tag
        ' SSS is a static re-entry guard held across the frmTenall2_Resize calls, so a click
        ' arriving while the layout is rebuilt is ignored.
        Static SSS As Boolean

        If SSS = True Then Exit Sub
        SSS = True

        ' Any zoom step leaves the whole-grid view. BSFLG and iYOKOFLG are cleared and saved under
        ' "SIZE" plus sAA in the belneDexT settings.
        BSFLG = False
        iYOKOFLG = 0
        Call SaveSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", iYOKOFLG)
        Call SaveSetting("belneDexT", "SIZE" & sAA, "BSFLG", BSFLG)

        Dim iYOKOH As Integer
        Dim YMAX As Integer
        iYOKOH = Ydiff

        YMAX = XMAX         '授業の場合、科目数か教員数か組数によるのでXMAXを使う。

        Select Case Index
            Case 1
                If Not _Command2_0.Enabled Then _Command2_0.Enabled = True
                If Xdiff / Ydiff > 20 Then     '縦横は20の
                    _Command2_1.Enabled = False
                Else
                    If XMAX > 0 Then XMAX -= 1
                End If
            Case 0
                If Not _Command2_1.Enabled Then _Command2_1.Enabled = True
                If Not XMAX < Narabi Then
                    XMAX = Narabi
                    _Command2_0.Enabled = False
                Else
                    XMAX += 1
                    ' If the widened window would run past column Narabi, Xstart is pulled back so
                    ' the window ends on that column. For example, Narabi 30, XMAX 10 and Xstart
                    ' 25 give Xstart 21, showing 21 to 30, and Hbar.Value follows Xstart.
                    If Xstart + XMAX > Narabi AndAlso XMAX <= Narabi Then
                        Call frmTenall2_Resize(Me, New System.EventArgs())
                        Xstart = Narabi - XMAX + 1
                        Hbar.Value = Xstart
                    End If
                End If
        End Select
        Call frmTenall2_Resize(Me, New System.EventArgs())
        SSS = False
    End Sub
    ''' <summary>
    ''' Clears TeDDS.sCC and TeDDS.sTT and pumps pending messages. Command3_DragDrop,
    ''' Command5_DragDrop and Form_DragDrop do the same.
    ''' </summary>
    Private Sub Command2_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

        TeDDS.sCC = 0
        TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Esc (code 27) while gintDAME is 1 sets gintCHUDAN to 1, the value the batch loops test
    ''' before retrying. A key code of 0 is marked handled, and the other KeyPress handlers here
    ''' repeat this rule.
    ''' </summary>
    Private Sub Command2_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Shows frmOption in front without changing this form's state.
    ''' </summary>
    Private Sub Command3_Click(eventSender As Object, eventArgs As EventArgs) Handles Command3.Click
        frmOption.Instance.Show()
        frmOption.Instance.BringToFront()

    End Sub
    Private Sub Command3_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

        TeDDS.sCC = 0
        TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub Command3_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command3.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs the remaining-piece pass. TimerP is set before the gintDAME check, and a run already in
    ''' progress makes the click return. Otherwise gintDAME = 1 marks the form busy, which also arms
    ''' Esc cancellation, and frmMsg uses Timer2 as its clock.
    ''' </summary>
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        TimerP = True
        If gintDAME > 0 Then Exit Sub

        Dim sKeep As Boolean, sSEL As Boolean, sREP As Boolean

        ' Only sKeep is used later: if the View menu was checked, frmAutoReport is shown again at
        ' the end.
        sKeep = mdi2020.Instance.menuView.Checked     'MDIの表示メニューのチェック状態保存
        sSEL = mdi2020.Instance.menuNOKORIKOMA.Checked
        sREP = mdi2020.Instance.menuITIRAN.Checked

        Call subUNLoadWithoutME(Me.Name)
        Call subEnabledAll(0)
        gintDAME = 1
        gintCHUDAN = 0
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        sItteS(0)
        sItteJ(0)
        mdi2020.Instance.MainMenu1.Enabled = False
        frmMsg.Instance.Show()
        System.Windows.Forms.Application.DoEvents()
        frmMsg.Instance.Enabled = True
        With frmMsg.Instance
            .Text = "残り駒処理"
            .LblMessage.Text = "残り駒の処理（準備中）"
            .comCHUDAN.Visible = True
        End With
        ' As in Command12, a settings error only sets gintCHUDAN to 1, and the passes below still
        ' run.
        If fChkSRT(True) = 2 Or gintCHUDAN > 0 Then
            gintCHUDAN = 1
            MsgBox("授業の設定にエラーがあります", MsgBoxStyle.OkOnly, "残り駒処理")
        End If
        TenaTBLMake()
        ReDimIN()
        ReDim Preserve gintSELClass(gintClass + 1)
        ReDim Preserve gintSELRoom(gintRoom + 1)
        ReDim Preserve gintSELLesson(gintLesson + 1)
        ReDim Preserve gintSELTeach(gintTeach + 1)
        ' sJSSETALL is called with 0 here, where Command12 passes 1.
        sJSSETALL(0)
        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000
        gintLIMIT = 600
        If gintTryLIMIT >= 5 Then gintLIMIT = gintTryLIMIT
        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True
        frmMsg.Instance.picBox.Visible = True
        Timer1.Enabled = True
        ' With gintNOKORI at 0, gintCHUDAN is set to 10. That value later selects the "no
        ' remaining pieces" message instead of the pass summary.
        If gintNOKORI = 0 Then
            frmMsg.Instance.LblMessage.Text = "残り駒がありません。駒入れを終了します"
            gintCHUDAN = 10
        Else
            frmMsg.Instance.LblMessage.Text = "駒の再評価と残り駒の再試行中です"
        End If

        gintKamokuLL = 0
        Dim iRet As Integer, cRet As Integer, J As Integer
        iRet = 0
        cRet = 0
        J = 0
        ' fSenDO(1) and fJYUDO(2) run first. Each runs once more with argument 2 only if its first
        ' result was above 0 and gintLIMIT is still above 100; for example, iRet 3 with gintLIMIT
        ' 600 triggers fSenDO(2).
        fSenDO2020(0, 0, 0.1)
        iRet = fSenDO(1)
        fJYUGo(0)
        cRet = fJYUDO(2)
        If iRet > 0 And gintLIMIT > 100 Then
            iRet = fSenDO(2)
        End If
        If cRet > 0 And gintLIMIT > 100 Then
            cRet = fJYUDO(2)
        End If
        If iRet = 0 And cRet = 0 And gintNOKORI = 0 Then
            J = 1
        End If
        Call subEnabledAll(1)
        sJSSETALL(0)
        TimerP = False
        sfrmPaintALL()

        ' Timer2 being off is read as a time-out. Otherwise gintCHUDAN = 10 selects the empty
        ' message, and the summary shows gintNOKORI as left after the passes.
        If Not frmMsg.Instance.Timer2.Enabled Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            MsgBox("タイムオーバーで、処理を中断しました", MsgBoxStyle.OkOnly, "残り駒処理")
        Else
            If gintCHUDAN = 10 Then
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Close()
                MsgBox("残り駒がありませんでした", MsgBoxStyle.OkOnly, "残り駒処理")
            Else
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Close()
                MsgBox("残り駒処理を一巡しました（残り駒　" & gintNOKORI & "）", MsgBoxStyle.OkOnly, "残り駒処理")
            End If
        End If
        gintDAME = 0
        gintCHUDAN = 0
        If sKeep = True Then
            frmAutoReport.Instance.Show()
        End If
        ' TeNaDIM is zeroed and TeNA released after every completed run.
        TeNaDIM = 0
        TeNA = Nothing
        Exit Sub

    End Sub
    Private Sub Command4_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command4.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Command5_Click(eventSender As Object, eventArgs As EventArgs) Handles Command5.Click
        frmMark.Instance.Show()
        frmMark.Instance.BringToFront()
    End Sub
    Private Sub Command5_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

        TeDDS.sCC = 0
        TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub Command5_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command5.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The static Flg ignores a second click while sItteModosi runs, and gintDAME blocks it during
    ''' a batch pass. Command8 applies the same guards to sItteModosiUndo.
    ''' </summary>
    Private Sub Command6_Click(eventSender As Object, eventArgs As EventArgs) Handles Command6.Click
        Static Flg As Boolean
        If Flg = True Then Exit Sub
        If gintDAME > 0 Then Exit Sub

        Flg = True
        sItteModosi()     '一色手戻し
        Flg = False

    End Sub
    Private Sub Command6_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command6.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Toggles between the normal and whole-grid views. The button text names the view the next
    ''' click switches to, and BSFLG records which view is showing.
    ''' </summary>
    Private Sub Command7_Click(eventSender As Object, eventArgs As EventArgs) Handles Command7.Click
        Static Flg As Boolean
        If Flg = True Then Exit Sub
        Flg = True
        YMAX = Slider1.Maximum
        Slider1.Value = Slider1.Minimum
        If BSFLG = True Then
            iYOKOFLG = 0
            ' In VB, True is -1, so the factor is 0 for zero or one day, 1 for two days and 2 for
            ' three or more. With gintHour 6 and gintDay 5, XMAX becomes 12.
            XMAX = gintHour * (-(gintDay > 0) * -(gintDay > 1) - (gintDay > 2))
            Hiritu = 8
            Command7.Text = "全体表示"
            BSFLG = False
        Else
            Xstart = 1
            Ystart = 1
            Vbar.Value = Vbar.Minimum
            Hbar.Value = 1
            iYOKOFLG = 1
            ' The row count follows the selected option button: teachers, classes, or vRoomNo(0,
            ' 0).
            If _Option1_0.Checked = True Then
                YMAX = gintTeach
            ElseIf _Option1_1.Checked = True Then
                YMAX = gintClass
            ElseIf _Option1_2.Checked = True Then
                YMAX = vRoomNo(0, 0)
            End If
            XMAX = Narabi
            ' Hiritu comes from the current cell aspect; for example, Xdiff 20 and Ydiff 25 give
            ' 4.
            Hiritu = Xdiff / Ydiff * 5
            Command7.Text = "部分表示"
            BSFLG = True
        End If
        Call SaveSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", iYOKOFLG)
        Call SaveSetting("belneDexT", "SIZE" & sAA, "BSFLG", BSFLG)

        Call frmTenall2_Resize(Me, New System.EventArgs())
        Flg = False
    End Sub
    Private Sub Command7_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command7.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click

        Static Flg As Boolean
        If Flg = True Then Exit Sub

        If gintDAME > 0 Then Exit Sub
        Flg = True
        sItteModosiUndo()
        Flg = False

    End Sub
    Private Sub Command8_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Command8.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Shows every column from the first with square cells and fits the number of rows to the
    ''' window height.
    ''' </summary>
    Private Sub Command9_Click(eventSender As Object, eventArgs As EventArgs) Handles Command9.Click
        Static Flg As Boolean
        If Flg = True Then Exit Sub
        Flg = True
        Xstart = 1
        Hbar.Value = 1
        iYOKOFLG = 1
        Command7.Text = "全体表示"
        BSFLG = False
        Call SaveSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", iYOKOFLG)
        Call SaveSetting("belneDexT", "SIZE" & sAA, "BSFLG", BSFLG)

        XMAX = Narabi
        ' Cell width is the client width divided among Narabi + 1 slots, and Hiritu 5 then makes
        ' Ydiff equal Xdiff. For example, width 620 and Narabi 30 give 20 for both.
        Xdiff = Pic1.ClientSize.Width / (XMAX + 1.0F)
        Hiritu = 5
        Ydiff = Xdiff * 5 / Hiritu

        'YMAXは表示行数
        '表示行数はクライアント高
        YMAX = Int((ClientSize.Height - Hbar.Height - 10 - TableLayoutPanel2.Bottom) / (Xdiff)) - 1 - gintDisp2 * 3
        ' With height 700, Hbar 20, TableLayoutPanel2.Bottom 80 and gintDisp2 0, YMAX is Int(590 /
        ' 20) - 1 = 28. Slider1 is disabled around the assignment, and its value is set only when
        ' the result is positive; Maximum 40 and Minimum 1 give 13.
        Slider1.Enabled = False
        If Slider1.Maximum + Slider1.Minimum - gintDisp2 * 3 - YMAX > 0 Then Slider1.Value = Slider1.Maximum + Slider1.Minimum - gintDisp2 * 3 - YMAX
        Slider1.Enabled = True
        Call frmTenall2_Resize(Me, New System.EventArgs())

        Flg = False
        Exit Sub
    End Sub
    Private Sub Command9_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Command9.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Form_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

        TeDDS.sCC = 0
        TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' While something is dragged over the form, Pic1MSI is copied into both Pic1DGI and Pic3DGI.
    ''' </summary>
    Private Sub Form_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
        Pic1DGI = Pic1MSI
        Pic3DGI = Pic1MSI
    End Sub
    ''' <summary>
    ''' Form-level Esc handling, with the same cancel rule as the button handlers.
    ''' </summary>
    Private Sub frmTenall2_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class

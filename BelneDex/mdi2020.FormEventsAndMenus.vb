' Runs the main window's startup and shutdown and the menu commands for building and editing a
' timetable. Load restores the window rectangle from the "belneDexT"/"Rect" settings, which
' FormClosing writes back, and attaches a shared guard to the top menu drop-downs. Most commands
' change module-level state such as gintUpdateFlg (set on edits, checked before closing), gintDAME
' (set while a build runs, checked by the guard) and the JUGYO and Sentaku slot arrays, then call
' the shared rebuild and repaint routines. The build commands go through BGWork, which runs one
' schedule pass, reports its result code in the log form and in message boxes, and may then open
' the overview and remaining-piece forms.
Option Strict Off
Option Explicit On

Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    Private Sub mdi2020_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' A disposed form skips all setup, so none of the shared state below is touched.
        If Me.IsDisposed Then
            Exit Sub
        End If

        ' The busy-check guard is attached before any menu can open.
        HandlerofMenu()

        CmnDialogSave.Reset()

        ' _instance is assigned before MainAndSub.Main runs, so anything that reaches this form
        ' through that field during Main finds it set.
        _instance = Me

        prin.EncodeofSJis = System.Text.Encoding.GetEncoding("shift-jis")

        MainAndSub.Main()

        ' menuClassJM gets eleven new items with indexes 0 to 10, and HNDmake runs only after the
        ' array exists.
        menuClassJM = New ToolStripMenuItem() {New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem, New ToolStripMenuItem,
            New ToolStripMenuItem}

        HNDmake()

        ' Any exception in this block, such as a stored value that CInt or CSng cannot convert,
        ' skips every remaining step in it, including subMenuSET, without a message.
        Try

            MainAndSub.subGetRecentFiles()

            ' Stored position and size are 15 times the pixel values that FormClosing wrote.
            ' Missing keys give top and left 0, height 8804 and width 11840.
            Dim ii% = CInt(GetSetting("belneDexT", "Rect", "top", 0))
            Dim i% = CInt(GetSetting("belneDexT", "Rect", "left", 0))

            ' Negative stored positions are clamped to 0, which the check below then treats as
            ' unset.
            If ii% < 0 Then ii% = 0
            If i% < 0 Then i% = 0

            ' Dividing by 15 restores pixels, rounded when assigned to the Integer property. A
            ' stored top of 1500 gives 100, and the default height 8804 gives 586.93, which
            ' becomes 587.
            Me.Top = 1 / 15 * ii%
            Me.Left = 1 / 15 * i%
            Me.Height = 1 / 15 * CSng(GetSetting("belneDexT", "Rect", "height", 8804))
            Me.Width = 1 / 15 * CSng(GetSetting("belneDexT", "Rect", "width", 11840))
            ' The state is applied after the normal bounds, so a stored Maximized state opens
            ' maximized over them.
            Me.WindowState = CShort(GetSetting("belneDexT", "Rect", "state", 0))      '87add

            ' Because of the clamping above, only the case where top and left are both 0 can
            ' match. That happens on the first run or after clamped values, and the window is then
            ' centered.
            If (15 * Me.Top < 0) Or (15 * Me.Left < 0) Or ((15 * Me.Top = 0) And (15 * Me.Left = 0)) Then
                Me.CenterToParent()       'てきとう
            End If

            '★↓↓2016-08-18↓↓★

            If Me.WindowState = FormWindowState.Minimized Then
                ' A minimized state is never restored at startup. The form opens Normal instead.
                Me.WindowState = FormWindowState.Normal
            End If

            '★↑↑2016-08-18↑↑★

            '2016-01-29'
            MainAndSub.subMenuSET()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Any mouse release on the form sets TeDDS.sCC and TeDDS.sTT to 0 and restores the default
    ''' cursor.
    ''' </summary>
    Private Sub mdi2020_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        TeDDS.sCC = 0
        TeDDS.sTT = 0

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' This acts only in the Normal state. A window moved above or left of 0 is pulled back to 0,
    ''' and maximized or minimized positions are left alone.
    ''' </summary>
    Private Sub mdi2020_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        Dim wntop As Integer, wnleft As Integer

        If Me.WindowState = Windows.Forms.FormWindowState.Normal Then

            ' The factor of 15 matches the saved scale and does not change the sign test.
            wntop = 15 * Me.Top
            wnleft = 15 * Me.Left

            If wntop < 0 Then
                Me.Top = 0
            End If

            If wnleft < 0 Then
                Me.Left = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Ends the whole application once the main form has closed. The final End statement stops the
    ''' process, and any exception on the way is ignored.
    ''' </summary>
    Private Sub mdi2020_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Application.DoEvents()
            Application.Exit()
            Application.ExitThread()
            Application.ExitThread()
            End
        Catch exit_Exception As Exception

        End Try
    End Sub
    Private Sub mdi2020_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim UserResponse As MsgBoxResult

        ' On a Windows shutdown, unsaved work is first saved by subSaveAuto. The save prompt below
        ' still follows.
        If eventArgs.CloseReason = CloseReason.WindowsShutDown Then  '★2016-11-24
            'Windowsシャットダウンによる終了
            If gintUpdateFlg > 0 Then
                subSaveAuto()
            End If

        End If

        ' gintCHUDAN is raised to 1 before any save attempt. After a Yes answer, the close is
        ' cancelled only if gintCHUDAN is back at 0 when the save-as routine returns.
        gintCHUDAN = 1

        gintLIMIT = 0

        Application.DoEvents()

        If gintUpdateFlg Then

            ' Yes runs the save-as command, Cancel keeps the form open, and No falls through and
            ' closes without saving.
            UserResponse = MsgBox("現在の編集内容をファイルに保存しますか", vbYesNoCancel, "終了の確認")
            Select Case UserResponse
                Case MsgBoxResult.Yes
                    menuSaveAs_Click(menuSaveAs, New System.EventArgs())
                    If gintCHUDAN = 0 Then '2000/6/11
                        ' A cancelled close checks the View menu and reopens the auto report form.
                        ' Exit Sub then skips storing the window settings.
                        eventArgs.Cancel = True
                        menuView.Checked = True
                        frmAutoReportFLG = True

                        frmAutoReport.Instance.Show()
                        frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)


                        Exit Sub
                    End If

                Case MsgBoxResult.Cancel
                    eventArgs.Cancel = True
                    menuView.Checked = True
                    frmAutoReportFLG = True

                    frmAutoReport.Instance.Show()
                    frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)


                    Exit Sub
            End Select
        End If

        ' GBolAppClosing is set only once this handler no longer cancels the close.
        GBolAppClosing = True

        ''★↓↓2016-08-18↓↓★
        Select Case Me.WindowState
            Case System.Windows.Forms.FormWindowState.Normal
                SaveSetting("belneDexT", "Rect", "state", Me.WindowState)          '87add

            ' A minimized form is restored first, so Normal is stored together with its restored
            ' bounds.
            Case System.Windows.Forms.FormWindowState.Minimized
                'クローズ時に最小化の時は、リサイズしてセーブ

                Me.WindowState = FormWindowState.Normal
                SaveSetting("belneDexT", "Rect", "state", Me.WindowState)          '87add

            Case System.Windows.Forms.FormWindowState.Maximized
                SaveSetting("belneDexT", "Rect", "state", Me.WindowState)          '87add
                ' Switching back after saving keeps Maximized as the stored state, while the
                ' bounds saved below become the Normal rectangle.
                Me.WindowState = FormWindowState.Normal

        End Select
        ''★↑↑2016-08-18↑↑★

        SaveSetting("belneDexT", "Rect", "top", 15 * Me.Top)
        ' Bounds are stored at 15 times their pixel values, the same scale that Load divides by.
        SaveSetting("belneDexT", "Rect", "left", 15 * Me.Left)
        SaveSetting("belneDexT", "Rect", "height", 15 * Me.Height)
        SaveSetting("belneDexT", "Rect", "width", 15 * Me.Width)

        Try

            ' The help viewer is searched for only when the guide PDF exists in the current
            ' directory, PRCHelp is set and GstrNameOfHelpP is not empty.
            If Not System.IO.File.Exists(CurDir() + "\詳細ガイド.pdf") Then

            Else

                If Not PRCHelp Is Nothing Then
                    If GstrNameOfHelpP <> "" Then

                        Dim p() As System.Diagnostics.Process      '2016-10-14
                        p = System.Diagnostics.Process.GetProcessesByName(GstrNameOfHelpP)

                        ' Only the first process whose main window title contains the PDF name is
                        ' asked to close. Exit Sub ends the search there, and any exception is
                        ' ignored.
                        For j As Integer = 0 To p.Length - 1
                            ' ウィンドウタイトルをチェック 
                            If p(j).MainWindowTitle.Contains("詳細ガイド.pdf") Then
                                ' ウィンドウが見つかったので閉じる
                                p(j).CloseMainWindow()
                                Exit Sub
                            End If
                        Next j

                    End If
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Shows the single instance, brings it forward and restores it if minimized. Any error is
    ''' ignored.
    ''' </summary>
    Public Sub menuCJyugyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuCJyugyo.Click
        Try

            frmClassJA.Instance.Show()
            frmClassJA.Instance.BringToFront()
            frmClassJA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same show, bring-forward and restore sequence, here for frmClassJSA.
    ''' </summary>
    Public Sub menuCJyugyoA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuCJyugyoA.Click
        Try

            frmClassJSA.Instance.Show()
            frmClassJSA.Instance.BringToFront()
            frmClassJSA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub
    '学級メニューのクリック
    Public Sub menuClass_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuClass.Click
        ' sAllFlgSET(20, "C") runs before the class form is shown and outside the error handler.
        Call sAllFlgSET(20, "C")
        Try

            frmClassA.Instance.Show()
            frmClassA.Instance.BringToFront()
            frmClassA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub
    '学級の個別メニューのクリック
    Public Sub menuClassJM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        _menuClassJM_1.Click, _
        _menuClassJM_2.Click, _
        _menuClassJM_3.Click, _
        _menuClassJM_4.Click, _
        _menuClassJM_5.Click, _
        _menuClassJM_6.Click, _
        _menuClassJM_7.Click, _
        _menuClassJM_8.Click, _
        _menuClassJM_9.Click, _
        _menuClassJM_10.Click

        ' The clicked item's Tag picks the view. Tags 1 to 4 open frmClassA, frmRoomA, frmLessonA
        ' or frmTeachA and then the frmShows view for the current number. Tags 5 and 6 open
        ' frmJyugyo or frmSJyugyo. Tags 7 to 10 call only the matching Js view, and any other
        ' whole number does nothing.
        Select Case CInt(eventSender.Tag)

            Case 1
                frmClassA.Instance.Show()
                frmShows.ClsShow(gintCNO.ToString)

            Case 2
                frmRoomA.Instance.Show()
                frmShows.RomShow(gintRNO.ToString)

            Case 3
                frmLessonA.Instance.Show()
                frmShows.LsnShow(gintLNO.ToString)

            Case 4
                frmTeachA.Instance.Show()
                frmShows.TeaShow(gintTNO.ToString)

            Case 5
                frmJyugyo.Instance.Show()
                frmJyugyo.Instance.BringToFront()
                frmJyugyo.Instance.WindowState = FormWindowState.Normal

            Case 6
                frmSJyugyo.Instance.Show()
                frmSJyugyo.Instance.BringToFront()
                frmSJyugyo.Instance.WindowState = FormWindowState.Normal

            Case 7
                frmShows.ClsJsShow(gintCNO.ToString)

            Case 8
                frmShows.RomJsShow(gintRNO.ToString)

            Case 9
                frmShows.LsnJsShow(gintLNO.ToString)

            Case 10
                frmShows.TeaJsShow(gintTNO.ToString)

        End Select

    End Sub

    Public Sub menuColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuColor.Click
        Try

            frmColor.Instance.Show()
            frmColor.Instance.BringToFront()
            frmColor.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The menu item's Tag becomes BGIndex, which BGWork passes to the run. frmTenall2's TimerP is
    ''' set before the run starts.
    ''' </summary>
    Public Sub menuDMake_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuDMake.Click
        BGIndex = eventSender.Tag
        frmTenall2.Instance.TimerP = True
        BGWork()
    End Sub

    ' BGRun is the run to make: fTuduki unless the caller passes fSakusei or fTudukiAK. Each is
    ' given BGIndex.
    Private Sub BGWork(Optional ByVal BGRun As Func(Of Integer, Integer) = Nothing)

        ' gintMOTO records whether the View menu was checked before the run, so the auto report is
        ' shown again afterwards only in that case.
        Dim gintMOTO As Boolean

        gintMOTO = menuView.Checked

        ' gintDAME = 1 makes the drop-down guard refuse every guarded menu until it is reset to 0
        ' after the result has been reported.
        gintDAME = 1
        '2000/03/08
        gintMatteFLG = 1

        '全てをアンロード 2000/02/24
        subUNLoadAllWithOutAI()

        ' The counters and the update flag change before the run, so any run, finished or not,
        ' leaves the work marked as changed.
        TesuCNT = TesuCNT + 1

        '最初の手数に設定

        ItteCount = ItteCount + 1

        gintUpdateFlg = 1

        sItteS(0)

        sItteJ(0)

        Call TenaTBLMake()

        sJSLHRsetALL()


        ' r stays 0 unless a branch below stores a dialog result, and 0 matches neither Yes nor Ok
        ' at the final check.
        Dim r%

        Call subUNLoadWithoutME("frmCName")

        GBolLearning = False

        ' The run's result picks the report. 0 means the run ended and gintCHUDAN tells finished
        ' from interrupted, -5 to -1 means interrupted, -10 means no pieces were left, and any
        ' other value is reported as the time limit being reached.
        If BGRun Is Nothing Then BGRun = AddressOf fTuduki
        ' The run is called once with BGIndex. For example, a result of -3 with gintGuideMSG at 0
        ' logs an interruption and shows a notice whose answer is not kept, so no overview
        ' follows.
        Select Case BGRun(BGIndex)

            Case 0
                If gintGuideMSG = 0 Then

                    If gintCHUDAN = 0 Then '中断してない
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "時間割作成を完了しました" & vbCrLf
                    Else
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "時間割作成を中断しました" & vbCrLf
                    End If

                    If gintCHUDAN = 0 Then '2000/05/07
                        If gintSINTYOK <= 0 Then
                            ' The overview question is only asked while gintSINTYOK <= 0;
                            ' otherwise an OK-only notice is shown.
                            r = MsgBox("時間割作成を完了しました。一覧表示をおこないますか？", MsgBoxStyle.YesNo, "時間割作成")
                        Else
                            r = MsgBox("時間割作成を完了しました。", MsgBoxStyle.OkOnly, "時間割作成")
                        End If
                    Else
                        ' This interruption notice returns Ok, which the final check treats the
                        ' same as Yes.
                        r = MsgBox("時間割作成を中断しました。", MsgBoxStyle.OkOnly, "時間割作成")
                    End If
                Else
                    ' With gintGuideMSG set, no dialog appears. A finished run counts as Yes,
                    ' while an interrupted one leaves r at 0.
                    If gintCHUDAN = 0 Then
                        r = MsgBoxResult.Yes
                    End If
                End If

            Case -5 To -1

                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "時間割作成を中断しました" & vbCrLf

                If gintGuideMSG = 0 Then
                    MsgBox("時間割作成を中断しました", MsgBoxStyle.OkOnly, "時間割作成")

                Else
                    ' Only with gintGuideMSG set does an interrupted run go on to the overview.
                    r = MsgBoxResult.Yes
                End If

            Case -10

                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "残り駒がありません。作成を終了しました" & vbCrLf

                If gintSINTYOK <= 0 Then
                    r = MsgBox("残り駒がありません。作成を終了しました。一覧表示をおこないますか？", MsgBoxStyle.YesNo, "時間割作成")
                Else
                    r = MsgBox("残り駒がありません。作成を終了しました。", MsgBoxStyle.OkOnly, "時間割作成")
                End If

            ' Every result not matched above, including any positive value, is logged as the time
            ' limit being reached.
            Case Else

                '中断の時

                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "指定時間になりましたので、時間割作成を中断しました" & vbCrLf

                If gintSINTYOK <= 0 Then
                    r = MsgBox("指定時間になりましたので、時間割作成を中断しました。一覧表示をおこないますか？", MsgBoxStyle.YesNo, "時間割作成")
                Else
                    r = MsgBox("指定時間になりましたので、時間割作成を中断しました。", MsgBoxStyle.OkOnly, "時間割作成")
                End If
        End Select

        ' The cursor and the busy flag are reset only after the user has answered the result
        ' dialog.
        Cursor.Current = Cursors.Default

        gintDAME = 0

        If gintMOTO Then
            frmAutoReport.Instance.Show()
            frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
        End If

        ' An OK-only notice counts like Yes. For example, a finished run with gintSINTYOK at 1
        ' shows an OK notice and still opens the overview. Only a No answer or an unstored result
        ' skips it.
        If r = MsgBoxResult.Yes Or r = MsgBoxResult.Ok Then

            ' Flags are set with code 21 and the table is rebuilt again before the overview form
            ' is shown.
            Call komaCHK.sAllFlgSET(21, "")

            Call TenaTBLMake()

            '残り駒処理時、残り駒が0だったら表示しない

            frmTenall2.Instance.Show()

            ' frmNOKORI opens only when gintNOKORI is above 0.
            If gintNOKORI > 0 Then

                frmNOKORI.Instance.Show()
                frmNOKORI.Instance.BringToFront()
                frmNOKORI.Instance.WindowState = FormWindowState.Normal

            End If

        End If

        '2014-10-13
        sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Forwards to the first build handler with menuDMake2 as the sender, so BGIndex is taken from
    ''' menuDMake2's own Tag.
    ''' </summary>
    Public Sub menuDMake2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuDMake2.Click
        Dim iIndex As Integer
        iIndex = menuDMake2.Tag
        menuDMake_Click(menuDMake2, New System.EventArgs())

    End Sub
    ''' <summary>
    ''' The form closes only when subUNLoadAll returns 0. Any other value leaves the application
    ''' running.
    ''' </summary>
    Public Sub menuEnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuEnd.Click
        If subUNLoadAll() = 0 Then
            Me.Close()  ' プロジェクトの終了
        End If
    End Sub

    'メニューの状態をセット
    Public Sub menuFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuFile.Click

        ' When gintSaveAuto is above 0, the item shows the interval in minutes (10 gives "約10分間隔")
        ' and Timer1 is started. At 0 or below, the item is reset but Timer1 is left as it is.
        If gintSaveAuto > 0 Then

            menuSaveAuto.Checked = True
            menuSaveAuto.Text = "自動バックアップ（約" & gintSaveAuto & "分間隔）"

            Timer1.Enabled = True

        Else

            menuSaveAuto.Checked = False
            menuSaveAuto.Text = "自動バックアップの設定"
        End If

    End Sub
    ''' <summary>
    ''' One guard is attached to menuFile, menuSettei, menuItte, menuMake and menuTools. Load calls
    ''' this once, and a second call would attach the guard twice.
    ''' </summary>
    Private Sub HandlerofMenu()
        AddHandler menuFile.DropDown.Opening, AddressOf MenuStrips_DropDownOpening
        AddHandler menuSettei.DropDown.Opening, AddressOf MenuStrips_DropDownOpening
        AddHandler menuItte.DropDown.Opening, AddressOf MenuStrips_DropDownOpening
        AddHandler menuMake.DropDown.Opening, AddressOf MenuStrips_DropDownOpening
        AddHandler menuTools.DropDown.Opening, AddressOf MenuStrips_DropDownOpening
    End Sub
    Private Sub MenuStrips_DropDownOpening(
    ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Any nonzero gintDAME cancels the opening with a notice, so no guarded command can start
        ' while a build is running.
        If gintDAME Then
            MsgBox("現在進行中の作業が完了するまでは、他の操作を行わないでください", MsgBoxStyle.Information, "イデアのＡＩ時間割 2021 Pro 体験版　")
            e.Cancel = True
        End If
    End Sub

    Public Sub menuHAZUSHIDH_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuHAZUSHIDH.Click

        ' If both counts are 0, there is nothing to remove. Otherwise the main form is disabled
        ' and frmJDHHaz is shown modally, and this method returns only after that dialog closes.
        If gintJyugyo = 0 And gintSJyugyo = 0 Then

            MsgBox("登録されている授業や選択合同展開ＴＴ授業がありません", MsgBoxStyle.Information, "授業未登録")

        Else

            '子画面を使用不能にする 
            Me.Enabled = False

            'ダイアログボックスでフォームを表示する 
            'ここで表示したフォームの Dispose メソッドを呼ばなければ、
            'いつまでも戻ってきません。

            frmJDHHaz.Instance.ShowDialog(Me)

        End If

    End Sub

    ''' <summary>
    ''' Takes placed slots off JUGYO entries only; Sentaku is not touched, and only sItteJ(0) is
    ''' called before the loop.
    ''' </summary>
    Public Sub menuHAZUSHIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuHAZUSHIT.Click

        TesuCNT = TesuCNT + 1

        '最初の手数に設定

        ItteCount = ItteCount + 1

        gintUpdateFlg = 1

        sItteJ(0)

        Dim i As Integer

        Dim ii As Integer, shm As Integer

        Try

            Dim gintSkoMATI As Integer = 0

            Dim gintHutuMATI As Integer = 0

            For i = 0 To gintJyugyo

                ' JUGYO is walked from index 0 to gintJyugyo inclusive, and its slots from 1 to
                ' numMAX.
                For ii = 1 To JUGYO(i).numMAX

                    ' A slot is masked when the global mask is active (iNM(0,0) is not 0) and its
                    ' cell at intDnum, intHnum is positive, or when an enabled option mask matches
                    ' an optMASK of 1 on the entity in CRLT(0).
                    shm = 0

                    ''学級のマスク
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(JUGYO(i).intDnum(ii), JUGYO(i).intHnum(ii)) > 0 Then

                        shm = 1

                    End If

                    If gintTeachMASK = 1 Then

                        '先生のマスク

                        If Teach(JUGYO(i).CRLT(0).intT).optMASK = 1 Then

                            shm = 1

                        End If

                    End If

                    If gintClassMASK = 1 Then

                        If Class_Renamed(JUGYO(i).CRLT(0).intC).optMASK = 1 Then

                            shm = 1
                        End If


                    End If

                    If gintLessonMASK = 1 Then

                        If Lesson(JUGYO(i).CRLT(0).intL).optMASK = 1 Then

                            shm = 1
                        End If

                    End If

                    If shm = 0 Then

                        ' Only intHOPT exactly 10 clears the slot. A value of 11 or 19 keeps it
                        ' and sets gintSkoMATI, which selects the kept-lesson notice.
                        If JUGYO(i).intHOPT(ii) = 10 Then
                            JUGYO(i).intDnum(ii) = 0
                            JUGYO(i).intHnum(ii) = 0
                        Else
                            gintSkoMATI = 1
                        End If

                        '内容を消去

                    Else
                        gintHutuMATI = 1

                    End If

                Next

            Next


            ' The rebuild and repaint run once, after the whole loop and before the notice that
            ' reports what was kept.
            Call sJSSETALL(True)

            '2013-05-28

            Call sfrmPaintALL()

            ' The notice depends on the two flags. When nothing was kept or masked, no message
            ' appears.
            If gintSkoMATI = 1 And gintHutuMATI = 0 Then

                MsgBox("連続授業や確定授業は駒はずしできませんでした。単駒の授業のみ駒はずししました", MsgBoxStyle.Information, "確定授業です")

            ElseIf gintSkoMATI = 1 And gintHutuMATI = 1 Then

                MsgBox("マスクされた授業や連続授業や確定授業は駒はずしできませんでした。単駒の授業のみ駒はずししました", MsgBoxStyle.Information, "確定授業です")

            ElseIf gintSkoMATI = 0 And gintHutuMATI = 1 Then

                MsgBox("マスクされた授業や連続授業は駒はずしできませんでした。単駒の授業のみ駒はずししました", MsgBoxStyle.Information, "確定授業です")

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Clears every unmasked slot of both Sentaku and JUGYO whose intHOPT is below that array's
    ''' limit, then rebuilds, repaints and reports what stayed.
    ''' </summary>
    Public Sub menuHAZUSHIZ_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuHAZUSHIZ.Click

        TesuCNT = TesuCNT + 1

        '最初の手数に設定

        ItteCount = ItteCount + 1

        gintUpdateFlg = 1

        sItteS(0)

        sItteJ(0)

        Dim i As Integer, j As Integer

        Dim ii As Integer, shm As Integer

        Dim iii As Integer

        Try

            Dim gintKTMATI As Integer = 0

            Dim gintHutuMATI As Integer = 0

            For j = 0 To gintSJyugyo

                For ii = 1 To Sentaku(j).numMAX

                    shm = 0

                    ''学級のマスク
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(Sentaku(j).intDnum(ii), Sentaku(j).intHnum(ii)) > 0 Then

                        shm = 1

                    End If

                    ' For Sentaku, an entity mask counts only when that entry's jFlg has ○ at
                    ' position ii. If the second character of jFlg is not ○, that entry's masks
                    ' are ignored for slot 2.
                    For iii = 1 To Sentaku(j).intCRLTMAX

                        If gintTeachMASK = 1 Then

                            '先生のマスク

                            If Teach(Sentaku(j).CRLT(iii).intT).optMASK = 1 And Mid(Sentaku(j).CRLT(iii).jFlg, ii, 1) = "○" Then

                                shm = 1

                            End If

                        End If

                        If gintClassMASK = 1 Then

                            If Class_Renamed(Sentaku(j).CRLT(iii).intC).optMASK = 1 And Mid(Sentaku(j).CRLT(iii).jFlg, ii, 1) = "○" Then

                                shm = 1

                            End If

                        End If

                        If gintLessonMASK = 1 Then

                            If Lesson(Sentaku(j).CRLT(iii).intL).optMASK = 1 And Mid(Sentaku(j).CRLT(iii).jFlg, ii, 1) = "○" Then

                                shm = 1

                            End If

                        End If

                    Next


                    If shm = 0 Then

                        ' Sentaku slots are cleared while intHOPT is below 39, and anything from
                        ' 39 up is kept and flagged.
                        If Sentaku(j).intHOPT(ii) < 39 Then
                            Sentaku(j).intDnum(ii) = 0
                            Sentaku(j).intHnum(ii) = 0
                        Else
                            gintKTMATI = 1
                        End If

                        '内容を消去

                    Else
                        gintHutuMATI = 1

                    End If

                Next

            Next

            For i = 0 To gintJyugyo

                For ii = 1 To JUGYO(i).numMAX

                    shm = 0

                    ''学級のマスク
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(JUGYO(i).intDnum(ii), JUGYO(i).intHnum(ii)) > 0 Then

                        shm = 1

                    End If

                    If gintTeachMASK = 1 Then

                        '先生のマスク

                        If Teach(JUGYO(i).CRLT(0).intT).optMASK = 1 Then

                            shm = 1

                        End If

                    End If

                    If gintClassMASK = 1 Then

                        If Class_Renamed(JUGYO(i).CRLT(0).intC).optMASK = 1 Then

                            shm = 1
                        End If


                    End If

                    If gintLessonMASK = 1 Then

                        If Lesson(JUGYO(i).CRLT(0).intL).optMASK = 1 Then

                            shm = 1
                        End If

                    End If


                    If shm = 0 Then

                        ' JUGYO uses a lower limit. A slot with intHOPT 18 is cleared, while 19 is
                        ' kept and sets gintKTMATI.
                        If JUGYO(i).intHOPT(ii) < 19 Then
                            JUGYO(i).intDnum(ii) = 0
                            JUGYO(i).intHnum(ii) = 0
                        Else
                            gintKTMATI = 1
                        End If

                        '内容を消去

                    Else
                        gintHutuMATI = 1
                    End If

                Next

            Next

            ' The rebuild and repaint run once, after both arrays have been cleared.
            Call sJSSETALL(True)

            Call sfrmPaintALL()

            If gintKTMATI = 1 And gintHutuMATI = 0 Then

                MsgBox("確定授業は駒はずしできませんでした。通常授業に変えてから作業して下さい", MsgBoxStyle.Information, "確定授業があります")

            ElseIf gintKTMATI = 1 And gintHutuMATI = 1 Then

                MsgBox("マスクされた授業や確定授業は駒はずしできませんでした。マスクを無効にし、確定授業は通常授業に変えてから作業して下さい", MsgBoxStyle.Information, "マスクが有効で確定授業があります")

            ElseIf gintKTMATI = 0 And gintHutuMATI = 1 Then

                MsgBox("マスクされた授業は駒はずしできませんでした。オプションのマスクを無効にしてから作業して下さい", MsgBoxStyle.Information, "マスクが有効です")

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The version text is rebuilt from the running assembly's file version each time the help menu
    ''' opens. The build part is left out, so a.b.c.d is shown as V a.b.d.
    ''' </summary>
    Private Sub menuHelpA_DropDownOpening(sender As Object, e As EventArgs) Handles menuHelpA.DropDownOpening

        Dim vi As System.Diagnostics.FileVersionInfo 'exeファイルのバージョンを調べる（クラスという言葉が付いていないので注意）
        '実行中のexeファイルのバージョン情報を取得
        vi = System.Diagnostics.FileVersionInfo.GetVersionInfo(
        System.Reflection.Assembly.GetExecutingAssembly().Location)

        menuVER.Text = "バージョン　V " & vi.FileMajorPart & "." & vi.FileMinorPart & "." & vi.FilePrivatePart

    End Sub

    Public Sub menuHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuHelp.Click

        subHELPOpen(0)

    End Sub
    '2014-04-11
    Public Sub menuhtmlS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuhtmlS.Click

        ' Pic1 on frmTenall2 is disabled while the print form is brought up, and enabled again
        ' afterwards if that form is still visible. Errors are ignored.
        Try

            If frmTenall2.Instance.Visible Then
                frmTenall2.Instance.Pic1.Enabled = False
            End If

            ' gintPrinter is set before the other forms are unloaded, and PrnSet2 is then placed
            ' at 0,0.
            gintPrinter = True

            subUNLoadAllWithOutAI()

            PrnSet2.Instance.Show()
            PrnSet2.Instance.BringToFront()

            PrnSet2.Instance.WindowState = FormWindowState.Normal
            PrnSet2.Instance.Top = 0
            PrnSet2.Instance.Left = 0

            If frmTenall2.Instance.Visible Then
                frmTenall2.Instance.Pic1.Enabled = True
            End If
        Catch ex As Exception

        End Try


    End Sub


    Public Sub menuInsatuS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuInsatuS.Click
        ' Without a working printer setup the command stops here. Otherwise it saves through
        ' subSaveAuto before unloading the other forms, then opens PrnSet at 0,0 with gintPrinter
        ' set.
        If GBolPrinterSet = False Then
            MsgBox("プリンターが正常にインストールされていません。", MsgBoxStyle.OkOnly, "イデアのＡＩ時間割 2021 Pro 体験版　")
            Exit Sub
        End If

        subSaveAuto()

        '全てをアンロード 2000/02/24
        subUNLoadAllWithOutAI()

        gintPrinter = True

        PrnSet.Instance.Show()
        PrnSet.Instance.BringToFront()
        PrnSet.Instance.WindowState = Windows.Forms.FormWindowState.Normal  '97upd

        PrnSet.Instance.Visible = True
        PrnSet.Instance.Top = 0
        PrnSet.Instance.Left = 0
    End Sub

End Class

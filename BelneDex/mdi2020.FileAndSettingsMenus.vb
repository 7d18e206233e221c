Option Strict Off
Option Explicit On

Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

#Region "ファイル"

    '新規
    Public Sub menuShinki_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuShinki.Click
        Try
            If gintUpdateFlg <> 0 Then
                If MsgBox("現在の編集内容をファイルに保存しますか", MsgBoxStyle.YesNo, "保存の確認") = MsgBoxResult.Yes Then
                    Call menuSaveAs_Click(menuSaveAs, New System.EventArgs())
                End If
            End If
            ' As menuJName_Click, with sinkiMODE 0: frmsinki builds a new timetable.
            gintDAME = 1
            frmAutoReport.Instance.Hide()
            Call subUNLoadAll()
            ' Only this window may still be shown; the info window just hidden stays open.
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                sinkiMODE = 0
                frmsinki.Instance.Show()
                frmsinki.Instance.BringToFront()
                frmsinki.Instance.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub

    '開く
    Public Sub menuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuOpen.Click
        Dim strPath As String
        strPath = fstrGetPathName(3, gstrDataPathName & gstrDataFileName)
        ' An empty name means the dialog was cancelled.
        If strPath = "" Then Exit Sub
        ' The chosen file goes to the top of the recent list, and RecentOpen(1) then opens it the
        ' same way a recent-file item does (save prompt, load, title, recent menu, SetREPandTena).
        MainAndSub.subPutRecentFiles(strPath)
        RecentOpen(1)
    End Sub

    '上書き保存
    Public Sub menuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSave.Click
        ' A timetable with no file name yet is saved under a name first.
        If gstrDataFileName = "" Then
            Call menuSaveAs_Click(menuSaveAs, New System.EventArgs())
            Exit Sub
        End If
        ' funPutIdeFile is the same writer subSaveAuto uses; this trial edition refuses there.
        If funPutIdeFile(gstrDataPathName & gstrDataFileName) = 0 Then
            gintUpdateFlg = 0
        End If
    End Sub

    '名前を付けて保存
    Public Sub menuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSaveAs.Click
        Dim strPath As String
        strPath = fstrGetPathName(-2, gstrDataPathName & gstrDataFileName)
        ' gintCHUDAN = 0 tells mdi2020_FormClosing that nothing was saved, so it keeps the window
        ' open.
        If strPath = "" Then
            gintCHUDAN = 0
            Exit Sub
        End If
        If funPutIdeFile(strPath) = 0 Then
            SeparatePathAndFile(strPath, gstrDataPathName, gstrDataFileName)
            Me.Text = gconstProgramName & gstrDataFileName
            MainAndSub.subPutRecentFiles(strPath)
            RegSort(0)
            gintUpdateFlg = 0
        Else
            gintCHUDAN = 0
        End If
    End Sub

    '自動バックアップの設定
    Public Sub menuSaveAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSaveAuto.Click
        Dim strMin As String
        strMin = InhInputBox("自動バックアップの間隔（分）を入力してください。" & vbCrLf & "0 を入力すると自動バックアップを行いません。", "自動バックアップの設定", CStr(gintSaveAuto))
        ' Cancel returns "", and text that is not a number changes nothing.
        If strMin = "" Or Not IsNumeric(strMin) Then Exit Sub
        gintSaveAuto = CInt(strMin)
        If gintSaveAuto < 0 Then gintSaveAuto = 0
        SaveSetting(gconstRegName, "OPTION", "SAVEAUTO", CStr(gintSaveAuto))
        ' menuFile_Click sets the item's check mark and text and starts Timer1.
        menuFile_Click(menuFile, New System.EventArgs())
    End Sub

    'テキストファイル(CSV)出力設定 ＆ 出力  (as menuhtmlS_Click, with PrnSet1)
    Public Sub menuTEXTS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTEXTS.Click
        Try
            If frmTenall2.Instance.Visible Then
                frmTenall2.Instance.Pic1.Enabled = False
            End If

            gintPrinter = True

            subUNLoadAllWithOutAI()

            PrnSet1.Instance.Show()
            PrnSet1.Instance.BringToFront()

            PrnSet1.Instance.WindowState = FormWindowState.Normal
            PrnSet1.Instance.Top = 0
            PrnSet1.Instance.Left = 0

            If frmTenall2.Instance.Visible Then
                frmTenall2.Instance.Pic1.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "設定と表示"

    ' The lesson items need classes, rooms, lessons and teachers first. frmAutoReport reads
    ' menuJyugyo.Enabled to say so.
    Private Sub menuSettei_DropDownOpening(sender As Object, e As EventArgs) Handles menuSettei.DropDownOpening
        If gintClass = 0 Or gintTeach = 0 Or gintLesson = 0 Or gintRoom = 0 Then
            menuJyugyo.Enabled = False
            menuSjyugyoA.Enabled = False
            menuSjyugyo.Enabled = False
        Else
            menuJyugyo.Enabled = True
            menuSjyugyoA.Enabled = True
            menuSjyugyo.Enabled = True
        End If
    End Sub

    '会議の簡単設定
    ' A meeting is an elective (Sentaku) entry of type 会議. It is entered through the elective
    ' dialogs in their meeting mode (gintSNameSFlg = 8): frmSName, then the teacher, lesson, room
    ' and class choices, which add a 会議/会議室 class, room and lesson when none exists.
    ' The new entry is made as frmSentakuA.Command2_Click makes one.
    Public Sub menuKantanK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuKantanK.Click
        Try
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            ' The meeting dialogs may also add a class, a room and a lesson, so they are recorded
            ' in the same undo step.
            sItteC(0)
            sItteR(0)
            sItteL(0)
            sItteS(gintSJyugyo + 1)

            gintSJyugyo = gintSJyugyo + 1
            ReDim Preserve Sentaku(gintSJyugyo + 1)

            Sentaku(0).strName = ""
            Sentaku(0).strName1 = ""
            Sentaku(0).strName2 = ""

            Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
            Sentaku(gintSJyugyo).intNum = gintSJyugyo
            Sentaku(gintSJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))

            Sentaku(gintSJyugyo).strName = "会議"
            Sentaku(gintSJyugyo).strName1 = "会議"
            Sentaku(gintSJyugyo).strName2 = "会議"

            Sentaku(gintSJyugyo).JName(0) = "会議"
            Sentaku(gintSJyugyo).JName1(0) = "会議"
            Sentaku(gintSJyugyo).JName2(0) = "会議"

            Sentaku(gintSJyugyo).numMAX = 1

            Sentaku(gintSJyugyo).JName(1) = ""
            Sentaku(gintSJyugyo).JName1(1) = ""
            Sentaku(gintSJyugyo).JName2(1) = ""
            Sentaku(gintSJyugyo).intHOPT(1) = 30

            Sentaku(gintSJyugyo).intJnum(1) = 1
            Sentaku(gintSJyugyo).intKnum(1) = 1

            gstrSNAME = Trim(Sentaku(gintSJyugyo).strName)
            gstrSNAME1 = Trim(Sentaku(gintSJyugyo).strName1)
            gstrSNAME2 = Trim(Sentaku(gintSJyugyo).strName2)
            ' A meeting starts at one period a week; frmSName lets the user change it.
            gintSTANI = 1

            gintSNameSS = gintSJyugyo
            gintSNameSFlg = 8
            frmSJyugyo.Instance.SentakuCHG()

            If frmSJyugyo.Instance.Visible = False Then frmSJyugyo.Instance.Show()
            If frmSJyugyo.Instance.ComboS.Items.Count >= 1 Then
                frmSJyugyo.Instance.ComboS.SelectedIndex = frmSJyugyo.Instance.ComboS.Items.Count - 1
            End If

            ' Cancel in frmSName undoes the new entry itself (sItteModosi).
            If frmSName.Instance.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                If frmSJyugyo.Instance.Visible Then frmSJyugyo.Instance.Close()
            End If

            SentakuPrepareAI()

            sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub

    '試験時間割の作成
    Public Sub menuKantanT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuKantanT.Click
        Try
            ' As menuJName_Click, with sinkiMODE 2: frmsinki sets up the exam days and then
            ' opens frmTestV.
            gintDAME = 1
            frmAutoReport.Instance.Hide()
            Call subUNLoadAll()
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                sinkiMODE = 2
                frmsinki.Instance.Show()
                frmsinki.Instance.BringToFront()
                frmsinki.Instance.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub

    '年度変更(持ち上がり）
    Public Sub menuKantanN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuKantanN.Click
        ' NendoHenko asks for the new class count, clears the undo history and shows its own
        ' messages. Its renumbering marks the data as changed.
        Call JKantan.NendoHenko()
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub

    '教室メニューのクリック
    Public Sub menuRoom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuRoom.Click
        Call sAllFlgSET(20, "R")
        Try

            frmRoomA.Instance.Show()
            frmRoomA.Instance.BringToFront()
            frmRoomA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub

    '科目メニューのクリック
    Public Sub menuLesson_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuLesson.Click
        Call sAllFlgSET(20, "L")
        Try

            frmLessonA.Instance.Show()
            frmLessonA.Instance.BringToFront()
            frmLessonA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub

    '先生メニューのクリック
    Public Sub menuTeach_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTeach.Click
        Call sAllFlgSET(20, "T")
        Try

            frmTeachA.Instance.Show()
            frmTeachA.Instance.BringToFront()
            frmTeachA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub

    ' 詳細表示の設定 (設定と表示) and タイル表示の設定 (作成と手直し) carry the same four items.
    ' The tens digit of iLock hides the upper part; the ones digit is 0 for setting mode and 1
    ' for fixing mode.
    Public Sub menuLock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuLock.Click, menuLock2.Click
        Call sAllFlgSET2(10)
        Call sfrmPaintALL()
    End Sub

    Public Sub menuUnlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuUnlock.Click, menuUnlock2.Click
        Call sAllFlgSET2(0)
        Call sfrmPaintALL()
    End Sub

    Public Sub menuZen1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuZen1.Click, menuZen12.Click
        Call sAllFlgSET3(0)
        Call sfrmPaintALL()
    End Sub

    Public Sub menuZen2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuZen2.Click, menuZen22.Click
        Call sAllFlgSET3(1)
        Call sfrmPaintALL()
    End Sub

    Public Sub menuSjyugyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSjyugyo.Click
        Try
            frmSJyugyo.Instance.Show()
            frmSJyugyo.Instance.BringToFront()
            frmSJyugyo.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menuSjyugyoA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSjyugyoA.Click
        Try
            frmSentakuA.Instance.Show()
            frmSentakuA.Instance.BringToFront()
            frmSentakuA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menuRJyugyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuRJyugyo.Click
        Try

            frmRoomJA.Instance.Show()
            frmRoomJA.Instance.BringToFront()
            frmRoomJA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub

    Public Sub menuLJyugyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuLJyugyo.Click
        Try

            frmLessonJA.Instance.Show()
            frmLessonJA.Instance.BringToFront()
            frmLessonJA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub

    Public Sub menuTJyugyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTJyugyo.Click
        Try

            frmTeachJA.Instance.Show()
            frmTeachJA.Instance.BringToFront()
            frmTeachJA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception

        End Try
    End Sub

    'オプション: each item opens frmOption on its own tab. The tab is chosen before Show, so
    'Load shows that tab's guide, and again after it, because Load rebuilds the tab list when
    'gintUsers = 1.
    Private Sub subOptionShow(ByVal tabPage As TabPage)
        Try
            frmOption.Instance.TabOptions.SelectedTab = tabPage
            frmOption.Instance.Show()
            frmOption.Instance.TabOptions.SelectedTab = tabPage
            frmOption.Instance.BringToFront()
            frmOption.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menuOption1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuOption1.Click
        subOptionShow(frmOption.Instance.TabKoma)
    End Sub

    Public Sub menuOptionV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuOptionV.Click
        subOptionShow(frmOption.Instance.TabHyoji)
    End Sub

    Public Sub menuOptionSP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuOptionSP.Click
        subOptionShow(frmOption.Instance.TabSP)
    End Sub

    '情報表示 (frmAutoReport keeps menuView.Checked itself when it is shown or closed)
    Public Sub menuView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuView.Click
        Try
            If menuView.Checked And frmAutoReport.Instance.Visible Then
                frmAutoReport.Instance.Close()
            Else
                frmAutoReport.Instance.Show()
                frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
            End If
        Catch ex As Exception
        End Try
    End Sub

    'マークヘルプ
    Public Sub menuMKHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuMKHelp.Click
        frmMark.Instance.Show()
        frmMark.Instance.BringToFront()
    End Sub

#End Region

#Region "作成と手直し"

    '残り駒表示 (frmNOKORI keeps menuNOKORIKOMA.Checked itself)
    Public Sub menuNOKORIKOMA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuNOKORIKOMA.Click
        Try
            If menuNOKORIKOMA.Checked Then
                frmNOKORI.Instance.Close()
            Else
                frmNOKORI.Instance.Show()
                frmNOKORI.Instance.BringToFront()
                frmNOKORI.Instance.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Tile views in fixing mode: the ones digit 1 of sAllFlgSET, as BGWork uses.
    Public Sub menuTAIRUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTAIRUT.Click
        Call sAllFlgSET(21, "T")
        Try
            frmTeachA.Instance.Show()
            frmTeachA.Instance.BringToFront()
            frmTeachA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menuTAIRUC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTAIRUC.Click
        Call sAllFlgSET(21, "C")
        Try
            frmClassA.Instance.Show()
            frmClassA.Instance.BringToFront()
            frmClassA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menuTAIRUR_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTAIRUR.Click
        Call sAllFlgSET(21, "R")
        Try
            frmRoomA.Instance.Show()
            frmRoomA.Instance.BringToFront()
            frmRoomA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menuTAIRUL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuTAIRUL.Click
        Call sAllFlgSET(21, "L")
        Try
            frmLessonA.Instance.Show()
            frmLessonA.Instance.BringToFront()
            frmLessonA.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "ヘルプ"

    'バージョン (menuHelpA_DropDownOpening puts the version into the item's text)
    Public Sub menuVER_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuVER.Click
        MsgBox(gconstProgramName & vbCrLf & menuVER.Text, MsgBoxStyle.Information, "バージョン情報")
    End Sub

#End Region

End Class

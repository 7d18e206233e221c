' Menu, drag and timer handlers of the main form that join a second timetable file into the loaded
' one, split part of it back out, turn chosen regular classes into one new selection class, and
' run periodic checks. Each data-changing handler raises TesuCNT and ItteCount, sets gintUpdateFlg
' and calls ItteModosi routines, then changes the data and redraws through MainAndSub.sJSSETALL
' and sfrmPaintALL. Join and split keep their file names in ketugou and append them to the form
' title with ＋ or －. Join, split and the timer use Static flags so a handler cannot start again
' while it is still busy.
Option Strict Off
Option Explicit On

Imports System.io
Imports VB = Microsoft.VisualBasic

Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

#Region "ＡＩ時間割から連結"
    ''' <summary>
    ''' Joins a second ide or idex file into the open timetable, first opening a base file through
    ''' menuOpen_Click if none is loaded yet.
    ''' </summary>
    Public Sub menuketuJ_Click(eventSender As Object, eventArgs As EventArgs) Handles menuketuJ.Click
        ' Re-entry guard; it is cleared on each Exit Sub taken after it is set, and at the end.
        Static bunnsyou As Boolean
        If bunnsyou Then Exit Sub
        bunnsyou = True
        ' --- 結合処理
        ' マウスカーソル変更
        basCommon.SetMousePtr(basCommon.gintMOUSE_HOURGLASS)

        ' ファイル読み取り
        Dim strGetFile As String
        ' Saved because the joined name is overwritten before the file is read, so a failed read
        ' can put the previous name back.
        Dim preFile As String = ketugou.gstrMDataFileName
        If gstrDataFileName = "" Then
            MsgBox("最初に結合元の時間割ファイルを読み込みます", MsgBoxStyle.OkOnly, "読み込みの確認")
            menuOpen_Click(menuOpen, New EventArgs())
        End If
        strGetFile = MainAndSub.fstrGetPathName(14, "")
        ' An empty path ends the handler with the guard and cursor restored and no data touched.
        If strGetFile = "" Then
            bunnsyou = False
            basCommon.SetMousePtr(basCommon.gintMOUSE_DEFAULT)
            Exit Sub
        End If
        ' The name and folder come from the globals gstrGetFile and gstrGetPath, not from
        ' strGetFile.
        ketugou.gstrMDataFileName = gstrGetFile
        ketugou.gstrMDataPathName = gstrGetPath

        ' マウスカーソル変更
        basCommon.SetMousePtr(basCommon.gintMOUSE_HOURGLASS)

        ' 管理データ初期化
        ketugou.subInitTBLM()
        ' The form stays disabled while the file is read and joined; both ways out of the If turn
        ' it back on.
        Me.Enabled = False
        ' Case-insensitive suffix test: the three-letter tail must equal ide or the four-letter
        ' tail must equal idex, so plan.IDE passes on the first part, plan.idex on the second, and
        ' plan.txt goes to the message below.
        If InStr(1, VB.Right(strGetFile, 3), "ide", CompareMethod.Text) > 0 OrElse
           InStr(1, VB.Right(strGetFile, 4), "idex", CompareMethod.Text) > 0 Then
            ' The counters and ItteModosi calls run before the file is read, so they act on the
            ' data as it stood before the join.
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            ItteModosi.sItteK()
            ItteModosi.sItteO()
            ' 上記部分の処理は、通常と共通
            ItteModosi.sItteS(0)
            ItteModosi.sItteJ(0)
            ItteModosi.sItteC(0)
            ItteModosi.sItteR(0)
            ItteModosi.sItteL(0)
            ItteModosi.sItteT(0)

            ' ファイル読み込み、正常終了なら連結
            If InStr(1, VB.Right(strGetFile, 3), "ide", CompareMethod.Text) > 0 AndAlso ketugou.funGetIdeFileM(strGetFile) = 0 Then
                ketugou.FunJoinFile(strGetFile)
                Me.Text = Me.Text + " ＋ " + ketugou.gstrMDataFileName
                ketugou.gstrReport = "を連結"
                gintUpdateFlg = 1
            ElseIf InStr(1, VB.Right(strGetFile, 4), "idex", CompareMethod.Text) > 0 AndAlso ketugou.funGetIdexFileM(strGetFile) = 0 Then
                ketugou.FunJoinFile(strGetFile)
                Me.Text = Me.Text + " ＋ " + ketugou.gstrMDataFileName
                ketugou.gstrReport = "を連結"
                gintUpdateFlg = 1
            Else
                ' Neither reader succeeded, so the joined name reverts to the one saved on entry.
                ketugou.gstrMDataFileName = preFile
            End If
        Else
            MsgBox("この形式のデータは結合処理できません。ハルモのＡＩ時間割 の形式のファイルを指定してください。", MsgBoxStyle.OkOnly, "確認")
            Me.Enabled = True
            basCommon.SetMousePtr(basCommon.gintMOUSE_DEFAULT)
            bunnsyou = False
            Exit Sub
        End If

        Me.Enabled = True
        ' マウスカーソル変更
        basCommon.SetMousePtr(basCommon.gintMOUSE_DEFAULT)

        ' Rebuilds and repaints all views, then shows and redraws the automatic report so it
        ' reflects the joined data.
        MainAndSub.sJSSETALL(False)
        MainAndSub.sfrmPaintALL()
        ' 自動生成処理結果レポート書き直し
        frmAutoReport.Instance.Show()
        frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
        basCommon.SetMousePtr(basCommon.gintMOUSE_DEFAULT)
        bunnsyou = False
    End Sub

    ''' <summary>
    ''' Splits data back out of the timetable after the frmMerBName dialog has set ketugou's mode
    ''' and day values.
    ''' </summary>
    Public Sub menuBUN_Click(eventSender As Object, eventArgs As EventArgs) Handles menuBUN.Click
        Static bunnsyou As Boolean

        ' モード設定　通常：　０
        ketugou.iMODE = MODE_NOMAL
        ' 日数決定ダイアログを表示する
        frmMerBName.ShowDialog(Me)
        ' Mode 1 after the dialog ends the handler before the guard is set, so nothing changes.
        If ketugou.iMODE = 1 Then Exit Sub

        If bunnsyou Then Exit Sub
        bunnsyou = True

        ' 処理番号セット
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        ItteModosi.sItteK()
        ItteModosi.sItteO()
        ' 上記部分の処理は、通常と共通
        ItteModosi.sItteS(0)
        ItteModosi.sItteJ(0)
        ItteModosi.sItteC(0)
        ItteModosi.sItteR(0)
        ItteModosi.sItteL(0)
        ItteModosi.sItteT(0)

        ' マウスカーソル変更
        basCommon.SetMousePtr(basCommon.gintMOUSE_HOURGLASS)

        ' 分割中のファイルを退避
        ' 管理データ初期化
        ketugou.sbunGM(ketugou.BunMDay, 0)

        ' sbunGM runs once with BunMDay and 0 before this read and again after it; whether the
        ' read left BunGDay(0) at 0 decides which day array and option the second call gets.
        ketugou.funBunIdeFile(ketugou.gstrMDataPathName + ketugou.gstrMDataFileName)
        If ketugou.BunGDay(0) = 0 Then
            ketugou.sbunGM(ketugou.BunMDay, 3)
        Else
            ketugou.sbunGM(ketugou.BunGDay, 1)
        End If

        ' sbunMGcopy runs only after the day tables are set; the title then gains － and the split
        ' file's name.
        ketugou.sbunMGcopy()
        Me.Text = Me.Text + " － " + ketugou.gstrMDataFileName
        ketugou.gstrReport = "に分割"

        gintUpdateFlg = 1

        ' Among these handlers only the split calls sJSSETNOKORI, between the full rebuild and the
        ' repaint.
        MainAndSub.sJSSETALL(False)
        MainAndSub.sJSSETNOKORI()
        MainAndSub.sfrmPaintALL()

        ' マウスカーソル変更
        basCommon.SetMousePtr(basCommon.gintMOUSE_DEFAULT)
        bunnsyou = False
    End Sub
#End Region


    '＞＞＞＞＞＞＞＞＞
    Private Sub menuketuSASIKAE_Click(sender As Object, e As EventArgs) Handles menuketuSASIKAE.Click

        frmMersasikae.Show()

    End Sub
    ''' <summary>
    ''' Offers a copy drop only for a single file whose name ends in ide or idex, using the same
    ''' suffix test as the join; two or more files or any other type get the no-drop cursor.
    ''' </summary>
    Private Sub mdi2020_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        Dim fliesList As String()

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            fliesList = e.Data.GetData(DataFormats.FileDrop, False)
            If fliesList.Length = 1 Then
                If InStr(1, VB.Right(fliesList(0), 3), "ide", CompareMethod.Text) > 0 OrElse
                    InStr(1, VB.Right(fliesList(0), 4), "idex", CompareMethod.Text) > 0 Then

                    e.Effect = DragDropEffects.Copy

                Else
                    e.Effect = DragDropEffects.None
                End If

            Else
                e.Effect = DragDropEffects.None
            End If

        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Moves every regular class whose print option FLG is 1 into one new selection class appended
    ''' after the existing ones.
    ''' </summary>
    Private Sub MenuJSJconvertJtoS_Click(sender As Object, e As EventArgs) Handles MenuJSJconvertJtoS.Click
        ' --- 授業選択授業では常設はない

        Dim JUGYO2, SENTAKU2 As List(Of TblAllJYUGYO)

        ' Cancelling frmJyuSen leaves counters and data untouched.
        If frmJyuSen.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' --- 処理番号セット
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        Try
            ItteModosi.sItteJ(0)
            ' Called with the selection count as it is before being raised below.
            ItteModosi.sItteS(gintSJyugyo)

            ' --- 現在選択授業数が上限を超えていない時だけ変換
            If Not (prin.gintPrnOptJyu(0).iNum > 50) Then
                JUGYO2 = New List(Of TblAllJYUGYO)   ' --- 通常授業
                SENTAKU2 = New List(Of TblAllJYUGYO)   ' --- 選択授業
                ' Despite its name SENTAKU2 collects the regular classes that stay, starting with
                ' entry 0, and becomes the new JUGYO; JUGYO2 collects the ones being moved.
                SENTAKU2.Add(JUGYO(0).Clones)   ' --- 選択授業０
                Dim jmax As Integer = 0
                ' jmax ends as the largest numMAX among moved classes, e.g. moving classes with
                ' numMAX 2 and 3 gives the new selection class 3 slots; if none is above 0 it is
                ' raised to 1.
                For i = 1 To gintJyugyo
                    If prin.gintPrnOptJyu(i).FLG = 1 Then
                        JUGYO2.Add(JUGYO(i).Clones)
                        If JUGYO(i).numMAX > jmax Then jmax = JUGYO(i).numMAX
                    Else
                        SENTAKU2.Add(JUGYO(i).Clones)
                    End If
                Next
                ' --- 新しい選択授業データをSENTAKU2に移管。JUGYOを作り直す
                gintJyugyo = gintJyugyo - JUGYO2.Count
                Dim c As Integer = 0
                ' Moved classes are renumbered from 0 in their new order before being handed to
                ' ConvertFromJyugyo.
                For Each jj In JUGYO2
                    jj.intNum = c : c += 1
                Next
                JUGYO = SENTAKU2.ToArray '  選択授業にはないデータが手表示にセットされた配列JUGYOが残る
                gintSJyugyo = gintSJyugyo + 1

                '--- ここから条件分岐前の処理 上に入力で新しい選択授業が入った状態
                ' --- 選択授業数を増やし、内部移管
                ReDim Preserve Sentaku(gintSJyugyo + 1)
                ' The resize kept existing entries and left one slot past the new last index;
                ' entry 0 has its names blanked.
                Sentaku(0).strName = ""
                Sentaku(0).strName1 = ""
                Sentaku(0).strName2 = ""
                ' The new entry gets its own copy of the base options from gintKihon.iNM and the
                ' generic name 選択 plus its number, e.g. 選択4 when it is the fourth.
                Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
                Sentaku(gintSJyugyo).intNum = gintSJyugyo
                Sentaku(gintSJyugyo).iOPT = gintKihon.iNM.Clone
                Sentaku(gintSJyugyo).strName = "選択" & gintSJyugyo
                Sentaku(gintSJyugyo).strName1 = "選択" & gintSJyugyo
                Sentaku(gintSJyugyo).strName2 = "選択" & gintSJyugyo
                Sentaku(gintSJyugyo).JName(0) = ""
                Sentaku(gintSJyugyo).JName1(0) = ""
                Sentaku(gintSJyugyo).JName2(0) = ""
                Sentaku(gintSJyugyo).numMAX = jmax
                If Sentaku(gintSJyugyo).numMAX <= 0 Then Sentaku(gintSJyugyo).numMAX = 1
                ' Each slot j from 1 to numMAX gets intJnum and intKnum equal to j and intHOPT set
                ' to 30.
                For j = 1 To Sentaku(gintSJyugyo).numMAX
                    Sentaku(gintSJyugyo).intJnum(j) = j : Sentaku(gintSJyugyo).intKnum(j) = j : Sentaku(gintSJyugyo).intHOPT(j) = 30
                Next
                ' 選択授業データをセット
                Sentaku(gintSJyugyo).JName(1) = ""
                Sentaku(gintSJyugyo).JName1(1) = ""
                Sentaku(gintSJyugyo).JName2(1) = ""
                Sentaku(gintSJyugyo).intJnum(1) = 1
                Sentaku(gintSJyugyo).intKnum(1) = 1
                ' ConvertFromJyugyo receives the moved classes and starts filling at slot 1.
                Sentaku(gintSJyugyo).ConvertFromJyugyo(JUGYO2.ToArray, 1)

                MsgBox(Sentaku(gintSJyugyo).strName + "として選択授業の末尾に変換されました。", , "通常授業の選択授業への変換")

                ' --- ここまで 条件分岐の処理
            End If

            ' --- 後処理
            MainAndSub.sJSSETALL(False)
            MainAndSub.sfrmPaintALL()
        Catch ex As Exception
            ' Any failure shows its message and still repaints; the counters already raised stay
            ' raised.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "通常授業の選択授業への変換")
            MainAndSub.sfrmPaintALL()
        End Try
    End Sub
#Region "TRYUPDATE"
    ''' <summary>
    ''' CallUpdater runs only when gstrAplPath names an existing folder. Any exception it raises is
    ''' shown in a message.
    ''' </summary>
    Private Sub menuTryUpdate_Click(sender As Object, e As EventArgs) Handles menuTryUpdate.Click
        Dim r As ProcessStartInfo = New ProcessStartInfo()
        If gstrAplPath <> "" Then
            If IO.Directory.Exists(gstrAplPath) Then
                Try
                    CallUpdater()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "確認")
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-reads its interval in milliseconds from the SecondsOfPatch user setting (10000 if absent)
    ''' on every tick, then runs FunCheckTimeContradiction; at the ten-minute interval it also
    ''' counts usage and checks the trial period.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Static timeisrunning As Boolean = False
        Static intervalcount As Integer = 0

        ' Skips a tick that arrives while the previous one is still running.
        If timeisrunning Then Exit Sub
        timeisrunning = True
        Try
            Timer2.Interval = CInt(GetSetting(gconstRegName, "USER", "SecondsOfPatch", CStr(10000)))
            FunCheckTimeContradiction(False)

            ' 600000 ms is ten minutes. The tick that first sets this interval ended a wait timed
            ' by the old one, so counting starts from the second such tick; each later tick adds
            ' one to GInt10MinutesCount, saved as TENMNTS.
            If Timer2.Interval = 600000 Then
                intervalcount = intervalcount + 1
                If intervalcount > 1 Then
                    GInt10MinutesCount = GInt10MinutesCount + 1
                    SaveSetting(gconstRegName, "USER", "TENMNTS", CStr(GInt10MinutesCount))
                    ' NokoriDate is whole days from InstalledDate to today; more than 31, a
                    ' negative value (install date after today) or an InstalledDate equal to the
                    ' fixed date also written to INDATE shows the message and ends the program.
                    NokoriDate = DateDiff(DateInterval.Day, InstalledDate, Today)
                    If InstalledDate = CDate("2021/1/1") Or NokoriDate > 31 Or NokoriDate < 0 Then
                        SaveSetting(gconstRegName, "USER", "INDATE", "2021/1/1")
                        MsgBox("体験版の試用期間を超過しました。", vbOKOnly, "ハルモのＡＩ時間割 2021 Pro 体験版　")
                        End
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
        ' Placed after the Try, so the guard is released even when a bad setting makes CInt throw
        ' and the empty Catch swallows it.
        timeisrunning = False

    End Sub
#End Region

    ''' <summary>
    ''' ToolsObi and ToolsTohgoh are enabled only when classes, teachers, lessons and rooms all have
    ''' at least one entry.
    ''' </summary>
    Private Sub menuTools_DropDownOpening(sender As Object, e As EventArgs) Handles menuTools.DropDownOpening
        ' --- 必要なデータがない時、待機時間、科類の使用不能時間の使用不能

        If gintClass = 0 Or gintTeach = 0 Or gintLesson = 0 Or gintRoom = 0 Then
            ToolsObi.Enabled = False
            ToolsTohgoh.Enabled = False
        Else
            ToolsObi.Enabled = True
            ToolsTohgoh.Enabled = True
        End If
    End Sub
End Class

' Handles the main MDI window's teacher-list menu commands, auto-save timing, recent-file opening,
' page printing, lesson-slot removal and grid clipboard menus. The edit commands share one order:
' bump TesuCNT and ItteCount, set gintUpdateFlg, pass the affected record index to an sItte
' routine before the arrays change, change the arrays, then renumber and repaint. Teacher insert
' and paste read a pending cut or copy from popTeach, popInTeach and cutTFLG, and both clear
' cutTFLG when done. RecentOpen loads a file by its recent-list slot and guards against re-entry
' with RecentOpenBusy. The print handler only chooses a renderer from global print settings and
' passes it the page number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions

Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts Timer1 ticks since the last auto-save. It is set back to 0 after each save and
    ''' whenever auto-save is off.
    ''' </summary>
    Private AutoSaveTicks As Integer

    '************************************************************************
    '**  教師表示用アイテムコマンド
    '************************************************************************

    '入力関連
    Public Sub popTINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popTINS.Click
        ' Any exception below ends the insert without a message, and steps already done stay done.
        Try
            Dim I As Integer
            'ｶｳﾝﾀｰ
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1 '更新フラグＯＮ
            ' Called with the index of the slot that becomes the new last record, before gintTeach
            ' is raised.
            sItteT(gintTeach + 1)
            '' 更新用オブジェクト設定
            gintTeach = gintTeach + 1 '教師データカウンタを増やす
            ' Both arrays keep one slot beyond the new last record. With 5 teachers, gintTeach
            ' becomes 6 and both arrays get upper bound 7.
            ReDim Preserve Teach(gintTeach + 1)
            ReDim Preserve InTeach2020(gintTeach + 1)
            '常に高速用の初期がセットされているが、元々ないものは次のループでセットするためあくまでバッファとして使用する
            '今回のみは変数の意味が異なるのでその点注意必要
            If popTINDEX < gintTeach Then
                '上記、最新の最後のレコードは（+1)になっていることに注意
                For I = gintTeach To popTINDEX + 1 Step -1
                    ' Walks downward so each record is copied up before its slot is overwritten.
                    ' With gintTeach 6 and popTINDEX 3, slot 6 takes 5, then 5 takes 4, then 4
                    ' takes 3, leaving slot 3 for the new record. When popTINDEX is not below
                    ' gintTeach, nothing moves.
                    sItteT(I - 1)
                    Teach(I) = Teach(I - 1).Clones()
                    InTeach2020(I) = InTeach2020(I - 1).Clones()
                Next I
            End If
            ' A pending cut or copy inserts the record, a copy (2) as "(複写)" with the new count as
            ' its number. Otherwise a blank record is numbered with the new count and named 新規.
            If cutTFLG > 0 Then
                ' The cut or copied record goes into the freed slot at popTINDEX. A cut (flag 1)
                ' keeps its own number and name.
                Teach(popTINDEX) = popTeach.Clones()    '常に最新の最後のレコードに高速用です
                InTeach2020(popTINDEX) = popInTeach.Clones()    '常に最新の最後のレコードに高速用です
                If cutTFLG = 2 Then
                    Teach(popTINDEX).intNum = gintTeach
                    Teach(popTINDEX).strName = Trim(Teach(popTINDEX).strName) + "(複写)"
                End If
                cutTFLG = 0
            Else
                ' A blank record takes the school flag from gstrGakkoFLG, a clone of the default
                ' iNM options from gintKihon, and length 1.
                Teach(popTINDEX) = New tblTeach(True)
                Teach(popTINDEX).intNum = gintTeach '追加
                Teach(popTINDEX).strsCHOOL = gstrGakkoFLG
                Teach(popTINDEX).iOPT.iNM = gintKihon.iNM.Clone
                Teach(popTINDEX).intLEN = 1
                Teach(popTINDEX).strName = "新規" '教師名
                Teach(popTINDEX).strName1 = "新規" '教師名
                Teach(popTINDEX).strName2 = "新規" '教師名
                '次に上書きというか僅かな違いしかない
                InTeach2020(popTINDEX) = New TblIN2020(True)
            End If
            ' After any insert, cut is available again and the insert item returns to its plain
            ' new-insert caption.
            popTCUT.Enabled = True
            popTINS.Text = "新規挿入"
            cutTFLG = 0
            '以下はもうここで関数化する
            '' 付属データのレコード番号を変更する。
            ''（アクセスのタイミングが異なるので、後でも操作は可能）

            ReNumTeach()
            '画面
            sfrmPaintALL()
            'フォーム更新
            UpdateTJAJS()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub popTOPEN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popTOPEN.Click
        ' Opens the teacher at popTINDEX by calling the teacher form's double-click handler with
        ' that record's picture, as if the tile had been double-clicked.
        Call frmTeachA.Instance.Picture1_DoubleClick(frmTeachA.Instance.Picture1(popTINDEX), New System.EventArgs())
    End Sub

    '2010'06'16ポップアップで貼り付け
    Public Sub popTPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popTPASTE.Click
        ' Paste overwrites the record at popTINDEX in place. Insert, by contrast, shifts records
        ' to make room.
        Dim intNumBAK As Integer
        'カウンタ
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1 '更新フラグＯＮ
        ' Called on the target slot before it is overwritten.
        sItteT(popTINDEX)
        '' 更新用オブジェクト設定
        intNumBAK = Teach(popTINDEX).intNum

        ' The pasted record replaces the slot's number too. The copy branch below puts the saved
        ' number back, while a cut keeps the number it carried.
        Teach(popTINDEX) = popTeach.Clones()
        ' 変更部分２０２１′２月
        If cutTFLG <> 1 Then
            '貼り付けの場合
            Teach(popTINDEX).intNum = intNumBAK '番号は戻し、その後下部で新規番号を検索してる
            ' A copy gets a blank inner record, so only the outer teacher data is duplicated.
            Teach(popTINDEX).strName = Trim(Teach(popTINDEX).strName) + "(複写)" '教師名
            'この部分複写場合をcutTでまとめているため変更
            InTeach2020(popTINDEX) = New TblIN2020(True)
        Else
            '切り取られた場合
            InTeach2020(popTINDEX) = popInTeach.Clones()
        End If

        popTCUT.Enabled = True
        popTINS.Text = "新規挿入"
        cutTFLG = 0

        ReNumTeach()
        ' ''教師画面のフォーム更新
        sfrmPaintALL()
        'フォーム更新
        UpdateTJAJS()
    End Sub

    ''' <summary>
    ''' Paste and insert-from-cut are offered only while cutJFLG is nonzero.
    ''' </summary>
    Private Sub popupKmenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popupKmenu.Opening
        ' 一覧６  貼り付け・挿入メニュー

        If cutJFLG = 0 Then
            popKPASTE.Enabled = False
            popKCINS.Enabled = False
        Else
            popKPASTE.Enabled = True
            popKCINS.Enabled = True
        End If
    End Sub

    Public Sub popupLesson_Click(ByVal eventSender As System.Object, ByVal eventargs As System.EventArgs) Handles popupLesson.Click

    End Sub

    Public Sub popupRoom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popupRoom.Click
        '一覧２ 部屋名称一覧 ポップアップメニュークリック

    End Sub

    Public Sub popupSentakuA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popupSentakuA.Click
        '一覧３ 授業名称一覧 新規授業項目 編集
    End Sub

    Public Sub popupSJyugyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popupSJyugyo.Click
        '教師選択表
    End Sub

    Public Sub popupTeach_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popupTeach.Click
        '一覧  教師名称一覧　新規教師項目　編集
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventargs As System.EventArgs) Handles Timer1.Tick
        '使用中

        If gintSaveAuto > 0 Then
            ' AutoSaveTicks counts ticks only while auto-save is on. Turning it off resets the count, so each
            ' new setting starts from zero.
            AutoSaveTicks += 1
        Else
            AutoSaveTicks = 0
            Exit Sub
        End If

        ' The save fires on tick gintSaveAuto × 10: with gintSaveAuto 3, on the 30th tick. While
        ' gintDAME is nonzero AutoSaveTicks keeps rising, so the save runs on the first tick after gintDAME
        ' returns to 0.
        If gintSaveAuto * 10 <= AutoSaveTicks And gintDAME = 0 Then
            ' The count is reset before saving, so the next interval starts from this tick.
            AutoSaveTicks = 0
            Call subSaveAuto()
        End If
    End Sub

    ''' <summary>
    ''' Stores the name and state of the first MDI child whose WindowState is above 1, which is
    ''' Maximized in FormWindowState. Both fields are cleared first, so when no child is maximized,
    ''' sWindowLoad does nothing.
    ''' </summary>
    Private Sub sWindowSave()

        Dim objF As Object
        frmNameBAK = "" : WStateBAK = 0

        For Each objF In Me.MdiChildren

            ' objF is late-bound (Option Strict Off), so WindowState and Name are resolved at run
            ' time.
            If objF.WindowState > 1 Then

                frmNameBAK = objF.Name
                WStateBAK = objF.WindowState
                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' Finds the child recorded by sWindowSave, brings it forward and gives it back its saved
    ''' state. It then clears the record, so each save restores once at most.
    ''' </summary>
    Private Sub sWindowLoad()

        Dim objF As Object

        If frmNameBAK <> "" Then

            For Each objF In Me.MdiChildren

                If objF.Name = frmNameBAK Then

                    objF.BringToFront()
                    objF.WindowState = WStateBAK
                    frmNameBAK = ""
                    WStateBAK = 0
                    Exit For

                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' The clicked item's MergeIndex is used as the recent-list slot number passed to RecentOpen.
    ''' </summary>
    Public Sub MRecent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MRecent.Click
        's1N Recent　ファイルリスト4
        Dim ReCentIndex As Short

        If sender.MergeIndex IsNot Nothing Then
            ReCentIndex = sender.MergeIndex
        Else
            Exit Sub
        End If
        RecentOpen(ReCentIndex)
    End Sub
    '2005/01/03
    Public Sub MRecent_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        '.NET変換
        '    s1N Recent　ファイルリスト4
        Dim I As Short
        ' Stays 0 unless a selected recent-file item is found. 0 means there is nothing to pass to
        ' RegSort.
        Dim ReCentIndex As Short = 0

        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            ' Only File menu items from index 11 onward are scanned. A selected item whose name
            ' lacks "MRecent" sets the index back to 0.
            For I = 11 To menuFile.DropDownItems.Count - 1
                If menuFile.DropDownItems(I).Selected Then
                    If InStr(menuFile.DropDownItems(I).Name, "MRecent") Then
                        ReCentIndex = menuFile.DropDownItems(I).MergeIndex
                        Exit For
                    Else
                        ReCentIndex = 0
                    End If

                End If
            Next
            If ReCentIndex = 0 Then Exit Sub
            RegSort(ReCentIndex)
            Exit Sub
        End If
    End Sub

    Private Sub popITIRAN_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles popITIRAN.MouseMove
        ' The list menu takes the mouse capture on every move over it.
        popITIRAN.Capture = True ''マウスハンドルレ状態に
    End Sub

    Private Sub _windowitem_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _windowitem_0.Click
        ' Cascade, tile horizontally and arrange icons map directly to LayoutMdi.
        LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
    End Sub
    Private Sub _windowitem_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _windowitem_1.Click
        LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
    End Sub
    Private Sub _windowitem_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _windowitem_2.Click
        LayoutMdi(System.Windows.Forms.MdiLayout.ArrangeIcons)
    End Sub

    ''' <summary>
    ''' True while RecentOpen is loading a file, so a second click or key press during the load is
    ''' ignored.
    ''' </summary>
    Dim RecentOpenBusy As Boolean
    Public Sub RecentOpen(index As Short)
        's1N Recent　ファイルリスト4

        Dim ITTEBACKUP As Short
        Dim xFNAME As String
        ' RecentOpenBusy blocks re-entry while a file is opening. Every exit path below clears it, including
        ' the error exit and Catch.
        If RecentOpenBusy = True Then Exit Sub

        RecentOpenBusy = True

        Try
            ' gintItteFLG is forced to 0 only for the sItteCLEAR call and then put back.
            ITTEBACKUP = gintItteFLG
            gintItteFLG = 0
            Call sItteCLEAR()
            gintItteFLG = ITTEBACKUP

            Dim Sret As Short ' 返り値用

            Sret = subUNLoadAll()

            ' Reads the path saved under the "Recent" section of the app's registry settings, with
            ' the slot number as the key. GetSetting returns an empty string when the key is
            ' missing.
            xFNAME = GetSetting("belneDexT", "Recent", CStr(index))
            MainAndSub.subPutRecentFiles(xFNAME)

            'ファイルの先頭に移動

            RegSort(0)  'ファイル順番も変わる

            ' Unsaved edits are offered for Save As before the new file is read into the tables.
            If gintUpdateFlg <> 0 Then

                If MsgBox("現在の編集内容をファイルに保存しますか", MsgBoxStyle.YesNo, "保存の確認") = MsgBoxResult.Yes Then
                    '保存処理
                    Call menuSaveAs_Click(menuSaveAs, New System.EventArgs())
                Else
                    'しない
                End If

            End If

            ' Splits the full path into the global data folder and file name that the title and
            ' later saves use.
            SeparatePathAndFile(xFNAME, gstrDataPathName, gstrDataFileName)
            '初期化

            subInitTBL()

            ' A name whose last 3 characters contain "ide", or last 4 contain "idex", ignoring
            ' case, goes to the current reader. "plan.IDE" matches on "IDE", and "plan.idex"
            ' matches only through the 4-character test. A 0 result means success.
            If InStr(1, VB.Right(gstrDataFileName, 3), "ide", CompareMethod.Text) > 0 OrElse InStr(1, VB.Right(gstrDataFileName, 4), "idex", CompareMethod.Text) > 0 Then
                If funGetIdeFile(xFNAME) = 0 Then
                    Me.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & ChrW(12288) & gstrDataFileName
                Else
                    Me.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & ChrW(12288) & "(エラー)"
                    ' On a failed load, the busy flag and mode are reset and the menus are rebuilt
                    ' before leaving.
                    RecentOpenBusy = False : gintModeFLG = 0 : Call subMenuSET()
                    Exit Sub
                End If

            Else
                ' Any other name is read by the older reader, which also returns 0 on success.
                If subGetiddFILE(xFNAME, "HCLTSJ") = 0 Then '教室版か？
                    If InStr(1, gstrDataFileName, "idd", CompareMethod.Text) > 0 Then
                        '必要なファイル名のチェックと作成
                        '教室版以外に必要ならば接尾語をつけなければ動かなくなるので大事な処理  拡張子のみ
                        ' '' インデックスファイルが開けることと読み込んで必須のデータの設定をチェック
                        Mid(gstrDataFileName, InStr(1, gstrDataFileName, "idd", CompareMethod.Text), 3) = "ide"
                    ElseIf InStr(1, gstrDataFileName, ".", CompareMethod.Text) > 0 Then
                        ' When the name has no "idd", it is cut after its first dot and "ide" is
                        ' added, so "plan.v2.dat" becomes "plan.ide". The first "idd" case above
                        ' turns "plan.idd" into "plan.ide", and a name with no dot gets ".ide"
                        ' appended.
                        gstrDataFileName = VB.Left(gstrDataFileName, InStr(1, gstrDataFileName, ".", CompareMethod.Text)) & "ide"
                    Else
                        gstrDataFileName = gstrDataFileName & ".ide"
                    End If
                    Me.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & ChrW(12288) & gstrDataFileName
                    MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", MsgBoxStyle.OkOnly, "確認")
                Else
                    ' The older reader has said why; as a failed .ide/.idex load above.
                    Me.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & ChrW(12288) & "(エラー)"
                    RecentOpenBusy = False : gintModeFLG = 0 : Call subMenuSET()
                    Exit Sub
                End If
                ' Data converted from the older format counts as unsaved, so closing prompts for a
                ' save in the new format.
                gintUpdateFlg = 1
            End If
            ' Runs only after a successful load by either reader.
            SetREPandTena()
            RecentOpenBusy = False
        Catch ex As Exception
            ' Releases the re-entry guard even when loading throws, so the recent list stays
            ' usable.
            RecentOpenBusy = False
        End Try
    End Sub

    Private Sub pdPrinter_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdPrinter.PrintPage

        Dim layPage As Integer


        If gintPrinter = True Then
            ' When printing to the printer, the page comes from gintPrintPage, or from
            ' gintPrintFrPage when a page range was chosen. Otherwise the preview page
            ' gintViewPage is used.
            layPage = gintPrintPage
            If gintPrintRange = Printing.PrintRange.SomePages Then layPage = gintPrintFrPage
        Else
            layPage = gintViewPage

        End If
        ' Ratio of the printable height to the full page height, kept in PMRacio. With margins of
        ' 1100 out of a 1169 page height, it is about 0.94.
        PMRacio = e.MarginBounds.Height / (e.PageBounds.Height)

        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic


        ' gintPrnBANGO picks the renderer. For kinds 7, 8, 11, 12 and 13, gintTateFlg 1 picks the
        ' T renderer; otherwise gintPRNALLFLG 1 picks the A renderer, and any other value picks
        ' the plain one. Kind 9 and unlisted kinds draw nothing.
        Select Case (gintPrnBANGO)
            Case 1
                prnTeaOpt(e, layPage)
            Case 2
                prnClsOpt(e, layPage)
            Case 3
                prnSenOpt(e, layPage)
            Case 4
                prnTeaKekaDisp(e, layPage)
            Case 5
                prnClsKekaDisp(e, layPage)
            Case 10
                prnRomKekaDisp(e, layPage) '1999/12/30
            Case 54
                prnTeaKekaDispC(e, layPage)
            Case 55
                prnClsKekaDispC(e, layPage)
            Case 56
                prnRomKekaDispC(e, layPage) '1999/12/30


            Case 6
                prnNokoriKeka(e, layPage)
            Case 7
                If gintTateFlg = 1 Then
                    prnTeaKekaRanT(e, layPage)
                Else
                    If gintPRNALLFLG = 1 Then
                        prnTeaKekaRanA(e, layPage)
                    Else
                        prnTeaKekaRan(e, layPage)
                    End If
                End If
            Case 8
                If gintTateFlg = 1 Then
                    prnClsKekaRanT(e, layPage)
                Else
                    If gintPRNALLFLG = 1 Then
                        prnClsKekaRanA(e, layPage)
                    Else
                        prnClsKekaRan(e, layPage)
                    End If
                End If

            Case 11 '講師
                If gintTateFlg = 1 Then
                    prnRomKekaRanT(e, layPage)
                Else
                    If gintPRNALLFLG = 1 Then
                        prnRomKekaRanA(e, layPage)
                    Else
                        prnRomKekaRan(e, layPage)
                    End If
                End If

            Case 12
                If gintTateFlg = 1 Then
                    prnLsnKekaRanT(e, layPage)
                Else
                    If gintPRNALLFLG = 1 Then
                        prnLsnKekaRanA(e, layPage)
                    Else
                        prnLsnKekaRan(e, layPage)
                    End If
                End If
            Case 13
                If gintTateFlg = 1 Then
                    prnCTKekaRanT(e, layPage)
                Else
                    If gintPRNALLFLG = 1 Then
                        prnCTKekaRanA(e, layPage)
                    Else
                        prnCTKekaRan(e, layPage)
                    End If
                End If

            Case 9
        End Select

    End Sub

    Private Sub menuKantanG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuKantanG.Click
        frmSetteiWZ3.Instance.ShowDialog(Me)
    End Sub

    Private Sub menuKantanDE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuKantanDE.Click
        frmTsuika.Instance.Show()
    End Sub

    Private Sub menuchekSJ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuchekSJ.Click
        ' BeginInvoke queues the check to run after this click handler returns, once the message
        ' loop reaches it.
        Me.BeginInvoke(Sub()
                           AIgogo.fCheckSJ()
                       End Sub)

    End Sub

    Private Sub pop2komaDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop2komaDel.Click
        Dim J As Integer
        Dim I As Integer
        Dim II As Integer
        Dim Col As Integer = TeMigi.sCC
        Dim Dai As Integer = TeMigi.sRR
        Dim Hirou As Integer = TeMigi.sLL
        Dim Tea As Integer = TeMigi.sTT
        Dim SenJ As Integer = TeMigi.sJJ
        ' Both indexes come from sJJ. TeMigi.sSJ alone decides whether JUGYO or Sentaku is edited.
        Dim SenS As Integer = TeMigi.sJJ

        ' Requires sCC, sRR, sLL and sTT all positive, except that gSPFlg = 5 lets sTT be 0 and
        ' gSPFlg2 = 5 lets sRR be 0. Otherwise nothing is removed, but the tables are still
        ' rebuilt and repainted below.
        If Col > 0 And (Tea > 0 Or gSPFlg = 5) And (Dai > 0 Or gSPFlg2 = 5) And Hirou > 0 Then

            If TeMigi.sSJ = 1 Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1 '更新フラグＯＮ
                sItteJ(SenJ)
                'この辺は選んだ授業の番号からそれ未満の授業を特定する
                'そのうちそれに所属する生徒が複数科目にまたがっていた場合に、
                '現授業に属するものと他の科目を選択している生徒に分離することになるのだが、
                '単一授業ならばそれを考慮する必要はない 1996/05/25
                If TeMigi.sjNUM = JUGYO(SenJ).numMAX Then
                    '最後のレコードだった場合
                    '最大数へ持っていく
                    '前移動する必要がない
                    J = 0
                    'トップからの移動 後席への移動
                    For I = TeMigi.sKnum - TeMigi.sLEN + 1 To JUGYO(SenJ).numMAX
                        J = J + 1
                        JUGYO(SenJ).intDnum(I) = 0
                        JUGYO(SenJ).intHnum(I) = 0
                        JUGYO(SenJ).intHOPT(I) = 0
                        JUGYO(SenJ).intJnum(I) = 0   'レコード番号Ｌ
                        JUGYO(SenJ).intKnum(I) = 0   'レコード番号Ｋ
                    Next I
                    JUGYO(SenJ).numMAX = JUGYO(SenJ).numMAX - J '最大授業数
                Else
                    J = 0
                    ' Otherwise every entry after the block moves down by sLEN, and its intJnum
                    ' and intKnum drop by sLEN. The last sLEN entries are zeroed. J counts entries
                    ' whose intJnum equals sjNUM, read before they are overwritten. With numMAX
                    ' 10, sjNUM 4 and sLEN 2, entries 4 through 8 take 6 through 10, entries 9 and
                    ' 10 are cleared, and numMAX becomes 8.
                    For I = TeMigi.sjNUM To JUGYO(SenJ).numMAX
                        If JUGYO(SenJ).intJnum(I) = TeMigi.sjNUM Then J = J + 1
                        If I < JUGYO(SenJ).numMAX - TeMigi.sLEN + 1 Then
                            'トップからの移動 後席への移動
                            JUGYO(SenJ).intDnum(I) = JUGYO(SenJ).intDnum(I + TeMigi.sLEN)
                            JUGYO(SenJ).intHnum(I) = JUGYO(SenJ).intHnum(I + TeMigi.sLEN)
                            JUGYO(SenJ).intHOPT(I) = JUGYO(SenJ).intHOPT(I + TeMigi.sLEN)
                            JUGYO(SenJ).intJnum(I) = JUGYO(SenJ).intJnum(I + TeMigi.sLEN) - TeMigi.sLEN
                            JUGYO(SenJ).intKnum(I) = JUGYO(SenJ).intKnum(I + TeMigi.sLEN) - TeMigi.sLEN
                        Else
                            'トップからの移動 後席への移動
                            JUGYO(SenJ).intDnum(I) = 0
                            JUGYO(SenJ).intHnum(I) = 0
                            JUGYO(SenJ).intHOPT(I) = 0
                            JUGYO(SenJ).intJnum(I) = 0   'レコード番号Ｌ
                            JUGYO(SenJ).intKnum(I) = 0   'レコード番号Ｋ
                            ' Only CRLT(0) is touched here. The cleared position gets a full-width
                            ' space.
                            Mid(JUGYO(SenJ).CRLT(0).jFlg, I, 1) = "　"
                        End If
                    Next I
                    JUGYO(SenJ).numMAX = JUGYO(SenJ).numMAX - J '最大授業数
                End If
            Else
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1 '更新フラグＯＮ
                sItteS(SenS)
                If TeMigi.sjNUM = Sentaku(SenS).numMAX Then
                    '最後のレコードだった場合
                    '最大数へ持っていく
                    '前移動する必要がない
                    J = 0
                    ' Same removal for the choice table, using the same index range and count.
                    For I = TeMigi.sKnum - TeMigi.sLEN + 1 To Sentaku(SenS).numMAX
                        J = J + 1
                        Sentaku(SenS).intDnum(I) = 0
                        Sentaku(SenS).intHnum(I) = 0
                        Sentaku(SenS).intHOPT(I) = 0
                        Sentaku(SenS).intJnum(I) = 0
                        Sentaku(SenS).intKnum(I) = 0
                    Next I
                    Sentaku(SenS).numMAX = Sentaku(SenS).numMAX - J '最大授業数
                Else
                    '後席への移動
                    J = 0
                    For I = TeMigi.sjNUM To Sentaku(SenS).numMAX
                        If Sentaku(SenS).intJnum(I) = TeMigi.sjNUM Then J = J + 1
                        If I < Sentaku(SenS).numMAX - TeMigi.sLEN + 1 Then
                            Sentaku(SenS).intDnum(I) = Sentaku(SenS).intDnum(I + TeMigi.sLEN)
                            Sentaku(SenS).intHnum(I) = Sentaku(SenS).intHnum(I + TeMigi.sLEN)
                            Sentaku(SenS).intHOPT(I) = Sentaku(SenS).intHOPT(I + TeMigi.sLEN)
                            Sentaku(SenS).intJnum(I) = Sentaku(SenS).intJnum(I + TeMigi.sLEN) - TeMigi.sLEN
                            Sentaku(SenS).intKnum(I) = Sentaku(SenS).intKnum(I + TeMigi.sLEN) - TeMigi.sLEN
                            ' Each CRLT row's jFlg character moves with its entry, so flags stay
                            ' aligned with the shifted positions.
                            For II = 1 To Sentaku(SenS).intCRLTMAX

                                Mid(Sentaku(SenS).CRLT(II).jFlg, I, 1) = Mid(Sentaku(SenS).CRLT(II).jFlg, I + TeMigi.sLEN, 1)
                            Next II
                        Else
                            '最終レコードの場合　前移動する必要がない　ただしスペースが空くのを解消することと最大人数を変える
                            Sentaku(SenS).intDnum(I) = 0
                            Sentaku(SenS).intHnum(I) = 0
                            Sentaku(SenS).intHOPT(I) = 0
                            Sentaku(SenS).intJnum(I) = 0
                            Sentaku(SenS).intKnum(I) = 0
                            For II = 1 To Sentaku(SenS).intCRLTMAX
                                ' Vacated flag positions get a half-width space in every CRLT row.
                                Mid(Sentaku(SenS).CRLT(II).jFlg, I, 1) = " "
                            Next II
                        End If
                    Next I
                    Sentaku(SenS).numMAX = Sentaku(SenS).numMAX - J
                    If Sentaku(SenS).numMAX < 0 Then
                        '相互に同じものがある場合 0行目が最大数になることがある
                        Sentaku(SenS).numMAX = Sentaku(SenS).numMAX
                    End If
                End If
            End If

        End If
        ' Runs whether or not anything was removed.
        sJSSETALL(True)
        sfrmPaintALL()
    End Sub

    Private Sub CopyToClipB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToClipB.Click
        ' sender must be a menu item of a context menu (PopGrid finds its grid). The POPJCel
        ' handlers pass their own sender.
        If TypeOf PopGrid(sender) Is DBDataGridView Then
            Dim DGV As DBDataGridView = PopGrid(sender)
            ' With no selected cells, the clipboard is left unchanged.
            If DGV.SelectedCells Is Nothing OrElse DGV.SelectedCells.Count <= 0 Then Exit Sub
            ' GetClipboardContent packages the selected cells, and SetDataObject places them on
            ' the clipboard.
            Clipboard.SetDataObject(DGV.GetClipboardContent())
        End If
    End Sub

    Private Sub PasteFromClipB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteFromClipB.Click
        If TypeOf PopGrid(sender) Is DBDataGridView Then
            Dim DGV As DBDataGridView = PopGrid(sender)
            DGV.PasteData(1)
        End If
    End Sub

    ''' <summary>
    ''' The grid a cell item's menu was opened on. The lesson grids open their menus with
    ''' Show(grid, x, y), which leaves SourceControl unset on Mono (only a control's own
    ''' ContextMenuStrip sets it there), so those two menus name their grid.
    ''' </summary>
    Private Function PopGrid(ByVal item As ToolStripItem) As Control
        If item.Owner Is popupJyugyo Then Return frmJyugyo.Instance.grdJyu
        If item.Owner Is popupSJyugyo Then Return frmSJyugyo.Instance.grdSJyu
        ' Every other menu relies on SourceControl. When that is Nothing, the callers' TypeOf test
        ' fails, so copy and paste do nothing.
        Return CType(item.Owner, ContextMenuStrip).SourceControl
    End Function

    ''' <summary>
    ''' Passes its own sender, whose owner is a lesson menu, so PopGrid returns the lesson grid
    ''' directly.
    ''' </summary>
    Private Sub POPJCelCOPY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles POPJCelCOPY.Click
        '★１４日の変更
        CopyToClipB_Click(sender, e)
    End Sub

    Private Sub POPJCelPASTE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles POPJCelPASTE.Click
        '★１４日の変更
        PasteFromClipB_Click(sender, e)
    End Sub

    Private Sub PopDGV_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopDGV.Opening
        '★１４日の変更
        If TypeOf sender.SourceControl Is DBDataGridView Then
            Dim DGV As DBDataGridView = sender.SourceControl
            ' Copy and paste are enabled only when the grid under the menu has a selection. If the
            ' menu did not open on a DBDataGridView, both items keep their last state.
            If DGV.SelectedCells Is Nothing OrElse DGV.SelectedCells.Count <= 0 Then
                CopyToClipB.Enabled = False
                PasteFromClipB.Enabled = False
            Else
                CopyToClipB.Enabled = True
                PasteFromClipB.Enabled = True
            End If
        End If
    End Sub
    Private Sub mdi2020_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        'クリックされたものが小さくなっていたときサイズを戻す
        'これないと、妙なことになることがある このとき位置がマイナス

        If Me.ActiveMdiChild IsNot Nothing Then
            ' A minimized child is set back to Normal when activated, and a negative Top or Left
            ' is moved to 0 so its corner lies inside the client area.
            If Me.ActiveMdiChild.WindowState = FormWindowState.Minimized Then
                Me.ActiveMdiChild.WindowState = FormWindowState.Normal
            End If
            If Me.ActiveMdiChild.Top < 0 Then
                Me.ActiveMdiChild.Top = 0
            End If
            If Me.ActiveMdiChild.Left < 0 Then
                Me.ActiveMdiChild.Left = 0
            End If
        End If
    End Sub

    Private Sub popITIRAN_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles popITIRAN.Closing
        ' When the menu closes without an item being chosen (clicking away, Escape and similar),
        ' both TeDDS and TeDDD are cleared. When an item was clicked, they are left for that
        ' item's handler.
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            sTeTCRTClear(TeDDS)
            sTeTCRTClear(TeDDD)
        End If
    End Sub

    Private Sub popupSJyugyo_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popupSJyugyo.Opening
        ' 一覧２ポップアップメニュー
        If popSINDEX > Sentaku(popSENNO).intCRLTMAX Then
            popSJDEL.Enabled = False
            popSJEDIT.Enabled = False
            popSJCUT.Enabled = False
        Else
            popSJDEL.Enabled = True
            popSJEDIT.Enabled = True
            popSJCUT.Enabled = True
        End If
    End Sub

    Private Sub popITIRANN_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles popITIRANN.Closing
        ' Same pattern as popITIRAN_Closing, but only TeDDS is cleared.
        If e.CloseReason = ToolStripDropDownCloseReason.ItemClicked Then
        Else
            sTeTCRTClear(TeDDS)
        End If
    End Sub

    Private Sub popITIRAN_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popITIRAN.Opening
        pop1Kanren.Enabled = True  '.NET変換で財が消えた
        ' The Kinsei item is offered only while the first option button on frmTenall2 is checked.
        If frmTenall2.Instance.Option1(0).Checked = True Then  '.NET変換で財が消えた
            pop1Kinsei.Enabled = True
        Else
            pop1Kinsei.Enabled = False
        End If
        ' SourceControl stays Nothing under Mono when the menu is opened by Show(control, x, y).
        Me.popITIRAN.SourceControl?.FindForm()?.BringToFront()
        ' The null-conditional chain skips bringing the form forward and focusing it when there is
        ' no source control or form.
        Me.popITIRAN.SourceControl?.FindForm()?.Focus()
    End Sub

End Class

' Event handlers behind the main window's context menus and several tool menu commands. They edit
' the JUGYO and Sentaku tables: removing or adding slots in the record picked through TeMigi,
' appending blank Sentaku records, moving flagged Sentaku records into JUGYO, opening a dropped
' file and merging a second file into the loaded data. Most edits first raise TesuCNT and
' ItteCount, set gintUpdateFlg and call the matching sItte* snapshot routines, so the snapshot
' comes before any change. Most then finish with sJSSETALL and sfrmPaintALL so the views rebuild
' from the changed tables.
Imports System.IO

Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

#Region "コンテキストメニュー"

    'コンテキストメニュー

#End Region

    Private Sub popITIRANN_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popITIRANN.Opening
        'xWビュークリック用ポップアップ
        If TeMigi.sCC = 0 And TeMigi.sLL = 0 And TeMigi.sRR = 0 And TeMigi.sTT = 0 Then
            Me.pop2Jyugyou.Enabled = False
            Me.pop2Koma.Enabled = False
            Me.pop2Kanren.Enabled = False

        Else
            Me.pop2Jyugyou.Enabled = True
            Me.pop2Koma.Enabled = True
            Me.pop2Kanren.Enabled = True
        End If
        ' This brings forward the form that owns the clicked control (SourceControl stays Nothing
        ' under Mono when the menu is opened by Show(control, x, y)).
        popITIRANN.SourceControl?.FindForm?.BringToFront()
        ' Focus follows the bring-to-front so the owning form takes keyboard input while the menu
        ' is open.
        popITIRANN.SourceControl?.FindForm?.Focus()
    End Sub


    Private Sub Pop1komaDel_Click(sender As Object, e As System.EventArgs) Handles Pop1komaDel.Click
        ' Runs the pop1Hazusi handler first with the same sender and arguments, before any slot is
        ' removed.
        pop1Hazusi_Click(sender, e)
        'コマ削除
        Dim ix, iy, ia As Integer
        Dim inty, ints, intr, intt As Integer
        Dim intj As Integer
        Dim intw As Integer
        inty = TeMigi.sCC
        ints = TeMigi.sRR
        intr = TeMigi.sLL
        intt = TeMigi.sTT
        intj = TeMigi.sJJ
        ' Both indexes come from TeMigi.sJJ; sSJ decides whether it indexes JUGYO (sSJ = 1) or
        ' Sentaku.
        intw = TeMigi.sJJ
        ' Acts only when sCC and sLL are positive, sTT is positive unless gSPFlg is 5, and sRR is
        ' positive unless gSPFlg2 is 5; otherwise only the refresh at the end runs.
        If inty > 0 And (intt > 0 Or gSPFlg = 5) And (ints > 0 Or gSPFlg2 = 5) And intr > 0 Then
            If TeMigi.sSJ = 1 Then
                ' Removing the last block just clears the tail, for example sKnum 5, sLEN 2 and
                ' numMAX 5 clears slots 4 and 5, so iy is 2 and numMAX becomes 3.
                If TeMigi.sjNUM = JUGYO(intj).numMAX Then
                    iy = 0
                    For ix = TeMigi.sKnum - TeMigi.sLEN + 1 To JUGYO(intj).numMAX
                        iy += 1
                        JUGYO(intj).intDnum(ix) = 0
                        JUGYO(intj).intHnum(ix) = 0
                        JUGYO(intj).intHOPT(ix) = 0
                        JUGYO(intj).intJnum(ix) = 0
                        JUGYO(intj).intKnum(ix) = 0
                    Next ix
                    JUGYO(intj).numMAX -= iy
                Else
                    iy = 0
                    ' Shifts every later slot down by sLEN and lowers its intJnum and intKnum by
                    ' sLEN, so the numbering stays contiguous; slots past numMAX - sLEN are
                    ' zeroed.
                    For ix = TeMigi.sjNUM To JUGYO(intj).numMAX
                        ' The test reads intJnum(ix) before this pass overwrites it, so iy counts
                        ' the slots of the removed block: a two-slot block at 2 and 3 gives iy 2.
                        If JUGYO(intj).intJnum(ix) = TeMigi.sjNUM Then iy += 1
                        If ix < JUGYO(intj).numMAX - TeMigi.sLEN + 1 Then
                            JUGYO(intj).intDnum(ix) = JUGYO(intj).intDnum(ix + TeMigi.sLEN)
                            JUGYO(intj).intHnum(ix) = JUGYO(intj).intHnum(ix + TeMigi.sLEN)
                            JUGYO(intj).intHOPT(ix) = JUGYO(intj).intHOPT(ix + TeMigi.sLEN)
                            JUGYO(intj).intJnum(ix) = JUGYO(intj).intJnum(ix + TeMigi.sLEN) - TeMigi.sLEN
                            JUGYO(intj).intKnum(ix) = JUGYO(intj).intKnum(ix + TeMigi.sLEN) - TeMigi.sLEN
                        Else
                            JUGYO(intj).intDnum(ix) = 0
                            JUGYO(intj).intHnum(ix) = 0
                            JUGYO(intj).intHOPT(ix) = 0
                            JUGYO(intj).intJnum(ix) = 0
                            JUGYO(intj).intKnum(ix) = 0
                            ' Only the vacated tail slots have their CRLT(0) flag character set to
                            ' a full-width space in this branch.
                            Mid(JUGYO(intj).CRLT(0).jFlg, ix, 1) = "　"
                        End If
                    Next ix
                    JUGYO(intj).numMAX -= iy
                End If
            Else
                If TeMigi.sjNUM = Sentaku(intw).numMAX Then
                    iy = 0
                    For ix = TeMigi.sKnum - TeMigi.sLEN + 1 To Sentaku(intw).numMAX
                        iy += 1
                        Sentaku(intw).intDnum(ix) = 0
                        Sentaku(intw).intHnum(ix) = 0
                        Sentaku(intw).intHOPT(ix) = 0
                        Sentaku(intw).intJnum(ix) = 0
                        Sentaku(intw).intKnum(ix) = 0
                    Next ix
                    Sentaku(intw).numMAX -= iy
                Else
                    iy = 0
                    For ix = TeMigi.sjNUM To Sentaku(intw).numMAX
                        If Sentaku(intw).intJnum(ix) = TeMigi.sjNUM Then iy += 1
                        If ix < Sentaku(intw).numMAX - TeMigi.sLEN + 1 Then
                            Sentaku(intw).intDnum(ix) = Sentaku(intw).intDnum(ix + TeMigi.sLEN)
                            Sentaku(intw).intHnum(ix) = Sentaku(intw).intHnum(ix + TeMigi.sLEN)
                            Sentaku(intw).intHOPT(ix) = Sentaku(intw).intHOPT(ix + TeMigi.sLEN)
                            Sentaku(intw).intJnum(ix) = Sentaku(intw).intJnum(ix + TeMigi.sLEN) - TeMigi.sLEN
                            Sentaku(intw).intKnum(ix) = Sentaku(intw).intKnum(ix + TeMigi.sLEN) - TeMigi.sLEN
                            ' Each CRLT row's flag string is shifted by the same sLEN, so the
                            ' per-slot flag characters stay aligned with the moved slots.
                            For ia = 1 To Sentaku(intw).intCRLTMAX
                                Mid(Sentaku(intw).CRLT(ia).jFlg, ix, 1) = Mid(Sentaku(intw).CRLT(ia).jFlg, ix + TeMigi.sLEN, 1)
                            Next ia
                        Else
                            Sentaku(intw).intDnum(ix) = 0
                            Sentaku(intw).intHnum(ix) = 0
                            Sentaku(intw).intHOPT(ix) = 0
                            Sentaku(intw).intJnum(ix) = 0
                            Sentaku(intw).intKnum(ix) = 0
                            For ia = 1 To Sentaku(intw).intCRLTMAX
                                Mid(Sentaku(intw).CRLT(ia).jFlg, ix, 1) = " "
                            Next ia
                        End If
                    Next ix
                    Sentaku(intw).numMAX -= iy
                    If Sentaku(intw).numMAX < 0 Then Sentaku(intw).numMAX = Sentaku(intw).numMAX
                End If
            End If
        End If
        ' The refresh runs even when the selection test failed and nothing was removed.
        sJSSETALL(True)
        sfrmPaintALL()
    End Sub

    Private Sub Pop2komaAdd_Click(sender As Object, e As System.EventArgs) Handles Pop2komaAdd.Click
        'コマ追加クリック
        Dim ix, ia As Integer
        Dim ix1 As Integer
        Dim inty, ints, intr, intt As Integer
        Dim intj As Integer
        Dim intw As Integer
        inty = TeMigi.sCC
        ints = TeMigi.sRR
        intr = TeMigi.sLL
        intt = TeMigi.sTT
        intj = TeMigi.sJJ
        intw = TeMigi.sJJ
        If inty > 0 And (intt > 0 Or gSPFlg = 5) And (ints > 0 Or gSPFlg2 = 5) And intr > 0 Then
            If TeMigi.sSJ = 1 Then
                ' A class holds at most 32 slots; at the limit a message is shown and no undo
                ' snapshot is taken.
                If JUGYO(intj).numMAX < 32 Then
                    'undo処理
                    TesuCNT += 1
                    ItteCount += 1
                    gintUpdateFlg = 1
                    sItteJ(intj)
                    'undo処理
                    ix1 = JUGYO(intj).numMAX
                    JUGYO(intj).numMAX += 1
                    ' Every slot up to the new numMAX is renumbered 1..n with flag ○ and intHOPT
                    ' 10, and slots above it are refilled from JUGYO(0), so intJnum and intKnum
                    ' match their index afterward.
                    For ix = 1 To 32
                        If ix <= JUGYO(intj).numMAX Then
                            Mid(JUGYO(intj).CRLT(0).jFlg, ix, 1) = "○"
                            JUGYO(intj).intJnum(ix) = ix
                            JUGYO(intj).intKnum(ix) = ix
                            JUGYO(intj).intHOPT(ix) = 10
                            JUGYO(intj).intHOPT(ix) = 10
                        Else
                            JUGYO(intj).intJnum(ix) = JUGYO(0).intJnum(ix)
                            JUGYO(intj).intKnum(ix) = JUGYO(0).intKnum(ix)
                            JUGYO(intj).intHOPT(ix) = JUGYO(0).intHOPT(ix)
                        End If
                    Next ix
                Else
                    MsgBox("この授業はこれ以上増やすことができません。別途授業を登録してください。")
                End If

            Else
                'undo処理
                TesuCNT += 1
                ItteCount += 1
                gintUpdateFlg = 1
                ' Here the snapshot and counters are updated before the 32-slot check, so a
                ' refused add still counts as a step.
                sItteS(intw)
                'undo処理
                If Sentaku(intw).numMAX < 32 Then
                    Sentaku(intw).numMAX += 1

                    ' Only the new last slot is initialised here, with intHOPT 30 and an ○ flag in
                    ' every CRLT row; the existing slots keep their values.
                    ix = Sentaku(intw).numMAX
                    Sentaku(intw).intDnum(ix) = 0
                    Sentaku(intw).intHnum(ix) = 0
                    Sentaku(intw).intHOPT(ix) = 30
                    Sentaku(intw).intJnum(ix) = ix
                    Sentaku(intw).intKnum(ix) = ix
                    For ia = 1 To Sentaku(intw).intCRLTMAX
                        Mid(Sentaku(intw).CRLT(ia).jFlg, ix, 1) = "○"
                    Next ia
                Else
                    MsgBox("この授業はこれ以上増やすことができません。別途授業を登録してください。")
                End If
            End If
        End If
        sJSSETALL(True)
        sfrmPaintALL()
    End Sub

    Private Sub popITIRANK_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popITIRANK.Opening
        'すけじゅーる表クリック用ポップアップ
        popITIRANK.SourceControl?.FindForm?.BringToFront()
        popITIRANK.SourceControl?.FindForm?.Focus()
        ' When sCRLT is 3, five items are disabled; pop1KinseiK is enabled only when sCRLT is 4,
        ' on a separate test.
        If TeDDS.sCRLT = 3 Then
            Me.pop1HazusiK.Enabled = False
            Me.pop1HuriK.Enabled = False
            Me.pop1idoK.Enabled = False
            Me.pop1JyugyouK.Enabled = False
            Me.pop1TuKakuK.Enabled = False

        Else
            Me.pop1HazusiK.Enabled = True
            Me.pop1HuriK.Enabled = True
            Me.pop1idoK.Enabled = True
            Me.pop1JyugyouK.Enabled = True
            Me.pop1TuKakuK.Enabled = True
        End If
        If TeDDS.sCRLT = 4 Then
            Me.pop1KinseiK.Enabled = True
        Else
            Me.pop1KinseiK.Enabled = False
        End If
    End Sub

    Private Sub Pop1komaAdd_Click(sender As Object, e As System.EventArgs) Handles Pop1komaAdd.Click
        Pop2komaAdd_Click(sender, e)
    End Sub


    Private Sub popupSentakuA_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popupSentakuA.Opening
        ' Paste is offered only when cutSAFLG is nonzero.
        If cutSAFLG = 0 Then
            Me.popSAPASTE.Enabled = False
        Else
            Me.popSAPASTE.Enabled = True
        End If
    End Sub

    Private Sub menuJSJaddSJ_Click(sender As Object, e As System.EventArgs) Handles menuJSJaddSJ.Click
        TesuCNT += 1
        ItteCount += 1
        gintUpdateFlg = 1
        ' The snapshot is taken before the prompt, so the step is counted even if the input is
        ' rejected.
        sItteS(gintSJyugyo)

        Dim fromText As String = InhInputBox("追加する選択授業の数を指定してください。", "空白の選択授業の追加", "1", -1, -1)
        Dim addNum As Integer, j As Integer

        ' Anything that does not parse as a positive integer adds nothing; an empty reply is
        ' ignored silently and any other bad reply shows a message.
        If Integer.TryParse(fromText, addNum) AndAlso addNum > 0 Then

            For j = 1 To addNum
                gintSJyugyo += 1

                ' The array is kept one element past the last used index; with gintSJyugyo 3 and
                ' addNum 2, records 4 and 5 are created and the upper bound ends at 6.
                ReDim Preserve Sentaku(gintSJyugyo + 1)
                Sentaku(0).strName = ""
                Sentaku(0).strName1 = ""
                Sentaku(0).strName2 = ""

                Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
                Sentaku(gintSJyugyo).intNum = gintSJyugyo

                ' Each new record gets its own copy of gintKihon.iNM, so changing one record's
                ' iOPT does not change the template or the other records.
                Sentaku(gintSJyugyo).iOPT = DirectCast(gintKihon.iNM.Clone(), Integer(,))
                Sentaku(gintSJyugyo).strName = "選択" & CStr(gintSJyugyo)
                Sentaku(gintSJyugyo).strName1 = "選択" & CStr(gintSJyugyo)
                Sentaku(gintSJyugyo).strName2 = "選択" & CStr(gintSJyugyo)
                Sentaku(gintSJyugyo).JName(0) = ""
                Sentaku(gintSJyugyo).JName1(0) = ""
                Sentaku(gintSJyugyo).JName2(0) = ""
                ' A new record starts with one slot numbered 1 with intHOPT 30, the same values
                ' Pop2komaAdd gives a new Sentaku slot.
                Sentaku(gintSJyugyo).numMAX = 1
                Sentaku(gintSJyugyo).JName(1) = ""
                Sentaku(gintSJyugyo).JName1(1) = ""
                Sentaku(gintSJyugyo).JName2(1) = ""
                Sentaku(gintSJyugyo).intHOPT(1) = 30
                Sentaku(gintSJyugyo).intJnum(1) = 1
                Sentaku(gintSJyugyo).intKnum(1) = 1
            Next

            sfrmPaintALL()
            MsgBox(addNum & "個の空白の選択授業が追加されました。", , "空白の選択授業の追加：完了")

            ' S_PrepareForAI is called only for the last record added in this batch.
            Sentaku(gintSJyugyo).S_PrepareForAI()

        ElseIf fromText <> "" Then
            MsgBox("数字以外の文字列が入力されたか、１未満の数字が入力された可能性があります。", , "入力内容の確認")
            Exit Sub
        End If

    End Sub

    Private Sub MenuJSJconvertStoJ_Click(sender As Object, e As System.EventArgs) Handles MenuJSJconvertStoJ.Click
        '選択授業を単独授業に変換
        frmSenCheck.Instance.TitleText = "選択授業の単独授業への変換"

        If frmSenCheck.Instance.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' FLG = 1 in gintPrnOptSen marks a Sentaku record chosen in the dialog; with none marked,
        ' nothing is changed.
        If Array.TrueForAll(gintPrnOptSen, Function(tptbl) (tptbl.FLG <> 1)) Then
            FenteRio.MsgBaloon("何も選択されていなかったため、操作はキャンセルされました。", MsgBoxStyle.OkOnly, "選択授業の変換")
            Exit Sub
        End If


        Dim jyugyoBuf As New List(Of TblAllJYUGYO)
        TesuCNT += 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteJ(gintJyugyo)
        sItteS(0)

        ReDim Preserve PwkSENTAKU(gintSJyugyo + 1)
        PwkSENTAKU(gintSJyugyo + 1) = New TblAllJYUGYO(True)
        ' A fresh PwkSENTAKU(0) is copied back into Sentaku(0) below, so slot 0 is reset as well.
        PwkSENTAKU(0) = New TblAllJYUGYO(True)

        Dim SentakuCount As Integer = 0

        ' Splits the records: flagged ones are cloned into jyugyoBuf, and the rest are packed from
        ' index 1 upward, for example with 4 records and 2 and 4 flagged, record 1 stays 1 and
        ' record 3 becomes 2.
        For i As Integer = 1 To gintSJyugyo
            If gintPrnOptSen(i).FLG = 1 Then
                jyugyoBuf.Add(Sentaku(i).Clones)
            Else
                SentakuCount += 1
                PwkSENTAKU(SentakuCount) = tblGoudoClones(Sentaku(i))
            End If
        Next

        For l As Integer = 0 To SentakuCount
            Sentaku(l) = tblGoudoClones(PwkSENTAKU(l))
        Next

        ' Entries above the new count stay in the array but lie outside gintSJyugyo, so code that
        ' loops to gintSJyugyo does not reach them.
        gintSJyugyo = SentakuCount


        If jyugyoBuf.Count > 0 Then
            For Each j As TblAllJYUGYO In jyugyoBuf
                Dim j2() As TblAllJYUGYO
                Dim IRAN As Short = 1
                j2 = j.ConvertToJyugyo(IRAN, j.intCRLTMAX)

                ' A record whose conversion yields Nothing or an empty array is skipped; each
                ' result is appended after the current last JUGYO index.
                If j2 Is Nothing OrElse j2.Length <= 0 Then
                    Continue For
                End If

                MainAndSub.AddJyuGyoRange(j2, gintJyugyo + 1)
            Next

            MsgBox("選択授業が単独の授業に変換されました。", , "選択授業の変換")
        End If

        sJSSETALL(True)
        sfrmPaintALL()


    End Sub

    Private Sub MenuLearn_Click(sender As Object, e As System.EventArgs) Handles MenuLearn.Click
        TENAOSINEXT.MenuLearnClick()
    End Sub

    Private Sub mdi2020_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        'ドラッグアンドドロップで開く
        Try
            ' Any exception during the drop, including a drop with no file list, is caught and
            ' discarded with no message.
            Dim data() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

            'ファイルのパスのみ取り出す
            If data.Length = 1 Then
                'ドロップされたものがファイルのとき
                If InStr(1, Strings.Right(data(0), 3), "ide", CompareMethod.Text) > 0 OrElse InStr(1, Strings.Right(data(0), 4), "idex", CompareMethod.Text) > 0 Then
                    If MsgBox("ドロップされたファイルを開きますか？", MsgBoxStyle.OkCancel, "ドラッグ＆ドロップの確認") = MsgBoxResult.Ok Then
                        subUNLoadAll()
                        ' A return value of 0 from funGetIdeFile marks success; any other value
                        ' puts the title in an error state, sets mode 0 and returns without
                        ' repainting.
                        If funGetIdeFile(data(0)) = 0 Then
                            gstrDataFileName = IO.Path.GetFileName(data(0))
                            ' The stored folder keeps a trailing separator so name and folder can
                            ' be joined by plain concatenation, as subPutRecentFiles does next.
                            gstrDataPathName = IO.Path.GetDirectoryName(data(0)) & IO.Path.DirectorySeparatorChar
                            Me.Text = "ミライのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName
                            gintModeFLG = 2
                            subMenuSET()
                            MainAndSub.subPutRecentFiles(gstrDataPathName & gstrDataFileName)
                            RegSort(0)
                            SetREPandTena()
                        Else
                            Me.Text = "ミライのＡＩ時間割 2021 Pro 体験版" & "　" & "(エラー)"
                            gintModeFLG = 0
                            subMenuSET()
                            Exit Sub
                        End If
                        sfrmPaintALL()
                    End If
                End If
            ElseIf frmNameBAK.length < 5 Then
                'ドロップされたものが複数ファイルのとき

            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub menuPICS_Click(sender As Object, e As System.EventArgs) Handles menuPICS.Click
        PrnPICS.Instance.Show()
        PrnPICS.Instance.BringToFront()
    End Sub

    Public Sub menuketugoOP_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles menuketugoOP.Click
        ' The form is shown without an owner and restored to normal size if it was minimized.
        My.Forms.frmMerOption.Show()
        My.Forms.frmMerOption.BringToFront()
        My.Forms.frmMerOption.WindowState = FormWindowState.Normal
    End Sub


    Public Sub menuObiO_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles menuObiO.Click
        ' Shown with this window as owner; DoEvents lets pending window messages be handled before
        ' the handler returns.
        My.Forms.frmObiOption.Show(Me)
        My.Forms.frmObiOption.BringToFront()
        My.Forms.frmObiOption.WindowState = FormWindowState.Normal
        Application.DoEvents()
    End Sub

    Private Sub menuObiSASIKAE_Click(sender As Object, e As System.EventArgs) Handles menuObiSASIKAE.Click
        My.Forms.frmObisasikae.ShowDialog(Me)
    End Sub

    Public Sub menuketuM_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles menuketuM.Click
        ' The Static flag blocks re-entry while a merge is running, and every return path that
        ' passes the guard clears it.
        Static MAIN_Enabled As Boolean

        If MAIN_Enabled = True Then
            Exit Sub
        End If
        MAIN_Enabled = True

        SetMousePtr(gintMOUSE_HOURGLASS)

        Dim strPrompt As String
        ' With no file loaded yet, the user is told first and the open command runs, so there is a
        ' base timetable to merge into.
        If gstrDataFileName = "" Then
            strPrompt = "最初に結合元の時間割ファイルを読み込みます"


            MsgBox(strPrompt, MsgBoxStyle.OkOnly, "読み込みの確認")
            menuOpen_Click(menuOpen, New System.EventArgs())

        End If

        ' fstrGetPathName returns an empty string when no file is chosen, which ends the command
        ' and clears the guard.
        Dim LatestEndvalue2 As Integer = 13
        Dim filter As String = ""
        Dim strPath As String = fstrGetPathName(LatestEndvalue2, filter)
        If strPath = "" Then
            MAIN_Enabled = False
            SetMousePtr(gintMOUSE_DEFAULT)
            Exit Sub
        End If

        ' The merge module keeps its own copies of gstrGetFile and gstrGetPath before loading
        ' begins.
        ketugou.gstrMDataFileName = gstrGetFile
        ketugou.gstrMDataPathName = gstrGetPath

        SetMousePtr(gintMOUSE_HOURGLASS)

        ketugou.subInitTBLM()
        ' The main window stays disabled while the second file is loaded and merged, and is
        ' re-enabled on both exit paths.
        Me.Enabled = False
        If InStr(1, Strings.Right(strPath, 3), "ide", CompareMethod.Text) > 0 OrElse InStr(1, Strings.Right(strPath, 4), "idex", CompareMethod.Text) > 0 Then
            TesuCNT += 1
            ItteCount += 1
            gintUpdateFlg = 1
            ' Every table is snapshotted before merging, so one undo step covers the whole merge.
            sItteK()
            sItteO()
            sItteS(0)
            sItteJ(0)
            sItteC(0)
            sItteR(0)
            sItteL(0)
            sItteT(0)
            If InStr(1, Strings.Right(strPath, 3), "ide", CompareMethod.Text) > 0 AndAlso ketugou.funGetIdeFileM(strPath) = 0 Then
                ketugou.FunMergeFile(strPath)
                Me.Text = Me.Text & " + " & ketugou.gstrMDataFileName
                ketugou.gstrReport = "を結合"
                gintUpdateFlg = 1
            ElseIf InStr(1, Strings.Right(strPath, 4), "idex", CompareMethod.Text) > 0 AndAlso ketugou.funGetIdexFileM(strPath) = 0 Then
                ketugou.FunMergeFile(strPath)
                Me.Text = Me.Text & " + " & ketugou.gstrMDataFileName
                ketugou.gstrReport = "を結合"
                gintUpdateFlg = 1
            End If
        Else
            MsgBox("この形式のデータは結合処理できません。ミライのＡＩ時間割形式のファイルを指定してください。", MsgBoxStyle.OkOnly, "確認")
            Me.Enabled = True
            SetMousePtr(gintMOUSE_DEFAULT)
            GoTo MAIN_Exit
        End If

        Me.Enabled = True
        SetMousePtr(gintMOUSE_DEFAULT)
        ' After a merge, sJSSETNOKORI runs too and the report window is painted directly instead
        ' of waiting for a repaint.
        sJSSETALL(False)
        sJSSETNOKORI()
        sfrmPaintALL()
        frmAutoReport.Instance.Show()
        frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
        SetMousePtr(gintMOUSE_DEFAULT)

        ' When NOKORIMsgFlg is 1, the message reports gintNOKORI as the number of leftover slots.
        If ketugou.NOKORIMsgFlg = 1 Then
            MsgBox("ほかの授業と重複するコマが残りゴマとなりました。詳細はログをご覧ください。残りゴマ数：" & gintNOKORI, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "授業の重複配置")
        End If


MAIN_Exit:
        MAIN_Enabled = False
    End Sub

End Class

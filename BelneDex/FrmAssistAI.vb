' Shows the NOKORI entries in grdNokori, one row per entry below a hidden header row, and lets the
' user re-sort them, run a retry pass over them, or open the forms that edit the lesson, class,
' room, subject and teacher behind a row. Load fills the header, restores column widths from the
' registry and calls FrmAssistAI_Paint. Paint rebuilds NOKORI through sJSSETNOKORI, writes the
' names and colours cells from the AnCountOf dictionaries. NOKORI(0).intNum holds the entry count,
' so entries run from index 1 and grid row i shows NOKORI(i). The global gintDAME blocks Paint
' while it is positive, and static Busy flags stop handlers from re-entering while DoEvents runs.
Imports VB = Microsoft.VisualBasic

Public Class FrmAssistAI
    Dim iJYUCount As Integer
    Dim sFin As Boolean = False
    Public Command2() As Button
    Private Shared _instance As FrmAssistAI
    ''' <summary>
    ''' Single shared instance, created again when it is first requested or after the previous form
    ''' has been disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance As FrmAssistAI
        Get
            ' _instanceが破棄されている場合、再生成
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New FrmAssistAI
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Creating the form also makes it a child of mdi2020.Instance and shows that parent, so the
    ''' parent exists whenever this form does.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        'ウィンドウを閉じる
        On Error Resume Next
        Me.Close()


    End Sub


    ''' <summary>
    ''' The sort type comes from the Tag of the clicked button. Zero rebuilds NOKORI in its own
    ''' order through sJSSETNOKORI, and any other value sorts it through SsortNokori. The choice is
    ''' stored in GIntSortTypeOfNokori and in the registry.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_0.Click, _Command2_1.Click, _Command2_2.Click, _Command2_3.Click, _Command2_4.Click

        Dim ntype As Integer
        Static Busy As Boolean


        ntype = CInt(eventSender.Tag)
        Dim TeNOKORI As New TblNOKORI

        ' With fewer than two entries there is nothing to reorder.
        If NOKORI(0).intNum < 2 Then Exit Sub
        ' Static Busy ignores clicks that arrive through the DoEvents call below or during a
        ' repaint.
        If Busy = True Then Exit Sub
        Busy = True

        GIntSortTypeOfNokori = ntype

        If ntype <> 0 Then
            Call SsortNokori(ntype)
        Else
            Call sJSSETNOKORI()
        End If

        Call sfrmPaintALL()
        SaveSetting("belneDexT", "OPTION", "NOKORITYPE", GIntSortTypeOfNokori)

        Busy = False

        System.Windows.Forms.Application.DoEvents()

    End Sub

    '残り駒処理
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Dim intS As Integer, intJ As Integer, intOKNokori As Integer
        Dim blnAIview As Boolean
        Dim bln As Boolean
        ' The view-menu state is read before processing so the report form can be reopened at the
        ' end only if it was checked.
        blnAIview = mdi2020.Instance.menuView.Checked

        bln = False
        ' Passing False disables the UI items for the length of the run. The same call with True
        ' restores them near the end.
        subEnabledAll(bln) '印刷中非表示項目を非表示

        ' gintDAME = 1 makes FrmAssistAI_Paint return at once for the whole run. gintCHUDAN is
        ' cleared so that only a request made during this run counts.
        gintDAME = 1
        gintCHUDAN = 0
        TesuCNT = TesuCNT + 1

        ItteCount = ItteCount + 1

        gintUpdateFlg = 1

        '○基本編集チェック
        Call sItteS(0)
        Call sItteJ(0)


        mdi2020.Instance.MainMenu1.Enabled = False

        frmMsg.Instance.Show()
        frmMsg.Instance.Enabled = True
        frmMsg.Instance.Text = "残り駒処理"
        frmMsg.Instance.lblMessage.Text = "残り駒の処理（準備中）"
        frmMsg.Instance.comCHUDAN.Visible = True

        'リスト作成
        bln = True
        ' A result of 2 from fChkSRT, or an earlier interrupt request, only raises gintCHUDAN to 1
        ' and shows an error. The run still continues to the processing below.
        If fChkSRT(bln) = 2 Or gintCHUDAN > 0 Then
            gintCHUDAN = 1
            MsgBox("授業の設定にエラーがあります", MsgBoxStyle.OkOnly, "残り駒処理")
        End If

        Call TenaTBLMake()
        ' Each array is resized to its current count plus one, keeping its existing contents.
        ReDim Preserve InClass2020(gintClass + 1)
        ReDim Preserve InClass2020(gintClass + 1)
        ReDim Preserve InRoom2020(gintRoom + 1)
        ReDim Preserve InRoom2020(gintRoom + 1)
        ReDim Preserve InLesson2020(gintLesson + 1)
        ReDim Preserve InLesson2020(gintLesson + 1)
        ReDim Preserve InTeach2020(gintTeach + 1)
        ReDim Preserve InTeach2020(gintTeach + 1)


        '再描写
        Call sJSSETALL(False)


        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000

        ' Time limit defaults to 300. A gintTryLIMIT of 5 or more replaces it, while smaller
        ' values are ignored.
        gintLIMIT = 300
        If gintTryLIMIT >= 5 Then gintLIMIT = gintTryLIMIT

        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True
        frmMsg.Instance.picBox.Visible = True

        ' With no entries left, gintCHUDAN = 10 marks the "none remaining" outcome. That value
        ' picks the second message below.
        If gintNOKORI = 0 Then
            frmMsg.Instance.lblMessage.Text = "残り駒がありません。駒入れを終了します"
            gintCHUDAN = 10
        Else
            frmMsg.Instance.lblMessage.Text = "駒の再評価と残り駒の再試行中です"
        End If

        gintKamokuLL = 0
        intS = 0
        intOKNokori = 0
        intJ = 0
        ' fSenDO and fJYUDO are both called with mode 2, and their results go to intS and
        ' intOKNokori.
        intS = fSenDO(2)
        intOKNokori = fJYUDO(2)

        If intS = 0 And intOKNokori = 0 And gintNOKORI = 0 Then intJ = 1

        '終了メッセージ
        If frmMsg.Instance.Timer2.Enabled = False Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            MsgBox("処理を中断しました", MsgBoxStyle.OkOnly, "残り駒処理")
        ElseIf gintCHUDAN = 10 Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            MsgBox("残り駒がありませんでした", MsgBoxStyle.OkOnly, "残り駒処理")
        Else
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()
            MsgBox("残り駒処理を一巡しました（残り駒　" & gintNOKORI & "）", MsgBoxStyle.OkOnly, "残り駒処理")

        End If

        ' The interrupt flag is cleared before the UI comes back, so the next run starts clean.
        gintCHUDAN = 0
        If blnAIview = True Then
            frmAutoReport.Instance.Show()
        End If


        bln = True
        subEnabledAll(bln) '印刷中非表示項目を非表示


        '再描写
        Call sfrmPaintALL()

        ' The TeNA table built by TenaTBLMake is released once the run is over.
        TeNaDIM = 0
        TeNA = Nothing


    End Sub

    '手直し
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        frmOption.Instance.Show()
        frmOption.Instance.BringToFront()
    End Sub


    ''' <summary>
    ''' Refills the grid text without colouring and without checking gintDAME.
    ''' </summary>
    Public Sub FrmAssistAI_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.DoubleClick

        Call sJSSETNOKORI() '->残り駒配列の作成 NOKORI()の生成

        '先に行数を決める（残り駒内処理カウント用）
        grdNokori.RowCount = 1 + NOKORI(0).intNum

        '残り駒カウント用の初期設定
        Dim intCHK As Integer
        Dim i As Integer, intTOP As Integer, intEND As Integer
        ' Clears the number column first, so rows left from a longer earlier list show no stale
        ' number.
        For intCHK = 1 To grdNokori.RowCount - 1
            grdNokori(0, intCHK).Value = ""
        Next

        'intTOPを先頭にする
        intTOP = grdNokori.FirstDisplayedScrollingRowIndex

        ' intEND is the last row of the visible window, e.g. top 1 with iJYUCount 10 gives 10. It
        ' is clamped to the last grid row.
        intEND = grdNokori.FirstDisplayedScrollingRowIndex + iJYUCount - 1
        'endが行数を超えてしまう場合
        If intEND >= grdNokori.RowCount Then intEND = grdNokori.RowCount - 1


        ' The grid is hidden while its cells are written and shown again afterwards.
        grdNokori.Visible = False


        '残り駒処理（固定行）
        For i = 1 To NOKORI(0).intNum
            grdNokori(0, i).Value = CStr(i)
            '授業ID
            If NOKORI(i).Ktype = 0 Then
                grdNokori(1, i).Value = Trim(JUGYO(NOKORI(i).intNum).strName)
            Else
                grdNokori(1, i).Value = Trim(Sentaku(NOKORI(i).intNum).strName)
            End If
            '種別
            If NOKORI(i).Ktype = 0 Then
                grdNokori(2, i).Value = ""
            Else
                grdNokori(2, i).Value = "選択"
            End If
            '連
            If NOKORI(i).intLEN > 1 Then
                ' Run length is shown in full-width digits, e.g. intLEN 2 becomes "２連". Single
                ' periods show nothing.
                grdNokori(3, i).Value = StrConv(NOKORI(i).intLEN, VbStrConv.Wide) & "連"
            Else
                grdNokori(3, i).Value = ""
            End If
            'クラス
            grdNokori(4, i).Value = Trim(Class_Renamed(NOKORI(i).intC).strName)
            '教室
            grdNokori(5, i).Value = Trim(Room(NOKORI(i).intR).strName)
            '科目
            grdNokori(6, i).Value = Trim(Lesson(NOKORI(i).intL).strName)
            '先生
            grdNokori(7, i).Value = Trim(Teach(NOKORI(i).intT).strName)
        Next

        grdNokori.Visible = True

        If grdNokori.FirstDisplayedScrollingRowIndex < grdNokori.RowCount Then
        End If

    End Sub

    'ユーザーフォームが初期化される時に発生します。
    Private Sub FrmAssistAI_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Index 0 is left empty, so Command2(1) to Command2(4) map to the buttons of the same
        ' suffix.
        Command2 = New Button() {Nothing, _Command2_1, _Command2_2, _Command2_3, _Command2_4}


        ' From here any error, such as a registry value that CInt cannot parse, is skipped and
        ' loading goes on.
        On Error Resume Next

        '残り駒配列の作成 NOKORI()の生成
        Call sJSSETNOKORI() '->残り駒配列の作成 NOKORI()の生成


        '先に行数を決める（残り駒内処理カウント用）
        grdNokori.RowCount = 1 + NOKORI(0).intNum '残数＋ヘッダー

        ' Row 0 holds the header texts but is hidden, and the numbering column 0 is hidden too.
        ' Header labels are written into row 0 cells.
        grdNokori.Rows(0).Visible = False
        grdNokori.Columns(0).Visible = False

        'グリッドの設定
        grdNokori(1, 0).Value = "授業ID"
        ' Widths come from the AssistGRD registry keys grd1 to grd7 that GerRegFrmAssistAI writes,
        ' with the literal defaults when a key is absent.
        grdNokori.Columns(1).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd1", "65"))
        grdNokori(2, 0).Value = "種別"
        grdNokori.Columns(2).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd2", "30"))
        grdNokori(3, 0).Value = "連単"
        grdNokori.Columns(3).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd3", "30"))
        grdNokori(4, 0).Value = "クラス"
        grdNokori.Columns(4).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd4", "60"))
        grdNokori(5, 0).Value = "教室"
        grdNokori.Columns(5).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd5", "60"))
        grdNokori(6, 0).Value = "科目"
        grdNokori.Columns(6).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd6", "60"))
        grdNokori(7, 0).Value = "先生"
        grdNokori.Columns(7).Width = CInt(GetSetting("belneDexT", "AssistGRD", "grd7", "60"))
        grdNokori(8, 0).Value = ""
        ' Column 8 gets an empty header, is hidden, and its width is not saved on closing.
        grdNokori.Columns(8).Visible = False

        ToolTip1.SetToolTip(Me.grdNokori, "ダブルクリックで先生のＡＩ手直し画面を開きます")

        '再描写
        If NOKORI(0).intNum > 0 Then
            ' Initial sort with type 0, done only when there is at least one entry.
            Call SsortNokori(0) '残り駒処理 --->Ver.2018 NOKORI(2016年用）の生成後、NOKORI(2020年用)を生成
        End If


        Call FenteRio.DGVHead(grdNokori)

        Call FenteRio.DGVRowH(grdNokori, 16)
        Call FenteRio.DGVColWidAdjust(grdNokori)


        '※※サイズ設定は必ず一番最後にすること--
        '1.2色々処理を終えた後を調整しています。

        Me.Width = CInt(550 / GSngSysFntHRatio)
        Me.Height = CInt(314 / GSngSysFntHRatio)
        sFin = True

        ' The Resize handler returns at once, so this call currently changes nothing.
        FrmAssistAI_Resize(Me, New System.EventArgs())

        ' Paint exits while the grid is disabled, so the grid must be enabled before the first
        ' Paint.
        grdNokori.Enabled = True


        FrmAssistAI_Paint(Me)


    End Sub

    '手直し画面の著色
    Public Sub FrmAssistAI_Paint(ByVal eventSender As System.Object)

        ' Skips the whole repaint while the grid is disabled or while gintDAME is set by a running
        ' retry pass or by a Paint already in progress.
        If grdNokori.Enabled = False Or gintDAME > 0 Then Exit Sub


        '残り駒配列の作成 NOKORI()の生成
        Call sJSSETNOKORI() '->残り駒配列の作成 NOKORI()の生成

        '行数は同じならとりあえず流す
        If NOKORI(0).intNum <> grdNokori.RowCount - 1 Then

            '先に行数を決める（残り駒内処理カウント用）
            grdNokori.RowCount = 1 + NOKORI(0).intNum

        End If

        ' Errors from here on are skipped, so the loop goes on and gintDAME is put back to 0 at
        ' the end.
        On Error Resume Next


        gintDAME = 1

        Dim i As Integer, j As Integer, colSelect As System.Drawing.Color
        '残り駒処理（固定行）

        For i = 1 To NOKORI(0).intNum
            grdNokori(0, i).Value = CStr(i) '残り駒順位

            ' j is reset before each lookup, so a key missing from its dictionary counts as 0 and
            ' leaves the cell white.
            j = 0
            '授業ID
            If NOKORI(i).Ktype = 0 Then
                ' Lesson names are cut to their first 15 characters.
                grdNokori(1, i).Value = VB.Left(Trim(JUGYO(NOKORI(i).intNum).strName), 15)
                '著色
                If AnCountOfJUGYO.ContainsKey(NOKORI(i).intNum) = True Then
                    j = AnCountOfJUGYO(NOKORI(i).intNum)
                End If
            Else
                grdNokori(1, i).Value = VB.Left(Trim(Sentaku(NOKORI(i).intNum).strName), 15)
                '著色
                If AnCountOfSentaku.ContainsKey(NOKORI(i).intNum) = True Then
                    j = AnCountOfSentaku(NOKORI(i).intNum)
                End If
            End If

            ' "/" gives a fractional half. With AnIntOptLearns = 7 the half is 3.5, so a count of
            ' 3 stays white, 4 to 6 turn orange, and 7 or more turn red.
            If j > AnIntOptLearns / 2 Then
                If j >= AnIntOptLearns Then
                    colSelect = Drawing.Color.Red
                Else
                    colSelect = Drawing.Color.Orange
                End If
            Else
                colSelect = System.Drawing.Color.White
            End If
            j = 0
            grdNokori(1, i).Style.BackColor = colSelect


            '種別
            If NOKORI(i).Ktype = 0 Then
                grdNokori(2, i).Value = ""
            Else
                grdNokori(2, i).Value = "選択"
            End If


            '連
            If NOKORI(i).intLEN > 1 Then
                grdNokori(3, i).Value = VB.StrConv(NOKORI(i).intLEN, VbStrConv.Wide) & "連"
                ' A run longer than gintHour is marked red, and anything else is white. The colour
                ' is set only for runs of two or more, so single periods keep their previous
                ' colour.
                If NOKORI(i).intLEN > gintHour Then
                    colSelect = System.Drawing.Color.Red
                Else
                    colSelect = System.Drawing.Color.White
                End If
                '著色
                grdNokori(3, i).Style.BackColor = colSelect
            Else
                grdNokori(3, i).Value = ""
            End If

            'クラス
            grdNokori(4, i).Value = Trim(Class_Renamed(NOKORI(i).intC).strName)
            '著色
            If AnCountOfClass.ContainsKey(NOKORI(i).intC) = True Then
                j = AnCountOfClass(NOKORI(i).intC)
            End If

            If j > AnIntOptLearns / 2 Then
                If j >= AnIntOptLearns Then
                    colSelect = Drawing.Color.Red
                Else
                    colSelect = Drawing.Color.Orange
                End If
            Else
                colSelect = System.Drawing.Color.White
            End If
            j = 0
            grdNokori(4, i).Style.BackColor = colSelect

            '教室
            grdNokori(5, i).Value = Trim(Room(NOKORI(i).intR).strName)
            '著色
            If AnCountOfRoom.ContainsKey(NOKORI(i).intR) = True Then
                j = AnCountOfRoom(NOKORI(i).intR)
            End If

            If j > AnIntOptLearns / 2 Then
                If j >= AnIntOptLearns Then
                    colSelect = Drawing.Color.Red
                Else
                    colSelect = Drawing.Color.Orange
                End If
            Else
                colSelect = System.Drawing.Color.White
            End If
            j = 0
            grdNokori(5, i).Style.BackColor = colSelect

            '科目
            grdNokori(6, i).Value = Trim(Lesson(NOKORI(i).intL).strName)
            '著色
            If AnCountOfLesson.ContainsKey(NOKORI(i).intL) = True Then
                j = AnCountOfLesson(NOKORI(i).intL)
            End If
            If j > AnIntOptLearns / 2 Then
                If j >= AnIntOptLearns Then
                    colSelect = Drawing.Color.Red
                Else
                    colSelect = Drawing.Color.Orange
                End If
            Else
                colSelect = System.Drawing.Color.White
            End If
            j = 0
            grdNokori(6, i).Style.BackColor = colSelect


            '先生
            grdNokori(7, i).Value = Trim(Teach(NOKORI(i).intT).strName)
            If AnCountOfTeach.ContainsKey(NOKORI(i).intT) = True Then
                j = AnCountOfTeach(NOKORI(i).intT)
            End If

            If j > AnIntOptLearns / 2 Then
                If j >= AnIntOptLearns Then
                    colSelect = Drawing.Color.Red
                Else
                    colSelect = Drawing.Color.Orange
                End If
            Else
                colSelect = System.Drawing.Color.White
            End If
            j = 0
            grdNokori(7, i).Style.BackColor = colSelect

        Next

        ' Releases the guard set above so later repaints can run.
        gintDAME = 0

    End Sub

    Public Sub FrmAssistAI_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Returns immediately, so resizing never rearranges the form.
        Exit Sub

    End Sub


    'フォーム閉じるとき
    Private Sub FrmAssistAI_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Any error while saving is skipped so that closing is never blocked.
        On Error GoTo FrmAssistAI_FormClosing

        Call GerRegFrmAssistAI()

FrmAssistAI_FormClosing_EXIT:
        Exit Sub

FrmAssistAI_FormClosing:
        GoTo FrmAssistAI_FormClosing_EXIT

    End Sub



    Private Sub GerRegFrmAssistAI()
        Dim i As Integer
        On Error GoTo ERR_PROC
        '値の登録
        For i = 1 To 7
            ' Widths of columns 1 to 7 are saved multiplied by the font ratio, e.g. 80 pixels at a
            ' ratio of 1.25 is stored as 100. Load reads the stored value back as the width
            ' without any scaling.
            SaveSetting("belneDexT", "AssistGRD", "grd" & CStr(i), CStr(CInt(grdNokori.Columns(i).Width * GSngSysFntHRatio)))
        Next i

ERR_EXIT:
        Exit Sub
ERR_PROC:

    End Sub

    '授業ID編集が起動します。
    Private Sub grdNokori_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdNokori.CellMouseDoubleClick
        Static Busy As Boolean
        If gintNOKORI = 0 Then Exit Sub
        ' Ignores the header row, an empty list, and row indexes beyond the entry count or the
        ' array length.
        If (e.RowIndex <= 0) Or (e.RowIndex > NOKORI(0).intNum) Or (NOKORI(0).intNum <= 0) Or (e.RowIndex > NOKORI.Length - 1) Then
            Exit Sub
        End If

        If Busy = True Then
            Exit Sub
        Else
            Busy = True
        End If

        Dim i As Integer, j As Integer, intReturnTEACHER As Integer

        ' The clicked row doubles as the NOKORI index, because grid row i shows entry i.
        Dim intTOP As Integer = e.RowIndex
        Dim intCOL As Integer = e.ColumnIndex

        If NOKORI(0).intNum < intTOP Then
            Busy = False
            Exit Sub
        End If

        j = 0
        i = 0
        intReturnTEACHER = 0


        Dim selform As New frmTeachS
        Dim ClsForm As New frmRoomS
        Dim ROMform As New frmClassS

        ' Any exception from the opened forms is swallowed, which guarantees that Busy is cleared
        ' at the end.
        Try

            Select Case intCOL

                ' Lesson-name and type columns open the lesson editor. Ktype 0 scrolls frmJyugyo's
                ' grid to the entry's intNum, and any other Ktype selects that index in
                ' frmSJyugyo's ComboS.
                Case 1, 2

                    If NOKORI(intTOP).Ktype = 0 Then
                        frmJyugyo.Instance.Show()
                        frmJyugyo.Instance.BringToFront()
                        If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                            frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = NOKORI(intTOP).intNum
                        End If
                    Else
                        frmSJyugyo.Instance.Show()
                        frmSJyugyo.Instance.BringToFront()
                        ' DoEvents lets pending window messages run after the form is shown and
                        ' before its combo selection is set.
                        System.Windows.Forms.Application.DoEvents()
                        frmSJyugyo.Instance.ComboS.SelectedIndex = NOKORI(intTOP).intNum
                    End If

                ' Class, room, subject and teacher columns each pass the entry's index as text to
                ' the matching frmShows routine.
                Case 4
                    Call frmShows.ClsShow(NOKORI(intTOP).intC.ToString)
                Case 5
                    Call frmShows.RomShow(NOKORI(intTOP).intR.ToString)
                Case 6
                    Call frmShows.LsnShow(NOKORI(intTOP).intL.ToString)
                Case 7
                    Call frmShows.TeaShow(NOKORI(intTOP).intT.ToString)

                ' Column 9 opens all four related views and then the lesson editor, like the
                ' single-click handler below.
                Case 9 '残り駒一括呼び出し

                    Call frmShows.ClsShow(NOKORI(intTOP).intC.ToString)
                    Call frmShows.RomShow(NOKORI(intTOP).intR.ToString)
                    Call frmShows.LsnShow(NOKORI(intTOP).intL.ToString)
                    Call frmShows.TeaShow(NOKORI(intTOP).intT.ToString)
                    If NOKORI(intTOP).Ktype = 0 Then
                        frmJyugyo.Instance.Show()
                        frmJyugyo.Instance.BringToFront()
                        If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                            frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = NOKORI(intTOP).intNum
                        End If
                    Else
                        frmSJyugyo.Instance.Show()
                        frmSJyugyo.Instance.BringToFront()
                        System.Windows.Forms.Application.DoEvents()
                        frmSJyugyo.Instance.ComboS.SelectedIndex = NOKORI(intTOP).intNum
                    End If
            End Select

        Catch ex As Exception
        End Try

        Busy = False

    End Sub

    Private Sub grdNokori_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdNokori.SelectionChanged

        Dim intREAL_SUB_screen_Y As Integer
        Dim intREAL_SUB_screen_X As Integer

        ' Only the first selected cell is used. Despite their names, the Y variable takes the
        ' column and the X variable takes the row.
        If grdNokori.SelectedCells IsNot Nothing AndAlso grdNokori.SelectedCells.Count > 0 Then

            ' 最初の選択セルの列インデックス、行インデックス
            intREAL_SUB_screen_Y = grdNokori.SelectedCells(0).ColumnIndex
            intREAL_SUB_screen_X = grdNokori.SelectedCells(0).RowIndex
            ' Selecting in the header row leaves the hint labels unchanged.
            If intREAL_SUB_screen_X = 0 Then
                Exit Sub
            End If
            ShowHints(intREAL_SUB_screen_Y, intREAL_SUB_screen_X)
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Fills the three hint labels from methods of the selected NOKORI entry. The contradiction and
    ''' other hints get the namelist variable and the column, and namelist then becomes their
    ''' tooltip text.
    ''' </summary>
    Private Sub ShowHints(scol As Integer, srow As Integer)
        Dim infostr As String
        Dim namelist As String

        namelist = ""
        infostr = NOKORI(srow).GetContradictionString(namelist, scol)
        LabelContradiction.Text = infostr
        ToolTip1.SetToolTip(Me.LabelContradiction, namelist)

        infostr = NOKORI(srow).GetDifficultString()
        LabelDifficult.Text = infostr
        ' The difficulty label uses its own text as its tooltip.
        ToolTip1.SetToolTip(Me.LabelDifficult, LabelDifficult.Text)

        infostr = NOKORI(srow).GetOthersString(namelist, scol)
        LabelOthers.Text = infostr
        ToolTip1.SetToolTip(Me.LabelOthers, namelist)
    End Sub

    Private Sub grdNokori_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdNokori.CellMouseClick

        Dim intTOP As Integer
        intTOP = e.RowIndex
        ' Header row and clicks outside any row, where RowIndex is -1, are ignored.
        If intTOP <= 0 Then Exit Sub

        Select Case e.ColumnIndex
            ' A single click in column 9 opens the same set of views and the lesson editor as a
            ' double-click there, but without a Busy guard.
            Case 9
                Call frmShows.ClsShow(NOKORI(intTOP).intC.ToString)
                Call frmShows.RomShow(NOKORI(intTOP).intR.ToString)
                Call frmShows.LsnShow(NOKORI(intTOP).intL.ToString)
                Call frmShows.TeaShow(NOKORI(intTOP).intT.ToString)
                If NOKORI(intTOP).Ktype = 0 Then
                    frmJyugyo.Instance.Show()
                    frmJyugyo.Instance.BringToFront()
                    If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                        frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = NOKORI(intTOP).intNum
                    End If
                Else
                    frmSJyugyo.Instance.Show()
                    frmSJyugyo.Instance.BringToFront()
                    System.Windows.Forms.Application.DoEvents()
                    frmSJyugyo.Instance.ComboS.SelectedIndex = NOKORI(intTOP).intNum
                End If
            Case Else

        End Select

        Exit Sub
    End Sub

End Class

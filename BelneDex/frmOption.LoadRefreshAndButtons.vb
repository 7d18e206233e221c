' Lets the user edit the option values held in program-wide globals. Each check box or number box
' handler writes its global, stores it with SaveSetting under "belneDexT", and usually repaints
' through sfrmPaintALLnMe. Many numeric options keep their size when switched off by storing a
' negative value, and their check box restores the positive value. Redesign copies the globals
' into the controls of the selected tab only. sFin stays False during Load, and is cleared around
' each Redesign call, so that these programmatic CheckState and Text changes return early from the
' handlers instead of being saved back. grdABC with the floating ComboL edits the A/B/C subject
' combinations in gintOPTKam, and Picture5/Picture1 edit the period mask in gintMASK.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e records whether the change affects what the other windows draw; the setting is saved in
    ''' every case, but the repaint happens only when e = 1.
    ''' </summary>
    Private Sub CheckREN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckREN.CheckStateChanged
        If sFin = False Then Exit Sub
        Dim e As Integer
        e = 0

        'オプションの収集 *
        If CheckREN.CheckState = 0 Then
            ' Unchecking always repaints. The count keeps its size as a negative number, so 4
            ' becomes -4 and checking the box again brings back 4.
            e = 1
            gintOPTREN = -Math.Abs(gintOPTREN)
            TextRen.Enabled = False
            CheckRENBRK.Enabled = False
        Else
            ' Parsed as (gintOPTREN = Math.Abs(gintOPTREN)) = False, so a repaint is requested
            ' when the value was negative, meaning the rule was off; the zero case below also
            ' requests one. Rechecking an already positive value saves without repainting.
            If gintOPTREN = Math.Abs(gintOPTREN) = False Then e = 1
            gintOPTREN = Math.Abs(gintOPTREN)
            ' A magnitude of 0 means no count was ever entered, so the default 3 is used and also
            ' written into TextRen, which TextRen_Leave would otherwise compare against.
            If gintOPTREN = 0 Then
                e = 1
                gintOPTREN = 3
                TextRen.Text = 3.ToString
            End If
            TextRen.Enabled = True
            ' The break-spanning option only applies when gintHiruyasumi is positive; Redesign
            ' uses the same rule when it fills the tab.
            If gintHiruyasumi > 0 Then
                CheckRENBRK.Enabled = True
            Else
                CheckRENBRK.Enabled = False
            End If
        End If

        ' The value is stored with its sign, so the next start reads back both the count and
        ' whether it is on.
        SaveSetting("belneDexT", "OPTION", "OPTREN", gintOPTREN)
        If e = 1 Then sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' The stored value is the inverse of the box: unchecked stores 1 and checked stores 0, which
    ''' is the mapping Redesign reads back (gintOPTRENBRK &gt; 0 shows unchecked). A repaint is
    ''' requested only when the stored value actually changes.
    ''' </summary>
    Private Sub CheckRENBRK_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckRENBRK.CheckStateChanged
        If sFin = False Then Exit Sub
        Dim e As Integer
        e = 0

        'オプションの収集 *
        If CheckRENBRK.CheckState = 0 Then
            If gintOPTRENBRK <> 1 Then e = 1
            gintOPTRENBRK = 1
        Else
            If gintOPTRENBRK <> 0 Then e = 1
            gintOPTRENBRK = 0
        End If

        SaveSetting("belneDexT", "OPTION", "OPTRENBRK", gintOPTRENBRK)
        If e = 1 Then sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Any change of this option repaints, without first comparing against the old value.
    ''' </summary>
    Private Sub CheckSMASK_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSMASK.CheckStateChanged
        If sFin = False Then Exit Sub
        'オプションの収集 *
        If CheckSMASK.CheckState = 0 Then
            gintSMASK = 0
        Else
            gintSMASK = 1
        End If

        SaveSetting("belneDexT", "OPTION", "SMASK", gintSMASK)
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Saved without a repaint.
    ''' </summary>
    Private Sub CheckTEIAN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTEIAN.CheckStateChanged
        If sFin = False Then Exit Sub
        'オプションの収集 *
        If CheckTEIAN.CheckState = 0 Then
            gintTEIAN = 0
        Else
            gintTEIAN = 1
        End If

        SaveSetting("belneDexT", "OPTION", "TEIAN", gintTEIAN)
    End Sub

    ''' <summary>
    ''' Unchecking keeps the time as a negative number. Checking restores the positive value, but a
    ''' magnitude of 5 or less becomes 30. For example, -45 becomes 45, while -5 and 0 both become
    ''' 30.
    ''' </summary>
    Private Sub CheckTryLIMIT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTryLIMIT.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckTryLIMIT.CheckState = 0 Then
            gintTryLIMIT = -Math.Abs(gintTryLIMIT)
        Else
            gintTryLIMIT = Math.Abs(gintTryLIMIT)
            If gintTryLIMIT <= 5 Then
                gintTryLIMIT = 30
            End If
        End If
        ' The box always shows the magnitude, so the number stays visible while the option is off.
        TextTRY.Text = Math.Abs(gintTryLIMIT)
        SaveSetting("belneDexT", "OPTION", "OPTTRYLIMIT", gintTryLIMIT)
    End Sub

    ''' <summary>
    ''' Enter commits the choice through ComboL_Leave. Escape first puts back L0, the index the
    ''' combo opened with, so ComboL_Leave sees no change and only rewrites the cell's name.
    ''' </summary>
    Private Sub ComboL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboL.KeyPress
        '交換する場所をコンボボックスにする
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            KeyAscii = 0
            ComboL_Leave(ComboL, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            ComboL.SelectedIndex = L0
            KeyAscii = 0
            ComboL_Leave(ComboL, New System.EventArgs())
        End If
        ' A key turned into 0 is marked handled, so the combo box does not also act on Enter or
        ' Escape.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' jnum and JNO are the column and row that grdABC_CellMouseDoubleClick chose. Only columns 2
    ''' to 4 (A/B/C) open the combo, so only jnum &gt; 1 writes anything.
    ''' </summary>
    Private Sub ComboL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboL.Leave
        'すこしきれいにしましょう
        If jnum > 1 Then
            ' A change is committed only when the selected index differs from the stored value and
            ' something is selected.
            If ComboL.SelectedIndex <> gintOPTKam(jnum - 1, JNO) = True And ComboL.SelectedIndex >= 0 Then
                ' The step counters and the update flag are raised, and sItteO runs, before
                ' gintOPTKam changes, so sItteO runs against the old combination.
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1
                sItteO() '退避*
                ' Choosing a subject in the blank row under the last entry (JNO = gintOPTKamMAX +
                ' 1) makes that row a new entry.
                If JNO > gintOPTKamMAX Then gintOPTKamMAX = JNO
                If ComboL.SelectedIndex < 0 Then
                Else
                    gintOPTKam(jnum - 1, JNO) = ComboL.SelectedIndex
                    grdABC.Item(jnum, JNO).Value = Trim(Lesson(gintOPTKam(jnum - 1, JNO)).strName)
                End If
            Else
                ' With no change, the cell is rewritten from the stored value, which removes any
                ' text the combo left behind.
                grdABC.Item(jnum, JNO).Value = Trim(Lesson(gintOPTKam(jnum - 1, JNO)).strName)
            End If
        ElseIf jnum = 1 Then
        End If
        ' The combo is hidden on every path, including a leave from column 1.
        ComboL.Visible = False
    End Sub

    ''' <summary>
    ''' Three buttons share this handler; closing raises FormClosing, which stores the current
    ''' option set.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click, Command01.Click, Button1.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closing the ABC panel runs both preparation routines before the repaint, so the repaint
    ''' comes last.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Picture2.Visible = False
        SentakuPrepareAI()
        JugyoPrepareAI_ABC()
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Command3 is made visible only when gintUsers = 5, in Redesign. Changing SelectedTab raises
    ''' TabOptions_SelectedIndexChanged, which fills the new tab and may show its guide.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click, Command03.Click
        TabOptions.SelectedTab = TabSP
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Picture5.Visible = False
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Same pattern as Command3, for the display tab.
    ''' </summary>
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click, Button3.Click
        TabOptions.SelectedTab = TabHyoji
    End Sub

    ''' <summary>
    ''' LessonCHG runs before Picture2_Paint fills the grid.
    ''' </summary>
    Private Sub CommandABC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandABC.Click
        Picture2.Visible = True
        Picture2.Enabled = True
        LessonCHG()
        Picture2_Paint(Picture2)
    End Sub

    Private Sub CommandMASK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandMASK.Click
        '■手動設定
        'プレビュー動作開始*
        Picture5.Visible = True
        ' Picture5 is made usable and painted from gintKihon and gintMASK; Picture1_MouseUp then
        ' toggles periods on it.
        Picture5.Enabled = True
        Picture5_Paint()
    End Sub

    ''' <summary>
    ''' Fills grdABC from gintOPTKam. Grid row i is entry i, and grid column j shows
    ''' gintOPTKam(j - 1, i), the mapping ComboL_Leave writes back: column 1 (無効) shows whether
    ''' the entry is switched off (a negative A lesson), columns 2 to 4 the A/B/C lesson names. One
    ''' blank row stays under the last entry for a new one. Public: FrmTHREAD repaints it by name.
    ''' </summary>
    Public Sub Picture2_Paint(ByVal eventSender As System.Object)
        Dim i, j As Integer

        ' The grid is disabled while it is refilled, and enabled again when every row is written.
        grdABC.Enabled = False
        ' Row 0 holds captions. For example, with gintOPTKamMAX = 3 and an upper bound of 20,
        ' Math.Min(4, 20) + 1 gives 5 rows: entries in rows 1 to 3 and a blank row 4. Once
        ' gintOPTKamMAX reaches the array's upper bound, no blank row is added.
        grdABC.RowCount = Math.Min(gintOPTKamMAX + 1, gintOPTKam.GetUpperBound(1)) + 1
        DGVRowH(grdABC, 15)
        For i = 1 To grdABC.RowCount - 1
            ' Column 0 is the 行削除 column and carries no text in data rows.
            grdABC.Item(0, i).Value = ""
            If gintOPTKam(1, i) < 0 Then
                grdABC.Item(1, i).Value = "無効"
            Else
                grdABC.Item(1, i).Value = ""
            End If
            For j = 2 To 4
                ' Math.Abs is needed because the A lesson of a switched-off row is stored
                ' negative, and Lesson needs a non-negative index.
                grdABC.Item(j, i).Value = Trim(Lesson(Math.Abs(gintOPTKam(j - 1, i))).strName)
            Next j
        Next i
        grdABC.Enabled = True
    End Sub

    ''' <summary>
    ''' Draws the MASK panel: Picture1 shows one cell per day (across) and period (down) in the
    ''' colour of its gintKihon code, as frmsinki draws the basic grid, and a masked period
    ''' (gintMASK.iNM > 0) gets the red diagonal the timetable windows use for this mask.
    ''' </summary>
    Private Sub Picture5_Paint()
        Dim i, j As Integer
        Dim w1, w2, w3, h1, h2, h3 As Single

        ' Guards the divisions below against a zero day or period count.
        If gintDay <= 0 Or gintHour <= 0 Then Exit Sub
        ' Each day gets a column w2 wide, and its cell is w1 wide, centred by the margin w3 on
        ' each side. For example, a width of 400 with 5 days gives w1 = 400 / 6 ≈ 66.7, w2 = 80
        ' and w3 ≈ 6.7. The same holds for periods with h1, h2 and h3.
        w1 = Picture1.ClientRectangle.Width / (gintDay + 1)
        w2 = Picture1.ClientRectangle.Width / gintDay
        w3 = (w2 - w1) / 2

        h1 = Picture1.ClientRectangle.Height / (gintHour + 1)
        h2 = Picture1.ClientRectangle.Height / gintHour
        h3 = (h2 - h1) / 2

        ' Drawing goes into Picture1.Image, so painting stops when ClsP returns False.
        If Not ClsP(Picture1) Then Exit Sub
        ' Using disposes the Graphics once every cell is drawn.
        Using g = System.Drawing.Graphics.FromImage(Picture1.Image)
            For i = 1 To gintDay
                For j = 1 To gintHour
                    ' Both loops start at 1. Index (0, 0) of gintMASK.iNM is the mask on/off flag
                    ' that Redesign reads into CheckMASK, so it is never drawn as a cell.
                    Call PRcaMaker(ClsO(gintKihon.iNM(i, j)), g, w2 * (i - 1) + w3, h2 * (j - 1) + h3, w1, h1)
                    If gintMASK.iNM(i, j) > 0 Then
                        ' The line runs from the cell's top-left to its bottom-right corner.
                        Call POLNMaker(g, w2 * (i - 1) + w3, h2 * (j - 1) + h3, w2 * (i - 1) + w3 + w1, h2 * (j - 1) + h3 + h1, RGB(255, 0, 0), 2)
                    End If
                Next j
            Next i
        End Using
        ' Refresh shows the image that was drawn into.
        Picture1.Refresh()
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the teacher mask dialog closes, so the repaint shows its result.
    ''' </summary>
    Private Sub CommandMASKT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandMASKT.Click
        '■手動設定
        'プレビュー動作開始*
        frmMASKTeachSEL.Instance.ShowDialog(mdi2020.Instance)
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub frmOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Rebuilds the control arrays that the rest of the form indexes.
        Label1 = New Label() {_Label1_0, _Label1_1}
        Label2 = New Label() {_Label2_0, _Label2_1, _Label2_2, _Label2_3, _Label2_4}
        ' Option1 is indexed by gintSIKO, so only slots 2, 6, 10 and 18 hold buttons; Redesign
        ' rounds gintSIKO to one of these.
        Option1 = New RadioButton() {Nothing, Nothing, _Option1_2, Nothing, Nothing, Nothing, _Option1_6, Nothing, Nothing, Nothing, _Option1_10, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option1_18}
        Option2 = New RadioButton() {_Option2_0, _Option2_1, _Option2_2, _Option2_3, _Option2_4}
        ' From here, a failing statement is skipped instead of stopping the load. For example, a
        ' stored gstrOptReg that is not a number from 0 to 4 leaves no option set checked.
        On Error Resume Next
        grdABC.IsReadOnly = True
        gstrOptReg = GetSetting("belneDexT", "USER", "gstrOptReg", "0")
        ' sFin is still False, so Option2_CheckedChanged returns without reloading the set.
        Option2(CShort(gstrOptReg)).Checked = True
        Option2(1).Text = GetSetting("belneDexT", "OPTION1", "SetteiName", "オプション１")
        Option2(2).Text = GetSetting("belneDexT", "OPTION2", "SetteiName", "オプション２")
        Option2(3).Text = GetSetting("belneDexT", "OPTION3", "SetteiName", "オプション３")

        ' With gintUsers = 1, only the piece and display tabs remain. Either way Redesign fills
        ' the selected tab from the globals.
        If gintUsers = 1 Then
            'フレックス対応オプション
            'TabControl を 駒設定と表示設定とする
            TabOptions.Controls.Clear()
            TabOptions.Controls.Add(TabKoma)
            TabOptions.Controls.Add(TabHyoji)
        End If
        'frmOptについて通常バージョンでは、frmOptでコントロールを表示するかしないか
        Redesign()
        ' sFin turns True only after Redesign, so the initial control values did not trigger
        ' saves.
        sFin = True
        ' The fixed size is divided by GSngSysFntHRatio. For example, a ratio of 1.25 gives 284 ×
        ' 564.
        Me.Size = New System.Drawing.Size(CInt(355 / GSngSysFntHRatio), CInt(705 / GSngSysFntHRatio))

        Call DGVColWidAdjust(grdABC)
        TabGuide()
    End Sub

    ''' <summary>
    ''' Shows the guide message of the selected tab, once per tab.
    ''' </summary>
    Private Sub TabGuide()
        ' Only these three tabs have a guide; any other selected tab shows nothing.
        If TabOptions.SelectedTab Is TabKoma Then
            If MESfrmOption = 0 Then
                gstrGuideMES(1) = "授業を操作する際などのオプション条件を指定します。" & vbCr & vbCr & "オプションはいつでも変更出来、変更後の動作に対して有効になります。既に配置されている授業が残り駒にされることはありません"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmOption = 1
            End If
        ElseIf TabOptions.SelectedTab Is TabHyoji Then
            If MESfrmOptionV = 0 Then
                gstrGuideMES(1) = "表示などの動作についてのオプション条件を指定します。" & vbCr & vbCr & "オプションはいつでも変更でき、変更後の操作に対して有効になります"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmOptionV = 1
            End If
        ElseIf TabOptions.SelectedTab Is TabSP Then
            If MESfrmOptionSP = 0 Then
                gstrGuideMES(1) = "スクールパック製品だけのオプション条件を指定します。"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmOptionSP = 1
            End If
        End If
    End Sub

    '以下はメニューとは合わせない
    'レスポンスはレスポンス　親⇔子
    Public Sub Redesign()
        ' Only the selected tab is filled; TabOptions_SelectedIndexChanged fills a tab when it is
        ' selected.
        If TabOptions.SelectedTab Is TabKoma Then
            ' At this point CheckObi still shows its previous state, because it is set from
            ' gintOBIFLG further down. The same test is repeated at the end of this tab with the
            ' updated box.
            If CheckObi.CheckState = 0 OrElse gintOBIFLG <= 0 Then
                TextObi.Enabled = False
                CheckNIDOBI.Enabled = False
                ' Clearing the block-lesson rule restores the same-lesson option that the other
                ' branch stored as negative.
                gintONAJI = Math.Abs(gintONAJI)
                CheckABC.Enabled = True
                CheckNIDO.Enabled = True
                CheckNIDO.CheckState = gintONAJI
                ' For gintONAJI = 0 these stay as they were here; they are disabled further down.
                If gintONAJI > 0 Then
                    CheckNIDOJS.Enabled = True
                    CheckNIDOSEN.Enabled = True
                End If
                CheckNoTndm.CheckState = gintNoTndm
                CheckJIKAN.Enabled = True
                TextDAY.Enabled = True
                CheckREN.Enabled = True
                TextRen.Enabled = True
                CheckRENBRK.Enabled = True
                Check1Jikan.Enabled = True
                CheckNoTndm.Enabled = True
                Text1JKN.Enabled = True
                Check1JKin.Enabled = True
                CheckGOZEN.Enabled = True
                CheckCLREN.Enabled = True
                CheckNARABI.Enabled = True
                Label2(0).Enabled = True
                Label2(1).Enabled = True
            Else
                TextObi.Enabled = True
                CheckNIDOBI.Enabled = True
                ' The negative value keeps the same-lesson setting's size while the block-lesson
                ' rule is on, and switches it off.
                gintONAJI = -Math.Abs(gintONAJI)
                gintTCLSRen = 0
                CheckCLREN.CheckState = 0
                CheckNoTndm.CheckState = 0
                gintNoTndm = 0
                gintABC = 0
                CheckABC.CheckState = 0
                CheckABC.Enabled = False
                CommandABC.Enabled = False
                CheckNIDO.Enabled = False
                CheckNIDOJS.Enabled = False
                CheckNIDOSEN.Enabled = False
                CheckJIKAN.Enabled = False
                CheckNoTndm.Enabled = False
                TextDAY.Enabled = False
                CheckREN.Enabled = False
                TextRen.Enabled = False
                CheckRENBRK.Enabled = False
                Check1Jikan.Enabled = False
                Text1JKN.Enabled = False
                Check1JKin.Enabled = False
                CheckGOZEN.Enabled = False
                CheckCLREN.Enabled = False
                CheckNARABI.Enabled = False
                Label2(0).Enabled = False
                Label2(1).Enabled = False
            End If
            If gintUsers = 5 Then
                Command3.Visible = True
            End If
            ' Rounds up to the nearest depth that has a button. For example, 4 becomes 6, 11
            ' becomes 18, and 0 or a negative value becomes 2.
            If gintSIKO <= 2 Then
                gintSIKO = 2
            ElseIf gintSIKO <= 6 Then
                gintSIKO = 6
            ElseIf gintSIKO <= 10 Then
                gintSIKO = 10
            Else
                gintSIKO = 18
            End If
            ' Setting Checked raises Option1_CheckedChanged, but sFin is False on every call to
            ' Redesign, so nothing is saved.
            Option1(gintSIKO).Checked = True
            CheckABC.CheckState = gintABC
            If gintABC = 1 Then
                CommandABC.Enabled = True
            Else
                CommandABC.Enabled = False
            End If
            CheckNoTndm.CheckState = gintNoTndm
            ' Math.Abs keeps the box checked while the block-lesson rule has made gintONAJI
            ' negative.
            CheckNIDO.CheckState = Math.Abs(gintONAJI)
            CheckNIDOJS.CheckState = gintONAJIJS
            CheckNIDOSEN.CheckState = gintONAJIJSEN
            ' The block-lesson rule overrides the enables set just above.
            If gintOBIFLG > 0 Then
                gintABC = 0
                CheckABC.CheckState = 0
                CheckABC.Enabled = False
                CommandABC.Enabled = False
                CheckNIDO.Enabled = False
                CheckNIDOJS.Enabled = False
                CheckNIDOSEN.Enabled = False
            Else
                CheckNIDOBI.Enabled = False
            End If
            If gintONAJI = 0 Then
                CheckNIDOJS.Enabled = False
                CheckNIDOSEN.Enabled = False
            End If
            ' A positive value means on. When it is off, the box still shows the magnitude,
            ' disabled.
            If gintOPTMAX > 0 Then
                CheckJIKAN.CheckState = 1
                TextDAY.Text = gintOPTMAX.ToString
                TextDAY.Enabled = True
            Else
                CheckJIKAN.CheckState = 0
                TextDAY.Text = Math.Abs(gintOPTMAX).ToString
                TextDAY.Enabled = False
            End If
            ' 0 is changed to -1, so the off state still has a size: the box shows 1 and checking
            ' it offers 1.
            If gintOPT1JKN = 0 Then gintOPT1JKN = -1
            If gintOPT1JKN > 0 Then
                Check1Jikan.CheckState = 1
                Check1JKin.CheckState = IntState(gintOPT1JKI)
                Text1JKN.Text = gintOPT1JKN
                Check1JKin.Enabled = True
                CheckGOZEN.CheckState = gintOPTGOZEN
                CheckGOZEN.Enabled = True
            Else
                Check1Jikan.CheckState = 0
                Check1JKin.CheckState = IntState(gintOPT1JKI)
                Text1JKN.Text = Math.Abs(gintOPT1JKN)
                Check1JKin.Enabled = False
                CheckGOZEN.CheckState = gintOPTGOZEN
                CheckGOZEN.Enabled = False
            End If
            If gintTCLSRen = 0 Then
                CheckCLREN.CheckState = 0
            Else
                CheckCLREN.CheckState = 1
            End If
            '■令和5/7/26 追加
            CheckNIDOBI.CheckState = gintNIDOBI
            If gintOBIFLG > 0 Then
                CheckObi.CheckState = 1
                TextObi.Text = gintOBIFLG
                TextObi.Enabled = True
                CheckNIDOBI.Enabled = True
            Else
                CheckObi.CheckState = 0
                TextObi.Text = Trim(Math.Abs(gintOBIFLG))
                TextObi.Enabled = False
                CheckNIDOBI.Enabled = False
            End If

            ' Inverted mapping, matching CheckRENBRK_CheckStateChanged.
            If gintOPTRENBRK > 0 Then
                CheckRENBRK.CheckState = 0
            Else
                CheckRENBRK.CheckState = 1
            End If

            If gintSMASK > 0 Then
                CheckSMASK.CheckState = 1
            Else
                CheckSMASK.CheckState = 0
            End If

            ' When it is on, CheckRENBRK follows gintHiruyasumi as in CheckREN_CheckStateChanged;
            ' when it is off, it is always disabled.
            If gintOPTREN > 0 Then

                CheckREN.CheckState = 1
                TextRen.Text = Math.Abs(gintOPTREN).ToString
                TextRen.Enabled = True
                If gintHiruyasumi > 0 Then
                    CheckRENBRK.Enabled = True
                Else
                    CheckRENBRK.Enabled = False
                End If
            Else
                CheckREN.CheckState = 0
                CheckRENBRK.Enabled = False
                TextRen.Text = Math.Abs(gintOPTREN).ToString
                TextRen.Enabled = False
                CheckRENBRK.Enabled = False
            End If

            CheckNARABI.CheckState = gintOPTYOKO

            CheckTEIAN.CheckState = gintTEIAN
            CheckTEIAN.Enabled = True

            CheckChoukou.CheckState = Math.Abs(gintOPTCHO)
            ' In VB, True converts to -1, so a positive time gives CheckState 1 and any other
            ' value gives 0.
            CheckTryLIMIT.CheckState = -CShort(0 < gintTryLIMIT)
            CheckChoukou.Enabled = True
            CheckTryLIMIT.Enabled = True
            TextTRY.Enabled = True
            TextTRY.Text = Math.Abs(gintTryLIMIT).ToString
            CheckOSIDASI.CheckState = gintOSIDASI
            CheckOSIDASIRoom.CheckState = gintOSIDASIRoom

            ' Element (0, 0) of the mask holds its on/off state; the periods start at (1, 1).
            CheckMASK.CheckState = gintMASK.iNM(0, 0)
            CheckMASKT.CheckState = gintTeachMASK
            If gintTeachMASK = 0 Then
                CommandMASKT.Enabled = False
            Else
                CommandMASKT.Enabled = True
            End If
            If gintMASK.iNM(0, 0) = 0 Then
                CommandMASK.Enabled = False
            Else
                CommandMASK.Enabled = True
            End If
            ' Both panels are reset to hidden, covering the form from its top-left corner, until
            ' their buttons open them.
            LessonCHG()
            Picture5.Enabled = False
            Picture5.Visible = False
            Picture5.Width = Me.Width
            Picture5.Height = 658
            Picture5.Top = 0
            Picture5.Left = 0
            Picture2.Enabled = False
            Picture2.Visible = False
            Picture2.Width = Me.Width
            Picture2.Height = 658
            Picture2.Top = 0
            Picture2.Left = 0
            ' The grid is rebuilt with 5 columns and a caption row plus one data row;
            ' Picture2_Paint sets the real row count when the panel opens.
            grdABC.Enabled = False
            grdABC.ColumnCount = 5 'マスクも
            grdABC.RowCount = 2
            DGVHead(grdABC)
            grdABC.Columns(0).Width = 39
            grdABC.Item(0, 0).Value = "行削除"
            grdABC.Columns(1).Width = 39
            grdABC.Item(1, 0).Value = "無効"
            grdABC.Columns(2).Width = 72
            grdABC.Item(2, 0).Value = "Ａ科目"
            grdABC.Columns(3).Width = 72
            grdABC.Item(3, 0).Value = "Ｂ科目"
            grdABC.Columns(4).Width = 72
            grdABC.Item(4, 0).Value = "Ｃ科目"
            DGVRowH(grdABC, 15)
            Me.Enabled = True
            ' The enables follow the box that was just set from gintOPT1JKN, overriding the
            ' earlier settings.
            If Check1Jikan.CheckState = 0 Then
                Text1JKN.Enabled = False
                CheckGOZEN.Enabled = False
                Check1JKin.Enabled = False
            Else
                Text1JKN.Enabled = True
                CheckGOZEN.Enabled = True
                Check1JKin.Enabled = True
            End If
            ' Now CheckObi reflects gintOBIFLG, so the block-lesson rule undoes any enables made
            ' above, including the 1時間 ones.
            If CheckObi.CheckState = 0 OrElse gintOBIFLG <= 0 Then
            Else
                TextObi.Enabled = True
                CheckNIDOBI.Enabled = True
                gintONAJI = -Math.Abs(gintONAJI)
                gintTCLSRen = 0
                CheckCLREN.CheckState = 0
                CheckNoTndm.CheckState = 0
                gintNoTndm = 0
                gintABC = 0
                CheckABC.CheckState = 0
                CheckABC.Enabled = False
                CommandABC.Enabled = False
                CheckNIDO.Enabled = False
                CheckNIDOJS.Enabled = False
                CheckNIDOSEN.Enabled = False
                CheckJIKAN.Enabled = False
                CheckNoTndm.Enabled = False
                TextDAY.Enabled = False
                CheckREN.Enabled = False
                TextRen.Enabled = False
                CheckRENBRK.Enabled = False
                Check1Jikan.Enabled = False
                Text1JKN.Enabled = False
                Check1JKin.Enabled = False
                CheckGOZEN.Enabled = False
                CheckCLREN.Enabled = False
                CheckNARABI.Enabled = False
                Label2(0).Enabled = False
                Label2(1).Enabled = False
            End If
        ElseIf TabOptions.SelectedTab Is TabHyoji Then
            If gintUsers = 5 Then
                Command03.Visible = True
            End If

            ' Positive values mean on for these display flags.
            If gintAutoNUM > 0 Then
                CheckAutoNum.CheckState = 1
            Else
                CheckAutoNum.CheckState = 0
            End If

            If gintGuideMSG > 0 Then
                CheckGuide.CheckState = 1
            Else
                CheckGuide.CheckState = 0 'ガイドメッセージ表示
            End If
            '■1JUN2005
            If gintGuideMSGB > 0 Then
                CheckGuideB.CheckState = 1

            Else
                CheckGuideB.CheckState = 0 'ガイドメッセージ表示
            End If
            CheckDBL.CheckState = gintOPTDBLV '循環型

            CheckColor.CheckState = gintTEIANColor '提案元/先

            CheckLCNT.CheckState = gintLCNT

            CheckRENDO.CheckState = gintRENDO

            CheckTenAll.CheckState = gintAIRENDO

            CheckTEIANV.CheckState = gintTEIANV '提案更点を見る

            _Check1_0.CheckState = TenaVFLGT
            _Check1_1.CheckState = TenaVFLGC
            _Check1_2.CheckState = TenaVFLGR
            _Check1_3.CheckState = TenaVFLGL
            If CheckTEIANV.CheckState = 1 Then
                _Check1_0.Enabled = True
                _Check1_1.Enabled = True
                _Check1_2.Enabled = True
                _Check1_3.Enabled = True

            Else
                _Check1_0.Enabled = False
                _Check1_1.Enabled = False
                _Check1_2.Enabled = False
                _Check1_3.Enabled = False

            End If
            If gintSINTYOK > 0 Then
                CheckSINTYOK.CheckState = 1
                _Option02_0.Enabled = True
                _Option02_1.Enabled = True

                If gintSINTYOK = 1 Then
                    _Option02_1.Checked = True
                Else
                    _Option02_0.Checked = True
                End If

            Else
                CheckSINTYOK.CheckState = 0
                _Option02_0.Enabled = False
                _Option02_1.Enabled = False
            End If
            CheckRY.CheckState = gintJOHOV

            ' gintItteView 2 means only CheckItteVA is checked, 1 means both boxes are checked,
            ' and any other value means both are off with CheckItteV disabled.
            If gintItteView = 2 Then
                CheckItteVA.CheckState = 1
                CheckItteV.Enabled = True
                CheckItteV.CheckState = 0
            ElseIf gintItteView = 1 Then
                CheckItteVA.CheckState = 1
                CheckItteV.Enabled = True
                CheckItteV.CheckState = 1
            Else
                CheckItteVA.CheckState = 0
                CheckItteV.Enabled = False
                CheckItteV.CheckState = 0
            End If

            ' A negative gintSSName means off but keeps its last choice: -2 selects the second
            ' option button while all three are disabled. A positive value enables them and
            ' selects the same way.
            If gintSSName <= 0 Then
                CheckSSName.CheckState = 0
                If gintSSName < 0 Then
                    Select Case Math.Abs(gintSSName)
                        Case 1
                            _Option3_1.Checked = True
                        Case 2
                            _Option3_2.Checked = True
                        Case 3
                            _Option3_3.Checked = True
                    End Select
                End If

                _Option3_1.Enabled = False
                _Option3_2.Enabled = False
                _Option3_3.Enabled = False
            Else
                CheckSSName.CheckState = 1
                _Option3_1.Enabled = True
                _Option3_2.Enabled = True
                _Option3_3.Enabled = True
                Select Case Math.Abs(gintSSName)
                    Case 1
                        _Option3_1.Checked = True
                    Case 2
                        _Option3_2.Checked = True
                    Case 3
                        _Option3_3.Checked = True
                End Select
            End If
            ' TextSavePath_TextChanged fires here but returns because sFin is False.
            TextSavePath.Text = gstrSavePath

            Me.Enabled = True
        ElseIf TabOptions.SelectedTab Is TabSP Then
            ' In this tab, any non-zero flag shows as checked.
            If gSPFlg = 0 Then
                CheckTNULL.CheckState = 0
            Else
                CheckTNULL.CheckState = 1
            End If
            If gSPFlg2 = 0 Then
                CheckRNULL.CheckState = 0
            Else
                CheckRNULL.CheckState = 1
            End If
            If gSPFlgS = 0 Then
                CheckBUNKATU.CheckState = 0
            Else
                CheckBUNKATU.CheckState = 1
            End If

            If gSPFlgDG = 0 Then
                CheckDGuide.CheckState = 0
            Else
                CheckDGuide.CheckState = 1
            End If

            ' Each mask button is enabled only while its mask option is on.
            CheckMASKC.CheckState = gintClassMASK
            If gintClassMASK = 0 Then
                CommandMASKC.Enabled = False
            Else
                CommandMASKC.Enabled = True
            End If
            CheckMASKL.CheckState = gintLessonMASK
            If gintLessonMASK = 0 Then
                CommandMASKL.Enabled = False
            Else
                CommandMASKL.Enabled = True
            End If
            If gintIdoSel = 0 Then
                CheckIdoSel.CheckState = 0
            Else
                CheckIdoSel.CheckState = 1
            End If
            If gintSPv3 = 0 Then
                Checkv3.CheckState = 0
            Else
                Checkv3.CheckState = 1
            End If

            ' The days button follows the on/off value, as the mask buttons do.
            If Gint_OPT_DAYS_ONOFF = 0 Then
                CheckOPTDAYS.CheckState = 0
                ButtonOPTDAYS.Enabled = False
            Else
                CheckOPTDAYS.CheckState = 1
                ButtonOPTDAYS.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as Command3, for the piece tab.
    ''' </summary>
    Private Sub Command05_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command05.Click, Button2.Click
        TabOptions.SelectedTab = TabKoma
    End Sub

    Private Sub Command02_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command02.Click
        '参照: the chosen file goes through TextSavePath_TextChanged into gstrSavePath.
        Dim strPath As String = fstrGetPathName(-20, gstrSavePath)
        ' An empty result leaves both the box and gstrSavePath unchanged.
        If strPath <> "" Then TextSavePath.Text = strPath
    End Sub

    ''' <summary>
    ''' Because it handles TextChanged, every keystroke stores the text as typed so far.
    ''' </summary>
    Private Sub TextSavePath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextSavePath.TextChanged, TextSavePath.Leave
        If sFin = False Then Exit Sub
        gstrSavePath = TextSavePath.Text
        SaveSetting("belneDexT", "OPTION", "SAVEPATH", gstrSavePath)
    End Sub

    Private Sub CommandMASKC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandMASKC.Click
        ' ShowDialog blocks until the mask dialog closes, so the repaint shows the edited mask.
        frmMASKClassSEL.Instance.ShowDialog(mdi2020.Instance)
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Same as CommandMASKC, for the lesson mask dialog.
    ''' </summary>
    Private Sub CommandMASKL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandMASKL.Click
        frmMASKLessonSEL.Instance.ShowDialog(mdi2020.Instance)
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub ButtonOPTDAYS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonOPTDAYS.Click
        ' Keeps the object reference from before the dialog, for the identity test after it.
        Dim wOPTDAYS As CL_OPT_DAYS_ONOFF = CLOPT_DAYS_ONOFF
        Using frm As New FrmOPTDAYS
            frm.ShowDialog(mdi2020.Instance, True)
        End Using
        ' Only the dialog's accept puts a new set into CLOPT_DAYS_ONOFF; the set is kept in the
        ' timetable file, so the file is marked as changed.
        If CLOPT_DAYS_ONOFF IsNot wOPTDAYS Then gintUpdateFlg = 1
    End Sub

    Private Sub Text1JKN_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1JKN.KeyPress, TextDAY.KeyPress, TextObi.KeyPress, TextRen.KeyPress, TextTRY.KeyPress
        ' Enter commits the number through the box's own Leave handler.
        If eventArgs.KeyChar = Chr(13) Then
            eventArgs.Handled = True
            ' ForceLeave is called late-bound on the sender, which Option Strict Off allows, and
            ' reaches one of the Leave handlers below.
            eventSender.ForceLeave()
        End If
    End Sub

    ''' <summary>
    ''' The number boxes keep the size of their option; the sign stays with the box's check box
    ''' (negative means off), as the check box handlers and Redesign use it. A number left as it
    ''' was is not checked again.
    ''' </summary>
    Private Sub Text1JKN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1JKN.Leave
        ' A disabled box belongs to an option that is off or blocked, so leaving it stores
        ' nothing.
        If sFin = False Or Text1JKN.Enabled = False Then Exit Sub
        ' Full-width digits are turned into half-width ones, so "３" is accepted as "3".
        Text1JKN.Text = StrConv(Text1JKN.Text, VbStrConv.Narrow)
        If IsNumeric(Text1JKN.Text) AndAlso Math.Abs(gintOPT1JKN) = Val(Text1JKN.Text) Then Exit Sub
        ' The count must be below the day's period count: with gintHour = 6, only 1 to 5 pass. The
        ' other number boxes also allow gintHour itself.
        If IsNumeric(Text1JKN.Text) = False OrElse Val(Text1JKN.Text) < 1 OrElse Val(Text1JKN.Text) >= gintHour Then
            MsgBox("時限数は１日の時限数より少ない範囲で、半角数字で指定してください", 0, "入力エラー")
            ' On an error the global keeps its old value and nothing is saved.
            Text_Sel(Text1JKN)
            Exit Sub
        End If
        ' CInt rounds to even, so "2.5" is stored as 2.
        gintOPT1JKN = CInt(Val(Text1JKN.Text))
        ' The sign follows the check box, so a number typed while the option is off is kept
        ' negative.
        If Check1Jikan.CheckState = 0 Then gintOPT1JKN = -gintOPT1JKN
        SaveSetting("belneDexT", "OPTION", "OPT1JKN", CStr(gintOPT1JKN))
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub TextDAY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDAY.Leave
        ' The same steps as Text1JKN_Leave, for the maximum periods per day.
        If sFin = False Or TextDAY.Enabled = False Then Exit Sub
        TextDAY.Text = StrConv(TextDAY.Text, VbStrConv.Narrow)
        If IsNumeric(TextDAY.Text) AndAlso Math.Abs(gintOPTMAX) = Val(TextDAY.Text) Then Exit Sub
        ' Here gintHour itself is allowed: with gintHour = 6, the values 1 to 6 pass.
        If IsNumeric(TextDAY.Text) = False OrElse Val(TextDAY.Text) < 1 OrElse Val(TextDAY.Text) > gintHour Then
            MsgBox("時限数は１～一日の時限数までの範囲で、数字で指定してください", 0, "入力エラー")
            Text_Sel(TextDAY)
            Exit Sub
        End If
        gintOPTMAX = CInt(Val(TextDAY.Text))
        If CheckJIKAN.CheckState = 0 Then gintOPTMAX = -gintOPTMAX
        SaveSetting("belneDexT", "OPTION", "OPTMAX", CStr(gintOPTMAX))
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub TextObi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextObi.Leave
        ' Same steps for the block-lesson period count.
        If sFin = False Or TextObi.Enabled = False Then Exit Sub
        TextObi.Text = StrConv(TextObi.Text, VbStrConv.Narrow)
        If IsNumeric(TextObi.Text) AndAlso Math.Abs(gintOBIFLG) = Val(TextObi.Text) Then Exit Sub
        If IsNumeric(TextObi.Text) = False OrElse Val(TextObi.Text) < 1 OrElse Val(TextObi.Text) > gintHour Then
            MsgBox("時限数は１～一日の時限数までの範囲で、数字で指定してください", 0, "入力エラー")
            Text_Sel(TextObi)
            Exit Sub
        End If
        gintOBIFLG = CInt(Val(TextObi.Text))
        If CheckObi.CheckState = 0 Then gintOBIFLG = -gintOBIFLG
        SaveSetting("belneDexT", "OPTION", "OBIFLG", CStr(gintOBIFLG))
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub TextRen_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextRen.Leave
        ' Same steps for the consecutive-period count that CheckREN switches.
        If sFin = False Or TextRen.Enabled = False Then Exit Sub
        TextRen.Text = StrConv(TextRen.Text, VbStrConv.Narrow)
        If IsNumeric(TextRen.Text) AndAlso Math.Abs(gintOPTREN) = Val(TextRen.Text) Then Exit Sub
        If IsNumeric(TextRen.Text) = False OrElse Val(TextRen.Text) < 1 OrElse Val(TextRen.Text) > gintHour Then
            MsgBox("時限数は１～一日の時限数までの範囲で、数字で指定してください", 0, "入力エラー")
            Text_Sel(TextRen)
            Exit Sub
        End If
        gintOPTREN = CInt(Val(TextRen.Text))
        If CheckREN.CheckState = 0 Then gintOPTREN = -gintOPTREN
        SaveSetting("belneDexT", "OPTION", "OPTREN", CStr(gintOPTREN))
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub TextTRY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextTRY.Leave
        ' Same steps for the thinking time.
        If sFin = False Or TextTRY.Enabled = False Then Exit Sub
        TextTRY.Text = StrConv(TextTRY.Text, VbStrConv.Narrow)
        If IsNumeric(TextTRY.Text) AndAlso Math.Abs(gintTryLIMIT) = Val(TextTRY.Text) Then Exit Sub
        ' The range is the one the box's label gives (5～600秒).
        If IsNumeric(TextTRY.Text) = False OrElse Val(TextTRY.Text) < 5 OrElse Val(TextTRY.Text) > 600 Then
            MsgBox("考慮時間は５～６００秒の範囲で、数字で指定してください", 0, "入力エラー")
            Text_Sel(TextTRY)
            Exit Sub
        End If
        gintTryLIMIT = CInt(Val(TextTRY.Text))
        If CheckTryLIMIT.CheckState = 0 Then gintTryLIMIT = -gintTryLIMIT
        ' Saved without a repaint, as CheckTryLIMIT does.
        SaveSetting("belneDexT", "OPTION", "OPTTRYLIMIT", CStr(gintTryLIMIT))
    End Sub

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_2.CheckedChanged, _Option1_6.CheckedChanged, _Option1_10.CheckedChanged, _Option1_18.CheckedChanged
        ' Only the button that becomes checked acts; its Tag (2, 6, 10, 18) is the search depth.
        If sFin = False OrElse eventSender.Checked = False Then Exit Sub
        ' Tag is read late-bound from the sender.
        gintSIKO = CInt(eventSender.Tag)
        SaveSetting("belneDexT", "OPTION", "SIKO", CStr(gintSIKO))
    End Sub

    ''' <summary>
    ''' Switches the option set: Tag 0 is the set read with the timetable, 1 to 3 the user's sets
    ''' (section OPTION &amp; Tag), 4 switches the options off until the next start.
    ''' </summary>
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option2_0.CheckedChanged, _Option2_1.CheckedChanged, _Option2_2.CheckedChanged, _Option2_3.CheckedChanged, _Option2_4.CheckedChanged
        If sFin = False OrElse eventSender.Checked = False Then Exit Sub
        ' The set being left keeps its values.
        subSetOptReg()
        ' fiRegCheck turns a stored "4" back into gstrPRVOptReg at the next start.
        If CStr(eventSender.Tag) = "4" Then SaveSetting("belneDexT", "USER", "gstrPRVOptReg", gstrOptReg)
        ' gstrOptReg is updated and saved before the new set is loaded.
        gstrOptReg = CStr(eventSender.Tag)
        SaveSetting("belneDexT", "USER", "gstrOptReg", gstrOptReg)
        If gstrOptReg = "4" Then subGetOptOFF() Else subGetOptReg()
        ' Redesign's CheckState changes only show the new set; sFin keeps the handlers out.
        sFin = False
        Redesign()
        sFin = True
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' A double-click renames option set 1 to 3; Load reads the names back. A radio button raises
    ''' no DoubleClick on Windows, so the press that comes with Clicks = 2 is taken, whichever of
    ''' these events brings it; DBSW keeps the other events of the same double-click from asking
    ''' again.
    ''' </summary>
    Private Sub Option2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _Option2_1.MouseDown, _Option2_2.MouseDown, _Option2_3.MouseDown,
        _Option2_1.MouseUp, _Option2_2.MouseUp, _Option2_3.MouseUp, _Option2_1.MouseClick, _Option2_2.MouseClick, _Option2_3.MouseClick,
        _Option2_1.MouseDoubleClick, _Option2_2.MouseDoubleClick, _Option2_3.MouseDoubleClick
        ' Static keeps DBSW between calls, so one double-click opens only one rename box.
        Static DBSW As Boolean
        If eventArgs.Clicks < 2 OrElse DBSW Then Exit Sub
        DBSW = True
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim strName As String = InhInputBox("分かり易いオプション設定名を入力してください", "オプション設定名変更", Option2(Index).Text, -1, -1)
        ' A blank or whitespace-only name leaves the caption and the stored name as they were.
        If Trim(strName) <> "" Then
            Option2(Index).Text = Trim(strName)
            ' The section name is "OPTION" plus the index, for example OPTION2, which is what Load
            ' reads.
            SaveSetting("belneDexT", "OPTION" & Index, "SetteiName", Option2(Index).Text)
        End If
        DBSW = False
    End Sub

    Private Sub TabOptions_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabOptions.SelectedIndexChanged
        ' Tab changes made in Load, such as Controls.Clear and Add, arrive while sFin is still
        ' False and are skipped.
        If sFin = False Then Exit Sub
        ' Redesign fills only the selected tab; its CheckState changes are not the user's.
        sFin = False
        Redesign()
        sFin = True
        TabGuide()
    End Sub

    Private Sub frmOption_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The options go into the current option set (section OPTION & gstrOptReg).
        subSetOptReg()
    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim iD, iH As Integer
        If gintDay <= 0 Or gintHour <= 0 Then Exit Sub
        ' Picture5_Paint gives each day a column and each period a row of Picture1.
        XOsize = Picture1.ClientRectangle.Width / gintDay
        YOsize = Picture1.ClientRectangle.Height / gintHour
        ' For example, width 400 with 5 days gives XOsize 80, and X = 170 gives Int(2.125) + 1 =
        ' 3.
        iD = Int(eventArgs.X / XOsize) + 1
        iH = Int(eventArgs.Y / YOsize) + 1
        ' A click on the far right or bottom edge can give gintDay + 1 or gintHour + 1, which is
        ' ignored.
        If iD < 1 Or iD > gintDay Or iH < 1 Or iH > gintHour Then Exit Sub
        ' A click masks the period or clears its mask; the whole mask is saved as CheckMASK does.
        If gintMASK.iNM(iD, iH) > 0 Then gintMASK.iNM(iD, iH) = 0 Else gintMASK.iNM(iD, iH) = 1
        SaveSetting("belneDexT", "OPTION", "OPTMASK", fstriNMComp(gintMASK))
        Picture5_Paint()
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Row 0 of grdABC holds the captions, rows 1 to gintOPTKamMAX the subject combinations and
    ''' the row after them a new one. A double-click on an A/B/C cell puts ComboL over it (its
    ''' KeyPress/Leave commit the choice); on 行削除 it deletes the row, on 無効 it switches the
    ''' row off or on. A row is off while its A subject is negative: the AI skips such rows and
    ''' sLessonSQSet keeps the sign (MainAndSub.RenumberLessonsAndColors.vb).
    ''' </summary>
    Private Sub grdABC_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdABC.CellMouseDoubleClick
        Dim i, k As Integer
        ' The caption row and the header (index -1) are ignored.
        If e.RowIndex < 1 OrElse e.ColumnIndex < 0 Then Exit Sub
        ' JNO and jnum are kept in shared fields for ComboL_Leave and ComboL_KeyPress.
        JNO = e.RowIndex
        jnum = e.ColumnIndex
        If jnum >= 2 Then
            ' L0 is the magnitude, since the A subject of an off row is negative; ComboL_KeyPress
            ' restores it on Escape.
            L0 = Math.Abs(gintOPTKam(jnum - 1, JNO))
            ComboL.SelectedIndex = L0
            ' The combo is placed over the cell by adding the cell's rectangle to the grid's
            ' position in their shared parent.
            ComboL.Top = grdABC.Top + grdABC.GetCellDisplayRectangle(jnum, JNO, False).Top
            ComboL.Left = grdABC.Left + grdABC.GetCellDisplayRectangle(jnum, JNO, False).Left
            ComboL.Visible = True
            ComboL.BringToFront()
            ComboL.Focus()
        ElseIf JNO <= gintOPTKamMAX Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            sItteO() '退避*
            If jnum = 1 Then
                ' Negating switches the row off or back on. An A subject of 0 stays 0, so the cell
                ' stays blank.
                gintOPTKam(1, JNO) = -gintOPTKam(1, JNO)
                If gintOPTKam(1, JNO) < 0 Then grdABC.Item(1, JNO).Value = "無効" Else grdABC.Item(1, JNO).Value = ""
            Else
                ' Later rows move up one place. For example, with gintOPTKamMAX = 4, deleting row
                ' 2 moves rows 3 and 4 up to rows 2 and 3, clears row 4, and leaves gintOPTKamMAX
                ' at 3.
                For i = JNO To gintOPTKamMAX - 1
                    For k = 0 To 3
                        gintOPTKam(k, i) = gintOPTKam(k, i + 1)
                    Next k
                Next i
                ' All four slots of the last row are cleared, including index 0, which the grid
                ' does not show.
                For k = 0 To 3
                    gintOPTKam(k, gintOPTKamMAX) = 0
                Next k
                gintOPTKamMAX = gintOPTKamMAX - 1
                Picture2_Paint(Picture2)
            End If
        End If
    End Sub
End Class

' Fills four grids (classes, rooms, lessons, teachers) from shared global data, keeps two
' combo-box columns in step with names typed into the class and room grids, and handles the two
' "next" buttons that check the chosen source for classes or lessons and rebuild that data. Load
' turns individually named controls into indexable arrays and sets radio defaults. Shown fills the
' grids and only then sets SFin, which gates the CellValueChanged handlers and DGVComboCheck so
' that loading does not trigger combo syncing. Edits clear the shared Complete flag, and
' FormClosing asks for confirmation while it is False.
Option Strict Off
Option Explicit On

Imports BelneDex.Define
Imports BelneDex.FenteRio
Imports BelneDex.MainAndSub

Partial Public Class frmTsuika
    Inherits Form

    ''' <summary>
    ''' Teach is read from index 1 to gintTeach and written to grid rows 0 to gintTeach-1, so each
    ''' row index is one less than its Teach index.
    ''' </summary>
    Private Sub DGVteachLoad()
        Dim ITM As Integer

        ' Suspending layout avoids a relayout for each of the nineteen cells written per teacher.
        DGVteach.SuspendLayout()

        ' One row more than the data: with 3 teachers the grid gets 4 rows, rows 0-2 filled and
        ' row 3 left blank.
        DGVteach.RowCount = gintTeach + 1
        For ITM = 1 To gintTeach
            DGVteach.Rows(ITM - 1).Cells(0).Value = Trim(Teach(ITM).strName)
            DGVteach.Rows(ITM - 1).Cells(1).Value = Trim(Teach(ITM).strName1)
            DGVteach.Rows(ITM - 1).Cells(2).Value = Trim(Teach(ITM).strName2)
            DGVteach.Rows(ITM - 1).Cells(3).Value = Teach(ITM).strZoku2
            ' A combo cell holding a value outside its item list raises DataError, so column 4 is
            ' set only when TGaku already lists the value.
            If TGaku.Items.Contains(Trim(Teach(ITM).strZoku1)) Then
                DGVteach.Rows(ITM - 1).Cells(4).Value = Trim(Teach(ITM).strZoku1)
            End If
            If TTan.Items.Count > Teach(ITM).intRoom Then
                DGVteach.Rows(ITM - 1).Cells(5).Value = TTan.Items.Item(Teach(ITM).intRoom)
            End If
            DGVteach.Rows(ITM - 1).Cells(6).Value = Teach(ITM).strZoku4
            ' Any other value of strZoku5 leaves cell 7 unset rather than copying it.
            If Teach(ITM).strZoku5 = "非常勤" Then DGVteach.Rows(ITM - 1).Cells(7).Value = "非常勤"
            ' Columns 8 and 9 are set only when the flag is exactly 1; any other value leaves the
            ' cell unset instead of writing False.
            If Teach(ITM).optRENZOK = 1 Then DGVteach.Rows(ITM - 1).Cells(8).Value = True
            If Teach(ITM).opt1JKN = 1 Then DGVteach.Rows(ITM - 1).Cells(9).Value = True

            DGVteach.Rows(ITM - 1).Cells(10).Value = Teach(ITM).strZoku6

            ' Zero or negative optMAX is shown as 0, and the same holds for optNJKN in column 14.
            If Teach(ITM).optMAX > 0 Then DGVteach.Rows(ITM - 1).Cells(11).Value = Teach(ITM).optMAX Else DGVteach.Rows(ITM - 1).Cells(11).Value = 0
            DGVteach.Rows(ITM - 1).Cells(12).Value = Teach(ITM).optRENs
            ' Column 13 is inverted: it is True when optRENBRK is 0.
            DGVteach.Rows(ITM - 1).Cells(13).Value = Teach(ITM).optRENBRK = 0
            If Teach(ITM).optNJKN > 0 Then DGVteach.Rows(ITM - 1).Cells(14).Value = Teach(ITM).optNJKN Else DGVteach.Rows(ITM - 1).Cells(14).Value = 0

            ' Unlike columns 8 and 9, columns 15, 16 and 18 always get an explicit True or False,
            ' True for any positive value.
            If Teach(ITM).opt1JKin > 0 Then DGVteach.Rows(ITM - 1).Cells(15).Value = True Else DGVteach.Rows(ITM - 1).Cells(15).Value = False
            If Teach(ITM).optGOZEN > 0 Then DGVteach.Rows(ITM - 1).Cells(16).Value = True Else DGVteach.Rows(ITM - 1).Cells(16).Value = False
            DGVteach.Rows(ITM - 1).Cells(17).Value = Teach(ITM).optONAJ > 0

            If Teach(ITM).optTCLSRen > 0 Then DGVteach.Rows(ITM - 1).Cells(18).Value = True Else DGVteach.Rows(ITM - 1).Cells(18).Value = False
        Next
        ' With no teachers the grid still shows two blank rows, the same minimum that
        ' DGVclass_RowsRemoved keeps.
        If gintTeach = 0 Then DGVteach.RowCount = 2
        DGVteach.ResumeLayout()
    End Sub


    Public Sub frmtsuika_Paint()

        SuspendLayout()

        DGVLesson.Rows.Clear()
        DGVteach.Rows.Clear()
        DGVroom.Rows.Clear()
        DGVclass.Rows.Clear()
        TTan.Items.Clear()
        LRoom.Items.Clear()
        TTan.Items.Add("　")
        LRoom.Items.Add("　")
        DGVclassLoad()
        DGVroomLoad()
        DGVlessonLoad()
        DGVteachLoad()
        ResumeLayout()
        Complete = True
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' The control arrays built here are what the button handlers index: CheckKamoku in a 0 to 15
    ''' loop, and TextJikanFile and TextCSVFile by a button's Tag.
    ''' </summary>
    Private Sub frmTsuika_Load(sender As Object, e As EventArgs) Handles MyBase.Load
#Enable Warning IDE1006 ' 命名スタイル
        ' ReDim with upper bound 15 gives 16 elements, 0 to 15, one per _CheckKamoku_ control.
        ReDim CheckKamoku(15)
        ReDim TextCSVFile(3)
        ReDim TextJikanFile(3)

        CheckKamoku(0) = _CheckKamoku_0
        CheckKamoku(1) = _CheckKamoku_1
        CheckKamoku(2) = _CheckKamoku_2
        CheckKamoku(3) = _CheckKamoku_3
        CheckKamoku(4) = _CheckKamoku_4
        CheckKamoku(5) = _CheckKamoku_5
        CheckKamoku(6) = _CheckKamoku_6
        CheckKamoku(7) = _CheckKamoku_7
        CheckKamoku(8) = _CheckKamoku_8
        CheckKamoku(9) = _CheckKamoku_9
        CheckKamoku(10) = _CheckKamoku_10
        CheckKamoku(11) = _CheckKamoku_11
        CheckKamoku(12) = _CheckKamoku_12
        CheckKamoku(13) = _CheckKamoku_13
        CheckKamoku(14) = _CheckKamoku_14
        CheckKamoku(15) = _CheckKamoku_15

        TextCSVFile(0) = _TextCSVFile_0
        TextCSVFile(1) = _TextCSVFile_1
        TextCSVFile(2) = _TextCSVFile_2
        TextCSVFile(3) = _TextCSVFile_3

        TextJikanFile(0) = _TextJikanFile_0
        TextJikanFile(1) = _TextJikanFile_1
        TextJikanFile(2) = _TextJikanFile_2
        TextJikanFile(3) = _TextJikanFile_3

        sComb2Set(cGaku, "")
        sComb2Set(rGaku, "")
        sComb2Set(TGaku, "")
        sComb2Set(LGaku, "")

        ' All four grids share one context menu owned by the mdi2020 instance.
        DGVclass.ContextMenuStrip = mdi2020.Instance.PopDGV
        DGVroom.ContextMenuStrip = mdi2020.Instance.PopDGV
        DGVLesson.ContextMenuStrip = mdi2020.Instance.PopDGV
        DGVteach.ContextMenuStrip = mdi2020.Instance.PopDGV

        ' Each radio group gets a default when none is checked. The room and teacher groups have
        ' no _0 button, so they default to _1.
        If _OptClass_0.Checked = False And _OptClass_1.Checked = False And _OptClass_2.Checked = False Then
            _OptClass_0.Checked = True
        End If
        If _OptRoom_1.Checked = False And _OptRoom_2.Checked = False Then
            _OptRoom_1.Checked = True
        End If

        If _OptLesson_0.Checked = False And _OptLesson_1.Checked = False And _OptLesson_2.Checked = False Then
            _OptLesson_0.Checked = True
        End If

        If _OptTeach_1.Checked = False And _OptTeach_2.Checked = False Then
            _OptTeach_1.Checked = True
        End If

        ' Column widths and a row height of 18 are set here, once, rather than on each reload.
        DGVColWidAdjust(DGVclass)
        DGVColWidAdjust(DGVroom)
        DGVColWidAdjust(DGVLesson)
        DGVColWidAdjust(DGVteach)
        DGVRowH(DGVclass, 18)
        DGVRowH(DGVroom, 18)
        DGVRowH(DGVLesson, 18)
        DGVRowH(DGVteach, 18)

    End Sub

#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Loads run before SFin becomes True, so the cell writes they make do not reach DGVComboCheck.
    ''' When Sinki is False the form edits existing data. It then shows a notice, unless
    ''' gintGuideMSG is nonzero, saying that only names are set here and individual settings such as
    ''' colours and restrictions will be lost. Column reordering is also locked. When Sinki is True,
    ''' ChkCurrent and BtnReLoad are hidden instead.
    ''' </summary>
    Public Sub frmTsuika_Shown(sender As Object, e As EventArgs) Handles Me.Shown
#Enable Warning IDE1006 ' 命名スタイル

        DGVclassLoad()
        DGVroomLoad()
        DGVlessonLoad()
        DGVteachLoad()
        SFin = True

        If Sinki = False Then
            If gintGuideMSG = 0 Then
                MsgBox("ここでは名称の設定を行います。色や禁制などの各種個別の設定情報は失われます。", MsgBoxStyle.OkOnly, "サクラのＡＩ時間割 2021 Pro 体験版　")
            End If

            DGVclass.AllowUserToOrderColumns = False
            DGVroom.AllowUserToOrderColumns = False
            DGVLesson.AllowUserToOrderColumns = False
            DGVteach.AllowUserToOrderColumns = False

        Else
            ChkCurrent.Visible = False
            BtnReLoad.Visible = False
        End If

        ' The tab is selected before PanelAutoSet because PanelAutoSet picks the visible frame
        ' from setTabs.SelectedIndex; index 0 shows FClass.
        setTabs.SelectedTab = TabPage1
        DGVclass.Select()

        PanelAutoSet()

        Complete = True

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' gintDAME is reset here only in new mode. FormClosing resets it again on every close, and it
    ''' still asks for confirmation while Complete is False.
    ''' </summary>
    Private Sub CancelB_Click(sender As Object, e As EventArgs) Handles CancelB.Click
#Enable Warning IDE1006 ' 命名スタイル
        If Sinki = True Then
            gintDAME = 0
        End If

        Me.Close()

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Only data rows of column 1 resync TTan. Header changes (RowIndex -1) and other columns are
    ''' ignored.
    ''' </summary>
    Private Sub DGVclass_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DGVclass.CellValueChanged
#Enable Warning IDE1006 ' 命名スタイル
        If SFin = False Then Exit Sub

        If e.ColumnIndex = 1 Then
            If e.RowIndex >= 0 Then
                DGVComboCheck(TTan, 1, DGVclass)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Syncs the item list of combo column CMB with the values in column ColumnIndex of DGVRef,
    ''' then clears cells in CMB's own grid whose value has gone. It returns False on every path and
    ''' always leaves Complete False once SFin is set. For example, after renaming class "1-A" to
    ''' "1-B", "1-B" is inserted into the list. Cells still holding "1-A" are reset, and "1-A" is
    ''' then removed from the list.
    ''' </summary>
    Private Function DGVComboCheck(ByRef CMB As DataGridViewComboBoxColumn, ColumnIndex As Short, DGVRef As DataGridView) As Boolean
        Dim Itemex As Integer
        Dim DGVIX As New ArrayList
        Dim CMBIX As New ArrayList

        ' Before Shown sets SFin, nothing is synced, so grid loading cannot reshape the combo
        ' lists.
        If SFin = False Then
            DGVComboCheck = False
            Exit Function
        End If

        DGVComboCheck = False
        ' DGVIX collects every source value, Nothing included, and later decides which combo
        ' values are still valid.
        For Itemex = 0 To DGVRef.RowCount - 1
            DGVIX.Add(DGVRef(ColumnIndex, Itemex).Value)
            If Not DGVRef(ColumnIndex, Itemex).Value Is Nothing Then
                If CMB.Items.Contains(DGVRef(ColumnIndex, Itemex).Value) = False Then
                    CMB.Items.Insert((Itemex + 1) * -CInt(Itemex + 1 < CMB.Items.Count), DGVRef(ColumnIndex, Itemex).Value)
                End If
            End If
        Next

        ' RowIndex actually holds CMB.Index, the combo's column number, and is passed as the
        ' column argument of Item(column, row).
        With CType(CMB.DataGridView, DBDataGridView)
            Dim RowIndex As Integer
            Dim IX As Integer

            RowIndex = CMB.Index
            For IX = 0 To .RowCount - 1
                If Not .Item(RowIndex, IX).Value Is Nothing Then
                    ' Non-empty cells whose value is no longer listed, or is listed but absent
                    ' from the source column, are reset to the style's NullValue.
                    If .Item(RowIndex, IX).Value <> "" Then
                        If CMB.Items.Contains(.Item(RowIndex, IX).Value) = False Then
                            .Item(RowIndex, IX).Value = .Item(RowIndex, IX).Style.NullValue
                        Else
                            If DGVIX.Contains(.Item(RowIndex, IX).Value) = False Then
                                .Item(RowIndex, IX).Value = .Item(RowIndex, IX).Style.NullValue
                                CMBIX.Add(.Item(RowIndex, IX).Value)
                            End If
                        End If
                    End If
                End If
            Next

            ' Stale items are gathered first and removed after the loop, because removing from
            ' CMB.Items while enumerating it would break the For Each.
            For Each itm In CMB.Items
                If Not itm Is Nothing Then
                    If itm <> "　" AndAlso itm <> " " AndAlso itm <> "" Then
                        If DGVIX.Contains(itm) = False Then
                            CMBIX.Add(itm)
                        End If
                    End If
                End If
            Next
            For Each itm In CMBIX
                CMB.Items.Remove(itm)
            Next
            CMB.Items.Remove("　")
            CMB.Items.Insert(0, "　")
        End With

        Complete = False
    End Function
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Column 5 is clamped to whole numbers 1 to 20. For example, "7" stays, while "25", "0", "abc"
    ''' or an empty cell become 1. Writing 1 raises CellValueChanged again, but 1 passes the check,
    ''' so it does not repeat further.
    ''' </summary>
    Private Sub DGVroom_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DGVroom.CellValueChanged
#Enable Warning IDE1006 ' 命名スタイル
        If SFin = False Then Exit Sub

        If e.RowIndex < 0 Then Exit Sub

        Dim RTmp As Integer = 0
        Dim IX As Integer = e.ColumnIndex

        Select Case IX
            Case 5
                If DGVroom.Item(e.ColumnIndex, e.RowIndex).Value IsNot Nothing AndAlso Integer.TryParse(DGVroom.Item(e.ColumnIndex, e.RowIndex).Value.ToString, RTmp) Then
                    If RTmp < 1 OrElse RTmp > 20 Then
                        DGVroom.Item(e.ColumnIndex, e.RowIndex).Value = 1
                    End If
                Else
                    DGVroom.Item(e.ColumnIndex, e.RowIndex).Value = 1
                End If
        End Select
        If e.ColumnIndex = 1 Then
            If e.RowIndex >= 0 Then
                DGVComboCheck(LRoom, 1, DGVroom)
            End If
        End If

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' After a paste or deletion on the room grid, LRoom is resynced with column 1 as a whole.
    ''' </summary>
    Private Sub DGVroom_Pasted() Handles DGVroom.Pasted
#Enable Warning IDE1006 ' 命名スタイル
        DGVComboCheck(LRoom, 1, DGVroom)
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVroom_Deleted() Handles DGVroom.Deleted
#Enable Warning IDE1006 ' 命名スタイル
        DGVComboCheck(LRoom, 1, DGVroom)
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' TTan is resynced in the same way for pastes and deletions on the class grid.
    ''' </summary>
    Private Sub DGVclass_Pasted() Handles DGVclass.Pasted
#Enable Warning IDE1006 ' 命名スタイル
        DGVComboCheck(TTan, 1, DGVclass)
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVclass_Deleted() Handles DGVclass.Deleted
#Enable Warning IDE1006 ' 命名スタイル
        DGVComboCheck(TTan, 1, DGVclass)

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub ComClose_Click(sender As Object, e As EventArgs) Handles ComClose.Click
#Enable Warning IDE1006 ' 命名スタイル
        Me.Close()
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Only closes started by the user are confirmed, and answering No cancels the close. gintDAME
    ''' is reset whether or not the close goes ahead.
    ''' </summary>
    Private Sub frmTsuika_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
#Enable Warning IDE1006 ' 命名スタイル
        Dim RES As MsgBoxResult

        If e.CloseReason = CloseReason.UserClosing AndAlso Complete = False Then
            RES = MsgBox("変更が反映されないまま画面が閉じられようとしています。編集を中止しますか？", MsgBoxStyle.YesNo, "サクラのＡＩ時間割 2021 Pro 体験版　")
            If RES = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If

        gintDAME = 0

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Ending any edit in the teacher or lesson grid marks the data as unsaved.
    ''' </summary>
    Private Sub DGVteach_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DGVteach.CellEndEdit, DGVLesson.CellEndEdit
#Enable Warning IDE1006 ' 命名スタイル
        Complete = False
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' DataError is handled per grid: the class and teacher grids set Cancel True, while the room
    ''' and lesson grids set it False.
    ''' </summary>
    Private Sub DGVclass_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DGVclass.DataError
#Enable Warning IDE1006 ' 命名スタイル
        e.Cancel = True
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVroom_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DGVroom.DataError
#Enable Warning IDE1006 ' 命名スタイル
        e.Cancel = False
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVLesson_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DGVLesson.DataError
#Enable Warning IDE1006 ' 命名スタイル
        e.Cancel = False
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVteach_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DGVteach.DataError
#Enable Warning IDE1006 ' 命名スタイル
        e.Cancel = True
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVroom_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DGVroom.CellEndEdit
#Enable Warning IDE1006 ' 命名スタイル
        Complete = False
    End Sub

#Disable Warning IDE1006 ' 命名スタイル
    Private Sub DGVclass_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DGVclass.CellEndEdit
#Enable Warning IDE1006 ' 命名スタイル
        Complete = False
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' One handler serves all four grids. With Option Strict Off, RowCount and ColumnCount are read
    ''' late-bound from sender.
    ''' </summary>
    Private Sub DGVclass_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DGVclass.RowsRemoved, DGVroom.RowsRemoved, DGVLesson.RowsRemoved, DGVteach.RowsRemoved

#Enable Warning IDE1006 ' 命名スタイル
        ' Rows removed down to 0 or 1 are topped back up to 2 rows, but not while the grid is
        ' disposed (under Mono its columns go first, and rows without columns throw).
        If (sender.RowCount = 1 OrElse sender.RowCount = 0) AndAlso sender.ColumnCount > 0 Then
            sender.RowCount = 2
        End If
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub CheckAutosetVis_CheckStateChanged(sender As Object, e As EventArgs) Handles CheckAutosetVis.CheckStateChanged

#Enable Warning IDE1006 ' 命名スタイル
        PanelAutoSet()

    End Sub

    ''' <summary>
    ''' The form height changes only when panel visibility and the checkbox disagree, so repeated
    ''' calls do not resize twice. For example, a height of 600 with a 200-high panel becomes 400 on
    ''' unchecking, and 600 again on rechecking. The shrink is skipped unless the result stays above
    ''' 1. One of four frames is then shown per tab index; other indexes leave the frames as they
    ''' are.
    ''' </summary>
    Private Sub PanelAutoSet()

        If PanelAuto.Visible = True AndAlso CheckAutosetVis.Checked = False Then
            If Me.Height - PanelAuto.Height > 1 Then Me.Height = Me.Height - PanelAuto.Height
        End If

        If PanelAuto.Visible = False AndAlso CheckAutosetVis.Checked = True Then
            Me.Height = Me.Height + PanelAuto.Height
        End If

        PanelAuto.Visible = CheckAutosetVis.Checked

        Select Case setTabs.SelectedIndex
            Case 0
                FClass.Visible = True : FTeach.Visible = False : FLesson.Visible = False : FRoom.Visible = False
            Case 1
                FRoom.Visible = True : FLesson.Visible = False : FClass.Visible = False : FTeach.Visible = False
            Case 2
                FLesson.Visible = True : FTeach.Visible = False : FClass.Visible = False : FRoom.Visible = False
            Case 3
                FTeach.Visible = True : FLesson.Visible = False : FClass.Visible = False : FRoom.Visible = False
        End Select

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' The index comes from the button's Tag. A Tag that fails to parse gives 0, and negatives are
    ''' clamped to 0. The two "next" buttons still set pintClassSEL themselves.
    ''' </summary>
    Private Sub OptClass_CheckedChanged(eventSender As Object, eventArgs As EventArgs) _
      Handles _OptClass_0.CheckedChanged, _OptClass_1.CheckedChanged, _OptClass_2.CheckedChanged
#Enable Warning IDE1006 ' 命名スタイル

        Dim Index As Integer

        Integer.TryParse(eventSender.Tag, Index)
        If Index < 0 Then Index = 0

        pintClassSEL = Index

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub OptLesson_CheckedChanged(sender As Object, e As EventArgs) Handles _OptLesson_0.CheckedChanged, _OptLesson_1.CheckedChanged, _OptLesson_2.CheckedChanged
#Enable Warning IDE1006 ' 命名スタイル
        Dim Index As Integer

        Integer.TryParse(sender.Tag, Index)
        If Index < 0 Then Index = 0

        pintLessonSEL = Index
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    Private Sub OptTeach_CheckedChanged(sender As Object, e As EventArgs) Handles _OptTeach_2.CheckedChanged, _OptTeach_1.CheckedChanged
#Enable Warning IDE1006 ' 命名スタイル

        Dim Index As Integer

        Integer.TryParse(sender.Tag, Index)
        If Index < 0 Then Index = 0

        pintTeachSEL = Index

    End Sub
    ''' <summary>
    ''' Runs only when editing existing data. It bumps both counters, sets gintUpdateFlg, and calls
    ''' the routine matching the selected tab (the class tab also calls sItteR when bolRomRep is
    ''' True). The three common calls follow in a fixed order.
    ''' </summary>
    Private Sub ItteIfNotSinki()
        If Sinki = False Then
            TesuCNT += 1
            ItteCount += 1
            gintUpdateFlg = 1
            Select Case setTabs.SelectedIndex
                Case 0 : sItteC(0)
                    If bolRomRep = True Then sItteR(0)
                Case 1 : sItteR(0)
                Case 2 : sItteL(0)
                Case 3 : sItteT(0)
            End Select
            sItteJ(0)
            sItteS(0)
            ReDimIN()
        End If
    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' _ComTUGI_0 sets okFlg True, which clears gintClass (and gintRoom when bolRomRep) before
    ''' rebuilding. _ComTUGI_0_2 keeps the existing counts. Auto-generation refuses that second
    ''' button with a message that it has no add mode and a file source must be chosen instead.
    ''' </summary>
    Private Sub _ComTUGI_0_Click(sender As Object, e As EventArgs) Handles _ComTUGI_0.Click, _ComTUGI_0_2.Click
#Enable Warning IDE1006 ' 命名スタイル
        Dim cName As String
        Dim okFlg As Boolean

        okFlg = (sender Is _ComTUGI_0)

        If _OptClass_0.Checked = True Then
            If okFlg = False Then
                MsgBox("自動生成には追加機能がありません。追加する場合はファイルからの読み込みを指定してください。", MsgBoxStyle.OkOnly, "サクラのＡＩ時間割 2021 Pro 体験版　")
                Exit Sub
            End If
            pintClassSEL = 0

            ' At least one year box and one class box are forced on, defaulting to the first of
            ' each.
            If _CheckNen_0.CheckState <> CheckState.Checked And _CheckNen_1.CheckState <> CheckState.Checked Then
                _CheckNen_0.CheckState = CheckState.Checked
            End If

            If _CheckCLS_0.CheckState <> CheckState.Checked And _CheckCLS_1.CheckState <> CheckState.Checked And _CheckCLS_2.CheckState <> CheckState.Checked Then
                _CheckCLS_0.CheckState = CheckState.Checked
            End If

            cName = ""
            ' The sample name joins the first character of each checked box's text. For example,
            ' year "1", the hyphen option and class "A" give "1－A". _Checkh_1 then narrows
            ' full-width characters, turning it into "1-A".
            If _CheckNen_0.CheckState = CheckState.Checked Then cName &= VB.Left(_CheckNen_0.Text, 1)
            If _CheckNen_1.CheckState = CheckState.Checked Then cName &= VB.Left(_CheckNen_1.Text, 1)
            If _Checkh_0.CheckState = CheckState.Checked Then cName &= "－"
            If _CheckCLS_0.CheckState = CheckState.Checked Then cName &= VB.Left(_CheckCLS_0.Text, 1)
            If _CheckCLS_1.CheckState = CheckState.Checked Then cName &= VB.Left(_CheckCLS_1.Text, 1)
            If _CheckCLS_2.CheckState = CheckState.Checked Then cName &= VB.Left(_CheckCLS_2.Text, 1)
            If _Checkh_1.CheckState = CheckState.Checked Then cName = StrConv(cName, VbStrConv.Narrow, 0)

            LabelClass.Text = "クラスの設定：クラスを自動設定（例：" & cName & ")"

        End If

        If _OptClass_1.Checked = True Then
            pintClassSEL = 1
            ' An empty path stops here with the browse button focused. After TextJikanFile_Leave,
            ' text left selected in the box is taken as the rejection signal.
            If TextJikanFile(0).Text = "" Then
                MsgBox("読み込む時間割ファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                _ComJikanFile_0.Focus()
                Return
            End If

            TextJikanFile_Leave(TextJikanFile(0), New EventArgs)
            If TextJikanFile(0).SelectionLength > 0 Then
                _ComJikanFile_0.Focus()
                Return
            End If

            ' Reading classes from a timetable file also selects the timetable source for lessons,
            ' and empty file boxes 1 and 2 get the same path.
            _OptLesson_1.Checked = True

            If TextJikanFile(1).Text = "" Then
                TextJikanFile(1).Text = TextJikanFile(0).Text
            End If

            If TextJikanFile(2).Text = "" Then
                TextJikanFile(2).Text = TextJikanFile(0).Text
            End If

            LabelClass.Text = "クラスの設定：時間割ファイルから読込む（" & TextJikanFile(0).Text & ")"

        End If
        If _OptClass_2.Checked = True Then
            pintClassSEL = 2
            If TextCSVFile(0).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                _ComCSVFile_0.Focus()
                Return
            End If

            TextCSVFile_Leave(TextCSVFile(0), New EventArgs)
            If TextCSVFile(0).SelectionLength > 0 Then
                _ComCSVFile_0.Focus()
                Return
            End If

            LabelClass.Text = "クラスの設定：テキストファイルから読込む（" & TextCSVFile(0).Text & ")"

        End If
        ' The order is ItteIfNotSinki, clearing counts, sMakeKantanC, then ERASE_BY_CRLT only for
        ' a replace on existing data. sJSSETALL and the repaint of all forms follow, then the
        ' grids reload; the room grid reloads only when rooms were cleared.
        ItteIfNotSinki()
        If okFlg = True Then
            gintClass = 0
            If bolRomRep = True Then gintRoom = 0
        End If

        sMakeKantanC()
        If Sinki = False AndAlso okFlg = True Then
            ERASE_BY_CRLT(True, bolRomRep, False, False)
        End If
        sJSSETALL(True)

        sfrmPaintALLnMe(Me)

        DGVclassLoad()
        If bolRomRep = True AndAlso okFlg = True Then DGVroomLoad()

    End Sub
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' The sender's Tag selects which TextJikanFile and TextCSVFile entry is used; a Tag that fails
    ''' to parse selects entry 0.
    ''' </summary>
    Private Sub _ComTUGI_1_Click(sender As Object, e As EventArgs) Handles _ComTUGI_1.Click, _ComTUGI_1_2.Click
#Enable Warning IDE1006 ' 命名スタイル
        Dim nItteF As Integer
        Dim ixSRC As Integer
        Dim cName As String
        Dim okFlg As Boolean
        Dim IX As Integer

        okFlg = (sender Is _ComTUGI_1)
        Integer.TryParse(sender.Tag, nItteF)

        If _OptLesson_0.Checked = True Then
            If okFlg = False Then
                MsgBox("自動生成には追加機能がありません。追加する場合はファイルからの読み込みを指定してください。", MsgBoxStyle.OkOnly, "サクラのＡＩ時間割 2021 Pro 体験版　")
                Exit Sub
            End If
            pintLessonSEL = 0

            ixSRC = 0
            cName = ""
            ' All 16 subject-set boxes are scanned and the checked texts are joined with "、". If
            ' none is checked, the handler stops with a prompt to check one.
            For IX = 0 To 15
                If CheckKamoku(IX).CheckState = CheckState.Checked Then
                    ixSRC += 1
                    If cName <> "" Then cName &= "、"
                    cName &= CheckKamoku(IX).Text
                End If
            Next

            If ixSRC = 0 Then
                MsgBox("読み込む科目名セットをクリックして、チェックをつけてください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                CheckKamoku(0).Focus()
                Exit Sub
            End If

            LabelLesson.Text = "科目の設定：科目名セットを読込む（" & cName & ")"

        End If

        If _OptLesson_1.Checked = True Then
            pintLessonSEL = 1
            If TextJikanFile(nItteF).Text = "" Then
                MsgBox("読み込む時間割ファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                _ComJikanFile_1.Focus()
                Exit Sub
            End If

            TextJikanFile_Leave(TextJikanFile(nItteF), New EventArgs)
            If TextJikanFile(nItteF).SelectionLength > 0 Then
                _ComJikanFile_1.Focus()
                Return
            End If

            _OptTeach_1.Checked = True

            ' An empty next file box is prefilled with this path, so the following step can reuse
            ' the same file.
            If TextJikanFile(nItteF + 1).Text = "" Then TextJikanFile(nItteF + 1).Text = TextJikanFile(nItteF).Text

            LabelLesson.Text = "科目の設定：時間割ファイルから読込む（" & TextJikanFile(1).Text & ")"

        End If

        If _OptLesson_2.Checked = True Then
            pintLessonSEL = 2

            If TextCSVFile(nItteF).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                _ComCSVFile_1.Focus()
                Exit Sub
            End If

            TextCSVFile_Leave(TextCSVFile(nItteF), New EventArgs)
            If TextCSVFile(nItteF).SelectionLength > 0 Then
                _ComCSVFile_1.Focus()
                Return
            End If

            LabelLesson.Text = "科目の設定：テキストファイルから読込む（" & TextCSVFile(1).Text & ")"

        End If

        ' Follows the same sequence as the class button: gintLesson is cleared only for
        ' _ComTUGI_1, and lessons are erased only for a replace on existing data.
        ItteIfNotSinki()

        If okFlg = True Then
            gintLesson = 0
        End If

        sMakeKantanL()
        If Sinki = False AndAlso okFlg = True Then
            ERASE_BY_CRLT(False, False, True, False)
        End If

        sJSSETALL(True)

        sfrmPaintALLnMe(Me)

        ' Only the lesson grid is reloaded here; the other grids are left as they were.
        DGVlessonLoad()

    End Sub

End Class

' Shows and edits the lessons held in the shared JUGYO array as a grid. Row k (from 1) mirrors
' JUGYO(k): columns 1–6 hold name, teacher, subject, class, room and unit count, and columns 7–38
' hold up to 32 unit slots. Load builds the control arrays, combo lists, grid shape and window
' size, then calls frmJyugyo_Resize, which works out how many rows fit (iJYUCount) and calls
' frmJyugyo_Paint to fill and colour the cells. A double-click places an in-place editor over the
' clicked cell, and a double-click past the last lesson first appends a new JUGYO entry. JNO and
' JCNO carry the current row and slot column from editing into Paint's highlighting, and Resize
' does nothing until Load has set sFin.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Public Class frmJyugyo
    Inherits System.Windows.Forms.Form

    Private Sub frmJyugyo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Slots 0 and 2 of Command3 are Nothing, so only indexes 1, 3 and 4 refer to buttons.
        Command3 = New Button() {Nothing, _Command3_1, Nothing, _Command3_3, _Command3_4}
        Command4 = New Button() {_Command4_0, _Command4_1, _Command4_2}
        lblC = New Label() {_lblC_0, _lblC_1}
        lblK = New Label() {_lblK_0, _lblK_1}
        lblT = New Label() {_lblT_0, _lblT_1}

        ' Each list flag starts at -1 before the four list-filling calls below; the double-click
        ' handler resets a flag to -1 in the same way before refilling a combo that has too few
        ' items.
        CCHGFlg0 = -1
        RCHGFlg0 = -1
        LCHGFlg0 = -1
        TCHGFlg0 = -1
        MouseFlg = 0

        ClassCHG(comboC, CCHGFlg0)
        RoomCHG(comboR, RCHGFlg0)
        LessonCHG(comboL, LCHGFlg0)
        TeachCHG(comboT, TCHGFlg0)

        grdJyu.Enabled = False

        ' Column 0 is a hidden key column, 1–6 are lesson fields and 7–38 are 32 slots. The rows
        ' are 0 for captions, 1..gintJyugyo for lessons and one blank trailing row for adding a
        ' lesson; for example, 5 lessons give rows 0–6, with row 6 blank.
        grdJyu.ColumnCount = 39
        grdJyu.RowCount = 2 + gintJyugyo
        DGVRowH(grdJyu, 16)
        grdJyu.Columns(0).Visible = False

        grdJyu.Item(1, 0).Value = "授業ID"
        grdJyu.Item(2, 0).Value = "先生"
        grdJyu.Item(3, 0).Value = "科目"
        grdJyu.Item(4, 0).Value = "クラス"
        grdJyu.Item(5, 0).Value = "教室"
        grdJyu.Item(6, 0).Value = "単位数"

        ToolTip1.SetToolTip(grdJyu, "「○」をドラッグすると「＜＞」連続授業の設定")

        ComboN.Enabled = False
        ComboN.Items.Clear()
        ComboN.Items.Insert(0, "未設定")

        Dim i As Integer
        ' Slot column i gets caption i-6, and ComboN gets item i-6 with the same text, so ComboN's
        ' index equals a unit count ("未設定" sits at 0). The double-click handler relies on this
        ' when it sets SelectedIndex = numMAX.
        For i = 7 To 38
            grdJyu.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            grdJyu.Columns(i).Resizable = DataGridViewTriState.False
            grdJyu.Item(i, 0).Value = CStr(i - 6)
            ComboN.Items.Insert(i - 6, CStr(i - 6))
        Next i
        ' Row 0 holds the captions written above but is hidden and read-only, so it is never
        ' shown, edited or selected as data.
        grdJyu.Rows(0).Visible = False
        grdJyu.Rows(0).ReadOnly = True
        grdJyu.Rows(0).Selected = False

        ' The width is scaled by the system font ratio, so a ratio of 1 gives 603.
        Me.Width = CInt(603 / GSngSysFntHRatio)

        ' Resize stores JyugyoYSize as 15 × Height, so dividing by 15 restores the last height.
        ' For example, 9000 restores 600, which is above 445; a saved size of 445 or less falls
        ' back to the scaled default.
        If JyugyoYSize > 0 AndAlso JyugyoYSize / 15 > 445 Then
            Me.Height = CInt(0.06666666666666667 * JyugyoYSize)
        Else
            Me.Height = CInt(445 / GSngSysFntHRatio)
        End If

        DGVColWidAdjust(grdJyu)

        sGetRegJ()

        ComboN.Visible = False
        ComboN.Enabled = True

        ' subJCount is called for row 1 only when at least one lesson exists to count.
        If gintJyugyo > 0 Then
            subJCount(1)
        End If

        ' -1 means no current row or column yet. Paint lifts JCNO to the first slot column (7)
        ' before using it.
        JNO = -1
        JCNO = -1
        sFin = True

        ' Selecting cell (1,1) before the explicit Resize lets Paint read row 1 as the selected
        ' row. RowCount is at least 2 here, so the cell exists.
        If grdJyu.RowCount > 1 Then grdJyu(1, 1).Selected = True

        ' sFin is now True, so this call passes Resize's guard, recomputes iJYUCount and, if the
        ' form is visible, runs the first full Paint.
        frmJyugyo_Resize(Me, New System.EventArgs())

        grdJyu.Enabled = True
        grdJyu.ClearSelection()
        grdJyu(1, 1).Selected = True
        Picture1_Paint(Picture1)

        ' The guide text is shown only while MESfrmJyugyo is 0, and setting it to 1 stops later
        ' loads from showing it again.
        If MESfrmJyugyo = 0 Then
            gstrGuideMES(1) = "授業の登録や修正、削除などを行います。" & vbCr & vbCr & "一行で同一科目の授業を表します。" & vbCr & vbCr & "「確定授業設定ウインドウ」をクリックして確定授業として配置したり、確定を解除したり、残り駒に戻したりできます。" & vbCr & vbCr & "他の授業を表示するには、右横のスライダを操作したり、「先生サーチ」に続いて「次へ」「前へ」ボタンをクリックして下さい"
            gintGuideFLG = 1

            frmAutoReport.Instance.Visible = True

            gintGuideNum = 0
            MESfrmJyugyo = 1
        End If
        grdJyu.Enabled = True
    End Sub

    ''' <summary>
    ''' With GridRENEW True the cell contents are rewritten; with False only counts, buttons and
    ''' colours are updated. Nothing happens while the form is hidden or grdJyu.Pasting is set.
    ''' </summary>
    Public Sub frmJyugyo_Paint(ByVal eventSender As System.Object, ByVal GridRENEW As Boolean)
        If Not Visible OrElse grdJyu.Pasting Then Exit Sub
        SuspendLayout()

        Dim j As Integer, k As Integer, kk As Integer, limitGR As Integer, iRowIndex As Integer, iColmIndex As Integer
        Dim nd As Boolean
        ClassCHG(comboC, CCHGFlg0)
        RoomCHG(comboR, RCHGFlg0)
        LessonCHG(comboL, LCHGFlg0)
        TeachCHG(comboT, TCHGFlg0)

        ' A row count that no longer equals lessons + 2 (captions row plus trailing row) is handed
        ' to grdJyu_ALL before any cell is touched.
        If grdJyu.RowCount <> gintJyugyo + 2 Then
            grdJyu_ALL()
        End If

        grdJyu.Rows(0).Visible = False

        ' The first selected cell decides which row subJCount reports on below; with no selection,
        ' row 0 is used.
        If grdJyu.SelectedCells.Count > 0 Then
            iRowIndex = grdJyu.SelectedCells(0).RowIndex
            iColmIndex = grdJyu.SelectedCells(0).ColumnIndex
        Else
            iRowIndex = 0
            iColmIndex = 0
        End If

        If GridRENEW Then
            If grdJyu.FirstDisplayedScrollingRowIndex = 1 And iRowIndex > iJYUCount Then
                If grdJyu.FirstDisplayedScrollingRowIndex = 1 And iRowIndex > iJYUCount Then
                Else
                    Exit Sub
                End If
            End If

            ' From here on, a run-time error moves on to the next statement, so one failing cell
            ' write does not stop the refresh.
            On Error Resume Next
            gintDAME = 1
            nd = True

            If JCNO <= 6 Then JCNO = 7

            ' limitGR is the last visible row, capped at the trailing row. For example, first row
            ' 1 with iJYUCount 20 gives 20.
            j = grdJyu.FirstDisplayedScrollingRowIndex
            limitGR = grdJyu.FirstDisplayedScrollingRowIndex + iJYUCount - 1
            If limitGR >= grdJyu.RowCount Then
                limitGR = grdJyu.RowCount - 1
            ElseIf limitGR <= bakR Then
                bakR = j
            End If
            ' j is kept at 1 or more so the hidden caption row is never treated as a lesson.
            If j <= 0 Then j = 1

            ' Clearing the trailing row's key keeps it from ever matching a lesson index.
            grdJyu.Item(0, grdJyu.RowCount - 1).Value = ""

            ' Column 0 holds the row's own index once the row has been written, so rows whose key
            ' already matches are skipped. Only rows with a missing or stale key (for example new
            ' rows, or rows whose key was cleared elsewhere) are rebuilt from JUGYO.
            For k = 1 To gintJyugyo
                If grdJyu.Item(0, k).Value <> CStr(k) And k <= gintJyugyo Then
                    grdJyu.Item(0, k).Value = CStr(k)
                    grdJyu.Item(1, k).Value = VB.Trim(JUGYO(k).strName)
                    ' gintJColorFlg picks whose colour the lesson name takes from the first CRLT
                    ' entry: 0 gives black, 1 class, 2 room, 3 subject and 4 teacher.
                    Select Case gintJColorFlg
                        Case 0
                            grdJyu.Item(1, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Case 1
                            grdJyu.Item(1, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(JUGYO(k).CRLT(0).intC).lngColor)
                        Case 2
                            grdJyu.Item(1, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Room(JUGYO(k).CRLT(0).intR).lngColor)
                        Case 3
                            grdJyu.Item(1, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(JUGYO(k).CRLT(0).intL).lngColor)
                        Case 4
                            grdJyu.Item(1, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(JUGYO(k).CRLT(0).intT).lngColor)
                    End Select
                    ' The teacher, subject, class and room columns each use their own entity's
                    ' colour when the matching flag is above 0, and black otherwise.
                    If gintTColorFlg > 0 Then
                        grdJyu.Item(2, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(JUGYO(k).CRLT(0).intT).lngColor)
                    Else
                        grdJyu.Item(2, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    grdJyu.Item(2, k).Value = VB.Trim(Teach(JUGYO(k).CRLT(0).intT).strName)
                    '
                    If gintLColorFlg > 0 Then
                        grdJyu.Item(3, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(JUGYO(k).CRLT(0).intL).lngColor)
                    Else
                        grdJyu.Item(3, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    grdJyu.Item(3, k).Value = VB.Trim(Lesson(JUGYO(k).CRLT(0).intL).strName)
                    '
                    If gintCColorFlg > 0 Then
                        grdJyu.Item(4, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(JUGYO(k).CRLT(0).intC).lngColor)
                    Else
                        grdJyu.Item(4, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    grdJyu.Item(4, k).Value = VB.Trim(Class_Renamed(JUGYO(k).CRLT(0).intC).strName)
                    '
                    If gintRColorFlg > 0 Then
                        grdJyu.Item(5, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Room(JUGYO(k).CRLT(0).intR).lngColor)
                    Else
                        grdJyu.Item(5, k).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    grdJyu.Item(5, k).Value = VB.Trim(Room(JUGYO(k).CRLT(0).intR).strName)
                    '
                    grdJyu.Item(6, k).Value = CStr(Val(JUGYO(k).numMAX))

                    ' Each slot code maps to a mark. Codes 10/30 and 20/40 are a single unit
                    ' ("○"/"確"), x1 is a run start, x2 a run middle and x3 a run end; the 20s and
                    ' 40s use the doubled or "確" set. Codes 14–19 and 34–39 leave the cell
                    ' unchanged. For example, intHOPT(3) = 22 puts "＝" in column 9.
                    For kk = 1 To 32
                        Select Case JUGYO(k).intHOPT(kk)
                            Case 0
                                grdJyu.Item(6 + kk, k).Value = ""
                            Case 10, 30
                                grdJyu.Item(6 + kk, k).Value = "○"
                            Case 20, 40
                                grdJyu.Item(6 + kk, k).Value = "確"
                            Case 11, 31
                                grdJyu.Item(6 + kk, k).Value = "＜"
                            Case 21, 41
                                grdJyu.Item(6 + kk, k).Value = "≪"
                            Case 12, 32
                                grdJyu.Item(6 + kk, k).Value = "－"
                            Case 22, 42
                                grdJyu.Item(6 + kk, k).Value = "＝"
                            Case 13, 33
                                grdJyu.Item(6 + kk, k).Value = "＞"
                            Case 23, 43
                                grdJyu.Item(6 + kk, k).Value = "≫"
                            Case 14
                            Case 15
                            Case 16
                            Case 17
                            Case 18
                            Case 19
                            Case 34
                            Case 35
                            Case 36
                            Case 37
                            Case 38
                            Case 39
                        End Select
                    Next kk
                Else
                    If grdJyu.Item(0, k).Value <> CStr(k) Then
                        grdJyu.Item(0, k).Value = ""
                        grdJyu.Item(1, k).Value = ""
                        grdJyu.Item(2, k).Value = ""
                        grdJyu.Item(3, k).Value = ""
                        grdJyu.Item(4, k).Value = ""
                        grdJyu.Item(5, k).Value = ""
                        grdJyu.Item(6, k).Value = ""
                        For kk = 1 To 32
                            grdJyu.Item(6 + kk, k).Value = ""
                        Next kk
                    End If
                End If
            Next k

        End If

        ' The lesson count label is refreshed on every Paint, whether or not the cells were
        ' rewritten.
        lblK(1).Text = CStr(gintJyugyo)

        ' subJCount runs only when the selected row is a lesson row (or 0), never for the trailing
        ' row.
        If iRowIndex <= gintJyugyo Then
            subJCount(iRowIndex)
        End If

        Picture1_Paint(Picture1)
        ' Command6 is enabled while ItteModosi.ItteCount is above zero. Command9 is enabled only
        ' when ItteCountMAX is nonzero and ItteCount differs from it.
        If ItteModosi.ItteCount > 0 Then
            Command6.Enabled = True
        Else
            Command6.Enabled = False
        End If

        If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
            Command9.Enabled = False
        Else
            Command9.Enabled = True
        End If


        nd = False
        gintDAME = 0
        ' In the current row JNO, columns 0–6 and slot column JCNO turn light cyan. In every
        ' lesson row, an empty teacher, subject, class or room cell whose index is 0 turns pink.
        ' The trailing row keeps the default colour.
        For Each dr As DataGridViewRow In grdJyu.Rows
            If dr.Index = JNO Then
                For Each dc As DataGridViewCell In dr.Cells

                    If dc.Value = "" AndAlso dc.ColumnIndex < 7 _
                        AndAlso dc.RowIndex < grdJyu.RowCount - 1 AndAlso dc.RowIndex <= gintJyugyo AndAlso
                        ((dc.ColumnIndex = 2 AndAlso JUGYO(dc.RowIndex).CRLT(0).intT = 0) OrElse
                        (dc.ColumnIndex = 3 AndAlso JUGYO(dc.RowIndex).CRLT(0).intL = 0) OrElse
                        (dc.ColumnIndex = 4 AndAlso JUGYO(dc.RowIndex).CRLT(0).intC = 0) OrElse
                        (dc.ColumnIndex = 5 AndAlso JUGYO(dc.RowIndex).CRLT(0).intR = 0)) Then

                        dc.Style.BackColor = Color.LightPink
                    Else
                        If (dc.ColumnIndex < 7 OrElse dc.ColumnIndex = JCNO) AndAlso
                            dc.RowIndex < grdJyu.RowCount - 1 Then
                            dc.Style.BackColor = Color.LightCyan
                        Else
                            dc.Style.BackColor = grdJyu.DefaultCellStyle.BackColor
                        End If
                    End If


                Next
            Else
                For Each dc As DataGridViewCell In dr.Cells
                    If dc.Value = "" AndAlso dc.ColumnIndex < 7 _
                        AndAlso dc.RowIndex < grdJyu.RowCount - 1 AndAlso dc.RowIndex <= gintJyugyo AndAlso
                        ((dc.ColumnIndex = 2 AndAlso JUGYO(dc.RowIndex).CRLT(0).intT = 0) OrElse
                        (dc.ColumnIndex = 3 AndAlso JUGYO(dc.RowIndex).CRLT(0).intL = 0) OrElse
                        (dc.ColumnIndex = 4 AndAlso JUGYO(dc.RowIndex).CRLT(0).intC = 0) OrElse
                        (dc.ColumnIndex = 5 AndAlso JUGYO(dc.RowIndex).CRLT(0).intR = 0)) Then

                        dc.Style.BackColor = Color.LightPink
                    Else
                        dc.Style.BackColor = grdJyu.DefaultCellStyle.BackColor
                    End If
                Next

            End If
        Next

        ' EndEdit commits any open cell edit before Refresh repaints the rebuilt grid.
        ResumeLayout()
        grdJyu.EndEdit()
        grdJyu.Refresh()

    End Sub

    ''' <summary>
    ''' Nothing happens before Load sets sFin, or while 15 × Height is below 2100 or 15 × Width is
    ''' below 3000 (140 and 200 at this scale).
    ''' </summary>
    Public Sub frmJyugyo_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If sFin = False Then Exit Sub

        If 15 * Me.Height < 2100 Then Exit Sub
        If 15 * Me.Width < 3000 Then Exit Sub

        On Error Resume Next

        ' iJYUCount is the number of whole rows that fit, minus one. For example, a grid 400 high
        ' with rows 16 high gives 25 - 1 = 24.
        iJYUCount = Int(grdJyu.Height / grdJyu.Rows(0).Height) - 1
        ' Saved here so that the next Load can restore the same height from JyugyoYSize.
        JyugyoYSize = 15 * Me.Height
        Picture3.Width = grdJyu.Width

        If Visible Then
            PictY_Paint(PicY)
            PictJ_Paint(PicJ)
            frmJyugyo_Paint(Me, True)
        End If

    End Sub

    ''' <summary>
    ''' Saves settings on close, as the counterpart of sGetRegJ in Load.
    ''' </summary>
    Private Sub frmJyugyo_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        sSaveRegJ()
    End Sub


    Private Sub grdJyu_CellMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDoubleClick

        'ダブルクリックでセルの情報を引き出して一覧用テキスト(TextName)を表示
        grdJyu_DblClick(e.ColumnIndex, e.RowIndex)

    End Sub

    ''' <summary>
    ''' Rowin below 1 (the caption row or a header click) is ignored.
    ''' </summary>
    Private Sub grdJyu_DblClick(ByVal Colin As Integer, ByVal Rowin As Integer)
        If Rowin < 1 Then Exit Sub
        On Error Resume Next
        GrdFlg = 1

        Dim j As Integer, i As Integer
        Dim SFLG As Short = 0

        ' Any editor still open is closed through its own Leave handler first. GrdFlg is 1 only
        ' during these calls.
        If comboC.Visible = True Then comboC_Leave(comboC, New System.EventArgs())
        If comboL.Visible = True Then ComboL_Leave(comboL, New System.EventArgs())
        If comboR.Visible = True Then comboR_Leave(comboR, New System.EventArgs())
        If comboT.Visible = True Then comboT_Leave(comboT, New System.EventArgs())
        If ComboN.Visible = True Then ComboN_Leave(ComboN, New System.EventArgs())
        If TextName.Visible = True Then TextName_Leave(TextName, New System.EventArgs())

        GrdFlg = 0
        JNO = Rowin
        ' A double-click on the trailing row appends a lesson. The undo snapshot for the new index
        ' is taken before the count grows, and the array keeps one spare entry past the count. For
        ' example, with 5 lessons, row 6 becomes lesson 6 and JUGYO gets bounds 0–7.
        If JNO > gintJyugyo Then
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount += 1
            gintUpdateFlg = 1
            ItteModosi.sItteJ(gintJyugyo + 1)

            gintJyugyo = gintJyugyo + 1
            ReDim Preserve JUGYO(gintJyugyo + 1)
            JUGYO(gintJyugyo).Initialize()
            JUGYO(gintJyugyo + 1).Initialize()
            JUGYO(0).strName = ""   'データのある行だけ書き込むので０行目は空のまま
            JUGYO(0).strName1 = ""
            JUGYO(0).strName2 = ""
            grdjyu_INS()
            JUGYO(gintJyugyo) = New Define2.TblAllJYUGYO(True)
            ' Cloning gives the new lesson its own copy of the default option table, so later
            ' edits leave gintKihon.iNM unchanged.
            JUGYO(gintJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
            JUGYO(gintJyugyo).strName = ""
            JUGYO(gintJyugyo).strName1 = ""
            JUGYO(gintJyugyo).strName2 = ""
            JUGYO(gintJyugyo).numMAX = 0
            Mid(JUGYO(gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
            JUGYO(gintJyugyo).CRLT(0).intC = 0
            JUGYO(gintJyugyo).CRLT(0).intR = 0
            JUGYO(gintJyugyo).CRLT(0).intL = 0
            JUGYO(gintJyugyo).CRLT(0).intT = 0
            JUGYO(gintJyugyo).intJnum(1) = 1
            JUGYO(gintJyugyo).intKnum(1) = 1
            ' The new lesson starts with one unit whose slot 1 has code 10, which Paint shows as
            ' "○".
            JUGYO(gintJyugyo).intHOPT(1) = 10
            JNO = gintJyugyo
        Else
            ' SFLG is set if any of the lesson's numMAX slots holds a code above 19, the range
            ' Paint shows with the "確" marks.
            With JUGYO(JNO)
                For i = 1 To .numMAX
                    If .intHOPT(i) > 19 Then
                        SFLG = 1
                        Exit For
                    End If
                Next i
            End With
        End If
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""
        JUGYO(0).CRLT(0).intC = 0
        JUGYO(0).CRLT(0).intR = 0
        JUGYO(0).CRLT(0).intL = 0
        JUGYO(0).CRLT(0).intT = 0

        ' The warning appears only for the teacher, subject, class and room columns of a lesson
        ' with such slots, and only while gintGuideMSG is 0.
        If Colin > 1 And Colin < 6 And SFLG = 1 And gintGuideMSG = 0 Then
            Dim Msg As String
            Msg = "この変更を行うと配置済みの確定授業が外れます。" & vbCr & "変更後に確定授業としてもう一度配置し直しててください。" & vbCr & vbCr & "表示＆その他オプションの「ガイドメッセージを表示しない」にチェックを付けるとメッセージ表示を省略できます"
            MsgBox(Msg)
        End If

        Select Case Colin

            Case 0 : Exit Sub
            Case 1
                If JNO > 0 Then
                    ' An empty name cell is prefilled with the previous lesson's name. For row 1
                    ' this reads entry 0, which was just blanked, so nothing is copied.
                    If grdJyu.Item(Colin, Rowin).Value = "" Then
                        If VB.Trim(JUGYO(JNO - 1).strName) <> "" Then TextName.Text = VB.Trim(JUGYO(JNO - 1).strName)
                    Else
                        TextName.Text = grdJyu(Colin, Rowin).Value
                    End If
                    TextName.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    TextName.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If TextName.Width < grdJyu.Columns.Item(1).Width Then TextName.Width = grdJyu.Columns.Item(1).Width + 6
                    TextName.Visible = True
                    Text_Sel(TextName)
                End If
            Case 2
                If JNO > 0 Then
                    TeachCHG(comboT, TCHGFlg0)
                    comboT.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboT.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    ' A list holding gintTeach items or fewer is refilled from scratch with the
                    ' flag set back to -1. The combo index is then set directly to the teacher
                    ' index, and a 0 index leaves the selection unchanged; the subject, class and
                    ' room cases below follow the same pattern.
                    If comboT.Items.Count <= gintTeach Then
                        TCHGFlg0 = -1
                        TeachCHG(comboT, TCHGFlg0)
                    End If
                    If comboT.Width < grdJyu.Columns.Item(2).Width Then comboT.Width = grdJyu.Columns.Item(2).Width + 6
                    comboT.Visible = True
                    If JUGYO(JNO).CRLT(0).intT > 0 Then comboT.SelectedIndex = JUGYO(JNO).CRLT(0).intT
                    comboT.Focus()
                End If
            Case 3
                If JNO > 0 Then
                    LessonCHG(comboL, LCHGFlg0)
                    comboL.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboL.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboL.Items.Count <= gintLesson Then
                        LCHGFlg0 = -1
                        LessonCHG(comboL, LCHGFlg0)
                    End If
                    If comboL.Width < grdJyu.Columns.Item(3).Width Then comboL.Width = grdJyu.Columns.Item(3).Width + 6
                    comboL.Visible = True
                    If JUGYO(JNO).CRLT(0).intL > 0 Then comboL.SelectedIndex = JUGYO(JNO).CRLT(0).intL
                    comboL.Focus()
                End If
            Case 4
                If JNO > 0 Then
                    ClassCHG(comboC, CCHGFlg0)
                    comboC.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboC.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboC.Items.Count <= gintClass Then
                        CCHGFlg0 = -1
                        ClassCHG(comboC, CCHGFlg0)
                    End If
                    If comboC.Width < grdJyu.Columns.Item(4).Width Then comboC.Width = grdJyu.Columns.Item(4).Width + 2
                    comboC.Visible = True
                    If JUGYO(JNO).CRLT(0).intC > 0 Then comboC.SelectedIndex = JUGYO(JNO).CRLT(0).intC
                    comboC.Focus()
                End If
            Case 5
                If JNO > 0 Then
                    RoomCHG(comboR, RCHGFlg0)
                    comboR.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboR.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboR.Items.Count <= gintRoom Then
                        RCHGFlg0 = -1
                        RoomCHG(comboR, RCHGFlg0)
                    End If
                    comboR.Width = grdJyu.Columns.Item(5).Width + 2
                    comboR.Visible = True
                    If JUGYO(JNO).CRLT(0).intR > 0 Then comboR.SelectedIndex = JUGYO(JNO).CRLT(0).intR
                    comboR.Focus()
                End If
                '
            Case 6
                If JNO > 0 Then
                    ComboN.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    ComboN.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    ComboN.Visible = True
                    ' This works because ComboN's item index equals the unit count (see Load).
                    If JUGYO(JNO).numMAX > 0 Then ComboN.SelectedIndex = JUGYO(JNO).numMAX
                    ComboN.Focus()
                End If
            ' Slot cells are not edited here; the handler only warns when the slot lies past the
            ' unit count. For example, numMAX 3 and column 10 give j = 4, which triggers the
            ' warning.
            Case 7 To 38
                If JNO > 0 Then
                    j = Colin - 6
                    If j > JUGYO(JNO).numMAX Then
                        MsgBox("指定した単位数を超えています", MsgBoxStyle.Critical, "警告")
                    End If
                End If
        End Select


    End Sub


    ''' <summary>
    ''' MouseFlg is set on every press. COLI and ROWI record the pressed cell only for slot columns
    ''' below the caption row; other presses leave their previous values.
    ''' </summary>
    Private Sub grdJyu_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDown
        MouseFlg = 1
        If e.RowIndex > 0 And e.ColumnIndex > 6 Then

            COLI = e.ColumnIndex
            ROWI = e.RowIndex

        End If
    End Sub

End Class

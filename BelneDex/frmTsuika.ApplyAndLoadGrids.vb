' Moves the form's four editing grids (classes, rooms, lessons, teachers) into the shared global
' arrays, and moves the arrays back into the grids. BtnReplace_Click first checks that the first
' row of each affected grid has a non-empty second field. EditStruct then runs ClassADD, RoomADD,
' LessonADD and TeachADD, either for the selected tab or for all four. Each of these rebuilds its
' array and its matching 2020 table from the grid, and reports through its ByRef flag whether the
' count changed. On an existing timetable that already has lessons, a changed count makes
' EditStruct clear dependent lesson data before repainting. The DGV...Load methods fill a grid and
' its name combo from the arrays, and BtnReLoad_Click uses them to discard edits.
Partial Public Class frmTsuika
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 1 after a successful apply, 0 when the user does not confirm a replace, and -1 after
    ''' an exception has been shown in a message box. Replace is ByRef: on return it is True if any
    ''' flag ended True, so the caller learns whether the structure counts changed.
    ''' </summary>
    Private Function EditStruct(ByRef Replace As Boolean) As Short
        ' Each flag starts at the caller's Replace value. In single-tab mode, a flag whose ADD
        ' routine is not run keeps that value, and it still counts in the check below and in
        ' ERASE_BY_CRLT.
        Dim FixClass As Boolean = Replace
        Dim FixRoom As Boolean = Replace
        Dim FixLesson As Boolean = Replace
        Dim FixTeacher As Boolean = Replace

        Try

            If Replace = True Then
                ' Processing continues only when gintGuideMSG is 0 and the user answers Yes. Any
                ' other gintGuideMSG value, or an answer of No or Cancel, returns 0 before
                ' anything is changed.
                If gintGuideMSG = 0 AndAlso MsgBox("置き換えを実行する場合、すでに登録された授業・選択授業の" & vbCrLf & "データは全て破棄されます。続行しますか？", vbYesNoCancel, gconstProgramName) = MsgBoxResult.Yes Then
                Else
                    Return 0
                End If
                ' Reached only after the user confirmed; this form's own name is passed in.
                Call subUNLoadWithoutME("frmTsuika")
            End If

            ' For an existing timetable (Sinki False), the counters and gintUpdateFlg are set
            ' before the arrays are rebuilt; a new timetable skips this step.
            If Sinki = False Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1
            End If

            ' With ChkCurrent checked, only the ADD routine for the selected tab runs. Otherwise
            ' all four run in the order class, room, lesson, teacher, so TeachADD matches teachers
            ' against the freshly rebuilt class list.
            If ChkCurrent.Checked = True Then
                Select Case setTabs.SelectedIndex
                    Case 0
                        Call ClassADD(FixClass)
                    Case 1
                        Call RoomADD(FixRoom)
                    Case 2
                        Call LessonADD(FixLesson)
                    Case 3
                        Call TeachADD(FixTeacher)
                End Select
            Else
                Call ClassADD(FixClass)
                Call RoomADD(FixRoom)
                Call LessonADD(FixLesson)
                Call TeachADD(FixTeacher)
            End If

            ' Any true flag promotes Replace to True, even when the caller passed False.
            If FixClass = True OrElse FixRoom = True OrElse FixLesson = True OrElse FixTeacher = True Then
                Replace = True
            End If

            ' Lesson data is cleared only for an existing timetable that already has lessons or
            ' elective lessons (gintJyugyo or gintSJyugyo nonzero). ERASE_BY_CRLT receives the
            ' four flags after sItteJ, sItteS and ReDimIN have run.
            If Replace = True AndAlso Sinki = False AndAlso ((gintJyugyo <> 0) OrElse (gintSJyugyo <> 0)) Then
                MsgBox("元のデータと設定数が一致しないため、全ての授業と選択授業の設定項目の一部が消去されます。", MsgBoxStyle.Exclamation, gconstProgramName)
                Call sItteJ(0)
                Call sItteS(0)

                Call ReDimIN()

                Call ERASE_BY_CRLT(FixClass, FixRoom, FixLesson, FixTeacher)
            End If

            ' Runs on every path that raised no exception, whether or not anything was erased.
            Call sJSSETALL(False)
            Call sfrmPaintALL()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, gconstProgramName)
            Return -1
        End Try

        Return 1
    End Function

    Private Sub BtnReplace_Click(sender As Object, e As EventArgs) Handles BtnReplace.Click
        Dim bflMsg As String
        Dim bflDGV As String

        bflMsg = ""
        bflDGV = ""

        ' Validation reads the first row of each grid that will be applied. A row whose converted
        ' text has an empty second field adds a message for that list; for example, "1,,A" splits
        ' into "1", "" and "A".
        If ChkCurrent.Checked = True Then
            Select Case setTabs.SelectedIndex
                Case 0
                    bflDGV = DGVSTRconvRow(DGVclass.Rows(0))
                    bflDGV = bflDGV.Trim
                    ' The comma test skips the check when the converted row has no separator,
                    ' since Split would then return one field and index 1 would not exist.
                    If DGVclass.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                        If bflDGV.Split(","c)(1) = "" Then
                            bflMsg = bflMsg & "クラスの情報がありません。１件以上の情報を登録してください。" & vbCrLf
                        End If
                    End If
                Case 1
                    bflDGV = DGVSTRconvRow(DGVroom.Rows(0))
                    bflDGV = bflDGV.Trim
                    If DGVroom.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                        If bflDGV.Split(","c)(1) = "" Then
                            bflMsg = bflMsg & "教室の情報がありません。　１件以上の情報を登録してください。" & vbCrLf
                        End If
                    End If
                Case 2
                    bflDGV = DGVSTRconvRow(DGVLesson.Rows(0))
                    bflDGV = bflDGV.Trim
                    If DGVLesson.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                        If bflDGV.Split(","c)(1) = "" Then
                            bflMsg = bflMsg & "科目の情報がありません。　１件以上の情報を登録してください。" & vbCrLf
                        End If
                    End If
                Case 3
                    bflDGV = DGVSTRconvRow(DGVteach.Rows(0))
                    bflDGV = bflDGV.Trim
                    If DGVteach.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                        If bflDGV.Split(","c)(1) = "" Then
                            ' The teacher message has no trailing line break because it is always
                            ' the last one appended.
                            bflMsg = bflMsg & "先生の情報がありません。　１件以上の情報を登録してください。"
                        End If
                    End If
            End Select
        Else
            bflDGV = DGVSTRconvRow(DGVclass.Rows(0))
            bflDGV = bflDGV.Trim
            If DGVclass.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                If bflDGV.Split(","c)(1) = "" Then
                    bflMsg = bflMsg & "クラスの情報がありません。１件以上の情報を登録してください。" & vbCrLf
                End If
            End If
            bflDGV = DGVSTRconvRow(DGVroom.Rows(0))
            bflDGV = bflDGV.Trim
            If DGVroom.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                If bflDGV.Split(","c)(1) = "" Then
                    bflMsg = bflMsg & "教室の情報がありません。　１件以上の情報を登録してください。" & vbCrLf
                End If
            End If
            bflDGV = DGVSTRconvRow(DGVLesson.Rows(0))
            bflDGV = bflDGV.Trim
            If DGVLesson.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                If bflDGV.Split(","c)(1) = "" Then
                    bflMsg = bflMsg & "科目の情報がありません。　１件以上の情報を登録してください。" & vbCrLf
                End If
            End If
            bflDGV = DGVSTRconvRow(DGVteach.Rows(0))
            bflDGV = bflDGV.Trim
            If DGVteach.RowCount > 0 AndAlso bflDGV.Contains(",") Then
                If bflDGV.Split(","c)(1) = "" Then
                    bflMsg = bflMsg & "先生の情報がありません。　１件以上の情報を登録してください。"
                End If
            End If
        End If

        ' Any collected message blocks the apply entirely.
        If bflMsg <> "" Then
            MsgBox(bflMsg, MsgBoxStyle.OkOnly, "情報の入力")
            Exit Sub
        End If

        Dim retEditStruct As Short
        retEditStruct = EditStruct(False)
        ' Complete is set after every call, including a cancelled or failed one.
        Complete = True

        ' For a new timetable, a successful apply always closes the form. On 0 or -1 the form
        ' stays open; only -1 has shown an error message from EditStruct.
        If Sinki = True AndAlso retEditStruct = 1 Then
            If MsgBox("正しく適用されました。引き続き、授業の設定を行いますか？", MsgBoxStyle.YesNo, "問い合わせ") = MsgBoxResult.Yes Then
                frmJyugyo.Instance.Show()
                frmSJyugyo.Instance.Show()
            Else
                gintDAME = 0
            End If
            Me.Close()
        Else
            If retEditStruct = 1 Then
                MsgBox("正しく適用されました。", MsgBoxStyle.OkOnly, gconstProgramName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds Teach and InTeach2020 from DGVteach and sets Replace to whether the teacher count
    ''' changed. For example, 12 teachers before and 13 after gives True, while the same count with
    ''' edited rows gives False.
    ''' </summary>
    Private Sub TeachADD(ByRef Replace As Boolean)
        Dim bfl As String
        Dim A As Integer
        Dim B As Integer
        Dim OLD As Integer = gintTeach

        If Sinki = False Then
            Call sItteT(0)
        End If

        Array.Clear(InTeach2020, 0, InTeach2020.Length)
        Array.Clear(InTeach2020, 0, InTeach2020.Length)

        Array.Clear(Teach, 0, Teach.Length)
        Teach(0) = New tblTeach(True)
        gintTeach = 0

        For Each da As DataGridViewRow In DGVteach.Rows
            bfl = DGVSTRconvRow(da)
            Dim mxCOL As String()
            mxCOL = bfl.Split(","c)
            ' ReDim Preserve to upper bound 10 forces exactly eleven fields, dropping extras or
            ' padding with Nothing, which joins as an empty string. After the join and the removal
            ' of the leading comma, every row string has exactly ten commas.
            ReDim Preserve mxCOL(10)
            bfl = ""

            Array.ForEach(Of String)(mxCOL, Sub(s) bfl += "," & s)

            bfl = bfl.Remove(0, 1)

            ' A row is skipped when every field is empty, or when its only content is the text
            ' 連続可, 非常勤 or 休憩不要. A row holding just those markers therefore creates no teacher.
            If bfl <> ",,,,,,,,,," AndAlso bfl.Replace("連続可", "").Replace("非常勤", "").Replace(
                "休憩不要", "") <> ",,,,,,,,,," Then

                ' The option cells below are written to Teach(gintTeach), so they rely on
                ' gintTeach indexing the entry that subTeachGetPP has just filled.
                subTeachGetPP(bfl)

                ' A numeric option cell that is empty or not numeric falls back to 0.
                If da.Cells(11).Value IsNot Nothing AndAlso IsNumeric(da.Cells(11).Value) Then
                    Teach(gintTeach).optMAX = CInt(da.Cells(11).Value)
                Else
                    Teach(gintTeach).optMAX = 0
                End If
                If da.Cells(12).Value IsNot Nothing AndAlso IsNumeric(da.Cells(12).Value) Then
                    Teach(gintTeach).optRENs = CShort(CInt(da.Cells(12).Value))
                Else
                    Teach(gintTeach).optRENs = 0
                End If
                ' This setting is inverted: a checked cell stores 0, and an unchecked cell stores
                ' 1.
                If da.Cells(13).Value = True Then
                    Teach(gintTeach).optRENBRK = 0
                Else
                    Teach(gintTeach).optRENBRK = 1
                End If
                If da.Cells(14).Value IsNot Nothing AndAlso IsNumeric(da.Cells(14).Value) Then
                    Teach(gintTeach).optNJKN = CInt(da.Cells(14).Value)
                Else
                    Teach(gintTeach).optNJKN = 0
                End If
                If da.Cells(15).Value IsNot Nothing AndAlso da.Cells(15).Value = True Then
                    Teach(gintTeach).opt1JKin = 1
                Else
                    Teach(gintTeach).opt1JKin = 0
                End If
                If da.Cells(16).Value IsNot Nothing AndAlso da.Cells(16).Value = True Then
                    Teach(gintTeach).optGOZEN = 1
                Else
                    Teach(gintTeach).optGOZEN = 0
                End If
                ' Only this cell also requires the value to be a Boolean before comparing it.
                If da.Cells(17).Value IsNot Nothing AndAlso TypeOf da.Cells(17).Value Is Boolean AndAlso da.Cells(17).Value = True Then
                    Teach(gintTeach).optONAJ = 1
                Else
                    Teach(gintTeach).optONAJ = 0
                End If
                If da.Cells(18).Value IsNot Nothing AndAlso da.Cells(18).Value = True Then
                    Teach(gintTeach).optTCLSRen = 1
                Else
                    Teach(gintTeach).optTCLSRen = 0
                End If
            End If
        Next

        ' Sizes the table to indices 0 through gintTeach + 1, which is gintTeach + 2 elements.
        ReDim Preserve InTeach2020(gintTeach + 1)

        ' Array.Clear left every element at its default, so each slot whose DDHH is Nothing gets a
        ' freshly constructed TblIN2020(True).
        For A = 0 To InTeach2020.Length - 1
            If InTeach2020(A).DDHH Is Nothing Then
                InTeach2020(A) = New TblIN2020(True)
            End If
        Next

        GC.Collect()


        If gintClass > 0 Then

            For A = 1 To gintTeach

                For B = 1 To gintClass
                    ' Names are compared trimmed and converted to narrow width, so a full-width
                    ' "１Ａ" matches a half-width "1A". On the first matching class, the teacher
                    ' stores that class index in intRoom and the class stores the teacher's name
                    ' in strZoku3. Later classes with the same name are not linked.
                    If StrConv(Trim(Teach(A).strZoku3), VbStrConv.Narrow) = StrConv(Trim(Class_Renamed(B).strName), VbStrConv.Narrow) Then
                        Teach(A).intRoom = B
                        Class_Renamed(B).strZoku3 = Trim(Teach(A).strName)
                        Exit For
                    End If
                Next

            Next
        End If

        If OLD <> gintTeach Then
            Replace = True
        Else
            Replace = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds Lesson and InLesson2020 from DGVLesson. Each row is padded or cut to six fields
    ''' (five commas), and subKamGetPP is skipped when all six are empty.
    ''' </summary>
    Private Sub LessonADD(ByRef Replace As Boolean)
        Dim bfl As String
        Dim A As Integer
        Dim OLD As Integer = gintLesson

        If Sinki = False Then
            Call sItteL(0)
        End If

        Array.Clear(InLesson2020, 0, InLesson2020.Length)
        Array.Clear(InLesson2020, 0, InLesson2020.Length)
        Array.Clear(Lesson, 0, Lesson.Length)
        Lesson(0) = New tblLesson(True)
        gintLesson = 0

        For Each da As DataGridViewRow In DGVLesson.Rows
            bfl = DGVSTRconvRow(da)
            Dim mxCOL As String()
            mxCOL = bfl.Split(","c)
            ReDim Preserve mxCOL(5)
            bfl = ""

            Array.ForEach(Of String)(mxCOL, Sub(s) bfl += "," & s)

            bfl = bfl.Remove(0, 1)

            If bfl <> ",,,,," Then
                subKamGetPP(bfl)
            End If

            ' These checks run for every row, outside the If above, and write to
            ' Lesson(gintLesson). Columns 6 to 12 mirror those DGVlessonLoad writes. A flag is
            ' only ever set to 1 here; an unchecked box leaves the entry's value unchanged.
            If da.Cells(6).Value = True Then
                Lesson(gintLesson).intNOCount = 1
            End If
            If da.Cells(7).Value = True Then
                Lesson(gintLesson).int2DayRun = 1
            End If
            If da.Cells(8).Value = True Then
                Lesson(gintLesson).int2DayWKEND = 1
            End If
            If da.Cells(9).Value = True Then
                Lesson(gintLesson).intCareAFTN = 1
            End If
            If da.Cells(10).Value = True Then
                Lesson(gintLesson).int2NoAFTN = 1
            End If
            If da.Cells(11).Value = True Then
                Lesson(gintLesson).int2PerDay = 1
            End If
            If da.Cells(12).Value = True Then
                Lesson(gintLesson).int2PDEach = 1
            End If
        Next

        ' As in TeachADD, the table holds index 0 through gintLesson + 1.
        ReDim Preserve InLesson2020(gintLesson + 1)

        For A = 0 To InLesson2020.Length - 1
            If InLesson2020(A).DDHH Is Nothing Then
                InLesson2020(A) = New TblIN2020(True)
            End If
        Next

        GC.Collect()

        If OLD <> gintLesson Then
            Replace = True
        Else
            Replace = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds Room and InRoom2020 from DGVroom, storing each room in a tblClass entry. Rows are
    ''' not padded, so only a row that converts to exactly seven commas counts as empty.
    ''' </summary>
    Private Sub RoomADD(ByRef Replace As Boolean)
        Dim bfl As String
        Dim A As Integer
        Dim FixKyositsu As Boolean = False
        Dim OLD As Integer = gintRoom


        If Sinki = False Then
            Call sItteR(0)
        End If

        Array.Clear(InRoom2020, 0, InRoom2020.Length)
        Array.Clear(InRoom2020, 0, InRoom2020.Length)

        Array.Clear(Room, 0, Room.Length)
        gintRoom = 0
        Room(0) = New tblClass(True)

        For Each da As DataGridViewRow In DGVroom.Rows
            bfl = DGVSTRconvRow(da)

            If bfl <> ",,,,,,," Then
                subRoomGetPP(bfl)
            End If
        Next

        ReDim Preserve InRoom2020(gintRoom + 1)

        For A = 0 To InRoom2020.Length - 1
            If InRoom2020(A).DDHH Is Nothing Then
                InRoom2020(A) = New TblIN2020(True)
            End If
        Next

        ' Runs after the room array and table are rebuilt. If it sets FixKyositsu, Replace becomes
        ' True even when the room count is unchanged.
        Call RoomValidation(FixKyositsu)

        GC.Collect()

        If OLD <> gintRoom OrElse FixKyositsu = True Then
            Replace = True
        Else
            Replace = False
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds Class_Renamed and InClass2020 from DGVclass. Only a row that converts to exactly
    ''' four commas (five empty fields) is skipped, and subClassGetPP always receives 0 as its
    ''' second argument.
    ''' </summary>
    Private Sub ClassADD(ByRef Replace As Boolean)
        Dim bfl As String
        Dim A As Integer
        Dim OLD As Integer = gintClass


        If Sinki = False Then
            Call sItteC(0)
        End If

        Array.Clear(InClass2020, 0, InClass2020.Length)
        Array.Clear(InClass2020, 0, InClass2020.Length)
        Array.Clear(Class_Renamed, 0, Class_Renamed.Length)
        gintClass = 0
        Class_Renamed(0) = New tblClass(True)

        For Each da As DataGridViewRow In DGVclass.Rows
            bfl = DGVSTRconvRow(da)

            If bfl <> ",,,," Then
                subClassGetPP(bfl, 0)
            End If
        Next

        ReDim Preserve InClass2020(gintClass + 1)

        For A = 0 To InClass2020.Length - 1
            If InClass2020(A).DDHH Is Nothing Then
                InClass2020(A) = New TblIN2020(True)
            End If
        Next

        GC.Collect()

        If OLD <> gintClass Then
            Replace = True
        Else
            Replace = False
        End If

    End Sub

    ''' <summary>
    ''' Clears only the selected tab's grid, whatever ChkCurrent says, and does nothing unless the
    ''' user answers Yes. The class and room grids then rerun DGVComboCheck against TTan and LRoom.
    ''' </summary>
    Private Sub BtnAllClear_Click(sender As Object, e As EventArgs) Handles BtnAllClear.Click

        If MsgBox("編集中の内容は破棄され、元に戻せません。続行しますか？", MsgBoxStyle.YesNoCancel, gconstProgramName) = MsgBoxResult.Yes Then

            Select Case setTabs.SelectedIndex
                Case 0
                    DGVclass.SelectAll()
                    Call DGV_DeleteAll(DGVclass)
                    Call DGVComboCheck(TTan, 1, DGVclass)

                Case 1
                    DGVroom.SelectAll()
                    Call DGV_DeleteAll(DGVroom)
                    Call DGVComboCheck(LRoom, 1, DGVroom)

                Case 2

                    DGVLesson.SelectAll()
                    Call DGV_DeleteAll(DGVLesson)

                Case 3

                    DGVteach.SelectAll()
                    Call DGV_DeleteAll(DGVteach)

            End Select

        End If

    End Sub

    Private Sub BtnReLoad_Click(sender As Object, e As EventArgs) Handles BtnReLoad.Click
        If MsgBox("編集中の内容は破棄され、元に戻せません。続行しますか？", MsgBoxStyle.YesNoCancel, gconstProgramName) = MsgBoxResult.Yes Then

            Me.SuspendLayout()

            ' Single-tab mode reloads only the selected grid. The row count is reset to 1, and for
            ' classes and rooms the combo list is reduced to one full-width-space entry at index
            ' 0, so the loader's Insert calls at indices 1, 2 and so on line up. Otherwise
            ' frmTsuika_Paint reloads everything.
            If ChkCurrent.Checked = True Then

                Select Case setTabs.SelectedIndex
                    Case 0
                        DGVclass.RowCount = 1
                        TTan.Items.Clear()
                        TTan.Items.Add("　")
                        DGVclassLoad()
                    Case 1
                        DGVroom.RowCount = 1
                        LRoom.Items.Clear()
                        LRoom.Items.Add("　")
                        DGVroomLoad()
                    Case 2
                        DGVLesson.RowCount = 1
                        DGVlessonLoad()
                    Case 3
                        DGVteach.RowCount = 1
                        DGVteachLoad()
                End Select

            Else

                Call frmTsuika_Paint()
            End If

            Me.ResumeLayout(True)
        End If
    End Sub

    Private Sub setTabs_Selected(sender As Object, e As TabControlEventArgs) Handles setTabs.Selected
        ' Keeps the checkbox caption naming the selected tab; a tab titled X reads "Xのタブのみ適用する".
        ChkCurrent.Text = e.TabPage.Text & "のタブのみ適用する"
        Call PanelAutoSet()

        If e.TabPage.Controls.Count > 0 Then
            ' Moves focus to the tab's first child control, if it has one.
            e.TabPage.Controls(0).Select()
        End If

    End Sub

    ''' <summary>
    ''' Owner-draws each tab header: the selected tab gets white text on dark cyan, and the others
    ''' get black text on the system control color.
    ''' </summary>
    Private Sub setTabs_DrawItem(sender As Object, e As DrawItemEventArgs) Handles setTabs.DrawItem
        Dim g As Graphics = e.Graphics
        Dim textBrush As Brush
        Dim tabBrush As Brush

        ' The highlighted colors apply only when the state equals Selected exactly.
        If e.State = DrawItemState.Selected Then
            textBrush = Brushes.White
            tabBrush = Brushes.DarkCyan
        Else
            textBrush = Brushes.Black
            tabBrush = SystemBrushes.Control
        End If

        g.FillRectangle(tabBrush, e.Bounds)

        ' In VB, CInt(True) is -1, so the negated CInt terms choose a vertical divisor of 1.6 for
        ' the selected tab and 2.0 otherwise. With a 9-point font and a GSngSysFntHRatio of 1, the
        ' text starts 15.3 left of centre, and 5.625 (selected) or 4.5 (other tabs) above centre.
        g.DrawString(setTabs.TabPages(e.Index).Text, setTabs.TabPages(e.Index).Font, textBrush, New RectangleF(New Point(e.Bounds.X + (e.Bounds.Width / 2) - setTabs.TabPages(e.Index).Font.SizeInPoints / GSngSysFntHRatio * 1.7F, e.Bounds.Y + (e.Bounds.Height / 2) - setTabs.TabPages(e.Index).Font.SizeInPoints / GSngSysFntHRatio / (1.6F * -CInt(e.State = DrawItemState.Selected) + 2.0F * -CInt(Not (e.State = DrawItemState.Selected)))), e.Bounds.Size))

    End Sub

    Private Sub DGVclassLoad()

        Me.DGVclass.SuspendLayout()
        ' Sets one row beyond the class count; with no classes, the count is raised to 2 further
        ' down.
        DGVclass.RowCount = gintClass + 1
        ' SFin stays False while the cells are written and becomes True once all rows are filled.
        SFin = False
        Dim I As Integer

        For I = 1 To gintClass
            DGVclass.Rows(I - 1).Cells(0).Value = Class_Renamed(I).strZoku2
            DGVclass.Rows(I - 1).Cells(1).Value = Trim(Class_Renamed(I).strName)
            DGVclass.Rows(I - 1).Cells(2).Value = Trim(Class_Renamed(I).strName1)
            DGVclass.Rows(I - 1).Cells(3).Value = Trim(Class_Renamed(I).strName2)
            ' Cell 4 is set only when cGaku's items include the trimmed value; otherwise it stays
            ' empty.
            If cGaku.Items.Contains(Trim(Class_Renamed(I).strZoku1)) Then
                DGVclass.Rows(I - 1).Cells(4).Value = Trim(Class_Renamed(I).strZoku1)
            End If

            ' The name is inserted untrimmed, even though the grid cell receives the trimmed
            ' value.
            TTan.Items.Insert(I, Class_Renamed(I).strName)
        Next

        SFin = True

        If gintClass = 0 Then
            DGVclass.RowCount = 2
        End If

        Call DGVComboCheck(TTan, 1, DGVclass)

        Me.DGVclass.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Follows the same pattern as DGVclassLoad for rooms, also filling cell 5 from intLEN and cell
    ''' 7 from strZoku3 and inserting names into LRoom. Cell 6 is not written.
    ''' </summary>
    Private Sub DGVroomLoad()

        Me.DGVroom.SuspendLayout()
        DGVroom.RowCount = gintRoom + 1
        SFin = False
        Dim I As Integer

        For I = 1 To gintRoom
            DGVroom.Rows(I - 1).Cells(0).Value = Room(I).strZoku2
            DGVroom.Rows(I - 1).Cells(1).Value = Trim(Room(I).strName)
            DGVroom.Rows(I - 1).Cells(2).Value = Trim(Room(I).strName1)
            DGVroom.Rows(I - 1).Cells(3).Value = Trim(Room(I).strName2)
            If rGaku.Items.Contains(Trim(Room(I).strZoku1)) Then
                DGVroom.Rows(I - 1).Cells(4).Value = Trim(Room(I).strZoku1)
            End If
            DGVroom.Rows(I - 1).Cells(5).Value = Room(I).intLEN
            DGVroom.Rows(I - 1).Cells(7).Value = Room(I).strZoku3
            LRoom.Items.Insert(I, Room(I).strName)
        Next

        SFin = True

        If gintRoom = 0 Then
            DGVroom.RowCount = 2
        End If

        Call DGVComboCheck(LRoom, 1, DGVroom)

        Me.DGVroom.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Fills DGVLesson from Lesson entries 1 through gintLesson. No combo list is touched and SFin
    ''' is left unchanged.
    ''' </summary>
    Private Sub DGVlessonLoad()

        Me.DGVLesson.SuspendLayout()
        DGVLesson.RowCount = gintLesson + 1
        Dim I As Integer

        For I = 1 To gintLesson
            DGVLesson.Rows(I - 1).Cells(0).Value = Lesson(I).strZoku2
            DGVLesson.Rows(I - 1).Cells(1).Value = Trim(Lesson(I).strName)
            DGVLesson.Rows(I - 1).Cells(2).Value = Trim(Lesson(I).strName1)
            DGVLesson.Rows(I - 1).Cells(3).Value = Trim(Lesson(I).strName2)

            If LGaku.Items.Contains(Trim(Lesson(I).strZoku1)) Then
                DGVLesson.Rows(I - 1).Cells(4).Value = Trim(Lesson(I).strZoku1)
            End If

            ' An intRoom of 0 passes this check and shows Room(0), the entry RoomADD builds with
            ' New tblClass(True). Values above gintRoom leave the cell empty.
            If Lesson(I).intRoom <= gintRoom Then
                DGVLesson.Rows(I - 1).Cells(5).Value = Trim(Room(Lesson(I).intRoom).strName)
            End If

            ' Boxes are only ever written True, never False, so a cell that already held True
            ' keeps it even when the flag is 0.
            If Lesson(I).intNOCount = 1 Then
                DGVLesson.Rows(I - 1).Cells(6).Value = True
            End If

            If Lesson(I).int2DayRun = 1 Then
                DGVLesson.Rows(I - 1).Cells(7).Value = True
            End If

            If Lesson(I).int2DayWKEND = 1 Then
                DGVLesson.Rows(I - 1).Cells(8).Value = True
            End If

            If Lesson(I).intCareAFTN = 1 Then
                DGVLesson.Rows(I - 1).Cells(9).Value = True
            End If

            If Lesson(I).int2NoAFTN = 1 Then
                DGVLesson.Rows(I - 1).Cells(10).Value = True
            End If

            If Lesson(I).int2PerDay = 1 Then
                DGVLesson.Rows(I - 1).Cells(11).Value = True
            End If

            If Lesson(I).int2PDEach = 1 Then
                DGVLesson.Rows(I - 1).Cells(12).Value = True
            End If

        Next

        If gintLesson = 0 Then
            DGVLesson.RowCount = 2
        End If

        Me.DGVLesson.ResumeLayout()
    End Sub

End Class

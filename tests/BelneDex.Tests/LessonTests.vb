Option Strict Off
Option Explicit On

''' <summary>
''' Lessons (授業の設定, frmJyugyo) and elective/joint/split/TT lessons (選択授業一覧 frmSentakuA,
''' 選択授業の設定 frmSJyugyo) with their grid popups; the lesson check views; deleting lessons;
''' changing unit counts; clearing teachers; converting between lessons and electives. Each test
''' builds the small timetable (Timetable.NewSmall) and works through the program's own handlers.
''' </summary>
Public Class LessonTests

    ' ---- small helpers: answering the program's dialogs as a user does ----

    ''' <summary>
    ''' Runs body; each modal window it opens goes to handle (on the UI thread, once shown). A window
    ''' handle leaves alone (returns False) is answered with its accept button (OK/Yes/次へ).
    ''' Returns the windows' captions and texts.
    ''' </summary>
    Private Shared Function Through(ByVal body As Action, Optional ByVal handle As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Return UI.Answering(body, Function(f)
                                      f.BeginInvoke(Sub()
                                                        If handle Is Nothing OrElse Not handle(f) Then Accept(f)
                                                    End Sub)
                                      Return DialogResult.None
                                  End Function)
    End Function

    Private Shared Sub Accept(ByVal f As Form)
        If f.AcceptButton IsNot Nothing Then
            f.AcceptButton.PerformClick()
        Else
            f.DialogResult = DialogResult.OK
            f.Close()
        End If
    End Sub

    ''' <summary>Ticks the boxes of a choice dialog as a click does (Mono raises no CheckStateChanged for Checked).</summary>
    Private Shared Sub Tick(ByVal boxes As CheckBox(), ParamArray ByVal indexes() As Integer)
        For Each i In indexes
            boxes(i).CheckState = CheckState.Checked
        Next
    End Sub

    ''' <summary>Types into an input box (InhInputBox) and presses OK.</summary>
    Private Shared Function Type(ByVal f As Form, ByVal text As String) As Boolean
        Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault()
        If box Is Nothing Then Return False
        box.Text = text
        f.AcceptButton.PerformClick()
        Return True
    End Function

    Private Shared Function C(ByVal name As String) As Integer
        Return Timetable.Index(Class_Renamed, gintClass, name)
    End Function
    Private Shared Function L(ByVal name As String) As Integer
        Return Timetable.Index(Lesson, gintLesson, name)
    End Function
    Private Shared Function T(ByVal name As String) As Integer
        Return Timetable.Index(Teach, gintTeach, name)
    End Function

    ''' <summary>Each lesson as "teacher/subject/class/room/units", in order.</summary>
    Private Shared Function Lessons() As String()
        Return Enumerable.Range(1, gintJyugyo).Select(Function(j) Describe(JUGYO(j).CRLT(0), JUGYO(j).numMAX)).ToArray()
    End Function

    Private Shared Function Describe(ByVal row As Define2.tblCRLT, ByVal units As Integer) As String
        Return Trim(Teach(row.intT).strName) & "/" & Trim(Lesson(row.intL).strName) & "/" & Trim(Class_Renamed(row.intC).strName) & "/" & Trim(Room(row.intR).strName) & "/" & units
    End Function

    ''' <summary>An elective's rows as "teacher/subject/class/room" joined by ";".</summary>
    Private Shared Function Rows(ByVal s As Integer) As String
        Return String.Join(";", Enumerable.Range(1, Sentaku(s).intCRLTMAX).Select(Function(m) Describe(Sentaku(s).CRLT(m), 0).Replace("/0", "")))
    End Function

    ' ---- 授業の設定 (frmJyugyo) ----

    ''' <summary>
    ''' Issue 4: a block pasted into the lesson grid through the grid's own paste (DBDataGridView.
    ''' PasteData → grdJyu_Pasted) changes the lessons: names pick the teacher, subject, class and
    ''' room by name, full-width units are read, a name the timetable lacks is left out and reported,
    ''' and rows pasted onto the blank last row become new lessons.
    ''' </summary>
    <Fact>
    Public Sub PastingABlockIntoTheLessonGridChangesTheLessons()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Dim grid = frmJyugyo.Instance.grdJyu
                   Dim before = Lessons()

                   Clipboard.SetText("井上" & vbTab & "数学" & vbTab & "1-3" & vbTab & "理科室" & vbTab & "３" & vbCrLf &
                                     "上田" & vbTab & "理科" & vbTab & "9-9" & vbCrLf)
                   grid.ClearSelection()
                   grid(2, 1).Selected = True
                   Dim seen = Through(Sub() grid.PasteData(False))

                   Dim now = Lessons()
                   Assert.Equal("井上/数学/1-3/理科室/3", now(0))
                   ' The unknown class 9-9 is left out: lesson 2 keeps its class and room.
                   Assert.Equal("上田/理科/1-2/1-2/4", now(1))
                   Assert.Equal(before.Skip(2), now.Skip(2))
                   Assert.Single(seen)
                   Assert.Contains("コピー＆ペーストの失敗", seen(0))
                   Assert.Contains("クラス", seen(0))
                   Assert.Equal("数学", grid(3, 1).Value)
                   ' The pasted block stays selected.
                   Assert.True(grid(6, 1).Selected AndAlso grid(2, 2).Selected)

                   ' Onto the blank row below the last lesson: a new lesson.
                   Dim count = gintJyugyo
                   Clipboard.SetText("江藤" & vbTab & "体育" & vbTab & "1-1" & vbTab & "1-1" & vbTab & "2")
                   grid.ClearSelection()
                   grid(2, count + 1).Selected = True
                   seen = Through(Sub() grid.PasteData(False))
                   Assert.Empty(seen)
                   Assert.Equal(count + 1, gintJyugyo)
                   Assert.Equal("江藤/体育/1-1/1-1/2", Lessons().Last())
                   Assert.Equal(count + 3, grid.RowCount)
               End Sub)
    End Sub

    ''' <summary>
    ''' A block pasted from a later column that fits the columns left is written without the
    ''' 適合しません prompt, and the pastes (DGVPasteT, as the grid's paste uses it, and DGVPaste)
    ''' report the success.
    ''' </summary>
    <Fact>
    Public Sub PastingAFittingBlockFromALaterColumnAsksNothingAndReportsSuccess()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Dim grid = frmJyugyo.Instance.grdJyu
                   ' A whole lesson row from 先生 to the last slot: 37 fields for columns 2 to 38.
                   Clipboard.SetText("井上" & vbTab & "数学" & vbTab & "1-3" & vbTab & "理科室" & vbTab & "３" & StrDup(32, vbTab))
                   grid.ClearSelection()
                   grid(2, 1).Selected = True
                   Assert.Empty(Through(Sub() grid.PasteData(False)))
                   Assert.Equal("井上/数学/1-3/理科室/3", Lessons()(0))

                   Dim force = False
                   Dim pasted = False
                   grid.ClearSelection()
                   grid(2, 2).Selected = True
                   Assert.Empty(Through(Sub() pasted = DGVPasteT(grid, force)))
                   Assert.True(pasted)
                   Assert.False(force)
                   Assert.Equal("理科室", grid(5, 2).Value)

                   grid.ClearSelection()
                   grid(2, 3).Selected = True
                   Assert.True(DGVPaste(grid, False))
                   Assert.Equal("理科室", grid(5, 3).Value)
               End Sub)
    End Sub

    ''' <summary>
    ''' 授業の設定's own tools: a cell edited through its list (Enter on the room cell, choose, leave),
    ''' 未設定チェック finding that lesson (and saying when none is left), 一手戻し / 一手戻しUndo,
    ''' the sorts by teacher and by class, 先生サーチ with 次へ/前へ (and a click beside the names),
    ''' 授業ＩＤ設定 naming the lessons from class and subject, 表示幅を戻す and 閉じる.
    ''' Issue 21: the rows, as the window sizes them, and 先生サーチ hold their text's whole line.
    ''' </summary>
    <Fact>
    Public Sub LessonWindowEditsChecksUndoesSortsSearchesAndNames()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Dim form = frmJyugyo.Instance
                   Dim grid = form.grdJyu
                   Dim before = Lessons()

                   ' Mono draws a text only where its whole line (its rendered height) fits: a cell's in
                   ' the row less 5 px (border and padding), a button's in the button less 8 px but at
                   ' least the font's Height. Else the cell or button shows blank.
                   Dim g = grid.CreateGraphics()
                   Dim line = Function(text As String, font As Drawing.Font) Math.Ceiling(g.MeasureString(text, font).Height)
                   For col = 1 To 7
                       Assert.True(grid.Rows(1).Height - 5 >= line(CStr(grid(col, 1).Value), grid(col, 1).InheritedStyle.Font), CStr(grid(col, 1).Value))
                   Next
                   Assert.True(Math.Max(form._Command4_0.Height - 8, form._Command4_0.Font.Height) >= line(form._Command4_0.Text, form._Command4_0.Font))

                   ' Lesson 3's room emptied through the room list.
                   grid.CurrentCell = grid(5, 3)
                   CallPrivate(grid, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                   Assert.True(form.comboR.Visible)
                   form.comboR.SelectedIndex = 0
                   CallPrivate(form.comboR, "OnLeave", EventArgs.Empty)
                   Assert.Equal(0, JUGYO(3).CRLT(0).intR)
                   Assert.False(form.comboR.Visible)

                   grid.CurrentCell = grid(1, 1)
                   Assert.Empty(Through(Sub() form.Command10.PerformClick()))
                   Assert.Equal(3, grid.CurrentCell.RowIndex)

                   form.Command6.PerformClick()
                   Assert.Equal(before, Lessons())
                   Assert.Contains("未設定の項目がある授業はありません", Through(Sub() form.Command10.PerformClick()).Single())
                   form.Command9.PerformClick()
                   Assert.Equal(0, JUGYO(3).CRLT(0).intR)
                   form.Command6.PerformClick()

                   form._Command3_4.PerformClick()
                   Dim teachers = Enumerable.Range(1, gintJyugyo).Select(Function(j) JUGYO(j).CRLT(0).intT).ToArray()
                   Assert.Equal(teachers.OrderBy(Function(x) x), teachers)
                   Assert.Equal(before.OrderBy(Function(x) x), Lessons().OrderBy(Function(x) x))
                   form._Command3_1.PerformClick()
                   Dim classes = Enumerable.Range(1, gintJyugyo).Select(Function(j) JUGYO(j).CRLT(0).intC).ToArray()
                   Assert.Equal(classes.OrderBy(Function(x) x), classes)
                   Assert.NotEqual(teachers, Enumerable.Range(1, gintJyugyo).Select(Function(j) JUGYO(j).CRLT(0).intT).ToArray())

                   ' 先生サーチ: the teacher list takes the grid's place; a click on 井上 finds his lessons.
                   form._Command4_0.PerformClick()
                   Assert.True(form.Picture3.Visible)
                   Dim w As Single = Field(form, "TxSize")
                   Dim h As Single = Field(form, "TySize")
                   Dim inoue = Enumerable.Range(1, gintJyugyo).Where(Function(j) JUGYO(j).CRLT(0).intT = T("井上")).ToArray()
                   Assert.Equal(3, inoue.Length)
                   CallPrivate(form.Picture3, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt(6.6 + w * 1.5), CInt(h / 2), 0))
                   Assert.False(form.Picture3.Visible)
                   Dim found = grid.CurrentCell.RowIndex
                   Assert.Contains(found, inoue)
                   form._Command4_1.PerformClick()
                   Assert.Equal(inoue((Array.IndexOf(inoue, found) + 1) Mod 3), grid.CurrentCell.RowIndex)
                   form._Command4_2.PerformClick()
                   Assert.Equal(found, grid.CurrentCell.RowIndex)
                   form._Command4_0.PerformClick()
                   Dim seen = Through(Sub() CallPrivate(form.Picture3, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt(6.6 + w * 4.5), CInt(h * 5.5), 0)))
                   Assert.Contains("先生の名前をクリックして下さい", seen.Single())
                   Assert.False(form._Command4_1.Enabled)

                   ' 授業ＩＤ設定: every lesson named class then subject.
                   Through(Sub() form.Command11.PerformClick(),
                           Function(f)
                               Dim id = CType(f, frmJID)
                               For Each box In {id._chkJ_0, id._chkJ_1, id._chkJ_2, id._chkJ_3, id._chkJ_4}
                                   box.CheckState = CheckState.Unchecked
                               Next
                               id._Option1_0.Checked = True
                               id._Optjc_0.Checked = True
                               id._Optjl_0.Checked = True
                               id._chkJ_0.CheckState = CheckState.Checked
                               id._chkJ_2.CheckState = CheckState.Checked
                               id._comSenPrn3_0.PerformClick()
                               Return True
                           End Function)
                   For j = 1 To gintJyugyo
                       Assert.Equal(Trim(Class_Renamed(JUGYO(j).CRLT(0).intC).strName) & Trim(Lesson(JUGYO(j).CRLT(0).intL).strName), Trim(JUGYO(j).strName))
                   Next

                   ' 表示幅を戻す, then 閉じる.
                   grid.Columns(2).Width = 150
                   form.Command12.PerformClick()
                   Assert.Equal(CInt(1080 / 15 / GSngSysFntHRatio), grid.Columns(2).Width)
                   form.Command1.PerformClick()
                   Assert.False(form.Visible)
               End Sub)
    End Sub

    Private Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' A period column's width set in 授業の設定 is saved when the window closes and comes back when it
    ''' opens again (sSaveRegJ stores 15 × width, sGetRegJ reads it back).
    ''' </summary>
    <Fact>
    Public Sub LessonWindowKeepsThePeriodColumnWidths()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   frmJyugyo.Instance.grdJyu.Columns(10).Width = 15
                   Assert.Empty(Through(Sub() frmJyugyo.Instance.Close()))
                   Assert.Empty(Through(Sub() mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)))
                   Assert.Equal(15, frmJyugyo.Instance.grdJyu.Columns(10).Width)
               End Sub)
    End Sub

    ''' <summary>
    ''' 追加登録 and 授業削除 through their dialog chains (teacher → subject with its units → classes):
    ''' two lessons of 江藤's 国語 (3 a week, each class in its own room) come and go; 次へ with no
    ''' teacher ticked is refused, and キャンセル then ends the chain with nothing added.
    ''' </summary>
    <Fact>
    Public Sub AddingAndDeletingLessonsThroughTheirDialogs()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Dim form = frmJyugyo.Instance
                   Dim before = Lessons()
                   Dim choose = Function(f As Form) As Boolean
                                    If Not (TypeOf f Is frmJTeachSEL OrElse TypeOf f Is frmJTeachDSEL OrElse TypeOf f Is frmJLessonSEL OrElse TypeOf f Is frmJLessonDSEL OrElse TypeOf f Is frmJClassSEL OrElse TypeOf f Is frmJClassDSEL) Then Return Type(f, "3")
                                    ' 全解除 first: earlier choices stay ticked.
                                    CObj(f)._comSenPrn1_3.PerformClick()
                                    If TypeOf f Is frmJTeachSEL OrElse TypeOf f Is frmJTeachDSEL Then
                                        Tick(CObj(f).chkSenPrn1, T("江藤"))
                                    ElseIf TypeOf f Is frmJLessonSEL OrElse TypeOf f Is frmJLessonDSEL Then
                                        Tick(CObj(f).chkSenPrn1, L("国語"))
                                    ElseIf TypeOf f Is frmJClassSEL OrElse TypeOf f Is frmJClassDSEL Then
                                        Tick(CObj(f).chkSenPrn1, C("1-1"), C("1-2"))
                                    End If
                                    CObj(f)._comSenPrn1_0.PerformClick()
                                    Return True
                                End Function
                   Through(Sub() form.Command7.PerformClick(), choose)
                   Assert.Equal(before.Concat({"江藤/国語/1-1/1-1/3", "江藤/国語/1-2/1-2/3"}), Lessons())
                   Assert.Equal(gintJyugyo + 2, form.grdJyu.RowCount)
                   Assert.True(mdi2020.Instance.Enabled)

                   ' The teacher dialog remembers 江藤: 次へ alone passes him on.
                   Through(Sub() form.Command7.PerformClick(),
                           Function(f)
                               If TypeOf f Is frmJTeachSEL Then
                                   Assert.Equal(CheckState.Checked, CObj(f).chkSenPrn1(T("江藤")).CheckState)
                               ElseIf TypeOf f Is frmJLessonSEL Then
                                   Tick(CObj(f).chkSenPrn1, L("数学"))
                               ElseIf TypeOf f Is frmJClassSEL Then
                                   Tick(CObj(f).chkSenPrn1, C("1-3"))
                               Else
                                   Return Type(f, "1")
                               End If
                               CObj(f)._comSenPrn1_0.PerformClick()
                               Return True
                           End Function)
                   Assert.Equal("江藤/数学/1-3/1-3/1", Lessons().Last())

                   Dim seen = Through(Sub() form.Command8.PerformClick(), choose)
                   Assert.Equal(before.Concat({"江藤/数学/1-3/1-3/1"}), Lessons())
                   Assert.Contains(seen, Function(s) s.Contains("授業の削除"))
                   Assert.True(mdi2020.Instance.Enabled)

                   ' 次へ with nothing ticked, then キャンセル.
                   seen = Through(Sub() form.Command7.PerformClick(),
                                  Function(f)
                                      If TypeOf f Is frmJTeachSEL Then
                                          CObj(f)._comSenPrn1_3.PerformClick()
                                          CObj(f)._comSenPrn1_0.PerformClick()
                                          CObj(f)._comSenPrn1_1.PerformClick()
                                          Return True
                                      End If
                                      Return False
                                  End Function)
                   Assert.Contains(seen, Function(s) s.Contains("何も選択されていません"))
                   Assert.Contains(seen, Function(s) s.Contains("授業の登録をキャンセルしますか"))
                   Assert.Equal(before.Concat({"江藤/数学/1-3/1-3/1"}), Lessons())
                   Assert.True(mdi2020.Instance.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' The lesson grid's popup (right click): paste and insert are off until rows are copied; rows copied and
    ''' pasted onto the blank row below the lessons become new lessons; copied rows inserted, blank
    ''' rows inserted, rows cut and deleted; 行編集 changes a lesson's teacher (行編集 終了 after the
    ''' teacher); the selected cells copied and pasted onto another lesson.
    ''' </summary>
    <Fact>
    Public Sub LessonGridPopupCopiesPastesInsertsCutsDeletesAndEdits()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   popupDEF1.PopJUGYOS = Nothing
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Dim main = mdi2020.Instance
                   Dim grid = frmJyugyo.Instance.grdJyu
                   Dim popup = Sub(c1 As Integer, r1 As Integer, c2 As Integer, r2 As Integer)
                                   grid.ClearSelection()
                                   For rr = r1 To r2
                                       For cc = c1 To c2
                                           grid(cc, rr).Selected = True
                                       Next
                                   Next
                                   CallPrivate(grid, "OnCellMouseUp", New DataGridViewCellMouseEventArgs(c2, r2, 3, 3, New MouseEventArgs(MouseButtons.Right, 1, 3, 3, 0)))
                                   Assert.True(main.popupJyugyo.Visible)
                               End Sub
                   Dim before = Lessons()

                   ' Nothing copied yet: 貼り付け and 挿入 are off.
                   popup(2, 1, 2, 1)
                   Assert.False(main.popJPASTE.Enabled)
                   Assert.False(main.popJCINS.Enabled)

                   popup(2, 1, 2, 2)
                   main.popJCOPY.PerformClick()
                   popup(2, gintJyugyo + 1, 2, gintJyugyo + 1)
                   main.popJPASTE.PerformClick()
                   Assert.Equal(before.Concat(before.Take(2)), Lessons())
                   Assert.Equal(gintJyugyo + 2, grid.RowCount)

                   popup(2, 1, 2, 1)
                   main.popJCINS.PerformClick()
                   Assert.Equal(before.Take(2).Concat(before).Concat(before.Take(2)), Lessons())
                   popup(2, 1, 2, 1)
                   main.popJNINS.PerformClick()
                   Assert.Equal("////0", Lessons()(0))
                   popup(2, 1, 2, 3)
                   main.popJCUT.PerformClick()
                   ' The last two rows go, with the current cell on one of them.
                   grid.CurrentCell = grid(2, gintJyugyo)
                   popup(2, gintJyugyo - 1, 2, gintJyugyo)
                   main.popJDEL.PerformClick()
                   Assert.Equal(before, Lessons())

                   popup(2, 1, 2, 1)
                   Through(Sub() main.popJEDIT.PerformClick(),
                           Function(f)
                               CType(CObj(f).chkSenPrn1(T("江藤")), RadioButton).Checked = True
                               CObj(f)._comSenPrn1_2.PerformClick()
                               Return True
                           End Function)
                   Assert.Equal("江藤" & before(0).Substring(2), Lessons()(0))

                   ' The cells 科目・クラス of lesson 1 onto lesson 3.
                   popup(3, 1, 4, 1)
                   main.POPJCelCOPY.PerformClick()
                   Assert.Equal(Trim(Lesson(JUGYO(1).CRLT(0).intL).strName) & vbTab & Trim(Class_Renamed(JUGYO(1).CRLT(0).intC).strName), Clipboard.GetText().TrimEnd())
                   popup(3, 3, 3, 3)
                   Through(Sub() main.POPJCelPASTE.PerformClick())
                   Assert.Equal(JUGYO(1).CRLT(0).intL, JUGYO(3).CRLT(0).intL)
                   Assert.Equal(JUGYO(1).CRLT(0).intC, JUGYO(3).CRLT(0).intC)
               End Sub)
    End Sub

    ''' <summary>
    ''' 選択授業の設定's own tools: 次へ/前へ round the electives; Enter on the blank row adds an
    ''' empty row, which 未設定チェック then finds (and says when none is left after 一手戻し); 全複写 /
    ''' 全貼付 copy one elective onto another; 選択授業Jump; 変更 renames through the name dialog and
    ''' its teacher/subject/class chain; 並べ替え (the window follows its elective); 表示幅を戻す;
    ''' 選択授業削除 with nothing ticked asks, and deletes the shown one.
    ''' </summary>
    <Fact>
    Public Sub ElectiveWindowStepsChecksCopiesJumpsRenamesAndDeletes()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Through(Sub() mdi2020.Instance.menuJSJaddSJ.PerformClick(), Function(f) Type(f, "1"))
                   Assert.Equal(2, gintSJyugyo)
                   Dim a = Rows(1)
                   mdi2020.Instance.menuSjyugyo_Click(mdi2020.Instance.menuSjyugyo, EventArgs.Empty)
                   Dim form = frmSJyugyo.Instance
                   Dim grid = form.grdSJyu
                   Assert.Equal(1, form.SNo)
                   ' A set teacher's cell keeps the window colour (not Mono's near-black FromOle of it).
                   Assert.Equal(System.Drawing.SystemColors.Window, grid(2, 1).Style.BackColor)
                   form._Command4_0.PerformClick()
                   Assert.Equal(2, form.SNo)
                   form._Command4_0.PerformClick()
                   Assert.Equal(1, form.SNo)
                   form._Command4_1.PerformClick()
                   Assert.Equal(2, form.SNo)

                   form.ComboS.SelectedIndex = 1
                   grid.CurrentCell = grid(2, 3)
                   CallPrivate(grid, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                   Assert.Equal(3, Sentaku(1).intCRLTMAX)
                   Assert.Equal(0, Sentaku(1).CRLT(3).intT)
                   form.ComboS.SelectedIndex = 2
                   Assert.Empty(Through(Sub() form.Command10.PerformClick()))
                   Assert.Equal(1, form.SNo)
                   Through(Sub() form.Command6.PerformClick())
                   Assert.Equal(a, Rows(1))
                   Assert.Contains("未設定の項目がある選択授業はありません", Through(Sub() form.Command10.PerformClick()).Single())

                   form._Command3_3.PerformClick()
                   form._Command4_0.PerformClick()
                   form._Command3_4.PerformClick()
                   Assert.Equal(a, Rows(2))
                   Assert.Equal("選択A", Trim(Sentaku(2).strName))
                   Assert.Equal(2, Sentaku(2).intNum)

                   Through(Sub() form._Command3_5.PerformClick(),
                           Function(f)
                               CallPrivate(CObj(f).chkSenPrn3(1), "OnClick", EventArgs.Empty)
                               CObj(f)._comSenPrn3_0.PerformClick()
                               Return True
                           End Function)
                   Assert.Equal(1, form.SNo)

                   ' 変更: the name and units, then the same teachers, subjects and classes.
                   Through(Sub() form._Command3_0.PerformClick(),
                           Function(f)
                               If TypeOf f Is frmSName Then
                                   Dim d = CType(f, frmSName)
                                   d._TextName_0.Text = "選択B"
                                   d.ComboN.SelectedIndex = 3
                                   d._Command1_1.PerformClick()
                                   Return True
                               End If
                               Return False
                           End Function)
                   Assert.Equal("選択B", Trim(Sentaku(1).strName))
                   Assert.Equal(3, Sentaku(1).numMAX)
                   Assert.Equal(a, Rows(1))

                   ' 並べ替え: 選択A to the top; the window stays on 選択B.
                   Through(Sub() form.Command8.PerformClick(),
                           Function(f)
                               CObj(f)._Option1_0.Checked = True
                               Tick(CObj(f).chkSenPrn3, 2)
                               CObj(f)._comSenPrn3_0.PerformClick()
                               Return True
                           End Function)
                   Assert.Equal("選択A", Trim(Sentaku(1).strName))
                   Assert.Equal(2, form.SNo)

                   ' 表示幅を戻す.
                   grid.Columns(2).Width = 150
                   form.Command12.PerformClick()
                   Assert.Equal(CInt(1080 / 15 / GSngSysFntHRatio), grid.Columns(2).Width)

                   ' 選択授業削除: the shown one comes ticked; with it unticked the dialog asks.
                   Dim seen = Through(Sub() form._Command3_2.PerformClick(),
                                      Function(f)
                                          If TypeOf f Is FrmSDelNew Then
                                              Assert.Equal(CheckState.Checked, CObj(f).chkSenPrn3(2).CheckState)
                                              CObj(f).chkSenPrn3(2).CheckState = CheckState.Unchecked
                                              CObj(f)._comSenPrn3_0.PerformClick()
                                              Return True
                                          End If
                                          f.DialogResult = DialogResult.No
                                          f.Close()
                                          Return True
                                      End Function)
                   Assert.Contains("選択授業が指定されていません", seen.Last())
                   Assert.Equal(2, gintSJyugyo)
                   Through(Sub() form._Command3_2.PerformClick())
                   Assert.Equal(1, gintSJyugyo)
                   Assert.Equal(2, form.ComboS.Items.Count)
                   Assert.Equal("選択A", Trim(Sentaku(1).strName))
               End Sub)
    End Sub

    ''' <summary>
    ''' A name pasted on 選択授業の設定's blank row adds a row marked for every period; the last row
    ''' keeps its own marks (選択A's 2nd row, its 2nd period taken off by a double-click).
    ''' </summary>
    <Fact>
    Public Sub ElectiveRowPastedBelowLeavesTheLastRowsPeriods()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuSjyugyo_Click(mdi2020.Instance.menuSjyugyo, EventArgs.Empty)
                   Dim grid = frmSJyugyo.Instance.grdSJyu
                   Dim marks = Function(r As Integer) Left(New String(Sentaku(1).CRLT(r).jFlg), Sentaku(1).numMAX)
                   CallPrivate(grid, "OnCellMouseDoubleClick", New DataGridViewCellMouseEventArgs(9, 2, 3, 3, New MouseEventArgs(MouseButtons.Left, 2, 3, 3, 0)))
                   Assert.Equal("○　", marks(2))
                   grid.CurrentCell = grid(1, 3)
                   Clipboard.SetText("選択C")
                   Through(Sub() grid.PasteData(False))
                   Assert.Equal(3, Sentaku(1).intCRLTMAX)
                   Assert.Equal({"○○", "○　", "○○"}, Enumerable.Range(1, 3).Select(marks))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 選択授業の設定's 変更 (frmSName) with the units typed as text, 「３コマ」: they are read as 3
    ''' and the new name is kept.
    ''' </summary>
    <Fact>
    Public Sub ElectiveUnitsTypedAsTextAreRead()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuSjyugyo_Click(mdi2020.Instance.menuSjyugyo, EventArgs.Empty)
                   Through(Sub() frmSJyugyo.Instance._Command3_0.PerformClick(),
                           Function(f)
                               If TypeOf f Is frmSName Then
                                   Dim d = CType(f, frmSName)
                                   d._TextName_0.Text = "選択B"
                                   ' Typed over the list, as a user does: no item selected.
                                   d.ComboN.SelectedIndex = -1
                                   d.ComboN.Text = "３コマ"
                                   d._Command1_1.PerformClick()
                                   Return True
                               End If
                               Return False
                           End Function)
                   Assert.Equal("選択B", Trim(Sentaku(1).strName))
                   Assert.Equal(3, Sentaku(1).numMAX)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The elective grid's popup (right click on its rows): a row copied and pasted over another,
    ''' inserted, a blank row inserted, rows cut and deleted, 行編集 of a row's teacher; the selected
    ''' cells copied and pasted onto another row; delete and edit are off on the blank row.
    ''' </summary>
    <Fact>
    Public Sub ElectiveGridPopupCopiesPastesInsertsCutsDeletesAndEdits()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuSjyugyo_Click(mdi2020.Instance.menuSjyugyo, EventArgs.Empty)
                   Dim main = mdi2020.Instance
                   Dim grid = frmSJyugyo.Instance.grdSJyu
                   Dim popup = Sub(c1 As Integer, r1 As Integer, c2 As Integer, r2 As Integer)
                                   grid.ClearSelection()
                                   For rr = r1 To r2
                                       For cc = c1 To c2
                                           grid(cc, rr).Selected = True
                                       Next
                                   Next
                                   CallPrivate(grid, "OnCellMouseUp", New DataGridViewCellMouseEventArgs(c2, r2, 3, 3, New MouseEventArgs(MouseButtons.Right, 1, 3, 3, 0)))
                                   Assert.True(main.popupSJyugyo.Visible)
                               End Sub
                   Dim ueda = "上田/理科/1-2/理科室", eto = "江藤/体育/1-3/1-3"
                   Assert.Equal(ueda & ";" & eto, Rows(1))

                   popup(2, 3, 2, 3)
                   Assert.False(main.popSJDEL.Enabled)
                   Assert.False(main.popSJEDIT.Enabled)

                   popup(2, 1, 2, 1)
                   main.popSJCOPY.PerformClick()
                   popup(2, 2, 2, 2)
                   main.popSJPASTE.PerformClick()
                   Assert.Equal(ueda & ";" & ueda, Rows(1))
                   popup(2, 1, 2, 1)
                   main.popSJCINS.PerformClick()
                   Assert.Equal(ueda & ";" & ueda & ";" & ueda, Rows(1))
                   popup(2, 2, 2, 3)
                   main.popSJNINS.PerformClick()
                   Assert.Equal(ueda & ";///;///;" & ueda & ";" & ueda, Rows(1))
                   popup(2, 2, 2, 3)
                   main.popSJCUT.PerformClick()
                   popup(2, 3, 2, 3)
                   main.popSJDEL.PerformClick()
                   Assert.Equal(ueda & ";" & ueda, Rows(1))

                   popup(2, 2, 2, 2)
                   Through(Sub() main.popSJEDIT.PerformClick(),
                           Function(f)
                               CType(CObj(f).chkSenPrn1(T("江藤")), RadioButton).Checked = True
                               CObj(f)._comSenPrn1_2.PerformClick()
                               Return True
                           End Function)
                   Assert.Equal(ueda & ";江藤/理科/1-2/理科室", Rows(1))

                   ' The cells 先生・科目 of row 1 onto row 2.
                   popup(2, 1, 3, 1)
                   main.POPSJCelCOPY.PerformClick()
                   Assert.Equal("上田" & vbTab & "理科", Clipboard.GetText().TrimEnd())
                   popup(2, 2, 2, 2)
                   Through(Sub() main.POPSJCelPASTE.PerformClick())
                   Assert.Equal(ueda & ";" & ueda, Rows(1))
               End Sub)
    End Sub

    ''' <summary>
    ''' 選択授業一覧 (frmSentakuA): 並べ替え (one moved to the top); 検索 opens the elective found (and says when
    ''' none is); the tiles' popup: 新規挿入, 複写 and 貼付, 切取 and 挿入 of the cut elective, 削除,
    ''' 開く; 削除 through its dialog.
    ''' </summary>
    <Fact>
    Public Sub ElectiveListSortsSearchesAndItsPopupInsertsCopiesCutsDeletesAndOpens()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   main.menuSjyugyoA_Click(main.menuSjyugyoA, EventArgs.Empty)
                   Timetable.AddElective("選択B", 1, {"青木"}, {"国語"}, {"1-1"})
                   Dim list = frmSentakuA.Instance
                   list.Show()
                   Dim names = Function() String.Join(",", Enumerable.Range(1, gintSJyugyo).Select(Function(s) Trim(Sentaku(s).strName)))
                   Assert.Equal("選択A,選択B", names())
                   Dim b = Rows(2)
                   Assert.Equal(System.Drawing.SystemColors.Control, CType(Field(list, "Picture1"), PictureBox())(2).BackColor)

                   Through(Sub() list.Command4.PerformClick(),
                           Function(f)
                               ' 先頭に, then a click on 選択B.
                               CObj(f)._Option1_0.Checked = True
                               Tick(CObj(f).chkSenPrn3, 2)
                               CObj(f)._comSenPrn3_0.PerformClick()
                               Return True
                           End Function)
                   Assert.Equal("選択B,選択A", names())
                   Assert.Equal(b, Rows(1))

                   Through(Sub() list.Command6.PerformClick(), Function(f) Type(f, "A"))
                   Assert.True(frmSJyugyo.Instance.Visible)
                   Assert.Equal(2, frmSJyugyo.Instance.SNo)
                   Dim seen = Through(Sub() list.Command6.PerformClick(), Function(f) Type(f, "XYZ"))
                   Assert.Contains("[XYZ]を含む選択合同展開TT授業が見つかりませんでした", seen.Last())

                   Dim popup = Sub(tile As Integer)
                                   Dim tiles = CType(Field(list, "Picture1"), PictureBox())
                                   CallPrivate(tiles(tile), "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 3, 3, 0))
                                   Assert.True(main.popupSentakuA.Visible)
                               End Sub
                   popup(1)
                   main.popSAINS.PerformClick()
                   Assert.Equal("新規,選択B,選択A", names())
                   popup(2)
                   main.popSACOPY.PerformClick()
                   popup(3)
                   main.popSAPASTE.PerformClick()
                   Assert.Equal("新規,選択B,選択B", names())
                   Assert.Equal(b, Rows(3))
                   popup(1)
                   main.popSACUT.PerformClick()
                   Assert.Equal("選択B,選択B", names())
                   popup(2)
                   main.popSAINS.PerformClick()
                   Assert.Equal("選択B,新規,選択B", names())
                   popup(2)
                   main.popSADEL.PerformClick()
                   Assert.Equal("選択B,選択B", names())
                   popup(2)
                   main.popSAOPEN.PerformClick()
                   Assert.Equal(2, frmSJyugyo.Instance.SNo)

                   Through(Sub() list.Command5.PerformClick(),
                           Function(f)
                               If TypeOf f Is FrmSDelNew Then
                                   Tick(CObj(f).chkSenPrn3, 1)
                                   CObj(f)._comSenPrn3_0.PerformClick()
                                   Return True
                               End If
                               Return False
                           End Function)
                   Assert.Equal("選択B", names())
               End Sub)
    End Sub

    ''' <summary>
    ''' 選択授業一覧 opens with its カラー box from the elective colour setting: a class colour setting
    ''' that differs leaves the elective one as it was, and nothing is asked.
    ''' </summary>
    <Fact>
    Public Sub ElectiveListKeepsTheElectiveColourSetting()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   gintCColorFlg = 1
                   gintSColorFlg = 0
                   Dim seen = Through(Sub() mdi2020.Instance.menuSjyugyoA_Click(mdi2020.Instance.menuSjyugyoA, EventArgs.Empty))
                   Assert.Empty(seen)
                   Assert.Equal(0, gintSColorFlg)
                   Assert.Equal(CheckState.Unchecked, frmSentakuA.Instance.Check2.CheckState)
               End Sub)
    End Sub

    ''' <summary>
    ''' A new elective typed ＴＴ or 少人数指導 in its name dialog comes to its class dialog with
    ''' that type's option chosen (１クラス単位のＴＴ, １クラスを展開しての少人数制授業).
    ''' </summary>
    <Fact>
    Public Sub NewElectiveClassDialogStartsOnItsType()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   main.menuSjyugyoA_Click(main.menuSjyugyoA, EventArgs.Empty)
                   Dim chosen As New List(Of String)
                   For Each kind In {"ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)", "少人数指導"}
                       Through(Sub() frmSentakuA.Instance.Command2.PerformClick(),
                               Function(f)
                                   If TypeOf f Is frmSName Then
                                       Dim d = CType(f, frmSName)
                                       d._TextName_0.Text = "選択T"
                                       d.ComboZ.SelectedIndex = d.ComboZ.Items.IndexOf(kind)
                                       d._Command1_1.PerformClick()
                                   ElseIf TypeOf f Is frmSTeachSEL OrElse TypeOf f Is frmSLessonSEL OrElse TypeOf f Is frmSClassSEL Then
                                       If TypeOf f Is frmSClassSEL Then
                                           Dim c = CType(f, frmSClassSEL)
                                           chosen.Add(String.Join(",", {c._Option1_0, c._Option1_3, c._Option1_6}.Where(Function(o) o.Checked).Select(Function(o) o.Text)))
                                       End If
                                       CObj(f)._comSenPrn1_3.PerformClick()
                                       Tick(CObj(f).chkSenPrn3, If(TypeOf f Is frmSTeachSEL, T("青木"), If(TypeOf f Is frmSLessonSEL, L("国語"), C("1-1"))))
                                       CObj(f)._comSenPrn1_0.PerformClick()
                                   Else
                                       Return False
                                   End If
                                   Return True
                               End Function)
                   Next
                   Assert.Equal({"１クラス単位のＴＴ", "１クラスを展開しての少人数制授業"}, chosen)
               End Sub)
    End Sub

    ''' <summary>
    ''' 登録済み授業の削除, all six: by grade (the lessons and elective rows of ２年's 1-3), by day and
    ''' period (the piece placed at Monday 1 goes, so its lesson has a unit less), the remaining
    ''' (unplaced) pieces (only the lesson with a placed piece is left, with that piece), the
    ''' electives, the lessons, and everything; いいえ keeps the lessons, and with nothing left the
    ''' menu says so.
    ''' </summary>
    <Fact>
    Public Sub DeletingLessonsByGradeTimeRemainderElectivesLessonsAndAll()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Grades("１年", "１年", "２年")
                   Dim main = mdi2020.Instance
                   Dim before = Lessons()

                   Through(Sub() main.menuJugyoDel2_Click(main.menuJugyoDel2, EventArgs.Empty),
                           Function(f)
                               If TypeOf f Is frmJSNenDSEL Then
                                   Dim boxes As CheckBox() = CObj(f).chkSenPrn1
                                   Assert.True(boxes(2).Enabled AndAlso Not boxes(3).Enabled)
                                   Tick(boxes, 2)
                                   CObj(f)._comSenPrn1_0.PerformClick()
                                   Return True
                               End If
                               Return False
                           End Function)
                   Assert.Equal(before.Where(Function(x) Not x.Contains("/1-3/")), Lessons())
                   Assert.Equal("上田/理科/1-2/理科室", Rows(1))
                   Assert.True(main.Enabled)

                   ' 国語 1-1 placed at Monday 1 and 数学 1-1 at Tuesday 2.
                   Timetable.Place(1, 1, 1)
                   Timetable.Place(3, 2, 2)
                   Assert.Equal(1, JUGYO(1).intDnum(1))
                   Dim flags = New String(JUGYO(1).CRLT(0).jFlg)
                   Through(Sub() main.menuJugyoDel3_Click(main.menuJugyoDel3, EventArgs.Empty),
                           Function(f)
                               If TypeOf f Is frmJDHDel Then
                                   Dim w As Single = Field(f, "XOsize"), h As Single = Field(f, "YOsize")
                                   CallPrivate(CObj(f).Picture1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt(w / 2), CInt(h / 2), 0))
                                   CObj(f).Command4.PerformClick()
                                   Return True
                               End If
                               Return False
                           End Function)
                   Assert.Equal(3, JUGYO(1).numMAX)
                   ' One flag a unit left, in a flag row of the same length.
                   Assert.Equal(flags.Length, JUGYO(1).CRLT(0).jFlg.Length)
                   Assert.Equal(3, JUGYO(1).CRLT(0).jFlg.Count(Function(c) c = "○"c))
                   Assert.Equal(4, JUGYO(3).numMAX)
                   Assert.Equal(2, JUGYO(3).intDnum(1))

                   Through(Sub() main.menuJugyoDelNokori_Click(main.menuJugyoDelNokori, EventArgs.Empty))
                   Assert.Equal(1, gintJyugyo)
                   Assert.Equal("井上/数学/1-1/1-1/1", Lessons().Single())
                   Assert.Equal(2, JUGYO(1).intDnum(1))

                   ' いいえ keeps them; then the electives, the lessons, and all.
                   Dim seen = Through(Sub() main.menuJugyoDelJ_Click(main.menuJugyoDelJ, EventArgs.Empty),
                                      Function(f)
                                          f.DialogResult = DialogResult.No
                                          f.Close()
                                          Return True
                                      End Function)
                   Assert.Contains("選択合同展開ＴＴ授業以外の授業をすべて削除しますか", seen.Single())
                   Assert.Equal(1, gintJyugyo)
                   Through(Sub() main.menuJSJaddSJ.PerformClick(), Function(f) Type(f, "1"))
                   Assert.Equal(1, gintSJyugyo)
                   Through(Sub() main.menuJugyoDelS_Click(main.menuJugyoDelS, EventArgs.Empty))
                   Assert.Equal(0, gintSJyugyo)
                   Assert.Equal(1, gintJyugyo)
                   Through(Sub() main.menuJugyoDelJ_Click(main.menuJugyoDelJ, EventArgs.Empty))
                   Assert.Equal(0, gintJyugyo)
                   Through(Sub() main.menuJSJaddSJ.PerformClick(), Function(f) Type(f, "1"))
                   Through(Sub() main.menuJugyoDel_Click(main.menuJugyoDel, EventArgs.Empty))
                   Assert.Equal(0, gintSJyugyo)
                   Assert.Contains("登録されている授業や選択合同展開ＴＴ授業がありません", Through(Sub() main.menuJugyoDel_Click(main.menuJugyoDel, EventArgs.Empty)).Single())
               End Sub)
    End Sub

    ''' <summary>
    ''' 残り駒の全削除 keeps a blank elective (空白選択追加: no rows, so its piece is no remaining one)
    ''' and counts it among the electives left.
    ''' </summary>
    <Fact>
    Public Sub DeletingRemainingPiecesKeepsABlankElective()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Through(Sub() main.menuJSJaddSJ.PerformClick(), Function(f) Type(f, "1"))
                   Assert.Equal(2, gintSJyugyo)
                   Through(Sub() main.menuJugyoDelNokori_Click(main.menuJugyoDelNokori, EventArgs.Empty))
                   Assert.Equal(0, gintJyugyo)
                   Assert.Equal(1, gintSJyugyo)
                   Assert.Equal("選択2", Trim(Sentaku(1).strName))
               End Sub)
    End Sub

    ''' <summary>
    ''' 単位数の変更: a subject's units for the chosen classes (only classes having that subject can be
    ''' chosen; 次へ with no subject ticked is refused); an elective's units; 先生欄を未設定に: キャンセル
    ''' keeps the teachers, OK clears every teacher of lessons and electives and takes placed pieces
    ''' back to the remaining ones.
    ''' </summary>
    <Fact>
    Public Sub ChangingUnitCountsAndClearingTeachers()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Dim seen = Through(Sub() main.menuJugyoJisuJ_Click(main.menuJugyoJisuJ, EventArgs.Empty),
                                      Function(f)
                                          If TypeOf f Is frmJTLessonSEL Then
                                              Dim boxes As CheckBox() = CObj(f).chkSenPrn1
                                              If boxes(L("国語")).CheckState = CheckState.Unchecked Then
                                                  CObj(f)._comSenPrn1_0.PerformClick()
                                                  Tick(boxes, L("国語"))
                                              End If
                                              CObj(f)._comSenPrn1_0.PerformClick()
                                          ElseIf TypeOf f Is frmJTClassSEL Then
                                              Dim boxes As CheckBox() = CObj(f).chkSenPrn1
                                              Assert.False(boxes(C("1-3")).Enabled)
                                              Tick(boxes, C("1-1"))
                                              CObj(f)._comSenPrn1_0.PerformClick()
                                          ElseIf Not Type(f, "3") Then
                                              Return False
                                          End If
                                          Return True
                                      End Function)
                   Assert.Contains(seen, Function(s) s.Contains("何も選択されていません"))
                   Assert.Equal("青木/国語/1-1/1-1/3", Lessons()(0))
                   Assert.Equal("青木/国語/1-2/1-2/4", Lessons()(1))

                   Through(Sub() main.menuJugyoJisuS_Click(main.menuJugyoJisuS, EventArgs.Empty),
                           Function(f)
                               If TypeOf f Is frmSTChoice Then
                                   Tick(CObj(f).chkSenPrn3, 1)
                                   CObj(f)._comSenPrn3_0.PerformClick()
                                   Return True
                               End If
                               Return Type(f, "3")
                           End Function)
                   Assert.Equal(3, Sentaku(1).numMAX)

                   Timetable.Place(1, 1, 1)
                   ' 選択A on 金5.
                   Timetable.PlaceElective(5, 5)
                   Assert.Equal({20, 40}, {CInt(JUGYO(1).intHOPT(1)), CInt(Sentaku(1).intHOPT(1))})
                   Dim cancel = Function(f As Form)
                                    f.DialogResult = DialogResult.Cancel
                                    f.Close()
                                    Return True
                                End Function
                   Through(Sub() main.menuJugyoTTDel_Click(main.menuJugyoTTDel, EventArgs.Empty), cancel)
                   Assert.Equal(T("青木"), JUGYO(1).CRLT(0).intT)
                   Through(Sub() main.menuJugyoTTDel_Click(main.menuJugyoTTDel, EventArgs.Empty))
                   Assert.True(Enumerable.Range(1, gintJyugyo).All(Function(j) JUGYO(j).CRLT(0).intT = 0))
                   Assert.StartsWith("/理科/1-2/", Rows(1))
                   Assert.True(Enumerable.Range(1, Sentaku(1).intCRLTMAX).All(Function(m) Sentaku(1).CRLT(m).intT = 0))
                   Assert.Equal(0, JUGYO(1).intDnum(1))
                   ' The pieces go back to the codes of unplaced ones: 10 for a lesson, 30 for an elective.
                   Assert.Equal(0, Sentaku(1).intDnum(1))
                   Assert.Equal({10, 30}, {CInt(JUGYO(1).intHOPT(1)), CInt(Sentaku(1).intHOPT(1))})
               End Sub)
    End Sub

    ''' <summary>
    ''' 特殊操作: 空白選択追加 adds as many blank electives as asked (a count that is not a number is
    ''' refused); 通常→選択 makes the ticked lessons the rows of one new elective at the end; 選択→通常
    ''' makes each row of the ticked elective a lesson at the end (with nothing ticked, nothing changes).
    ''' </summary>
    <Fact>
    Public Sub ConvertingBetweenLessonsAndElectivesAndAddingBlankElectives()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Dim lessons0 = Lessons()

                   Dim seen = Through(Sub() main.menuJSJaddSJ.PerformClick(), Function(f) Type(f, "2"))
                   Assert.Contains("2個の空白の選択授業が追加されました", seen.Last())
                   Assert.Equal(3, gintSJyugyo)
                   Assert.Equal("選択3", Trim(Sentaku(3).strName))
                   Assert.Equal(0, Sentaku(3).intCRLTMAX)
                   Assert.Equal(1, Sentaku(3).numMAX)
                   seen = Through(Sub() main.menuJSJaddSJ.PerformClick(), Function(f) Type(f, "二"))
                   Assert.Contains("数字以外の文字列が入力された", seen.Last())
                   Assert.Equal(3, gintSJyugyo)

                   ' 国語 of 1-1 and 1-2 (lessons 1 and 2) become one elective.
                   seen = Through(Sub() main.MenuJSJconvertJtoS.PerformClick(),
                                  Function(f)
                                      If TypeOf f Is frmJyuSen Then
                                          Tick(CObj(f).chkSenPrn3, 1, 2)
                                          CObj(f)._comSenPrn3_0.PerformClick()
                                          Return True
                                      End If
                                      Return False
                                  End Function)
                   Assert.Contains("選択授業の末尾に変換されました", seen.Last())
                   Assert.Equal(lessons0.Skip(2), Lessons())
                   Assert.Equal(4, gintSJyugyo)
                   Assert.Equal("青木/国語/1-1/1-1;青木/国語/1-2/1-2", Rows(4))
                   Assert.Equal(4, Sentaku(4).numMAX)

                   ' 選択A's two rows become lessons 6 and 7.
                   Dim pick = Function(boxes As Integer()) Function(f As Form)
                                                                If TypeOf f Is frmSenCheck Then
                                                                    Tick(CObj(f).chkSenPrn3, boxes)
                                                                    CObj(f)._comSenPrn3_0.PerformClick()
                                                                    Return True
                                                                End If
                                                                Return False
                                                            End Function
                   Through(Sub() main.MenuJSJconvertStoJ.PerformClick(), pick({}))
                   Assert.Equal(4, gintSJyugyo)
                   Through(Sub() main.MenuJSJconvertStoJ.PerformClick(), pick({1}))
                   Assert.Equal(3, gintSJyugyo)
                   Assert.Equal("選択2", Trim(Sentaku(1).strName))
                   Assert.Equal(lessons0.Skip(2).Concat({"上田/理科/1-2/理科室/2", "江藤/体育/1-3/1-3/2"}), Lessons())
               End Sub)
    End Sub

    ''' <summary>
    ''' The lesson choice (frmJyuSen, through 通常→選択) with exactly two pages of lessons: its page button
    ''' goes to the second page and then back to the first, with no empty page between.
    ''' </summary>
    <Fact>
    Public Sub LessonChoiceWithTwoFullPagesHasTwoPages()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim lessons0 = gintJyugyo
                   Dim many = Sub(count As Integer)
                                  ReDim Preserve JUGYO(count + 1)
                                  For j = lessons0 + 1 To count + 1
                                      JUGYO(j) = JUGYO(1 + (j - 1) Mod lessons0)
                                  Next
                                  gintJyugyo = count
                              End Sub
                   Dim perPage = 0
                   Dim firstShown As Boolean() = Nothing
                   Dim choose = Function(f As Form)
                                    If TypeOf f Is frmJyuSen Then
                                        Dim d = CType(f, frmJyuSen)
                                        perPage = d.PagePer
                                        If gintJyugyo = 2 * perPage Then
                                            d._comSenPrn3_4.PerformClick()
                                            d._comSenPrn3_4.PerformClick()
                                            firstShown = {d.chkSenPrn3(1).Visible, d.chkSenPrn3(perPage + 1).Visible}
                                        End If
                                        f.DialogResult = DialogResult.Cancel
                                        f.Close()
                                        Return True
                                    End If
                                    Return False
                                End Function
                   many(400)
                   Through(Sub() mdi2020.Instance.MenuJSJconvertJtoS.PerformClick(), choose)
                   Assert.True(perPage > 0 AndAlso 2 * perPage < 400)
                   many(2 * perPage)
                   Through(Sub() mdi2020.Instance.MenuJSJconvertJtoS.PerformClick(), choose)
                   Assert.Equal({True, False}, firstShown)
               End Sub)
    End Sub

    ''' <summary>
    ''' 授業ＩＤ設定: a letter count outside 1 to 9, however large, gets the range message.
    ''' </summary>
    <Fact>
    Public Sub IdLetterCountOutOfRangeGetsTheRangeMessage()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Dim failure As Exception = Nothing
                   Dim seen = Through(Sub() frmJyugyo.Instance.Command11.PerformClick(),
                                      Function(f)
                                          If TypeOf f Is frmJID Then
                                              Dim id = CType(f, frmJID)
                                              ' A typed count is checked as the box's text changes.
                                              Try
                                                  id._TextLetter_0.Text = "99999"
                                              Catch ex As Exception
                                                  failure = ex
                                              End Try
                                              id._TextLetter_0.Text = "3"
                                              id._comSenPrn3_1.PerformClick()
                                              Return True
                                          End If
                                          Return False
                                      End Function)
                   Assert.Null(failure)
                   Assert.Contains(seen, Function(m) m.Contains("文字数は１～９の範囲で指定してください"))
                   frmJyugyo.Instance.Close()
               End Sub)
    End Sub
End Class

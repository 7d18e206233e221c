Option Strict Off
Option Explicit On

''' <summary>
''' The class, room, subject and teacher lists (設定と表示), their popups and detail windows, the
''' lesson check views (授業の確認) and the sort dialogs, on the shared small timetable.
''' </summary>
Public Class ListTests

    ''' <summary>
    ''' Each lesson and elective entry as the names it uses: class, room, subject, teacher ("" for
    ''' none). Renumbering after a list edit must keep these.
    ''' </summary>
    Private Shared Function Uses() As String()
        Dim r As New List(Of String)
        For j = 1 To gintJyugyo
            r.Add(Use(CObj(JUGYO(j)).CRLT(0)))
        Next
        For s = 1 To gintSJyugyo
            For k = 1 To Sentaku(s).intCRLTMAX
                r.Add(Trim(Sentaku(s).strName) & ": " & Use(CObj(Sentaku(s)).CRLT(k)))
            Next
        Next
        Return r.ToArray()
    End Function

    Private Shared Function Use(ByVal c As Object) As String
        Return String.Join(" ", Named(Class_Renamed, gintClass, c.intC), Named(Room, gintRoom, c.intR),
                           Named(Lesson, gintLesson, c.intL), Named(Teach, gintTeach, c.intT))
    End Function

    Private Shared Function Named(Of T)(ByVal table As T(), ByVal count As Integer, ByVal i As Integer) As String
        If i < 1 Or i > count Then Return ""
        Return Trim(CallByName(table(i), "strName", CallType.Get))
    End Function

    Private Shared Function Names(Of T)(ByVal table As T(), ByVal count As Integer) As String
        Return String.Join(",", Enumerable.Range(1, count).Select(Function(i) Named(table, count, i)))
    End Function

    ''' <summary>A user's right click on a tile (its list sets the popup's target and shows it).</summary>
    Private Shared Sub RightClick(ByVal tile As PictureBox)
        CallPrivate(tile, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        For Each popup In {mdi2020.Instance.popupClass, mdi2020.Instance.popupRoom, mdi2020.Instance.popupLesson, mdi2020.Instance.popupTeach, mdi2020.Instance.popupClassJ}
            popup.Close()
        Next
    End Sub

    Private Shared Function Open(Of F As Form)() As F()
        Return mdi2020.Instance.MdiChildren.OfType(Of F)().ToArray()
    End Function

    ''' <summary>Commits a name box of a detail window, as leaving it does.</summary>
    Private Shared Sub Type(ByVal window As Form, ByVal box As TextBox, ByVal text As String, Optional ByVal leave As String = "txtName_Leave")
        box.Text = text
        CallPrivate(window, leave, box, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 設定と表示's クラス/教室/科目/先生 open their lists with a tile for each entry, one beside the
    ''' other, and put every entry of that kind in setting mode (units digit of iLock 0).
    ''' </summary>
    <Fact>
    Public Sub ListsOpenFromTheMenusInSettingMode()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Class_Renamed(1).iLock = 11
                   Teach(2).iLock = 1
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuClass.PerformClick()
                                      mdi2020.Instance.menuRoom.PerformClick()
                                      mdi2020.Instance.menuLesson.PerformClick()
                                      mdi2020.Instance.menuTeach.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Assert.Equal(10, Class_Renamed(1).iLock)
                   Assert.Equal(0, Teach(2).iLock)
                   Dim lists As Form() = {frmClassA.Instance, frmRoomA.Instance, frmLessonA.Instance, frmTeachA.Instance}
                   Assert.Equal({"クラス：　3クラス", "教室(施設)：　4教室", "科目：　4科目", "先生：　4人"}, lists.Select(Function(f) f.Text))
                   For Each list In lists
                       Assert.True(list.Visible)
                       list.Width = 1000
                       Timetable.Settle()
                       Dim tiles As PictureBox() = CObj(list).Picture1
                       Dim shown = tiles.Skip(1).Where(Function(p) p.Visible).ToArray()
                       Assert.Equal(tiles.Length - 1, shown.Length)
                       ' Side by side: each tile in its own column of the first row.
                       Assert.Equal(shown.Length, shown.Select(Function(p) p.Left).Distinct().Count())
                       Assert.Single(shown.Select(Function(p) p.Top).Distinct())
                   Next
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The class tiles' popup: 新規挿入 puts a class 新規 before the clicked one, its 詳細 window
    ''' renames it (an empty name is not taken), コピー and 貼り付け over it give 1-1(複写), 切り取り and
    ''' 挿入 move a class, 削除 removes one; the lessons keep their classes through the renumbering
    ''' (1-1's stay on 1-1, not on its copy), and lose a deleted one.
    ''' </summary>
    <Fact>
    Public Sub ClassPopupInsertsRenamesMovesAndDeletes()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim before = Uses()
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuClass.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim list = frmClassA.Instance

                   RightClick(list.Picture1(2))
                   mdi2020.Instance.popCINS.PerformClick()
                   Assert.Equal("1-1,新規,1-2,1-3", Names(Class_Renamed, gintClass))
                   Assert.Equal(before, Uses())

                   RightClick(list.Picture1(2))
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.popCOPEN.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim detail = Open(Of frmClassS)().Single()
                   Assert.Equal("2", detail.lblClass.Text)
                   Assert.Equal("新規", detail._txtName_0.Text)
                   Type(detail, detail._txtName_0, "1-4")
                   Assert.Equal("1-4", Class_Renamed(2).strName)
                   Assert.Equal("1-4", Class_Renamed(2).strName1)
                   Assert.StartsWith("クラスの詳細（1-4 ", detail.Text)
                   Type(detail, detail._txtName_0, "")
                   Assert.Equal("1-4", Class_Renamed(2).strName)

                   RightClick(list.Picture1(1))
                   mdi2020.Instance.popCCOPY.PerformClick()
                   RightClick(list.Picture1(2))
                   mdi2020.Instance.popCPASTE.PerformClick()
                   Assert.Equal("1-1,1-1(複写),1-2,1-3", Names(Class_Renamed, gintClass))
                   Assert.Equal(before, Uses())

                   RightClick(list.Picture1(1))
                   mdi2020.Instance.popCCUT.PerformClick()
                   Assert.Equal("1-1(複写),1-2,1-3", Names(Class_Renamed, gintClass))
                   Assert.True(mdi2020.Instance.popCPASTE.Enabled)
                   RightClick(list.Picture1(3))
                   mdi2020.Instance.popCINS.PerformClick()
                   Assert.Equal("1-1(複写),1-2,1-1,1-3", Names(Class_Renamed, gintClass))
                   Assert.Equal(before, Uses())

                   RightClick(list.Picture1(1))
                   mdi2020.Instance.popCDEL.PerformClick()
                   Assert.Equal("1-2,1-1,1-3", Names(Class_Renamed, gintClass))
                   Assert.Equal(before, Uses())
                   Assert.Equal("クラス：　3クラス", list.Text)
                   RightClick(list.Picture1(3))
                   mdi2020.Instance.popCDEL.PerformClick()
                   Assert.Equal("1-2,1-1", Names(Class_Renamed, gintClass))
                   Assert.Equal(before.Select(Function(u) Text.RegularExpressions.Regex.Replace(u, "^(選択A: )?1-3 ", "$1 ")), Uses())
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 削除 of the first class keeps a teacher's homeroom on its class: 江藤's 1-3, the last class,
    ''' becomes class 2.
    ''' </summary>
    <Fact>
    Public Sub DeletingAClassKeepsTheHomeroomOfTheLastClass()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim eto = Timetable.Index(Teach, gintTeach, "江藤")
                   Teach(eto).intRoom = Timetable.Index(Class_Renamed, gintClass, "1-3")
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuClass.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   RightClick(frmClassA.Instance.Picture1(1))
                   mdi2020.Instance.popCDEL.PerformClick()
                   Assert.Equal("1-2,1-3", Names(Class_Renamed, gintClass))
                   Assert.Equal(2, Teach(eto).intRoom)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The room, subject and teacher popups: a copied room 挿入 as a second room (複写) without
    ''' lessons, a cut subject 挿入 elsewhere and a copied one as (複写), a teacher 削除 (its lessons
    ''' lose their teacher), a new teacher 挿入 and a copied one 貼り付け over it as (複写); the lessons
    ''' keep the rest through each renumbering.
    ''' </summary>
    <Fact>
    Public Sub RoomSubjectAndTeacherPopupsRenumberTheLessons()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim before = Uses()
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuRoom.PerformClick()
                                      mdi2020.Instance.menuLesson.PerformClick()
                                      mdi2020.Instance.menuTeach.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim science = Timetable.Index(Lesson, gintLesson, "理科")

                   RightClick(frmRoomA.Instance.Picture1(4))
                   mdi2020.Instance.popRCOPY.PerformClick()
                   Assert.True(mdi2020.Instance.popRPASTE.Enabled)
                   RightClick(frmRoomA.Instance.Picture1(1))
                   mdi2020.Instance.popRINS.PerformClick()
                   Assert.Equal("理科室(複写),1-1,1-2,1-3,理科室", Names(Room, gintRoom))
                   Assert.Equal(before, Uses())
                   Assert.Equal(5, Lesson(science).intRoom)
                   RightClick(frmRoomA.Instance.Picture1(1))
                   mdi2020.Instance.popRDEL.PerformClick()
                   Assert.Equal("1-1,1-2,1-3,理科室", Names(Room, gintRoom))
                   Assert.Equal(before, Uses())
                   Assert.Equal(4, Lesson(science).intRoom)

                   RightClick(frmLessonA.Instance.Picture1(1))
                   mdi2020.Instance.popLCUT.PerformClick()
                   Assert.Equal("数学,理科,体育", Names(Lesson, gintLesson))
                   RightClick(frmLessonA.Instance.Picture1(3))
                   mdi2020.Instance.popLINS.PerformClick()
                   Assert.Equal("数学,理科,国語,体育", Names(Lesson, gintLesson))
                   Assert.Equal(before, Uses())
                   RightClick(frmLessonA.Instance.Picture1(3))
                   mdi2020.Instance.popLCOPY.PerformClick()
                   RightClick(frmLessonA.Instance.Picture1(1))
                   mdi2020.Instance.popLINS.PerformClick()
                   Assert.Equal("国語(複写),数学,理科,国語,体育", Names(Lesson, gintLesson))
                   Assert.Equal(before, Uses())

                   RightClick(frmTeachA.Instance.Picture1(4))
                   mdi2020.Instance.popTDEL.PerformClick()
                   Assert.Equal("青木,井上,上田", Names(Teach, gintTeach))
                   Dim noEto = before.Select(Function(u) If(u.EndsWith(" 江藤"), u.Substring(0, u.Length - 2), u)).ToArray()
                   Assert.Equal(noEto, Uses())
                   RightClick(frmTeachA.Instance.Picture1(1))
                   mdi2020.Instance.popTINS.PerformClick()
                   Assert.Equal("新規,青木,井上,上田", Names(Teach, gintTeach))
                   Assert.Equal(noEto, Uses())
                   RightClick(frmTeachA.Instance.Picture1(4))
                   mdi2020.Instance.popTCOPY.PerformClick()
                   RightClick(frmTeachA.Instance.Picture1(1))
                   mdi2020.Instance.popTPASTE.PerformClick()
                   Assert.Equal("上田(複写),青木,井上,上田", Names(Teach, gintTeach))
                   Assert.Equal(noEto, Uses())
                   Assert.Equal("先生：　4人", frmTeachA.Instance.Text)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 詳細 opens the detail window of the clicked room, subject or teacher, and its edits land in the
    ''' tables (a room's capacity below 1 becomes 1); the teacher's 一手戻し / 一手戻しUndo (after 手直しへ,
    ''' at the window's first size) take his new name back and give it again; popupClassJ's クラス…先生 items open the same
    ''' windows through frmShows and bring forward the one already open; 次へ steps on, wrapping. A
    ''' class window's 手直しへ view draws a period with two lessons (1-3's 数学 and 体育) and leaves
    ''' its font as it was.
    ''' </summary>
    <Fact>
    Public Sub DetailWindowsOpenForTheirEntryAndTakeItsEdits()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuRoom.PerformClick()
                                      mdi2020.Instance.menuLesson.PerformClick()
                                      mdi2020.Instance.menuTeach.PerformClick()
                                      Timetable.Settle()
                                      RightClick(frmRoomA.Instance.Picture1(4))
                                      mdi2020.Instance.popROPEN.PerformClick()
                                      RightClick(frmLessonA.Instance.Picture1(2))
                                      mdi2020.Instance.popLOPEN.PerformClick()
                                      RightClick(frmTeachA.Instance.Picture1(2))
                                      mdi2020.Instance.popTOPEN.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim roomWin = Open(Of frmRoomS)().Single()
                   Assert.Equal("4", roomWin.lblRoom.Text)
                   Assert.StartsWith("教室の詳細（理科室 ", roomWin.Text)
                   Type(roomWin, roomWin.TextLEN, "２", "TextLEN_Leave")
                   Assert.Equal(2, Room(4).intLEN)
                   Type(roomWin, roomWin.TextLEN, "0", "TextLEN_Leave")
                   Assert.Equal(1, Room(4).intLEN)
                   Assert.Equal("1", roomWin.TextLEN.Text)

                   Dim subject = Open(Of frmLessonS)().Single()
                   Assert.Equal("2", subject.lblLesson.Text)
                   Assert.Equal("数学", subject._txtName_0.Text)
                   subject.Combo1.SelectedIndex = 4
                   Assert.Equal(4, Lesson(2).intRoom)

                   Dim teacher = Open(Of frmTeachS)().Single()
                   Assert.Equal("2", teacher.LblTeach.Text)
                   Type(teacher, teacher._txtName_0, "井上一")
                   Assert.Equal("井上一", Teach(2).strName)
                   teacher.Command2.PerformClick()
                   teacher.Command6.PerformClick()
                   Assert.Equal("井上", Teach(2).strName)
                   teacher.Command8.PerformClick()
                   Assert.Equal("井上一", Teach(2).strName)

                   Timetable.Place(5, 1, 1)   ' 数学 1-3: 月 1
                   Timetable.Place(7, 1, 1)   ' 体育 1-3: 月 1 too
                   UI.AnsweringOK(Sub()
                                      gintCNO = 3
                                      mdi2020.Instance._menuClassJM_1.PerformClick()
                                      gintCNO = 3
                                      mdi2020.Instance._menuClassJM_1.PerformClick()
                                      gintTNO = 2
                                      mdi2020.Instance._menuClassJM_4.PerformClick()
                                      gintRNO = 1
                                      mdi2020.Instance._menuClassJM_2.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Assert.True(frmClassA.Instance.Visible)
                   Assert.Equal({"3"}, Open(Of frmClassS)().Select(Function(f) f.lblClass.Text))
                   Dim classWin = Open(Of frmClassS)().Single()
                   Assert.Equal(2, CInt(InClass2020(3).DDHH(1)(1).intNum(0)))
                   classWin.Command2.PerformClick()
                   Dim fonSZ = CSng(GetType(frmClassS).GetField("fonSZ", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(classWin))
                   Assert.Equal(fonSZ * GSngSysFntHRatio, classWin.Picture1.Font.SizeInPoints, 3)
                   Assert.Equal({teacher}, Open(Of frmTeachS)())
                   Assert.Equal({"1", "4"}, Open(Of frmRoomS)().Select(Function(f) f.lblRoom.Text).OrderBy(Function(t) t))

                   subject.Command4.PerformClick()
                   Assert.Equal("3", subject.lblLesson.Text)
                   Assert.Equal("理科", subject._txtName_0.Text)
                   roomWin.Command4.PerformClick()
                   Timetable.Settle()
                   Assert.True(roomWin.IsDisposed)
                   Assert.Equal({"1"}, Open(Of frmRoomS)().Select(Function(f) f.lblRoom.Text))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 検索 of the teacher list and of 先生別の授業 opens a detail window for each teacher whose name
    ''' holds the text typed: "上" finds 井上 and 上田.
    ''' </summary>
    <Fact>
    Public Sub TeacherSearchOpensADetailWindowForEachMatch()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuTeach.PerformClick()
                                      mdi2020.Instance.menuTJyugyo.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim search = Sub(button As Button)
                                    UI.Answering(Sub()
                                                     button.PerformClick()
                                                     Timetable.Settle()
                                                 End Sub,
                                                 Function(f)
                                                     Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                                                     If box IsNot Nothing Then box.Text = "上"
                                                     If f.AcceptButton Is Nothing Then Return DialogResult.OK
                                                     f.BeginInvoke(Sub() f.AcceptButton.PerformClick())
                                                     Return DialogResult.None
                                                 End Function)
                                End Sub
                   search(frmTeachA.Instance.Command6)
                   Assert.Equal({"2", "3"}, Open(Of frmTeachS)().Select(Function(f) f.LblTeach.Text).OrderBy(Function(t) t))
                   search(frmTeachJA.Instance.Command6)
                   Assert.Equal({"2", "3"}, Open(Of frmTeachJS)().Select(Function(f) f.LblTeach.Text).OrderBy(Function(t) t))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 授業の確認: the per-class, room, subject and teacher views show a tile for each entry, marked
    ''' when a class, room or teacher has more lessons than periods (1-1, its room and 井上 after a
    ''' 24-a-week 数学 is added to 1-1) or, for a class, fewer; the all-class view a row of hours per
    ''' class (Enter on one opens that class), and popupClassJ's 詳細 the lessons of the one clicked
    ''' (Enter on one goes to that lesson).
    ''' </summary>
    <Fact>
    Public Sub LessonCheckViewsListEachEntrysLessonsAndMarkOverloads()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Timetable.AddLessons("井上", "数学", 24, {"1-1"})
                   Timetable.CloseAll()
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuCJyugyo.PerformClick()
                                      mdi2020.Instance.menuRJyugyo.PerformClick()
                                      mdi2020.Instance.menuLJyugyo.PerformClick()
                                      mdi2020.Instance.menuTJyugyo.PerformClick()
                                      mdi2020.Instance.menuCJyugyoA.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim views As Form() = {frmClassJA.Instance, frmRoomJA.Instance, frmLessonJA.Instance, frmTeachJA.Instance}
                   Assert.Equal({"クラス別の授業", "教室（施設）別の授業", "科目別の授業", "先生別の授業"}, views.Select(Function(f) f.Text))
                   Assert.Equal({3, 4, 4, 4}, views.Select(Function(f) CType(CObj(f).Picture1, PictureBox()).Skip(1).Count(Function(p) p.Visible)))

                   Dim all = frmClassJSA.Instance.grdJyu
                   Dim row = Function(name As String) Enumerable.Range(0, all.RowCount).Single(Function(r) Trim(CStr(all(0, r).Value)) = name)
                   Assert.Equal({"34", "4", "28", "2"}, Enumerable.Range(1, 4).Select(Function(c) Trim(CStr(all(c, row("1-1")).Value))))
                   Assert.Equal({"8", "4 (2 +  選択A)"}, {1, 5}.Select(Function(c) Trim(CStr(all(c, row("1-3")).Value))))
                   ' Enter on 1-1's row opens 1-1, though the grid moves on to 1-2 as the key goes down.
                   all.CurrentCell = all(0, row("1-1"))
                   CallPrivate(all, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                   CallPrivate(all, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                   Timetable.Settle()
                   Assert.Equal({"クラスの詳細（1-1)"}, Open(Of frmClassJS)().Select(Function(f) f.Text))
                   Open(Of frmClassJS)().Single().Close()

                   ' Tiles 1 and 2: classes and rooms 1-1 and 1-2, teachers 青木 and 井上.
                   Dim tip = Function(f As Object, tile As Integer) CStr(f.ToolTip1.GetToolTip(f.Picture1(tile)))
                   Assert.Contains("多すぎます", tip(frmClassJA.Instance, 1))
                   Assert.Contains("少なく", tip(frmClassJA.Instance, 2))
                   Assert.Contains("多すぎます", tip(frmRoomJA.Instance, 1))
                   Assert.DoesNotContain("多すぎます", tip(frmRoomJA.Instance, 2))
                   Assert.Contains("多すぎます", tip(frmTeachJA.Instance, 2))
                   Assert.DoesNotContain("多すぎます", tip(frmTeachJA.Instance, 1))

                   UI.AnsweringOK(Sub()
                                      RightClick(frmClassJA.Instance.Picture1(1))
                                      mdi2020.Instance._menuClassJM_7.PerformClick()
                                      RightClick(frmRoomJA.Instance.Picture1(4))
                                      mdi2020.Instance._menuClassJM_8.PerformClick()
                                      RightClick(frmLessonJA.Instance.Picture1(2))
                                      mdi2020.Instance._menuClassJM_9.PerformClick()
                                      RightClick(frmTeachJA.Instance.Picture1(2))
                                      mdi2020.Instance._menuClassJM_10.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim rows = Function(grid As DataGridView, col As Integer) Enumerable.Range(1, grid.RowCount - 1).Select(Function(r) CStr(grid(col, r).Value)).ToArray()
                   Dim cls = Open(Of frmClassJS)().Single()
                   Assert.Equal("クラスの詳細（1-1)", cls.Text)
                   Assert.Equal({"国語", "数学", "理科", "数学"}, rows(cls.grdJyu, 3))
                   Assert.Equal({"青木", "井上", "上田", "井上"}, rows(cls.grdJyu, 2))
                   Dim rm = Open(Of frmRoomJS)().Single()
                   Assert.Equal("教室の詳細（理科室)", rm.Text)
                   Assert.Equal({"1-2", "1-1"}, rows(rm.grdJyu, 3))
                   Assert.Equal({"選択A", ""}, rows(rm.grdJyu, 1))
                   Dim subj = Open(Of frmLessonJS)().Single()
                   Assert.Equal("科目の詳細（数学)", subj.Text)
                   Assert.Equal({"1-1", "1-2", "1-3", "1-1"}, rows(subj.grdJyu, 3))
                   Dim tea = Open(Of frmTeachJS)().Single()
                   Assert.Equal("先生の詳細（井上)", tea.Text)
                   Assert.Equal({"1-1", "1-2", "1-3", "1-1"}, rows(tea.grdJyu, 2))
                   Assert.Equal({"4", "4", "4", "24"}, rows(tea.grdJyu, 5))
                   ' Enter on a detail's first row goes to that row's lesson in 授業の設定.
                   For Each grid In {cls.grdJyu, subj.grdJyu}
                       grid.CurrentCell = grid(1, 1)
                       CallPrivate(grid, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                       CallPrivate(grid, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                       Assert.Equal(CInt(grid(6, 1).Value), frmJyugyo.Instance.grdJyu.SelectedCells(0).RowIndex)
                   Next
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 並べ替え of each list: a name clicked with 先頭に/一つ前に/一つ後ろに/末尾に moves there, 終了
    ''' writes the order and the lessons are renumbered to keep their entries; キャンセル writes
    ''' nothing.
    ''' </summary>
    <Fact>
    Public Sub SortDialogsReorderAndTheLessonsFollow()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim before = Uses()
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuClass.PerformClick()
                                      mdi2020.Instance.menuRoom.PerformClick()
                                      mdi2020.Instance.menuLesson.PerformClick()
                                      mdi2020.Instance.menuTeach.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim sort = Sub(list As Form, where As Integer, entry As Integer, finish As Boolean)
                                  UI.Answering(Sub() CObj(list).Command4.PerformClick(),
                                               Function(f)
                                                   f.BeginInvoke(Sub()
                                                                     Dim d As Object = f
                                                                     CallByName(f, "_Option1_" & where, CallType.Get).Checked = True
                                                                     d.chkSenPrn3(entry).CheckState = CheckState.Checked
                                                                     If finish Then d._comSenPrn3_0.PerformClick() Else d._comSenPrn3_1.PerformClick()
                                                                 End Sub)
                                                   Return DialogResult.None
                                               End Function)
                              End Sub
                   sort(frmTeachA.Instance, 0, 4, True)
                   Assert.Equal("江藤,青木,井上,上田", Names(Teach, gintTeach))
                   Assert.Equal({1, 2, 3, 4}, Enumerable.Range(1, 4).Select(Function(i) Teach(i).intNum))
                   Assert.Equal(before, Uses())
                   sort(frmTeachA.Instance, 0, 3, False)
                   Assert.Equal("江藤,青木,井上,上田", Names(Teach, gintTeach))

                   sort(frmRoomA.Instance, 3, 1, True)
                   Assert.Equal("1-2,1-3,理科室,1-1", Names(Room, gintRoom))
                   Assert.Equal(3, Lesson(Timetable.Index(Lesson, gintLesson, "理科")).intRoom)
                   sort(frmClassA.Instance, 2, 1, True)
                   Assert.Equal("1-2,1-1,1-3", Names(Class_Renamed, gintClass))
                   sort(frmLessonA.Instance, 1, 4, True)
                   Assert.Equal("国語,数学,体育,理科", Names(Lesson, gintLesson))
                   Assert.Equal(before, Uses())
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' A subject's detail window: 貼付 before 複写 says so; 全禁制 blocks every period but one with a
    ''' fixed lesson; 複写 there and 貼付 in the next subject copies the periods; 全解除 gives the
    ''' basic ones back, which 一手戻し (in 手直し mode) takes back and 一手戻しUndo gives again;
    ''' 週末曜日と週先頭曜日を連続可 is open only with ２単位の時二日連続で配置しない.
    ''' </summary>
    <Fact>
    Public Sub SubjectDetailCopiesBlocksAndClearsItsPeriods()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 1)
                   Dim japanese = Timetable.Index(Lesson, gintLesson, "国語")
                   Dim maths = Timetable.Index(Lesson, gintLesson, "数学")
                   Dim fixedAt11 = Lesson(japanese).iOPT.iNM(1, 1)
                   UI.AnsweringOK(Sub()
                                      mdi2020.Instance.menuLesson.PerformClick()
                                      Timetable.Settle()
                                      RightClick(frmLessonA.Instance.Picture1(japanese))
                                      mdi2020.Instance.popLOPEN.PerformClick()
                                      Timetable.Settle()
                                  End Sub)
                   Dim detail = Open(Of frmLessonS)().Single()

                   Dim said = UI.AnsweringOK(Sub() detail._Command3_1.PerformClick())
                   Assert.Contains(said, Function(s) s.StartsWith("複写が行われていません"))
                   Assert.Equal(gintKihon.iNM(2, 3), Lesson(japanese).iOPT.iNM(2, 3))

                   detail._Command3_2.PerformClick()
                   Assert.Equal(fixedAt11, Lesson(japanese).iOPT.iNM(1, 1))
                   Assert.True(Enumerable.Range(1, gintDay).All(Function(d) Enumerable.Range(1, gintHour).All(Function(h) (d = 1 And h = 1) OrElse Lesson(japanese).iOPT.iNM(d, h) = 90)))

                   detail._Command3_0.PerformClick()
                   detail.Command4.PerformClick()
                   Assert.Equal(CStr(maths), detail.lblLesson.Text)
                   detail._Command3_1.PerformClick()
                   Assert.Equal(Lesson(japanese).iOPT.iNM, Lesson(maths).iOPT.iNM)
                   detail._Command3_3.PerformClick()
                   Assert.True(Enumerable.Range(1, gintDay).All(Function(d) Enumerable.Range(1, gintHour).All(Function(h) Lesson(maths).iOPT.iNM(d, h) = gintKihon.iNM(d, h))))
                   detail.Command2.PerformClick()
                   detail.Command9.PerformClick()
                   Assert.Equal(Lesson(japanese).iOPT.iNM, Lesson(maths).iOPT.iNM)
                   detail.Command10.PerformClick()
                   Assert.True(Enumerable.Range(1, gintDay).All(Function(d) Enumerable.Range(1, gintHour).All(Function(h) Lesson(maths).iOPT.iNM(d, h) = gintKihon.iNM(d, h))))

                   detail.Check3.CheckState = CheckState.Unchecked
                   Assert.False(detail.Check2DayWKEND.Enabled)
                   detail.Check3.CheckState = CheckState.Checked
                   Assert.True(detail.Check2DayWKEND.Enabled)
                   detail.Check2DayWKEND.CheckState = CheckState.Checked
                   Assert.Equal(1, Lesson(maths).int2DayWKEND)
                   Assert.Equal(1, Lesson(maths).int2DayRun)
                   detail.Check2DayWKEND.CheckState = CheckState.Unchecked
                   Assert.Equal(0, Lesson(maths).int2DayWKEND)
                   Timetable.CloseAll()
               End Sub)
    End Sub
End Class

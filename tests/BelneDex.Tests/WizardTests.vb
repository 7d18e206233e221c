Option Strict Off
Option Explicit On

''' <summary>
''' The set-up wizards (issue 11): the name wizards, the lesson and event wizards, the meeting
''' set-up, the exam timetable, the year rollover, basic settings and renaming, and the data files
''' they read by a fixed name beside the exe.
''' </summary>
Partial Public Class WizardTests

    Private Shared ReadOnly BoxText As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    ''' <summary>
    ''' Runs body, answering the modal windows it opens: a message box ("caption: text" goes to
    ''' the returned list) with the button choose names for its text (Mono's boxes say OK, Yes,
    ''' No, Cancel), its default button when choose gives Nothing; any other dialog (its Name goes
    ''' to the list) is handed to fill, which fills it in and presses its button.
    ''' </summary>
    Private Shared Function Answer(ByVal body As Action, Optional ByVal choose As Func(Of String, String) = Nothing, Optional ByVal fill As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim failure As Exception = Nothing
        UI.Answering(body, Function(f)
                               If BoxText.DeclaringType.IsInstanceOfType(f) Then
                                   Dim text = CStr(BoxText.GetValue(f))
                                   seen.Add(f.Text & ": " & text)
                                   Dim name = If(choose Is Nothing, Nothing, choose(text))
                                   Dim b As IButtonControl = If(name Is Nothing, f.AcceptButton, f.Controls.OfType(Of Button)().First(Function(c) c.Text = name))
                                   f.BeginInvoke(New Action(Sub() b.PerformClick()))
                               ElseIf fill IsNot Nothing Then
                                   seen.Add(f.Name)
                                   ' Posted, so that the boxes the dialog opens are answered too.
                                   f.BeginInvoke(New Action(Sub()
                                                                Try
                                                                    fill(f)
                                                                Catch ex As Exception
                                                                    failure = ex
                                                                    f.Dispose()
                                                                End Try
                                                            End Sub))
                               End If
                               Return DialogResult.None
                           End Function)
        If failure IsNot Nothing Then Throw New Exception("in " & seen.Last() & ": " & failure.Message, failure)
        Return seen
    End Function

    ''' <summary>That one of the messages seen says text.</summary>
    Private Shared Sub Said(ByVal seen As List(Of String), ByVal text As String)
        Assert.True(seen.Any(Function(m) m.Contains(text)), "no message says " & text & ": " & String.Join(" / ", seen))
    End Sub

    ''' <summary>Every message box gets its default button (OK, Yes).</summary>
    Private Shared Function Boxes(ByVal body As Action) As List(Of String)
        Return Answer(body)
    End Function

    ''' <summary>
    ''' A check box ticked or cleared as a click does it: under Mono only a CheckState change
    ''' raises CheckStateChanged, which the program's handlers listen to.
    ''' </summary>
    Private Shared Sub Tick(ByVal box As CheckBox, ByVal checked As Boolean)
        box.CheckState = If(checked, CheckState.Checked, CheckState.Unchecked)
    End Sub

    ''' <summary>A click as the user makes it: the button takes the focus first.</summary>
    Private Shared Sub Click(ByVal b As Button)
        b.FindForm().ActiveControl = b
        b.PerformClick()
    End Sub

    ''' <summary>
    ''' A new timetable through 新規 (frmsinki, 5 days × 6 periods), whose end opens the names
    ''' wizard frmSetteiWZ, returned still open.
    ''' </summary>
    Private Shared Function NewTimetable() As frmSetteiWZ
        ProgramSetup.Start()
        ' The timetable left by an earlier test is not saved.
        Answer(Sub() mdi2020.Instance.menuShinki_Click(Nothing, EventArgs.Empty), Function(text) If(text.Contains("保存しますか"), "No", Nothing))
        Dim s = frmsinki.Instance
        s._Text1_1.Text = "テスト時間割"
        s._Text2_0.Text = "5"
        s._Text2_1.Text = "6"
        Boxes(Sub() s._Command1_0.PerformClick())
        Return frmSetteiWZ.Instance
    End Function

    ''' <summary>
    ''' An empty timetable: 新規 with the names wizard cancelled.
    ''' </summary>
    Private Shared Sub EmptyTimetable()
        Dim w = NewTimetable()
        Click(w._ComMae_0)
    End Sub

    ''' <summary>Lines written as a spreadsheet exports them (the readers' encoding).</summary>
    Private Shared Function TextFile(ByVal name As String, ParamArray lines() As String) As String
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-wizard")
        IO.Directory.CreateDirectory(dir)
        Dim path = IO.Path.Combine(dir, name)
        IO.File.WriteAllText(path, String.Join(vbCrLf, lines) & vbCrLf, New Text.UTF8Encoding(False))
        Return path
    End Function

    ''' <summary>
    ''' The names wizard's first page set to generate grades × classes (１－１ style) with their
    ''' home rooms and the special rooms of 特別教室.dat; then the subject page.
    ''' </summary>
    Private Shared Sub ClassPage(ByVal w As frmSetteiWZ, ByVal grades As Integer, ByVal classes As Integer)
        w.OptClass(0).Checked = True
        w.Text1(0).Text = CStr(grades)
        w.Text1(1).Text = CStr(classes)
        Tick(w._CheckNen_0, True) : Tick(w._CheckNen_1, False)
        Tick(w._CheckCLS_0, True) : Tick(w._CheckCLS_1, False) : Tick(w._CheckCLS_2, False)
        Tick(w._Checkh_0, True) : Tick(w._Checkh_1, False)
        Click(w._ComTUGI_0)
    End Sub

    Private Shared Function Names(ByVal count As Integer, ByVal name As Func(Of Integer, String)) As String()
        Return Enumerable.Range(1, count).Select(name).ToArray()
    End Function

    ''' <summary>
    ''' 新規 → frmsinki → the names wizard (詳細): classes and rooms generated, the special rooms
    ''' and the 中学校 subject set read from their files beside the exe, teachers left for later.
    ''' Next without a subject set checked says so and stays on the page.
    ''' </summary>
    <Fact>
    Public Sub NameWizardGeneratesClassesAndReadsRoomAndSubjectFiles()
        UI.Run(Sub()
                   Dim w = NewTimetable()
                   Assert.True(w.Visible)
                   ClassPage(w, 3, 2)
                   Assert.True(w.FLesson.Visible)
                   w.OptLesson(0).Checked = True
                   For i = 0 To 15 : Tick(w.CheckKamoku(i), False) : Next
                   Dim seen = Boxes(Sub() Click(w._ComTUGI_1))
                   Said(seen, "読み込む科目名セットをクリックして")
                   Assert.True(w.FLesson.Visible)

                   Tick(w.CheckKamoku(1), True)
                   Assert.Equal("中学校", w.CheckKamoku(1).Text)
                   Click(w._ComTUGI_1)
                   w._OptTeach_3.Checked = True
                   seen = Boxes(Sub() Click(w._ComTUGI_2))
                   Assert.False(w.Visible)
                   Said(seen, "授業の簡単設定を行うと")

                   Assert.Equal({"１－１", "１－２", "２－１", "２－２", "３－１", "３－２"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                   Assert.Equal("２年", Trim(Class_Renamed(3).strZoku1))
                   Assert.Equal({"１－１", "１－２", "２－１", "２－２", "３－１", "３－２", "理科室", "音楽室", "美術室", "図工室", "技術室", "家庭科室", "体育館", "図書室", "コンピュータ室"},
                                Names(gintRoom, Function(i) Room(i).strName))
                   Assert.Equal({"国語", "社会", "数学", "理科", "音楽", "美術", "保健体育", "技術", "家庭", "英語", "道徳", "総合", "学活"},
                                Names(gintLesson, Function(i) Lesson(i).strName))
                   Assert.Equal("理科室", Room(Lesson(4).intRoom).strName)
                   Assert.Equal("技術・家庭", Lesson(8).strZoku2)
                   Assert.Equal(0, Lesson(1).intRoom)
                   Assert.Equal(0, gintTeach)
                   Assert.Equal(2, gintModeFLG)
                   Assert.True(mdi2020.Instance.Enabled)
               End Sub)
    End Sub
End Class

Partial Public Class WizardTests
    ''' <summary>
    ''' 名称の簡単設定>エクセル出力から (frmSetteiWZ1a): classes, rooms, subjects and teachers read
    ''' from exported text files, the home-room teachers joined to their classes. A lesson file that
    ''' does not exist is reported and the dialog stays open.
    ''' </summary>
    <Fact>
    Public Sub NameWizardReadsExportedFiles()
        UI.Run(Sub()
                   EmptyTimetable()
                   Dim classes = TextFile("classes.txt", ",1A,,,１年", ",1B,,,１年", ",2A,,,２年")
                   Dim rooms = TextFile("rooms.txt", ",1A教室,,", ",1B教室,,", ",2A教室,,", ",理科室,,,,2")
                   Dim lessons = TextFile("lessons.txt", "国語,国語", "理科,理科,,,,理科室", "数学,数学")
                   Dim teachers = TextFile("teachers.txt", "山田一郎,山田,山,国語,１年,1A", "佐藤花子,佐藤,佐,理科,２年,2A")
                   Dim stayed As Boolean
                   Dim seen = Answer(Sub() mdi2020.Instance.menuKantanE_Click(Nothing, EventArgs.Empty),
                                     Function(text) If(text.Contains("引き続き"), "No", Nothing),
                                     Sub(f)
                                         Dim d = CType(f, frmSetteiWZ1a)
                                         Tick(d.ChkClass, True) : Tick(d.ChkRoom, True) : Tick(d.ChkLesson, True) : Tick(d.ChkTeach, True)
                                         Tick(d.chkRoomOP1, False)
                                         d.TextCSVFile(0).Text = classes
                                         d.TextCSVFile(3).Text = rooms
                                         d.TextCSVFile(1).Text = lessons & ".missing"
                                         d.TextCSVFile(2).Text = teachers
                                         Click(d._ComTUGI_2)
                                         stayed = d.Visible
                                         d.TextCSVFile(1).Text = lessons
                                         Click(d._ComTUGI_2)
                                     End Sub)
                   Said(seen, "存在しないか現在使用できません")
                   Assert.True(stayed)
                   Assert.Equal({"1A", "1B", "2A"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                   Assert.Equal("２年", Class_Renamed(3).strZoku1)
                   Assert.Equal({"1A教室", "1B教室", "2A教室", "理科室"}, Names(gintRoom, Function(i) Room(i).strName))
                   Assert.Equal(2, Room(4).intLEN)
                   Assert.Equal({"国語", "理科", "数学"}, Names(gintLesson, Function(i) Lesson(i).strName))
                   Assert.Equal(4, Lesson(2).intRoom)
                   Assert.Equal({"山田一郎", "佐藤花子"}, Names(gintTeach, Function(i) Teach(i).strName))
                   Assert.Equal("山田一郎", Class_Renamed(1).strZoku3)
                   Assert.Equal(3, Teach(2).intRoom)
                   Said(seen, "引き続き、授業の簡単設定")
                   Assert.True(mdi2020.Instance.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' エクセル出力から closed by its window box and answered キャンセル stays open; closed again it
    ''' asks again, and はい reads the file.
    ''' </summary>
    <Fact>
    Public Sub NameWizardFromFilesClosedAndCancelledAsksAgain()
        UI.Run(Sub()
                   EmptyTimetable()
                   Dim classes = TextFile("classes.txt", ",1A,,,１年", ",1B,,,１年")
                   Dim stayed As Boolean
                   Dim seen = Answer(Sub() mdi2020.Instance.menuKantanE_Click(Nothing, EventArgs.Empty),
                                     Function(text) If(text.Contains("有効にして終了"), If(stayed, "Yes", "Cancel"), Nothing),
                                     Sub(f)
                                         Dim d = CType(f, frmSetteiWZ1a)
                                         Tick(d.ChkClass, True) : Tick(d.ChkRoom, False) : Tick(d.ChkLesson, False) : Tick(d.ChkTeach, False)
                                         d.TextCSVFile(0).Text = classes
                                         d.Close()
                                         stayed = d.Visible
                                         d.Close()
                                     End Sub)
                   Assert.True(stayed)
                   Assert.Equal(2, seen.Where(Function(m) m.Contains("簡単設定の内容を有効にして終了しますか")).Count())
                   Assert.Equal({"1A", "1B"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                   Assert.True(mdi2020.Instance.Enabled)
               End Sub)
    End Sub
End Class

Partial Public Class WizardTests
    ''' <summary>
    ''' 名称の簡単設定>既存時間割から (frmSetteiWZ1b): the names of a timetable file written by the
    ''' program's writer are read into an empty timetable (classes, rooms, subjects with their room,
    ''' teachers). A file that is not a timetable is refused with the loader's message and nothing
    ''' is read.
    ''' </summary>
    <Fact>
    Public Sub NameWizardReadsAnExistingTimetable()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim path = TextFile("small.idex")
                   Assert.Equal(0, Timetable.Save(path))
                   Dim notTimetable = TextFile("not-a-timetable.idex", "これは時間割ではありません")
                   EmptyTimetable()
                   Dim fromFile = Function(file As String, all As Boolean) Answer(
                       Sub() mdi2020.Instance.menuKantanJK_Click(Nothing, EventArgs.Empty),
                       Function(text) If(text.Contains("引き続き"), "No", Nothing),
                       Sub(f)
                           Dim d = CType(f, frmSetteiWZ1b)
                           Tick(d.ChkClass, True) : Tick(d.ChkRoom, all) : Tick(d.ChkLesson, all) : Tick(d.ChkTeach, all)
                           For i = 0 To 3 : d.TextCSVFile(i).Text = file : Next
                           Click(d._ComTUGI_2)
                       End Sub)

                   Dim seen = fromFile(notTimetable, False)
                   Assert.Contains(seen, Function(m) m.StartsWith("エラー: "))
                   Assert.Equal(0, gintClass)

                   seen = fromFile(path, True)
                   Assert.Equal(ClassNames, Names(gintClass, Function(i) Trim(Class_Renamed(i).strName)))
                   Assert.Equal(RoomNames, Names(gintRoom, Function(i) Trim(Room(i).strName)))
                   Assert.Equal(SubjectNames, Names(gintLesson, Function(i) Trim(Lesson(i).strName)))
                   Assert.Equal(TeacherNames, Names(gintTeach, Function(i) Trim(Teach(i).strName)))
                   Assert.Equal(0, gintJyugyo)
                   Said(seen, "引き続き、授業の簡単設定")
               End Sub)
    End Sub

    ''' <summary>
    ''' 既存時間割から closed by its window box and answered キャンセル stays up, the main window
    ''' still waiting on it; closed again it asks again, and はい reads the names.
    ''' </summary>
    <Fact>
    Public Sub NameWizardFromATimetableClosedAndCancelledAsksAgain()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim path = TextFile("small.idex")
                   Assert.Equal(0, Timetable.Save(path))
                   EmptyTimetable()
                   Dim stayed As Boolean
                   Dim seen = Answer(Sub() mdi2020.Instance.menuKantanJK_Click(Nothing, EventArgs.Empty),
                                     Function(text) If(text.Contains("有効にして終了"), If(stayed, "Yes", "Cancel"), If(text.Contains("引き続き"), "No", Nothing)),
                                     Sub(f)
                                         Dim d = CType(f, frmSetteiWZ1b)
                                         Tick(d.ChkClass, True) : Tick(d.ChkRoom, False) : Tick(d.ChkLesson, False) : Tick(d.ChkTeach, False)
                                         d.TextCSVFile(0).Text = path
                                         d.Close()
                                         stayed = d.Visible AndAlso d.Modal
                                         d.Close()
                                     End Sub)
                   Assert.True(stayed)
                   Assert.Equal(2, seen.Where(Function(m) m.Contains("簡単設定の内容を有効にして終了しますか")).Count())
                   Assert.Equal(ClassNames, Names(gintClass, Function(i) Trim(Class_Renamed(i).strName)))
                   Assert.True(mdi2020.Instance.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' 名称の簡単設定>直接入力 (frmTsuika): its automatic part generates classes with their rooms
    ''' and the special rooms of 特別教室.dat, and reads two subject sets (高校普通科, 高校工業科);
    ''' the grids show them, a teacher typed into its grid is applied with 適用. 適用 with an empty
    ''' first row in the class grid says so and changes nothing.
    ''' </summary>
    <Fact>
    Public Sub DirectInputGeneratesReadsSetsAndApplies()
        UI.Run(Sub()
                   EmptyTimetable()
                   Dim direct = frmTsuika.Instance
                   Boxes(Sub()
                             mdi2020.Instance.menuKantanDE.PerformClick()
                             Settle(Function() direct.Complete)
                         End Sub)
                   Tick(direct.CheckAutosetVis, True)
                   direct.setTabs.SelectedTab = direct.TabPage1
                   direct._OptClass_0.Checked = True
                   direct._Text1_0.Text = "2" : direct._Text1_1.Text = "3"
                   Tick(direct._CheckNen_0, True) : Tick(direct._CheckNen_1, False)
                   Tick(direct._CheckCLS_0, False) : Tick(direct._CheckCLS_1, False) : Tick(direct._CheckCLS_2, True)
                   Tick(direct._Checkh_0, False) : Tick(direct._Checkh_1, True)
                   Tick(direct.ChkClsRoomRep, True) : Tick(direct.ChkLoadDefaultRoom, True)
                   Boxes(Sub() direct._ComTUGI_0.PerformClick())
                   Assert.Equal({"1A", "1B", "1C", "2A", "2B", "2C"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                   Assert.Equal(6 + 9, gintRoom)
                   Assert.Equal("コンピュータ室", Room(15).strName)
                   Assert.Equal("2C", direct.DGVclass.Rows(5).Cells(1).Value)
                   Assert.Equal("理科室", direct.DGVroom.Rows(6).Cells(1).Value)

                   direct.setTabs.SelectedTab = direct.TabPage3
                   direct._OptLesson_0.Checked = True
                   ' Next with no subject set ticked says so and leaves the class page's boxes alone.
                   For i = 0 To 15 : Tick(direct.CheckKamoku(i), False) : Next
                   Said(Boxes(Sub() direct._ComTUGI_1.PerformClick()), "読み込む科目名セットをクリックして")
                   Assert.Equal({False, False, True}, {direct._CheckCLS_0.Checked, direct._CheckCLS_1.Checked, direct._CheckCLS_2.Checked})
                   For i = 0 To 15 : Tick(direct.CheckKamoku(i), i = 2 Or i = 4) : Next
                   Boxes(Sub() direct._ComTUGI_1.PerformClick())
                   Dim lessons = Names(gintLesson, Function(i) Lesson(i).strName)
                   Assert.Equal(57 + 12, lessons.Length)
                   Assert.Equal({"現代の国語", "工業技術基礎"}, {lessons(0), lessons(57)})
                   Assert.Equal("数学Ⅰ", lessons(14))
                   Assert.Equal("工業", Lesson(60).strZoku2)
                   Assert.Equal("工業化学", direct.DGVLesson.Rows(68).Cells(1).Value)

                   direct.setTabs.SelectedTab = direct.TabPage4
                   direct.DGVteach.Rows(0).Cells(0).Value = "鈴木"
                   direct.DGVteach.Rows(0).Cells(1).Value = "鈴木"
                   direct.DGVteach.Rows(0).Cells(5).Value = "1B"
                   direct.DGVteach.Rows.Add()
                   direct.DGVteach.Rows(1).Cells(0).Value = "田中"
                   direct.DGVteach.Rows(1).Cells(1).Value = "田中"
                   Dim seen = Boxes(Sub() direct.BtnReplace.PerformClick())
                   Said(seen, "正しく適用されました")
                   Assert.Equal({"鈴木", "田中"}, Names(gintTeach, Function(i) Teach(i).strName))
                   Assert.Equal(2, Teach(1).intRoom)
                   Assert.Equal(6, gintClass)

                   direct.setTabs.SelectedTab = direct.TabPage1
                   direct.DGVclass.Rows(0).Cells(1).Value = ""
                   seen = Boxes(Sub() direct.BtnReplace.PerformClick())
                   Said(seen, "クラスの情報がありません")
                   Assert.Equal("1A", Class_Renamed(1).strName)
                   direct.Complete = True
                   direct.ComClose.PerformClick()
               End Sub)
    End Sub
End Class

Partial Public Class WizardTests
    ''' <summary>Rows of the lesson wizard's list, as typed: subject, teacher, units, group, classes, grade.</summary>
    Private Shared Sub LessonRows(ByVal d As frmSetteiWZ2, ParamArray rows()() As String)
        d.grdJyu.RowCount = rows.Length + 1
        For r = 0 To rows.Length - 1
            Dim subject = Timetable.Index(Lesson, gintLesson, rows(r)(0))
            Dim teacher = Timetable.Index(Teach, gintTeach, rows(r)(1))
            Dim cells = {rows(r)(0), CStr(subject), rows(r)(1), CStr(teacher), rows(r)(2), rows(r)(3), If(rows(r)(3) = "", "0", "1"), rows(r)(4), "", rows(r)(5)}
            For c = 0 To 9 : d.grdJyu(c, r).Value = cells(c) : Next
        Next
    End Sub

    ''' <summary>
    ''' The names wizard with teachers from a text file goes on into the lesson wizard
    ''' (frmSetteiWZ2): one row gives an ordinary lesson per class of its list, the rows of a group
    ''' one elective for the classes taught together. 登録 with an empty list says so. A second run
    ''' (授業の簡単設定) first asks, in frmSetteiWZ2a, whether to keep the registered lessons; kept,
    ''' a 2-period block is added.
    ''' </summary>
    <Fact>
    Public Sub LessonWizardRegistersLessonsAndElectives()
        UI.Run(Sub()
                   Dim teachers = TextFile("teachers-jhs.txt", "山田,山田,山", "佐藤,佐藤,佐", "鈴木,鈴木,鈴")
                   Dim w = NewTimetable()
                   ClassPage(w, 2, 2)
                   w.OptLesson(0).Checked = True
                   For i = 0 To 15 : Tick(w.CheckKamoku(i), i = 1) : Next
                   Click(w._ComTUGI_1)
                   w._OptTeach_2.Checked = True
                   w.TextCSVFile(2).Text = teachers
                   Dim emptyStays As Boolean
                   Dim seen = Answer(Sub() Click(w._ComTUGI_2),
                                     Function(text) If(text.Contains("引き続き"), "Yes", Nothing),
                                     Sub(f)
                                         Dim d = CType(f, frmSetteiWZ2)
                                         d.ComToroku.PerformClick()
                                         emptyStays = d.Visible
                                         LessonRows(d, {"国語", "山田", "3", "", "1,2", "１年"},
                                                       {"社会", "佐藤", "2", "選択A", "1-2", "２年"},
                                                       {"数学", "鈴木", "2", "選択A", "1-2", "２年"})
                                         d.ComToroku.PerformClick()
                                     End Sub)
                   Said(seen, "登録できる授業がありません")
                   Assert.True(emptyStays)
                   Assert.Equal({"山田", "佐藤", "鈴木"}, Names(gintTeach, Function(i) Teach(i).strName))
                   Assert.Equal(2, gintJyugyo)
                   Assert.Equal({1, 2}, {JUGYO(1).CRLT(0).intC, JUGYO(2).CRLT(0).intC})
                   Assert.Equal({1, 1, 3}, {JUGYO(2).CRLT(0).intL, JUGYO(2).CRLT(0).intT, JUGYO(2).numMAX})
                   Assert.Equal(2, JUGYO(2).CRLT(0).intR)
                   Assert.Equal(1, gintSJyugyo)
                   Assert.Equal("選択A", Sentaku(1).strName)
                   Assert.Equal(2, Sentaku(1).numMAX)
                   Assert.Equal({"3 2 2", "4 2 2", "3 3 3", "4 3 3"},
                                Enumerable.Range(1, Sentaku(1).intCRLTMAX).Select(Function(m) Sentaku(1).CRLT(m).intC & " " & Sentaku(1).CRLT(m).intL & " " & Sentaku(1).CRLT(m).intT).ToArray())
                   Assert.True(mdi2020.Instance.Enabled)

                   Dim asked As Boolean
                   Answer(Sub() mdi2020.Instance.menuKantanJ_Click(Nothing, EventArgs.Empty), Nothing,
                          Sub(f)
                              If TypeOf f Is frmSetteiWZ2a Then
                                  asked = True
                                  CType(f, frmSetteiWZ2a)._OptTouroku_0.Checked = True
                                  CType(f, frmSetteiWZ2a).ComTUGI.PerformClick()
                              Else
                                  LessonRows(CType(f, frmSetteiWZ2), {"理科", "鈴木", "2②", "", "2", "１年"})
                                  CType(f, frmSetteiWZ2).ComToroku.PerformClick()
                              End If
                          End Sub)
                   Assert.True(asked)
                   Assert.Equal(3, gintJyugyo)
                   Assert.Equal(1, gintSJyugyo)
                   Assert.Equal({2, 4, 3}, {JUGYO(3).CRLT(0).intC, JUGYO(3).CRLT(0).intL, JUGYO(3).CRLT(0).intT})
                   Assert.Equal("理科室", Room(JUGYO(3).CRLT(0).intR).strName)
                   Assert.Equal({11, 13}, {JUGYO(3).intHOPT(1), JUGYO(3).intHOPT(2)})
               End Sub)
    End Sub

    ''' <summary>
    ''' The lesson wizard's 追加 (teacher, subject and class choice): two teachers share one subject
    ''' over four classes, and the shares asked for are given one a class, more than there are
    ''' teachers. The class choice closes and the wizard gets a row for each teacher, the first
    ''' teacher with the first class.
    ''' </summary>
    <Fact>
    Public Sub LessonWizardAddTakesMoreSharesThanTeachers()
        UI.Run(Sub()
                   Dim teachers = TextFile("teachers-graded.txt", "山田,山田,山", "佐藤,佐藤,佐")
                   Dim w = NewTimetable()
                   ClassPage(w, 1, 4)
                   w.OptLesson(0).Checked = True
                   For i = 0 To 15 : Tick(w.CheckKamoku(i), i = 1) : Next
                   Click(w._ComTUGI_1)
                   w._OptTeach_2.Checked = True
                   w.TextCSVFile(2).Text = teachers
                   Dim rows As String() = Nothing
                   Dim pick = Sub(d As Form, names As String())
                                  Dim boxes As CheckBox() = CObj(d).chkSenPrn1
                                  For Each box In boxes.Skip(1)
                                      Tick(box, names.Contains(box.Text))
                                  Next
                                  CObj(d)._comSenPrn1_0.PerformClick()
                              End Sub
                   Answer(Sub() Click(w._ComTUGI_2),
                          Function(text)
                              ' An exception in the dialogs makes the program offer to save and start
                              ' over (behind the trial check, which ends it).
                              If text.Contains("保存しますか") Then Return "No"
                              Return If(text.Contains("引き続き"), "Yes", Nothing)
                          End Function,
                          Sub(f)
                              If TypeOf f Is frmSetteiWZ2 Then
                                  Dim d = CType(f, frmSetteiWZ2)
                                  d.ComAdd.PerformClick()
                                  rows = Enumerable.Range(0, d.grdJyu.RowCount - 1).Select(Function(r) String.Join("/", {2, 0, 7}.Select(Function(col) Convert.ToString(d.grdJyu(col, r).Value)))).ToArray()
                                  f.Close()
                              ElseIf TypeOf f Is frmKTeachSEL Then
                                  pick(f, {"山田", "佐藤"})
                              ElseIf TypeOf f Is frmKLessonSEL Then
                                  pick(f, {"国語"})
                              ElseIf TypeOf f Is frmKClassSEL Then
                                  pick(f, {"１－１", "１－２", "１－３", "１－４"})
                              Else
                                  Dim box = f.Controls.OfType(Of TextBox)().First()
                                  box.Text = If(String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)).Contains("分担"), "1,1,1,1", "3")
                                  f.AcceptButton.PerformClick()
                              End If
                          End Sub)
                   Dim cls = Function(name As String) CStr(Timetable.Index(Class_Renamed, gintClass, name))
                   Assert.Equal({"山田/国語/" & cls("１－１"), "佐藤/国語/" & cls("１－２")}, rows)
               End Sub)
    End Sub
End Class

Partial Public Class WizardTests
    ''' <summary>
    ''' In one of the elective choice dialogs (a check box per teacher, subject, room or class):
    ''' tick the names, then 完了.
    ''' </summary>
    Private Shared Sub Choose(Of T)(ByVal d As Form, ByVal table As T(), ByVal count As Integer, ParamArray names() As String)
        Dim dialog As Object = d
        Dim boxes As CheckBox() = dialog.chkSenPrn3
        For Each n In names
            boxes(Timetable.Index(table, count, n)).CheckState = CheckState.Checked
        Next
        dialog._comSenPrn1_0.PerformClick()
    End Sub

    ''' <summary>
    ''' 行事の簡単設定 (frmSetteiWZ3): periods clicked once are the event, twice a lesson cut. The
    ''' event becomes an elective of type 行事 (a new subject of its name) for the chosen teacher and
    ''' classes, its periods fixed (a run of periods on one day chained 41–43); a lesson placed
    ''' there for those classes is taken off; the cut period is closed for the classes (0) and
    ''' the teacher (90). Registering with no period clicked says so.
    ''' </summary>
    <Fact>
    Public Sub EventWizardRegistersAnEventAndCutsLessons()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(1, 2, 3)
                   Assert.Equal({2, 3}, {JUGYO(1).intDnum(1), JUGYO(1).intHnum(1)})
                   Dim seen = Answer(Sub() mdi2020.Instance.menuKantanG.PerformClick(), Nothing,
                          Sub(f)
                              If TypeOf f Is frmSetteiWZ3 Then
                                  Dim d = CType(f, frmSetteiWZ3)
                                  d.Text1.Text = "体育祭"
                                  d.Command4.PerformClick()
                                  Dim w = d.Picture1.ClientRectangle.Width / gintDay, h = d.Picture1.ClientRectangle.Height / gintHour
                                  For Each cell In New Integer()() {New Integer() {2, 3}, New Integer() {2, 4}, New Integer() {4, 1}, New Integer() {5, 6}, New Integer() {5, 6}}
                                      CallPrivate(d.Picture1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt((cell(0) - 0.5) * w), CInt((cell(1) - 0.5) * h), 0))
                                  Next
                                  d.Command4.PerformClick()
                              ElseIf TypeOf f Is frmSName Then
                                  CType(f, frmSName)._Command1_1.PerformClick()
                              ElseIf TypeOf f Is frmSTeachSEL Then
                                  Choose(f, Teach, gintTeach, "青木")
                              Else
                                  Choose(f, Class_Renamed, gintClass, "1-1", "1-2")
                              End If
                          End Sub)
                   Said(seen, "行事の時間をクリックして設定してください")
                   Assert.Equal({"frmSetteiWZ3", "frmSName", "frmSTeachSEL", "frmSClassSEL"}, seen.Where(Function(m) m.StartsWith("frm")).ToArray())
                   Assert.Equal(2, gintSJyugyo)
                   Dim ev = Sentaku(2)
                   Assert.Equal({"体育祭", "行事"}, {ev.strName, ev.JName(0)})
                   Assert.Equal("体育祭", Lesson(ev.CRLT(1).intL).strName)
                   Assert.Equal({"1 1", "2 1"}, Enumerable.Range(1, ev.intCRLTMAX).Select(Function(m) ev.CRLT(m).intC & " " & ev.CRLT(m).intT).ToArray())
                   Assert.Equal({"2 3 41", "2 4 43", "4 1 40"}, Enumerable.Range(1, ev.numMAX).Select(Function(m) ev.intDnum(m) & " " & ev.intHnum(m) & " " & ev.intHOPT(m)).ToArray())
                   Assert.Equal({0, 0}, {JUGYO(1).intDnum(1), JUGYO(1).intHnum(1)})
                   Assert.Equal({0, 0, 1}, {Class_Renamed(1).iOPT.iNM(5, 6), Class_Renamed(2).iOPT.iNM(5, 6), Class_Renamed(3).iOPT.iNM(5, 6)})
                   Assert.Equal({90, 1}, {Teach(1).iOPT.iNM(5, 6), Teach(2).iOPT.iNM(5, 6)})
               End Sub)
    End Sub

    ''' <summary>
    ''' 会議の簡単設定: a meeting is an elective of type 会議 for the chosen teachers, held in a
    ''' 会議 class and a 会議室 room that the dialogs add (with a 会議 subject). Cancel in its first
    ''' dialog (frmSName) undoes the new entry.
    ''' </summary>
    <Fact>
    Public Sub MeetingSetUpAddsAMeetingForTheTeachers()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Answer(Sub() mdi2020.Instance.menuKantanK_Click(Nothing, EventArgs.Empty), Nothing, Sub(f) CType(f, frmSName)._Command1_0.PerformClick())
                   Assert.Equal(1, gintSJyugyo)
                   Assert.Equal(4, gintLesson)

                   Dim seen = Answer(Sub() mdi2020.Instance.menuKantanK_Click(Nothing, EventArgs.Empty), Nothing,
                          Sub(f)
                              If TypeOf f Is frmSName Then
                                  CType(f, frmSName)._Command1_1.PerformClick()
                              ElseIf TypeOf f Is frmSTeachSEL Then
                                  Choose(f, Teach, gintTeach, "青木", "井上")
                              Else
                                  Choose(f, Teach, 0)
                              End If
                          End Sub)
                   Said(seen, "会議を登録しました")
                   Assert.Equal(2, gintSJyugyo)
                   Dim meeting = Sentaku(2)
                   Assert.Equal({"会議", "会議"}, {meeting.strName, meeting.JName(0)})
                   Assert.Equal(1, meeting.numMAX)
                   Assert.Equal({"会議", "会議室", "会議"}, {Class_Renamed(gintClass).strName, Room(gintRoom).strName, Lesson(gintLesson).strName})
                   Assert.Equal({gintClass & " " & gintRoom & " " & gintLesson & " 1", gintClass & " " & gintRoom & " " & gintLesson & " 2"},
                                Enumerable.Range(1, meeting.intCRLTMAX).Select(Function(m) meeting.CRLT(m).intC & " " & meeting.CRLT(m).intR & " " & meeting.CRLT(m).intL & " " & meeting.CRLT(m).intT).ToArray())
               End Sub)
    End Sub
End Class

Partial Public Class WizardTests
    ''' <summary>
    ''' A new timetable through the names wizard: grades × classes generated (１－１ style), the
    ''' 中学校 subjects, teachers read from a text file (name, short names, subject, grade,
    ''' homeroom class); then, when rows are given, the lesson wizard registers them.
    ''' </summary>
    Private Shared Sub GradedTimetable(ByVal grades As Integer, ByVal classes As Integer, ByVal teachers As String(), ParamArray lessons()() As String)
        Dim file = TextFile("teachers-graded.txt", teachers)
        Dim w = NewTimetable()
        ClassPage(w, grades, classes)
        w.OptLesson(0).Checked = True
        For i = 0 To 15 : Tick(w.CheckKamoku(i), i = 1) : Next
        Click(w._ComTUGI_1)
        w._OptTeach_2.Checked = True
        w.TextCSVFile(2).Text = file
        Answer(Sub() Click(w._ComTUGI_2),
               Function(text) If(text.Contains("引き続き"), If(lessons.Length > 0, "Yes", "No"), Nothing),
               Sub(f)
                   LessonRows(CType(f, frmSetteiWZ2), lessons)
                   CType(f, frmSetteiWZ2).ComToroku.PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' 試験時間割の作成: frmsinki in its exam mode sets the exam frame (3 days × 4 periods); on 終了
    ''' each grade gets its exam timetable (a class and a room 「n年試験時間割」), the lessons are
    ''' set aside (HnJUGYO) and frmTestV shows the exam timetables. Its 完了 with no exam subjects
    ''' yet says so.
    ''' </summary>
    <Fact>
    Public Sub ExamTimetableSetsUpAnExamPerGrade()
        UI.Run(Sub()
                   GradedTimetable(2, 2, {"山田,山田,山", "佐藤,佐藤,佐"}, {"国語", "山田", "3", "", "1,2", "１年"}, {"数学", "佐藤", "4", "", "1,2", "２年"})
                   Assert.Equal(4, gintJyugyo)
                   Boxes(Sub() mdi2020.Instance.menuKantanT_Click(Nothing, EventArgs.Empty))
                   Dim s = frmsinki.Instance
                   Assert.True(s.Visible)
                   Assert.Equal("試験時間割の作成", s.Text)
                   s._Text2_0.Text = "3" : CallPrivate(s, "Text2_Leave", s._Text2_0, EventArgs.Empty)
                   s._Text2_1.Text = "4" : CallPrivate(s, "Text2_Leave", s._Text2_1, EventArgs.Empty)
                   Boxes(Sub() s._Command1_0.PerformClick())
                   Assert.Equal({3, 4}, {gintDay, gintHour})
                   Assert.Equal({"１－１", "１－２", "２－１", "２－２", "１年試験時間割", "２年試験時間割"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                   Assert.Equal({"１年試験時間割", "２年試験時間割"}, Names(gintRoom, Function(i) Room(i).strName).Skip(4 + 9).ToArray())
                   Assert.Equal({0, 0, 4}, {gintJyugyo, gintSJyugyo, HnJUGYO(0).intNum})
                   Assert.Equal("試験時間割.idex", gstrDataFileName)
                   Dim view = frmTestV.Instance
                   Assert.True(view.Visible)
                   Assert.Equal({False, True, True}, {view.Picture1(1).Visible, view.Picture1(5).Visible, view.Picture1(6).Visible})

                   Dim seen = Boxes(Sub() view.Command1.PerformClick())
                   Said(seen, "学年別の試験科目と待機する先生を設定してください")
                   ' Closing the view goes on to the exam's teacher choice, cancelled here.
                   Answer(Sub() view.Close(), Nothing, Sub(f) CObj(f)._comSenPrn1_1.PerformClick())
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The exam's teacher choice (frmTTeachSEL): a teacher unticked stays unticked when the text
    ''' size is changed, and 完了 passes on only the ticked teacher (the layout once ticked every
    ''' teacher again and passed on the unticked one in place of the other).
    ''' </summary>
    <Fact>
    Public Sub ExamTeacherChoiceKeepsItsTicksOverATextSizeChange()
        UI.Run(Sub()
                   GradedTimetable(2, 2, {"山田,山田,山", "佐藤,佐藤,佐"}, {"国語", "山田", "3", "", "1,2", "１年"}, {"数学", "佐藤", "4", "", "1,2", "２年"})
                   Boxes(Sub() mdi2020.Instance.menuKantanT_Click(Nothing, EventArgs.Empty))
                   Dim s = frmsinki.Instance
                   s._Text2_0.Text = "3" : CallPrivate(s, "Text2_Leave", s._Text2_0, EventArgs.Empty)
                   s._Text2_1.Text = "4" : CallPrivate(s, "Text2_Leave", s._Text2_1, EventArgs.Empty)
                   Boxes(Sub() s._Command1_0.PerformClick())
                   Dim yamada = Enumerable.Range(1, gintTeach).First(Function(i) Trim(Teach(i).strName) = "山田")
                   Dim sato = Enumerable.Range(1, gintTeach).First(Function(i) Trim(Teach(i).strName) = "佐藤")
                   Answer(Sub() frmTestV.Instance.Close(), Nothing, Sub(f)
                                                                      If TypeOf f Is frmTTeachSEL Then
                                                                          Dim t = CType(f, frmTTeachSEL)
                                                                          Tick(t.chkSenPrn1(yamada), False)
                                                                          t._Option4_7.Checked = True
                                                                          t._Option4_10.Checked = True
                                                                          Assert.Equal(CheckState.Unchecked, t.chkSenPrn1(yamada).CheckState)
                                                                          t._comSenPrn1_0.PerformClick()
                                                                      Else
                                                                          CObj(f)._comSenPrn1_1.PerformClick()
                                                                      End If
                                                                  End Sub)
                   Assert.Equal({1, sato}, {prin.WKintPrnOptTeach(0).iNum, prin.WKintPrnOptTeach(1).iNum})
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 年度変更（持ち上がり）: the top grade leaves, every other class and home room moves up a
    ''' grade (１－２ → ２－２), the new first grade gets the class count asked for, teachers move
    ''' up with their homerooms (a top-grade teacher to the first grade, without a homeroom), the
    ''' lessons are deleted on request. With no classes it says so.
    ''' </summary>
    <Fact>
    Public Sub YearRolloverMovesClassesUpAGrade()
        UI.Run(Sub()
                   EmptyTimetable()
                   Dim seen = Boxes(Sub() mdi2020.Instance.menuKantanN_Click(Nothing, EventArgs.Empty))
                   Said(seen, "年度変更するクラスが登録されていません")

                   GradedTimetable(3, 2, {"山田,山田,山,,３年,３－１", "佐藤,佐藤,佐,,１年,１－２"}, {"国語", "山田", "3", "", "1,2", "１年"})
                   Assert.Equal(2, gintJyugyo)
                   seen = Answer(Sub() mdi2020.Instance.menuKantanN_Click(Nothing, EventArgs.Empty), Nothing,
                                 Sub(f)
                                     f.Controls.OfType(Of TextBox)().Single().Text = "3"
                                     f.AcceptButton.PerformClick()
                                 End Sub)
                   Said(seen, "年度変更（持ち上がり）の設定を終わりました")
                   Assert.Equal({"１－１", "１－２", "１－３", "２－１", "２－２", "３－１", "３－２"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                   Assert.Equal({"１年", "１年", "１年", "２年", "２年", "３年", "３年"}, Names(gintClass, Function(i) Trim(Class_Renamed(i).strZoku1)))
                   Assert.Equal({"１－１", "１－２", "１－３", "２－１", "２－２", "３－１", "３－２", "理科室"}, Names(gintRoom, Function(i) Room(i).strName).Take(8).ToArray())
                   Assert.Equal(7 + 9, gintRoom)
                   Assert.Equal({"１年", "", "２年", "２－２"}, {Teach(1).strZoku1, Teach(1).strZoku3, Teach(2).strZoku1, Teach(2).strZoku3})
                   Assert.Equal(0, gintJyugyo)
               End Sub)
    End Sub

    ''' <summary>
    ''' 基本設定変更 (frmsinki, change mode) and 時間割名変更 (frmJName). Fewer periods: the frame
    ''' follows, the classes' frames too, and a lesson placed in the period that went is taken off.
    ''' Closing frmsinki without its buttons asks, and いいえ changes nothing. The timetable is
    ''' renamed with 変更; closing frmJName without its buttons and answering いいえ keeps the name.
    ''' </summary>
    <Fact>
    Public Sub BasicSettingsAndRenaming()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(3, 1, 6)
                   Assert.Equal({1, 6}, {JUGYO(3).intDnum(1), JUGYO(3).intHnum(1)})
                   Dim s As frmsinki = Nothing
                   Dim change = Sub(no As Boolean)
                                    Dim seen = Boxes(Sub() mdi2020.Instance.menuJName_Click(Nothing, EventArgs.Empty))
                                    Said(seen, "基本設定を変更しても")
                                    s = frmsinki.Instance
                                    Assert.Equal({"基本設定の変更", "テスト時間割", "5", "6"}, {s.Text, s._Text1_1.Text, s._Text2_0.Text, s._Text2_1.Text})
                                    s._Text2_1.Text = "5" : CallPrivate(s, "Text2_Leave", s._Text2_1, EventArgs.Empty)
                                    If no Then
                                        seen = Answer(Sub() s.Close(), Function(text) "No")
                                        Said(seen, "基本設定の変更を有効にして終了しますか")
                                    Else
                                        Boxes(Sub() s._Command1_0.PerformClick())
                                    End If
                                End Sub
                   change(True)
                   Assert.Equal(6, gintHour)
                   Assert.Equal({1, 6}, {JUGYO(3).intDnum(1), JUGYO(3).intHnum(1)})
                   change(False)
                   Assert.False(s.Visible)
                   Assert.Equal(5, gintHour)
                   Assert.Equal({0, 0}, {JUGYO(3).intDnum(1), JUGYO(3).intHnum(1)})
                   Assert.Equal(1, Class_Renamed(1).iOPT.iNM(1, 5))

                   Boxes(Sub() mdi2020.Instance.menuJName2_Click(Nothing, EventArgs.Empty))
                   Dim n = frmJName.Instance
                   Assert.Equal("テスト時間割", n.lbloldName.Text)
                   n.Text1.Text = "2025年度 前期"
                   Boxes(Sub() n._Command1_1.PerformClick())
                   Assert.Equal("2025年度 前期", gstrJName)
                   Boxes(Sub() mdi2020.Instance.menuJName2_Click(Nothing, EventArgs.Empty))
                   n = frmJName.Instance
                   n.Text1.Text = "別の名前"
                   Dim asked = Answer(Sub() n.Close(), Function(text) "No")
                   Said(asked, "時間割名を変更しますか")
                   Assert.Equal("2025年度 前期", gstrJName)
               End Sub)
    End Sub

    ''' <summary>
    ''' gakuji.ini beside the exe names the files the school office system exports: an entry found
    ''' (as given, or in the program folder; quotes and spaces around it dropped) preselects that
    ''' kind in エクセル出力から, an entry whose file is missing or whose key is written in another
    ''' casing is ignored. The file is rewritten with the entries that resolved (INIT and GOUT
    ''' always). The shipped file preselects nothing and is rewritten the same.
    ''' </summary>
    <Fact>
    Public Sub GakujiIniPreselectsTheExportedFilesAndIsRewritten()
        UI.Run(Sub()
                   Dim ini = AppDir & "gakuji.ini"
                   Dim shipped = "INIT=AUTO" & vbCrLf & "GOUT=時間割data.txt" & vbCrLf
                   Dim teachers = AppDir & "gakuji-teachers.txt"
                   Dim folder = CurDir()
                   Try
                       EmptyTimetable()
                       ' A name that is not found from the current folder is looked up in the program folder.
                       ChDir(IO.Path.GetTempPath())
                       Dim classes = TextFile("gakuji-classes.txt", ",3A,,,３年", ",3B,,,３年")
                       IO.File.Copy(TextFile("gakuji-teachers.txt", "高橋,高橋,高,,３年,3B"), teachers, True)
                       IO.File.WriteAllText(ini, String.Join(vbCrLf, "CLASS=""" & classes & """", "Teach = gakuji-teachers.txt", "ROOM=/nonexistent/rooms.txt", "lEsson=" & classes) & vbCrLf)
                       Dim chosen As String = Nothing
                       Dim readIn = Sub(proceed As Boolean)
                                        ' The dialog is hidden, not disposed, when it closes: a fresh one, as at a program start.
                                        frmSetteiWZ1a.Instance.Dispose()
                                        Answer(Sub() mdi2020.Instance.menuKantanE_Click(Nothing, EventArgs.Empty),
                                               Function(text) If(text.Contains("引き続き"), "No", Nothing),
                                               Sub(f)
                                                   Dim d = CType(f, frmSetteiWZ1a)
                                                   chosen = String.Join("|", d.ChkClass.CheckState, d.ChkRoom.CheckState, d.ChkLesson.CheckState, d.ChkTeach.CheckState, d.TextCSVFile(0).Text, d.TextCSVFile(2).Text)
                                                   Click(If(proceed, d._ComTUGI_2, d._ComMae_0))
                                               End Sub)
                                    End Sub
                       readIn(True)
                       Assert.Equal(String.Join("|", "Checked", "Unchecked", "Unchecked", "Checked", classes, teachers), chosen)
                       Assert.Equal({"3A", "3B"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
                       Assert.Equal({"高橋"}, Names(gintTeach, Function(i) Teach(i).strName))
                       Assert.Equal("高橋", Class_Renamed(2).strZoku3)
                       Assert.Equal({"INIT=AUTO", "CLASS=" & classes, "TEACH=" & teachers, "GOUT=時間割data.txt"}, IO.File.ReadAllLines(ini))

                       ' The shipped file names nothing, and reads back the same.
                       IO.File.WriteAllText(ini, shipped)
                       readIn(False)
                       Assert.Equal(String.Join("|", "Unchecked", "Unchecked", "Unchecked", "Unchecked", "", ""), chosen)
                       Assert.Equal(shipped, IO.File.ReadAllText(ini))
                   Finally
                       ChDir(folder)
                       IO.File.WriteAllText(ini, shipped)
                       IO.File.Delete(teachers)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' 年度変更 asking for one new first-grade class names it as the other classes are named.
    ''' </summary>
    <Fact>
    Public Sub YearRolloverWithOneNewClassNamesItLikeTheOthers()
        UI.Run(Sub()
                   GradedTimetable(3, 2, {"山田,山田,山", "佐藤,佐藤,佐"})
                   Answer(Sub() mdi2020.Instance.menuKantanN_Click(Nothing, EventArgs.Empty), Nothing,
                          Sub(f)
                              f.Controls.OfType(Of TextBox)().Single().Text = "1"
                              f.AcceptButton.PerformClick()
                          End Sub)
                   Assert.Equal({"１－１", "２－１", "２－２", "３－１", "３－２"}, Names(gintClass, Function(i) Class_Renamed(i).strName))
               End Sub)
    End Sub
End Class

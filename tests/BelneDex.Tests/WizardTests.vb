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
                                   b.PerformClick()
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
                   Assert.Contains(seen, Function(m) m.Contains("読み込む科目名セットをクリックして"))
                   Assert.True(w.FLesson.Visible)

                   Tick(w.CheckKamoku(1), True)
                   Assert.Equal("中学校", w.CheckKamoku(1).Text)
                   Click(w._ComTUGI_1)
                   w._OptTeach_3.Checked = True
                   seen = Boxes(Sub() Click(w._ComTUGI_2))
                   Assert.False(w.Visible)
                   Assert.Contains(seen, Function(m) m.Contains("授業の簡単設定を行うと"))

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
                   Assert.Contains(seen, Function(m) m.Contains("存在しないか現在使用できません"))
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
                   Assert.Contains(seen, Function(m) m.Contains("引き続き、授業の簡単設定"))
                   Assert.True(mdi2020.Instance.Enabled)
               End Sub)
    End Sub
End Class

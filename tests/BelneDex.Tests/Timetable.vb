Option Strict Off
Option Explicit On

''' <summary>
''' The shared fixture: a small timetable built the way a user builds one, through the program's own
''' windows and their handlers, and timetable files written and read through the program's own
''' writer and loader. Call everything inside UI.Run.
''' </summary>
Public Module Timetable
    Public ReadOnly ClassNames As String() = {"1-1", "1-2", "1-3"}
    Public ReadOnly RoomNames As String() = {"1-1", "1-2", "1-3", "理科室"}
    Public ReadOnly SubjectNames As String() = {"国語", "数学", "理科", "体育"}
    Public ReadOnly TeacherNames As String() = {"青木", "井上", "上田", "江藤"}

    ''' <summary>
    ''' A new timetable of 5 days × 6 periods: 新規 → frmsinki → 終了 (its set-up wizard cancelled);
    ''' the names through 直接入力 (frmTsuika); 7 lessons through 授業の設定's 追加登録 (国語 4 a
    ''' week in 1-1 and 1-2, 数学 4 in 1-1 to 1-3, 理科 2 as one 2-period block in 1-1 in 理科室,
    ''' 体育 2 in 1-3) and one elective through 選択授業一覧's 新規 (選択A, 2 a week: 上田 理科 and
    ''' 江藤 体育 for 1-2 and 1-3). Nothing is placed yet.
    ''' </summary>
    Public Sub NewSmall()
        ProgramSetup.Start()
        UI.Answering(Sub() mdi2020.Instance.menuShinki_Click(mdi2020.Instance.menuShinki, EventArgs.Empty), AddressOf NotSaving)
        Dim sinki = frmsinki.Instance
        sinki._Text1_0.Text = "テスト学校"
        sinki._Text1_1.Text = "テスト時間割"
        sinki._Text2_0.Text = "5"
        sinki._Text2_1.Text = "6"
        UI.AnsweringOK(Sub() sinki._Command1_0.PerformClick())
        ' The set-up wizard that follows: キャンセル (the names are entered directly instead).
        frmSetteiWZ.Instance._ComMae_0.PerformClick()

        ' frmTsuika's Shown fills its grids from the tables, says what the window does (a message
        ' box) and ends with Complete = True.
        Dim direct = frmTsuika.Instance
        UI.AnsweringOK(Sub()
                           mdi2020.Instance.menuKantanDE.PerformClick()
                           Settle(Function() direct.Complete)
                       End Sub)
        Type(direct, direct.DGVclass, ClassNames.Select(Function(n) {"", n}))
        Type(direct, direct.DGVroom, RoomNames.Select(Function(n) {"", n}))
        Type(direct, direct.DGVLesson, SubjectNames.Select(Function(n) {"", n, "", "", "", If(n = "理科", "理科室", Nothing)}))
        ' 適用 wants a teacher's short name (column 1) too.
        Type(direct, direct.DGVteach, TeacherNames.Select(Function(n) {n, n}))
        UI.AnsweringOK(Sub() direct.BtnReplace.PerformClick())
        direct.ComClose.PerformClick()

        mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
        AddLessons("青木", "国語", 4, {"1-1", "1-2"})
        AddLessons("井上", "数学", 4, {"1-1", "1-2", "1-3"})
        AddLessons("上田", "理科", 2, {"1-1"}, block:=2)
        AddLessons("江藤", "体育", 2, {"1-3"})
        frmJyugyo.Instance.Close()

        mdi2020.Instance.menuSjyugyoA_Click(mdi2020.Instance.menuSjyugyoA, EventArgs.Empty)
        AddElective("選択A", 2, {"上田", "江藤"}, {"理科", "体育"}, {"1-2", "1-3"})
        CloseAll()
    End Sub

    ''' <summary>
    ''' 授業の設定 (frmJyugyo, open)'s 追加登録: the teacher, then the subject with its units a week,
    ''' then the classes (block: periods in a row, 1 to 3); each dialog answered as a user does.
    ''' </summary>
    Public Sub AddLessons(ByVal teacher As String, ByVal subject As String, ByVal units As Integer, ByVal classes As String(), Optional ByVal block As Integer = 1)
        UI.Answering(Sub() frmJyugyo.Instance.Command7.PerformClick(),
                     Function(f)
                         f.BeginInvoke(Sub()
                                           If TypeOf f Is frmJTeachSEL Then
                                               Pick(f, CObj(f).chkSenPrn1, Teach, gintTeach, {teacher})
                                           ElseIf TypeOf f Is frmJLessonSEL Then
                                               Pick(f, CObj(f).chkSenPrn1, Lesson, gintLesson, {subject})
                                           ElseIf TypeOf f Is frmJClassSEL Then
                                               CType(f, frmJClassSEL).Option2(block - 1).Checked = True
                                               Pick(f, CObj(f).chkSenPrn1, Class_Renamed, gintClass, classes)
                                           Else
                                               AnswerUnits(f, units)
                                           End If
                                       End Sub)
                         Return DialogResult.None
                     End Function)
    End Sub

    ''' <summary>
    ''' 選択授業一覧 (frmSentakuA, open)'s 新規: the name and units (frmSName), then its teachers,
    ''' subjects and classes, paired in order.
    ''' </summary>
    Public Sub AddElective(ByVal name As String, ByVal units As Integer, ByVal teachers As String(), ByVal subjects As String(), ByVal classes As String())
        UI.Answering(Sub() frmSentakuA.Instance.Command2.PerformClick(),
                     Function(f)
                         f.BeginInvoke(Sub()
                                           If TypeOf f Is frmSName Then
                                               Dim d = CType(f, frmSName)
                                               d._TextName_0.Text = name
                                               d.ComboN.SelectedIndex = units
                                               d._Command1_1.PerformClick()
                                           ElseIf TypeOf f Is frmSTeachSEL Then
                                               Pick(f, CObj(f).chkSenPrn3, Teach, gintTeach, teachers)
                                           ElseIf TypeOf f Is frmSLessonSEL Then
                                               Pick(f, CObj(f).chkSenPrn3, Lesson, gintLesson, subjects)
                                           ElseIf TypeOf f Is frmSClassSEL Then
                                               Pick(f, CObj(f).chkSenPrn3, Class_Renamed, gintClass, classes)
                                           Else
                                               f.AcceptButton.PerformClick()
                                           End If
                                       End Sub)
                         Return DialogResult.None
                     End Function)
    End Sub

    ''' <summary>
    ''' Gives the classes, in order, their grades (学年, e.g. "１年") through 直接入力 (frmTsuika), as a
    ''' user does: its class tab's 学年 column, then 適用. Lessons keep their classes.
    ''' </summary>
    Public Sub Grades(ParamArray ByVal grades() As String)
        UI.AnsweringOK(Sub()
                           mdi2020.Instance.menuKantanDE.PerformClick()
                           Settle()
                       End Sub)
        Dim direct = frmTsuika.Instance
        direct.setTabs.SelectedTab = CType(direct.DGVclass.Parent, TabPage)
        For r = 0 To grades.Length - 1
            direct.DGVclass.Rows(r).Cells(4).Value = grades(r)
        Next
        UI.AnsweringOK(Sub() direct.BtnReplace.PerformClick())
        direct.ComClose.PerformClick()
    End Sub

    ''' <summary>
    ''' Places lesson JUGYO(lesson) as a fixed piece (確定授業) at day/period as a user does in 授業の
    ''' 設定: select the lesson's row, click the day/period in the grid below it (Picture1). A
    ''' 2-period block is placed whole from its first period.
    ''' </summary>
    Public Sub Place(ByVal lesson As Integer, ByVal day As Integer, ByVal period As Integer)
        mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
        Dim grid = frmJyugyo.Instance
        grid.grdJyu.CurrentCell = grid.grdJyu(7, lesson)
        grid.frmJyugyo_Paint(grid, True)
        Dim cellW = grid.Picture1.ClientRectangle.Width / gintDay * 0.98
        Dim cellH = grid.Picture1.ClientRectangle.Height / gintHour * 0.98
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, CInt((day - 0.5) * cellW), CInt((period - 0.5) * cellH), 0)
        UI.AnsweringOK(Sub()
                           CallPrivate(grid.Picture1, "OnMouseDown", click)
                           CallPrivate(grid.Picture1, "OnMouseUp", click)
                       End Sub)
        grid.Close()
    End Sub

    ''' <summary>
    ''' Places the first elective (選択A) at day/period in 選択授業の設定, as Place does in 授業の設定.
    ''' </summary>
    Public Sub PlaceElective(ByVal day As Integer, ByVal period As Integer)
        mdi2020.Instance.menuSjyugyo_Click(mdi2020.Instance.menuSjyugyo, EventArgs.Empty)
        Dim elective = frmSJyugyo.Instance
        elective.Picture1_Paint(elective.Picture1)
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, CInt((day - 0.5) * elective.Picture1.ClientRectangle.Width / gintDay * 0.98), CInt((period - 0.5) * elective.Picture1.ClientRectangle.Height / gintHour * 0.98), 0)
        UI.AnsweringOK(Sub()
                           CallPrivate(elective.Picture1, "OnMouseDown", click)
                           CallPrivate(elective.Picture1, "OnMouseUp", click)
                       End Sub)
        elective.Close()
    End Sub

    ''' <summary>
    ''' Writes the open timetable with the program's own writer, FileInOut2.funPutIdexFile (the
    ''' trial's Save refuses; this is the format's other half). Returns its result (0: written).
    ''' </summary>
    Public Function Save(ByVal path As String) As Integer
        Return FileInOut2.funPutIdexFile(path)
    End Function

    ''' <summary>
    ''' Opens a timetable file as 開く does once a file is chosen: it goes to the top of the recent
    ''' list and RecentOpen(1) loads it (funGetIdeFile → funGetIdexFile, then SetREPandTena). Returns
    ''' the messages shown (answered by NotSaving).
    ''' </summary>
    Public Function Open(ByVal path As String) As List(Of String)
        Return UI.Answering(Sub()
                                MainAndSub.subPutRecentFiles(path)
                                mdi2020.Instance.RecentOpen(1)
                                Settle()
                            End Sub,
                            AddressOf NotSaving)
    End Function

    ''' <summary>Answers いいえ to the prompt to save the open timetable, and OK (or Yes) to the rest.</summary>
    Public Function NotSaving(ByVal f As Form) As DialogResult
        If f.Text = "保存の確認" Then Return DialogResult.No
        If f.AcceptButton Is Nothing Then Return DialogResult.OK
        f.BeginInvoke(Sub() f.AcceptButton.PerformClick())
        Return DialogResult.None
    End Function

    ''' <summary>The table index (from 1) of the entry named name (Class_Renamed, Room, Lesson, Teach).</summary>
    Public Function Index(Of T)(ByVal table As T(), ByVal count As Integer, ByVal name As String) As Integer
        For i = 1 To count
            If Trim(CallByName(table(i), "strName", CallType.Get)) = name Then Return i
        Next
        Throw New ArgumentException(name & " is not in the timetable")
    End Function

    ''' <summary>Lets the windows just opened run their Load and Shown (and what these show), until done.</summary>
    Public Sub Settle(Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim wait = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop Until If(done Is Nothing, wait.ElapsedMilliseconds > 200, done() OrElse wait.ElapsedMilliseconds > 10000)
    End Sub

    ''' <summary>A new empty folder under the temp folder, for the files a test writes.</summary>
    Public Function NewFolder() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Closes the program's windows, as a test leaves them (mdi2020 stays).</summary>
    Public Sub CloseAll()
        UI.AnsweringOK(Sub() subUNLoadAll())
    End Sub

    ''' <summary>Types rows into one of frmTsuika's grids, adding rows with its own 行を追加 button.</summary>
    Private Sub Type(ByVal direct As frmTsuika, ByVal grid As DataGridView, ByVal rows As IEnumerable(Of String()))
        direct.setTabs.SelectedTab = CType(grid.Parent, TabPage)
        Dim r = 0
        For Each cells In rows
            While grid.RowCount <= r + 1
                direct.gyoTsuika.PerformClick()
            End While
            For c = 0 To cells.Length - 1
                If cells(c) IsNot Nothing Then grid.Rows(r).Cells(c).Value = cells(c)
            Next
            r += 1
        Next
    End Sub

    ''' <summary>
    ''' In one of the choice dialogs (a check box per teacher, subject or class): 全解除 (earlier
    ''' choices stay ticked), tick the names in order, then 次へ/完了.
    ''' </summary>
    Private Sub Pick(Of T)(ByVal dialog As Object, ByVal boxes As CheckBox(), ByVal table As T(), ByVal count As Integer, ByVal names As String())
        dialog._comSenPrn1_3.PerformClick()
        For Each n In names
            ' A user's click sets CheckState; Mono raises no CheckStateChanged for Checked = True.
            boxes(Index(table, count, n)).CheckState = CheckState.Checked
        Next
        dialog._comSenPrn1_0.PerformClick()
    End Sub

    ''' <summary>The input box asking a subject's units a week.</summary>
    Private Sub AnswerUnits(ByVal box As Form, ByVal units As Integer)
        box.Controls.OfType(Of TextBox)().Single().Text = CStr(units)
        box.AcceptButton.PerformClick()
    End Sub

    ''' <summary>
    ''' A new timetable of 5 days × 6 periods with nothing in it yet: 新規 → frmsinki → 終了, its
    ''' set-up wizard cancelled (the first steps of NewSmall).
    ''' </summary>
    Public Sub NewEmpty()
        ProgramSetup.Start()
        UI.Answering(Sub() mdi2020.Instance.menuShinki_Click(mdi2020.Instance.menuShinki, EventArgs.Empty), AddressOf NotSaving)
        Dim sinki = frmsinki.Instance
        sinki._Text1_0.Text = "テスト学校"
        sinki._Text1_1.Text = "テスト時間割"
        sinki._Text2_0.Text = "5"
        sinki._Text2_1.Text = "6"
        UI.AnsweringOK(Sub() sinki._Command1_0.PerformClick())
        frmSetteiWZ.Instance._ComMae_0.PerformClick()
        CloseAll()
    End Sub
End Module

Option Strict Off
Option Explicit On

''' <summary>Issue 10: a new timetable, and timetable files written and read by the program.</summary>
Public Class FileTests

    ''' <summary>
    ''' 新規 opens the basic set-up window frmsinki; what is typed there becomes the new timetable's
    ''' frame and names, and the main window leaves start mode. A day count out of range is refused
    ''' on leaving its box (with a message), and one still out of range at 終了 becomes the default 5.
    ''' </summary>
    <Fact>
    Public Sub NewTimetableTakesItsFrameAndNamesFromTheBasicSetUp()
        UI.Run(Sub()
                   ProgramSetup.Start()
                   Timetable.CloseAll()
                   UI.Answering(Sub() mdi2020.Instance.menuShinki_Click(mdi2020.Instance.menuShinki, EventArgs.Empty), AddressOf Timetable.NotSaving)
                   Dim sinki = frmsinki.Instance
                   Assert.True(sinki.Visible)
                   Assert.Equal("新規時間割", sinki.Text)
                   sinki._Text1_0.Text = "北中学校"
                   sinki._Text1_1.Text = "前期"

                   Dim daysBefore = gintDay
                   sinki._Text2_0.Text = "15"
                   Dim seen = UI.AnsweringOK(Sub() CallPrivate(sinki, "Text2_Leave", sinki._Text2_0, EventArgs.Empty))
                   Assert.Contains(seen, Function(m) m.Contains("日数は１～１２の範囲で指定してください"))
                   Assert.Equal(CStr(daysBefore), sinki._Text2_0.Text)

                   sinki._Text2_1.Text = "７"
                   CallPrivate(sinki, "Text2_Leave", sinki._Text2_1, EventArgs.Empty)
                   sinki._Text2_0.Text = "13"
                   UI.AnsweringOK(Sub() sinki._Command1_0.PerformClick())
                   frmSetteiWZ.Instance._ComMae_0.PerformClick()

                   Assert.Equal(5, gintDay)
                   Assert.Equal(7, gintHour)
                   Assert.Equal({"月曜日", "火曜日", "水曜日", "木曜日", "金曜日"}, gstrDay.Skip(1).Take(5))
                   ' A period without a name is named by its number.
                   Assert.Equal("７", gstrHour(7))
                   Assert.Equal("北中学校", gstrGName)
                   Assert.Equal("前期", gstrJName)
                   Assert.Equal(0, gintClass + gintJyugyo)
                   Assert.Equal(2, gintModeFLG)
                   Assert.True(mdi2020.Instance.menuSaveAs.Enabled)
                   Assert.EndsWith("(新規)", mdi2020.Instance.Text)
               End Sub)
    End Sub

    ''' <summary>
    ''' A timetable written with funPutIdexFile and opened again (funGetIdeFile → funGetIdexFile)
    ''' has the same classes, rooms, subjects, teachers, lessons, elective and placed pieces.
    ''' </summary>
    <Fact>
    Public Sub WrittenTimetableOpensAgainTheSame()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(6, 2, 3)   ' 理科 1-1, the 2-period block: 火 3-4
                   Timetable.Place(1, 1, 1)   ' 国語 1-1: 月 1
                   Dim before = Describe()
                   Assert.Contains("理科 C1R4L3T3 1=2.3.21 2=2.4.23", before)

                   Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-" & Guid.NewGuid().ToString("N") & ".idex")
                   Try
                       Assert.Equal(0, Timetable.Save(path))
                       Assert.Empty(Timetable.Open(path))
                       Assert.Equal(before, Describe())
                       Assert.Equal(2, gintModeFLG)
                       Assert.EndsWith(IO.Path.GetFileName(path), mdi2020.Instance.Text)
                   Finally
                       IO.File.Delete(path)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' A file that is not a timetable is refused with the loader's message; the window says so and
    ''' returns to start mode.
    ''' </summary>
    <Fact>
    Public Sub FileThatIsNotATimetableIsRefused()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-" & Guid.NewGuid().ToString("N") & ".idex")
                   IO.File.WriteAllText(path, "買い物メモ" & vbCrLf & vbCrLf & "牛乳" & vbCrLf & "パン" & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
                   Try
                       Dim seen = Timetable.Open(path)
                       Assert.Contains(seen, Function(m) m.Contains("データを正しく読み込めませんでした"))
                       Assert.EndsWith("(エラー)", mdi2020.Instance.Text)
                       Assert.Equal(0, gintModeFLG)
                       Assert.False(mdi2020.Instance.menuSaveAs.Enabled)
                   Finally
                       IO.File.Delete(path)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The timetable's names, lessons (with their pieces' day.period.kind) and electives.</summary>
    Private Function Describe() As String
        Dim s As New Text.StringBuilder()
        s.AppendLine($"{gstrGName} {gstrJName} {gintDay}x{gintHour}")
        For i = 1 To gintClass : s.Append(Class_Renamed(i).strName & ",") : Next
        For i = 1 To gintRoom : s.Append(Room(i).strName & ",") : Next
        For i = 1 To gintLesson : s.Append(Lesson(i).strName & ",") : Next
        For i = 1 To gintTeach : s.Append(Teach(i).strName & ",") : Next
        s.AppendLine()
        For i = 1 To gintJyugyo
            Dim j = JUGYO(i)
            s.Append($"{j.strName} C{j.CRLT(0).intC}R{j.CRLT(0).intR}L{j.CRLT(0).intL}T{j.CRLT(0).intT}")
            For k = 1 To j.numMAX
                s.Append($" {k}={j.intDnum(k)}.{j.intHnum(k)}.{j.intHOPT(k)}")
            Next
            s.AppendLine()
        Next
        For i = 1 To gintSJyugyo
            s.Append($"{Sentaku(i).strName} {Sentaku(i).numMAX}:")
            For k = 1 To Sentaku(i).intCRLTMAX
                s.Append($" C{Sentaku(i).CRLT(k).intC}R{Sentaku(i).CRLT(k).intR}L{Sentaku(i).CRLT(k).intL}T{Sentaku(i).CRLT(k).intT}")
            Next
            s.AppendLine()
        Next
        Return s.ToString()
    End Function
End Class

Option Strict Off
Option Explicit On

''' <summary>Issue 10: a new timetable, and timetable files written and read by the program.</summary>
Public Class FileTests

    ''' <summary>
    ''' 新規 opens the basic set-up window frmsinki; what is typed there becomes the new timetable's
    ''' frame and names, and the main window leaves start mode. A day count out of range is refused
    ''' on leaving its box (with a message), and one still out of range at 終了 becomes the default 5;
    ''' a period count over 16 still in its box when the window is closed (×, はい) becomes 6, and a
    ''' day count that is no number there is reported and keeps the window open.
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

                   UI.Answering(Sub() mdi2020.Instance.menuShinki_Click(mdi2020.Instance.menuShinki, EventArgs.Empty), AddressOf Timetable.NotSaving)
                   frmsinki.Instance._Text2_1.Text = "20"
                   UI.AnsweringOK(Sub() frmsinki.Instance.Close())
                   Assert.True(frmSetteiWZ.Instance.Visible)
                   frmSetteiWZ.Instance._ComMae_0.PerformClick()
                   Assert.Equal(6, gintHour)
                   Assert.Equal(0, gintDAME)

                   ' A day count that is no number, closed so (×, はい): the error is shown and the
                   ' window stays; with the count mended the next close applies it.
                   UI.Answering(Sub() mdi2020.Instance.menuShinki_Click(mdi2020.Instance.menuShinki, EventArgs.Empty), AddressOf Timetable.NotSaving)
                   frmsinki.Instance._Text2_0.Text = "x"
                   seen = UI.AnsweringOK(Sub() frmsinki.Instance.Close())
                   Assert.Contains(seen, Function(m) m.StartsWith("新規時間割: "))
                   Assert.True(frmsinki.Instance.Visible)
                   frmsinki.Instance._Text2_0.Text = "4"
                   UI.AnsweringOK(Sub() frmsinki.Instance.Close())
                   Assert.True(frmSetteiWZ.Instance.Visible)
                   frmSetteiWZ.Instance._ComMae_0.PerformClick()
                   Assert.Equal(4, gintDay)
                   Assert.Equal(0, gintDAME)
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

    ''' <summary>
    ''' An old-format (.idd) timetable opens with its classes (each one a room too), subjects and
    ''' teachers, and its name turns to .ide so that a save writes the new format.
    ''' </summary>
    <Fact>
    Public Sub OldFormatTimetableOpensWithItsClasses()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim folder = NewFolder()
                   Dim old = IO.Path.Combine(folder, "以前.idd")
                   ' The head (6 periods, 5 days, nothing placed), the counts (2 classes, 1 subject, 1
                   ' teacher), 20 option pairs and the days (月 to 金); each section starts with the
                   ' school's row.
                   IO.File.WriteAllLines(old, {"0,0,6,5,0,0,""HEAD:""", "2,1,1,0,0,0,0", String.Join(",", Enumerable.Repeat("0", 40)),
                                               "0,-1,1,-1,2,-1,3,-1,4,-1,-1,-1",
                                               """CDATA:""", """school"","""",0,0,0", """1-1"","""",1,1,1", """1-2"","""",2,2,1",
                                               """LDATA:""", """school"","""",0,0,0", """kokugo"","""",1,0,1",
                                               """TDATA:""", """school"","""",0,0,0", """aoki"","""",1,0,1",
                                               """SDATA:""", """KDATA:"""})
                   Try
                       Dim seen = Timetable.Open(old)
                       Assert.Contains(seen, Function(m) m.Contains("新しいファイル形式で保存されます"))
                       Assert.EndsWith("以前.ide", mdi2020.Instance.Text)
                       Assert.Equal(2, gintClass)
                       Assert.Equal({"1-1", "1-2"}, {1, 2}.Select(Function(c) Trim(Class_Renamed(c).strName)))
                       Assert.Equal({"1-1", "1-2"}, {1, 2}.Select(Function(r) Trim(Room(r).strName)))
                       Assert.Equal("kokugo", Trim(Lesson(1).strName))
                       Assert.Equal("aoki", Trim(Teach(1).strName))
                       Assert.Equal("月曜日", gstrDay(1))
                   Finally
                       IO.Directory.Delete(folder, True)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The start window (frmKidou, shown by Main after the trial check): its recent list comes from
    ''' the registry; 直前の時間割を開く opens the last timetable, a recent entry opens that one (the
    ''' window closes itself a second later), 時間割を指定して開く opens the one chosen in the open
    ''' dialog, and 新規時間割の作成 opens the basic set-up. A last timetable that is gone says so and
    ''' offers the open dialog (cancelled here: nothing changes).
    ''' </summary>
    <Fact>
    Public Sub StartWindowOpensTheLastAChosenOrARecentTimetable()
        Dim restore = KeepSettings("Recent")
        Dim restoreLast = KeepSettings("USER", "LastFile")
        Dim folder = NewFolder()
        Try
            UI.Run(Sub()
                       Timetable.NewSmall()
                       Dim a = IO.Path.Combine(folder, "前期.idex")
                       Dim b = IO.Path.Combine(folder, "後期.idex")
                       Assert.Equal(0, Timetable.Save(a))
                       Timetable.Place(1, 1, 1)
                       Assert.Equal(0, Timetable.Save(b))
                       ' As earlier runs left them: b, then a last.
                       ClearSettings("Recent")
                       MainAndSub.subPutRecentFiles(b)
                       MainAndSub.subPutRecentFiles(a)
                       subGetReg(0)

                       Dim kidou = frmKidou.Instance
                       kidou.Show()
                       Assert.Equal({"以前の時間割ファイルを指定", a, b}, kidou.Combo1.Items.Cast(Of String)())
                       Assert.True(kidou._Command1_1.Enabled)
                       UI.Answering(Sub() kidou._Command1_1.PerformClick(), AddressOf Timetable.NotSaving)
                       Assert.True(kidou.IsDisposed)
                       Assert.EndsWith("前期.idex", mdi2020.Instance.Text)
                       Assert.Equal(2, gintModeFLG)
                       Assert.Equal(0, JUGYO(1).intDnum(1))

                       kidou = frmKidou.Instance
                       kidou.Show()
                       UI.Answering(Sub() kidou.Combo1.SelectedIndex = 2, AddressOf Timetable.NotSaving)
                       Assert.EndsWith("後期.idex", mdi2020.Instance.Text)
                       Assert.Equal(1, JUGYO(1).intDnum(1))
                       Timetable.Settle(Function() kidou.IsDisposed)
                       Assert.True(kidou.IsDisposed)
                       Assert.Equal(b, GetSetting("belneDexT", "Recent", "1"))

                       kidou = frmKidou.Instance
                       kidou.Show()
                       UI.ChoosingFile(a, Sub() kidou._Command1_2.PerformClick())
                       Assert.EndsWith("前期.idex", mdi2020.Instance.Text)
                       Assert.Equal(0, JUGYO(1).intDnum(1))
                       Assert.Equal(a, GetSetting("belneDexT", "Recent", "1"))

                       gstrLastFile = IO.Path.Combine(folder, "消えた.idex")
                       kidou = frmKidou.Instance
                       kidou.Show()
                       Dim seen = UI.ChoosingFile(Nothing, Sub() kidou._Command1_1.PerformClick())
                       Assert.Contains(seen, Function(m) m.Contains("ファイルを指定して開いて下さい"))
                       Assert.Contains(seen, Function(m) m.StartsWith("時間割データファイル名を指定（入力）"))
                       Assert.EndsWith("前期.idex", mdi2020.Instance.Text)
                       Assert.Equal(7, gintJyugyo)

                       kidou = frmKidou.Instance
                       kidou.Show()
                       UI.Answering(Sub() kidou._Command1_0.PerformClick(), AddressOf Timetable.NotSaving)
                       Assert.True(kidou.IsDisposed)
                       Assert.True(frmsinki.Instance.Visible)
                       Timetable.CloseAll()
                   End Sub)
        Finally
            restore()
            restoreLast()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' The line-based .ide format: the program writes it only through the split's writer
    ''' (funBunIdeFile, from the tables sbunGM fills; all days kept). Dropped on the main window,
    ''' one .ide or .idex file is taken (several files or another kind are not), the drop is
    ''' confirmed, and funGetIdeFile reads back the same timetable; the file heads the recent list.
    ''' A drop that is not confirmed changes nothing.
    ''' </summary>
    <Fact>
    Public Sub DroppedIdeFileOpensTheSameTimetable()
        Dim restore = KeepSettings("Recent")
        Dim restoreLast = KeepSettings("USER", "LastFile")
        Dim folder = NewFolder()
        Try
            UI.Run(Sub()
                       Timetable.NewSmall()
                       Timetable.Place(6, 2, 3)
                       Timetable.Place(1, 1, 1)
                       Dim before = Describe()
                       Dim path = IO.Path.Combine(folder, "前期.ide")
                       Dim days(14) As Short
                       days(0) = gintDay
                       For d = 1 To gintDay : days(d) = d : Next
                       ketugou.sbunGM(days, 1)
                       Assert.Equal(0, ketugou.funBunIdeFile(path))

                       Dim main = mdi2020.Instance
                       Assert.Equal(DragDropEffects.Copy, Drag(main, "OnDragEnter", path))
                       Assert.Equal(DragDropEffects.None, Drag(main, "OnDragEnter", path, path))
                       Assert.Equal(DragDropEffects.None, Drag(main, "OnDragEnter", IO.Path.ChangeExtension(path, ".txt")))

                       Dim seen = UI.Answering(Sub() Drag(main, "OnDragDrop", path), Function(f) DialogResult.Cancel)
                       Assert.Equal({"ドラッグ＆ドロップの確認: ドロップされたファイルを開きますか？ OK Cancel"}, seen)
                       Assert.Equal(before, Describe())
                       Assert.EndsWith("(新規)", main.Text)

                       seen = UI.AnsweringOK(Sub() Drag(main, "OnDragDrop", path))
                       Assert.Single(seen)
                       Assert.Equal(before, Describe())
                       Assert.EndsWith("前期.ide", main.Text)
                       Assert.Equal(2, gintModeFLG)
                       Assert.Equal(path, GetSetting("belneDexT", "Recent", "1"))
                       Assert.Equal(path, main.menuFile.DropDownItems("MRecent1").Text)
                   End Sub)
        Finally
            restore()
            restoreLast()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' The File menu lists the recent timetables, the last opened first; clicking one opens it
    ''' and moves it to the top. One whose file is gone, and an old-format (.idd) file that is not
    ''' a timetable (the program has no writer for .idd), are refused with the loader's message:
    ''' the window says (エラー) and returns to start mode.
    ''' </summary>
    <Fact>
    Public Sub RecentFilesReopenAndAGoneOrBrokenOneIsRefused()
        Dim restore = KeepSettings("Recent")
        Dim restoreLast = KeepSettings("USER", "LastFile")
        Dim folder = NewFolder()
        Try
            UI.Run(Sub()
                       Timetable.NewSmall()
                       Dim a = IO.Path.Combine(folder, "前期.idex")
                       Dim b = IO.Path.Combine(folder, "後期.idex")
                       Assert.Equal(0, Timetable.Save(a))
                       Timetable.Place(1, 1, 1)
                       Assert.Equal(0, Timetable.Save(b))
                       ClearSettings("Recent")
                       RegSort(0)
                       Timetable.Open(a)
                       Timetable.Open(b)

                       Dim menu = mdi2020.Instance.menuFile.DropDownItems
                       Assert.Equal(b, menu("MRecent1").Text)
                       Assert.Equal(a, menu("MRecent2").Text)
                       UI.Answering(Sub() menu("MRecent2").PerformClick(), AddressOf Timetable.NotSaving)
                       Assert.EndsWith("前期.idex", mdi2020.Instance.Text)
                       Assert.Equal(0, JUGYO(1).intDnum(1))
                       Assert.Equal(a, menu("MRecent1").Text)
                       Assert.Equal(b, menu("MRecent2").Text)

                       IO.File.Delete(b)
                       Dim seen = UI.Answering(Sub() menu("MRecent2").PerformClick(), AddressOf Timetable.NotSaving)
                       Assert.Contains(seen, Function(m) m.Contains("指定されたファイルが見つかりません。"))
                       Assert.EndsWith("(エラー)", mdi2020.Instance.Text)
                       Assert.Equal(0, gintModeFLG)

                       Dim old = IO.Path.Combine(folder, "以前.idd")
                       IO.File.WriteAllText(old, "買い物メモ" & vbCrLf & "牛乳" & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
                       Timetable.Open(a)
                       seen = Timetable.Open(old)
                       Assert.Contains(seen, Function(m) m.Contains("読み込むことができません"))
                       Assert.EndsWith("(エラー)", mdi2020.Instance.Text)
                       Assert.Equal(0, gintModeFLG)
                   End Sub)
        Finally
            restore()
            restoreLast()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' In this trial edition saving refuses with funPutIdeFile's message and writes nothing.
    ''' 上書き保存 of a new timetable asks the file name first (名前を付けて保存; キャンセル there
    ''' refuses nothing); given a name it is refused and the timetable stays new and unsaved.
    ''' 上書き保存 of an opened file is refused without asking and the file stays as it was.
    ''' </summary>
    <Fact>
    Public Sub SavingIsRefusedInTheTrialAndWritesNothing()
        Dim restore = KeepSettings("Recent")
        Dim restoreLast = KeepSettings("USER", "LastFile")
        Dim folder = NewFolder()
        Try
            UI.Run(Sub()
                       Timetable.NewSmall()
                       Dim main = mdi2020.Instance
                       Dim refusal = gconstProgramName & ": 体験版では保存機能をご利用いただけません。"
                       Dim path = IO.Path.Combine(folder, "新しい.idex")

                       Dim seen = UI.ChoosingFile(Nothing, Sub() main.menuSave_Click(main.menuSave, EventArgs.Empty))
                       Assert.Single(seen)
                       Assert.StartsWith("出力先のファイル名を指定", seen(0))
                       Assert.Equal(0, gintCHUDAN)

                       seen = UI.ChoosingFile(path, Sub() main.menuSave_Click(main.menuSave, EventArgs.Empty))
                       Assert.Equal(2, seen.Count)
                       Assert.StartsWith("出力先のファイル名を指定", seen(0))
                       Assert.StartsWith(refusal, seen(1))
                       Assert.False(IO.File.Exists(path))
                       Assert.Empty(IO.Directory.GetFiles(folder))
                       Assert.Equal(0, gintCHUDAN)
                       Assert.Equal(1, gintUpdateFlg)
                       Assert.Equal("", gstrDataFileName)
                       Assert.EndsWith("(新規)", main.Text)

                       Assert.Equal(0, Timetable.Save(path))
                       Timetable.Open(path)
                       Dim written = IO.File.ReadAllBytes(path)
                       Dim changed = IO.File.GetLastWriteTimeUtc(path)
                       seen = UI.AnsweringOK(Sub() main.menuSave_Click(main.menuSave, EventArgs.Empty))
                       Assert.Single(seen)
                       Assert.StartsWith(refusal, seen(0))
                       Assert.Equal(written, IO.File.ReadAllBytes(path))
                       Assert.Equal(changed, IO.File.GetLastWriteTimeUtc(path))
                   End Sub)
        Finally
            restore()
            restoreLast()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' 自動バックアップの設定 keeps the minutes typed in (registry OPTION\SAVEAUTO) and shows them on
    ''' the menu item; text that is not a number changes nothing, 0 turns it off. Timer1 (a tick
    ''' every 6 s) then backs up once every 10 ticks a minute: subSaveAuto tries to write to
    ''' OPTION\SAVEPATH and the trial refuses with its message; nothing is written.
    ''' </summary>
    <Fact>
    Public Sub AutoBackupKeepsItsMinutesAndItsSaveIsRefused()
        Dim restore = KeepSettings("OPTION", "SAVEAUTO", "SAVEPATH")
        Dim folder = NewFolder()
        Try
            UI.Run(Sub()
                       Timetable.NewSmall()
                       Dim main = mdi2020.Instance
                       SaveSetting("belneDexT", "OPTION", "SAVEPATH", IO.Path.Combine(folder, "自動バックアップ.ide"))
                       Dim setting = Sub(minutes As String) UI.Answering(Sub() main.menuSaveAuto_Click(main.menuSaveAuto, EventArgs.Empty),
                                                                          Function(f) Typing(f, minutes))
                       Try
                           setting("2")
                           Assert.Equal(2, gintSaveAuto)
                           Assert.Equal("2", GetSetting("belneDexT", "OPTION", "SAVEAUTO"))
                           Assert.True(main.menuSaveAuto.Checked)
                           Assert.Equal("自動バックアップ（約2分間隔）", main.menuSaveAuto.Text)
                           Assert.True(main.Timer1.Enabled)
                           setting("二分")
                           Assert.Equal(2, gintSaveAuto)
                           Assert.Equal("2", GetSetting("belneDexT", "OPTION", "SAVEAUTO"))

                           ' The ticks are raised here; wherever the count stood, 20 ticks back up once.
                           main.Timer1.Enabled = False
                           Dim seen = UI.AnsweringOK(Sub()
                                                         For t = 1 To 20
                                                             CallPrivate(main, "Timer1_Tick", main.Timer1, EventArgs.Empty)
                                                         Next
                                                     End Sub)
                           Assert.Equal({gconstProgramName & ": 体験版では保存機能をご利用いただけません。 OK"}, seen)
                           Assert.Empty(IO.Directory.GetFiles(folder))
                           Assert.Equal("ファイル(&F)", main.menuFile.Text)

                           setting("0")
                           Assert.Equal(0, gintSaveAuto)
                           Assert.False(main.menuSaveAuto.Checked)
                           Assert.Equal("自動バックアップの設定", main.menuSaveAuto.Text)
                       Finally
                           gintSaveAuto = 0
                           main.Timer1.Enabled = False
                       End Try
                   End Sub)
        Finally
            restore()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' 終了 with unsaved changes asks 終了の確認: キャンセル keeps the program open (the info window
    ''' comes back); はい asks the file name, the trial refuses the save and the program stays open;
    ''' いいえ lets it close, keeping the window's state and place (in twips) in the registry. With
    ''' no changes it closes without asking. The test itself cancels each close that the program
    ''' lets through: mdi2020's FormClosed ends the process.
    ''' </summary>
    <Fact>
    Public Sub ExitAsksToSaveAndKeepsTheWindowPlace()
        Dim restore = KeepSettings("Rect")
        Dim restoreRecent = KeepSettings("Recent")
        Dim restoreLast = KeepSettings("USER", "LastFile")
        Dim folder = NewFolder()
        Try
            UI.Run(Sub()
                       Timetable.NewSmall()
                       Dim main = mdi2020.Instance
                       Dim path = IO.Path.Combine(folder, "前期.idex")
                       Dim state = main.WindowState
                       Dim goesOn As Boolean? = Nothing
                       Dim guard As FormClosingEventHandler = Sub(s, e)
                                                                  goesOn = Not e.Cancel
                                                                  e.Cancel = True
                                                              End Sub
                       AddHandler main.FormClosing, guard
                       Dim ending = Function(answer As DialogResult) UI.ChoosingFile(path, Sub() main.menuEnd_Click(main.menuEnd, EventArgs.Empty),
                                                                                      Function(f) If(f.Text = "終了の確認", answer, Timetable.NotSaving(f)))
                       Try
                           ClearSettings("Rect")
                           Dim seen = ending(DialogResult.Cancel)
                           Assert.Equal({"終了の確認: 現在の編集内容をファイルに保存しますか Yes No Cancel"}, seen)
                           Assert.False(goesOn)
                           Assert.True(frmAutoReport.Instance.Visible)
                           Assert.Equal("", GetSetting("belneDexT", "Rect", "top", ""))

                           seen = ending(DialogResult.Yes)
                           Assert.Equal(3, seen.Count)
                           Assert.StartsWith("出力先のファイル名を指定", seen(1))
                           Assert.StartsWith(gconstProgramName & ": 体験版では保存機能をご利用いただけません。", seen(2))
                           Assert.False(goesOn)
                           Assert.False(IO.File.Exists(path))
                           Assert.Equal("", GetSetting("belneDexT", "Rect", "top", ""))

                           seen = ending(DialogResult.No)
                           Assert.Single(seen)
                           Assert.True(goesOn)
                           Assert.Equal(CStr(CInt(state)), GetSetting("belneDexT", "Rect", "state"))
                           Assert.Equal(CStr(15 * main.Top), GetSetting("belneDexT", "Rect", "top"))
                           Assert.Equal(CStr(15 * main.Left), GetSetting("belneDexT", "Rect", "left"))
                           Assert.Equal(CStr(15 * main.Height), GetSetting("belneDexT", "Rect", "height"))
                           Assert.Equal(CStr(15 * main.Width), GetSetting("belneDexT", "Rect", "width"))

                           Assert.Equal(0, Timetable.Save(path))
                           Timetable.Open(path)
                           goesOn = Nothing
                           Assert.Empty(ending(DialogResult.Cancel))
                           Assert.True(goesOn)
                       Finally
                           RemoveHandler main.FormClosing, guard
                           GBolAppClosing = False
                           main.WindowState = state
                       End Try
                   End Sub)
        Finally
            restore()
            restoreRecent()
            restoreLast()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>Answers an input box with text typed in and OK, as a user does.</summary>
    Private Function Typing(ByVal box As Form, ByVal text As String) As DialogResult
        box.Controls.OfType(Of TextBox)().Single().Text = text
        box.BeginInvoke(Sub() box.AcceptButton.PerformClick())
        Return DialogResult.None
    End Function

    ''' <summary>Raises a drag event (OnDragEnter/OnDragDrop) on form with files dropped; returns its effect.</summary>
    Private Function Drag(ByVal form As Form, ByVal raise As String, ParamArray files() As String) As DragDropEffects
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 10, 10, DragDropEffects.Copy, DragDropEffects.None)
        CallPrivate(form, raise, e)
        Return e.Effect
    End Function

    ''' <summary>Removes the program's registry section, if it is there.</summary>
    Private Sub ClearSettings(ByVal section As String)
        If GetAllSettings("belneDexT", section) IsNot Nothing Then DeleteSetting("belneDexT", section)
    End Sub

    ''' <summary>
    ''' Keeps the program's registry values of section (or only its keys) and returns what puts
    ''' them back as they were.
    ''' </summary>
    Private Function KeepSettings(ByVal section As String, ParamArray keys() As String) As Action
        Dim all = GetAllSettings("belneDexT", section)
        Dim saved As New Dictionary(Of String, String)
        If all IsNot Nothing Then
            For i = 0 To all.GetUpperBound(0)
                If keys.Length = 0 OrElse keys.Contains(all(i, 0)) Then saved(all(i, 0)) = all(i, 1)
            Next
        End If
        Return Sub()
                   Dim now = GetAllSettings("belneDexT", section)
                   If now IsNot Nothing Then
                       For i = 0 To now.GetUpperBound(0)
                           If keys.Length = 0 OrElse keys.Contains(now(i, 0)) Then DeleteSetting("belneDexT", section, now(i, 0))
                       Next
                   End If
                   For Each kv In saved
                       SaveSetting("belneDexT", section, kv.Key, kv.Value)
                   Next
               End Sub
    End Function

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

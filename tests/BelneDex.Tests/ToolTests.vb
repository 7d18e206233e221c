Option Strict Off
Option Explicit On

''' <summary>
''' Tools, window and help menus of the main window: band slide, merge options, merging, joining,
''' splitting and bulk swapping of timetables, window layout, help, version and update.
''' </summary>
Public Class ToolTests

    ''' <summary>
    ''' ヘルプの表示 asks the system's viewer (xdg-open on Linux; here a stand-in that notes its
    ''' arguments) to open the guide PDF shipped beside the program, and says so when that file is
    ''' missing. バージョン names the program and the exe's version; オンラインでアップデート gives the
    ''' trial's message.
    ''' </summary>
    <Fact>
    Public Sub HelpOpensTheGuideVersionAndUpdateAnswer()
        Dim bin = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-viewer-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(bin)
        Dim noted = IO.Path.Combine(bin, "opened.txt")
        IO.File.WriteAllText(IO.Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" > '" & noted & "'" & vbLf)
        Process.Start("chmod", "+x """ & IO.Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & path)
        Try
            UI.Run(Sub()
                       ProgramSetup.Start()
                       Dim main = mdi2020.Instance
                       Assert.True(IO.File.Exists(AppDir & "詳細ガイド.pdf"))
                       Dim seen = UI.AnsweringOK(Sub() main.menuHelp_Click(main.menuHelp, EventArgs.Empty))
                       Assert.Empty(seen)

                       ' The guide missing from the program folder.
                       Dim empty = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-noguide-" & Guid.NewGuid().ToString("N"))
                       IO.Directory.CreateDirectory(empty)
                       gstrAplPath = empty & IO.Path.DirectorySeparatorChar
                       Try
                           seen = UI.AnsweringOK(Sub() main.menuHelp_Click(main.menuHelp, EventArgs.Empty))
                       Finally
                           gstrAplPath = AppDir
                       End Try
                       Assert.Contains(seen, Function(s) s.Contains("ヘルプ用のファイルが見つかりません"))

                       main.menuHelpA.ShowDropDown()
                       main.menuHelpA.HideDropDown()
                       seen = UI.AnsweringOK(Sub() main.menuVER_Click(main.menuVER, EventArgs.Empty))
                       Dim version = FileVersionInfo.GetVersionInfo(GetType(mdi2020).Assembly.Location)
                       Assert.Contains(seen, Function(s) s.Contains(DefinitionOfL.gconstProgramName) AndAlso s.Contains("V " & version.FileMajorPart & "." & version.FileMinorPart & "." & version.FilePrivatePart))

                       seen = UI.AnsweringOK(Sub() main.menuTryUpdate.PerformClick())
                       Assert.Contains(seen, Function(s) s.Contains("体験版ではこの機能はご利用になれません"))
                   End Sub)
            For i = 1 To 100
                If IO.File.Exists(noted) Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal(AppDir & "詳細ガイド.pdf", IO.File.ReadAllText(noted).Trim().Replace("//", "/"))
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    ''' <summary>
    ''' ウィンドウ>重ねて表示 cascades the open child windows, 並べて表示 tiles them one above the
    ''' other across the main window; アイコンの整列 lines the minimised ones up along its bottom.
    ''' </summary>
    <Fact>
    Public Sub WindowMenuLaysOutTheChildWindows()
        UI.Run(Sub()
                   ProgramSetup.Start()
                   Timetable.CloseAll()
                   Dim main = mdi2020.Instance
                   main.menuketugoOP_Click(main.menuketugoOP, EventArgs.Empty)
                   frmAutoReport.Instance.Show()
                   ' A window an earlier job only hid (subUNLoadAll leaves hidden windows open) is not laid out.
                   Dim children = main.MdiChildren.Where(Function(c) c.Visible).ToArray()
                   Assert.Equal(2, children.Length)
                   Try
                       For Each c In children : c.Location = New Drawing.Point(40, 40) : Next
                       main._windowitem_0.PerformClick()
                       Application.DoEvents()
                       Assert.NotEqual(children(0).Location, children(1).Location)
                       Assert.Equal(children(0).Left - children(1).Left, children(0).Top - children(1).Top)

                       main._windowitem_1.PerformClick()
                       Application.DoEvents()
                       Dim byTop = children.OrderBy(Function(c) c.Top).ToArray()
                       Assert.Equal(0, byTop(0).Top)
                       Assert.Equal(byTop(0).Bottom, byTop(1).Top)
                       Assert.All(children, Sub(c) Assert.Equal(0, c.Left))

                       ' An icon left apart by a child restored from among them goes to the left of the
                       ' bottom row. Mono keeps a minimised child's place in its window manager's IconicBounds.
                       Dim manager = GetType(Form).GetField("window_manager", BindingFlags.NonPublic Or BindingFlags.Instance)
                       Dim icon = Function(c As Form) CType(manager.GetValue(c).GetType().GetProperty("IconicBounds", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(manager.GetValue(c)), Drawing.Rectangle)
                       For Each c In children : c.WindowState = FormWindowState.Minimized : Next
                       children(0).WindowState = FormWindowState.Normal
                       Application.DoEvents()
                       Assert.NotEqual(0, icon(children(1)).Left)
                       main._windowitem_2.PerformClick()
                       Application.DoEvents()
                       Assert.Equal(0, icon(children(1)).Left)
                       Assert.Equal(main.Controls.OfType(Of MdiClient)().Single().ClientSize.Height, icon(children(1)).Bottom)
                   Finally
                       For Each c In children : c.Close() : Next
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' 結合オプション keeps its boxes in the settings and in the merge's switches. With the name
    ''' boxes on, 結合 finds the other timetable's classes, teachers and lessons by name and adds only
    ''' the new lesson, whose piece on a period its class already uses is left unplaced (the two
    ''' clash boxes on) with a message; with them off, every class and lesson comes in again (and
    ''' nothing more). A file that isn't a timetable is refused with the loader's message and changes
    ''' nothing.
    ''' </summary>
    <Fact>
    Public Sub MergeBringsInTheOtherTimetableAsItsOptionsSay()
        UI.Run(Sub()
                   Dim folder = NewFolder()
                   Dim a = IO.Path.Combine(folder, "a.idex")
                   Dim b = IO.Path.Combine(folder, "b.idex")
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 1)
                   Assert.Equal(0, Timetable.Save(a))
                   ' b: a and two lessons more, 江藤's 国語 for 1-1 on 月1 (where a has 青木's 国語
                   ' for 1-1) and for 1-2 on 火1.
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   Timetable.AddLessons("江藤", "国語", 1, {"1-1", "1-2"})
                   frmJyugyo.Instance.Close()
                   Timetable.Place(8, 1, 1)
                   Timetable.Place(9, 2, 1)
                   Assert.Equal(0, Timetable.Save(b))

                   Timetable.Open(a)
                   MergeOptions(True)
                   Assert.Equal("1", GetSetting("belneDexT", "OPTION", "OPTMC"))
                   Assert.Equal("1", GetSetting("belneDexT", "OPTION", "OPTMdbl"))
                   Dim seen = UI.ChoosingFile(b, Sub() mdi2020.Instance.menuketuM_Click(Nothing, EventArgs.Empty))
                   Assert.Contains(seen, Function(s) s.Contains("ほかの授業と重複するコマが残りゴマとなりました"))
                   ' The one clash (1-1 on 月1) is written to the log once.
                   Assert.Equal(2, fmLOG.Instance.Text1.Text.Split({"重複するので残り駒としました"}, StringSplitOptions.None).Length)
                   Assert.Equal(3, gintClass)
                   Assert.Equal(4, gintTeach)
                   Assert.Equal(9, gintJyugyo)
                   Assert.Equal({"江藤", "江藤"}, {8, 9}.Select(Function(j) Trim(Teach(JUGYO(j).CRLT(0).intT).strName)))
                   Assert.Equal({"1-1", "1-2"}, {8, 9}.Select(Function(j) Trim(Class_Renamed(JUGYO(j).CRLT(0).intC).strName)))
                   Assert.Empty(Pieces(8))
                   Assert.Equal(1, JUGYO(8).numMAX)
                   Assert.Equal({"2-1"}, Pieces(9))
                   Assert.Equal({"1-1"}, Pieces(1))
                   Assert.EndsWith(" + b.idex", mdi2020.Instance.Text)

                   Timetable.Open(a)
                   MergeOptions(False)
                   UI.ChoosingFile(b, Sub() mdi2020.Instance.menuketuM_Click(Nothing, EventArgs.Empty))
                   Assert.Equal(6, gintClass)
                   Assert.Equal(8, gintTeach)
                   Assert.Equal(7 + 9, gintJyugyo)
                   Assert.Equal({"1-1", "1-2", "1-3", "1-1", "1-2", "1-3"}, Enumerable.Range(1, 6).Select(Function(c) Trim(Class_Renamed(c).strName)))

                   Dim junk = IO.Path.Combine(folder, "junk.idex")
                   IO.File.WriteAllText(junk, "時間割ではありません" & vbCrLf & "1,2,3" & vbCrLf)
                   Timetable.Open(a)
                   ' The loader's prompt on a failed read, システムのエンコード, answered いいえ.
                   seen = UI.ChoosingFile(junk, Sub() mdi2020.Instance.menuketuM_Click(Nothing, EventArgs.Empty), Function(f) If(f.Controls.Cast(Of Control)().Any(Function(c) c.Text = "No"), DialogResult.No, Timetable.NotSaving(f)))
                   Assert.Contains(seen, Function(s) s.Contains("データを正しく読み込めませんでした"))
                   Assert.Equal(3, gintClass)
                   Assert.Equal(7, gintJyugyo)

                   ' A file gone since it was chosen is not a completed load for either loader.
                   Dim gone = IO.Path.Combine(folder, "gone.idex")
                   Dim loaded = 0
                   seen = UI.AnsweringOK(Sub() loaded = ketugou.funGetIdexFileM(gone))
                   Assert.Contains(seen, Function(s) s.Contains("指定されたファイルが見つかりません"))
                   Assert.NotEqual(0, loaded)
                   seen = UI.AnsweringOK(Sub() loaded = ketugou.funGetIdeFileM(IO.Path.ChangeExtension(gone, ".ide")))
                   Assert.Contains(seen, Function(s) s.Contains("指定されたファイルが見つかりません"))
                   Assert.NotEqual(0, loaded)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 連結 puts the other timetable's days after this one's: their names, and the pieces of the
    ''' lessons found by name on the new days (units added to the lesson). Days over 12 in all are
    ''' refused with a message.
    ''' </summary>
    <Fact>
    Public Sub JoinAppendsTheOtherTimetablesDays()
        UI.Run(Sub()
                   Dim a = IO.Path.Combine(NewFolder(), "a.idex")
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 1)
                   Timetable.Place(6, 5, 2)
                   Assert.Equal(0, Timetable.Save(a))
                   Timetable.Open(a)
                   MergeOptions(True)

                   UI.ChoosingFile(a, Sub() mdi2020.Instance.menuketuJ_Click(Nothing, EventArgs.Empty))
                   Assert.Equal(10, gintDay)
                   Assert.Equal({"月曜日", "火曜日", "水曜日", "木曜日", "金曜日"}, gstrDay.Skip(6).Take(5))
                   Assert.Equal(3, gintClass)
                   Assert.Equal(7, gintJyugyo)
                   Assert.Equal({"1-1", "6-1"}, Pieces(1))
                   Assert.Equal(8, JUGYO(1).numMAX)
                   Assert.Equal({"10-2", "10-3", "5-2", "5-3"}, Pieces(6))
                   Assert.EndsWith(" ＋ a.idex", mdi2020.Instance.Text)

                   Dim seen = UI.ChoosingFile(a, Sub() mdi2020.Instance.menuketuJ_Click(Nothing, EventArgs.Empty))
                   Assert.Contains(seen, Function(s) s.Contains("日数の合計が１２日をこえるため連結処理できません"))
                   Assert.Equal(10, gintDay)
                   Assert.Equal(8, JUGYO(1).numMAX)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 分割 writes the days ticked in frmMerBName, with their pieces, the school's names and all
    ''' lessons, to another timetable file (chosen in its save dialog) the loader reads; the other
    ''' days stay here. Splitting with no day ticked is refused with a message, and キャンセル, in
    ''' the window or in its save dialog, changes nothing.
    ''' </summary>
    <Fact>
    Public Sub SplitWritesTheTickedDaysToAnotherTimetable()
        UI.Run(Sub()
                   Dim folder = NewFolder()
                   Dim a = IO.Path.Combine(folder, "a.idex")
                   Dim b = IO.Path.Combine(folder, "b.idex")
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 1)
                   Timetable.Place(2, 4, 3)
                   Timetable.Place(6, 5, 2)
                   Assert.Equal(0, Timetable.Save(a))
                   Timetable.Open(a)

                   ' frmMerBName: tick the days, empty the file box, then press the buttons in order.
                   Dim ticking = Function(days As Integer(), buttons As String()) As Func(Of Form, DialogResult)
                                     Return Function(f)
                                                If TypeOf f IsNot frmMerBName Then Return Timetable.NotSaving(f)
                                                f.BeginInvoke(Sub()
                                                                  Dim d = CType(f, frmMerBName)
                                                                  For Each day In days
                                                                      d.ListDay.SetItemChecked(day - 1, True)
                                                                  Next
                                                                  d.Text1.Text = ""
                                                                  For Each button In buttons
                                                                      If button = "分割" Then d._Command1_1.PerformClick() Else d._Command1_0.PerformClick()
                                                                  Next
                                                              End Sub)
                                                Return DialogResult.None
                                            End Function
                                 End Function
                   UI.Answering(Sub() mdi2020.Instance.menuBUN_Click(Nothing, EventArgs.Empty), ticking({}, {"キャンセル"}))
                   Assert.Equal(5, gintDay)
                   Assert.False(IO.File.Exists(b))
                   Dim seen = UI.Answering(Sub() mdi2020.Instance.menuBUN_Click(Nothing, EventArgs.Empty), ticking({}, {"分割", "キャンセル"}))
                   Assert.Contains(seen, Function(s) s.Contains("別のファイルに出力する曜日にチェックをつけてください"))
                   Assert.Equal(5, gintDay)
                   Assert.False(IO.File.Exists(b))

                   UI.ChoosingFile(b, Sub() mdi2020.Instance.menuBUN_Click(Nothing, EventArgs.Empty), ticking({4, 5}, {"分割"}))
                   Assert.Equal(3, gintDay)
                   Assert.Equal({"1-1"}, Pieces(1))
                   Assert.Empty(Pieces(2))
                   Assert.Equal(3, JUGYO(2).numMAX)
                   Assert.Equal(0, JUGYO(6).numMAX)
                   UI.ChoosingFile(Nothing, Sub() mdi2020.Instance.menuBUN_Click(Nothing, EventArgs.Empty), ticking({1}, {"分割", "キャンセル"}))
                   Assert.Equal(3, gintDay)

                   Timetable.Open(b)
                   Assert.Equal(2, gintDay)
                   Assert.Equal({"木曜日", "金曜日"}, gstrDay.Skip(1).Take(2))
                   Assert.Equal("テスト学校", gstrGName)
                   Assert.Equal(7, gintJyugyo)
                   Assert.Equal({"1-3"}, Pieces(2))
                   Assert.Equal(1, JUGYO(2).numMAX)
                   Assert.Equal({"2-2", "2-3"}, Pieces(6))
                   Assert.Empty(Pieces(1))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The split's save to a name no file can take (a folder of that name) asks for another place:
    ''' キャンセル there, or in the file dialog, ends the save as cancelled (1); another place that
    ''' takes no file either asks again; and a save after it writes. For .idex and .ide alike.
    ''' </summary>
    <Fact>
    Public Sub SplitSaveToANameNoFileCanTakeIsCancelledOrAsksAgain()
        UI.Run(Sub()
                   Dim folder = NewFolder()
                   Timetable.NewSmall()
                   ' The whole timetable as the split's output, as DroppedIdeFileOpensTheSameTimetable does.
                   Dim days(14) As Short
                   days(0) = gintDay
                   For d = 1 To gintDay : days(d) = d : Next
                   ketugou.sbunGM(days, 1)
                   For Each ext In {".idex", ".ide"}
                       Dim taken = IO.Path.Combine(folder, "c" & ext)
                       IO.Directory.CreateDirectory(taken)
                       Dim result = -1
                       UI.Answering(Sub() result = ketugou.funBunIdeFile(taken), Function(f) DialogResult.Cancel)
                       Assert.Equal(1, result)
                       result = -1
                       UI.ChoosingFile(Nothing, Sub() result = ketugou.funBunIdeFile(taken))
                       Assert.Equal(1, result)
                       ' /sys takes no new file, root or not: OK to the first prompt, キャンセル to the next.
                       Dim n = 0
                       result = -1
                       Dim seen = UI.ChoosingFile("/sys/c" & ext, Sub() result = ketugou.funBunIdeFile(taken),
                                                  Function(f)
                                                      n += 1
                                                      Return If(n = 1, DialogResult.OK, DialogResult.Cancel)
                                                  End Function)
                       Assert.Equal(1, result)
                       Assert.Equal(2, seen.Where(Function(s) s.Contains("アクセス権限がありません")).Count())
                       Dim b = IO.Path.Combine(folder, "b" & ext)
                       Assert.Equal(0, ketugou.funBunIdeFile(b))
                       Assert.True(IO.File.Exists(b))
                   Next
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 一括入替え (frmMersasikae) moves the placed pieces with what is dragged: a day header onto
    ''' another swaps the two days, a period header the two periods, a cell another cell; a cell
    ''' double-clicked takes the day and period chosen in frmMerDayHourSet. OK applies it all (and
    ''' a block split apart becomes single pieces); キャンセル changes nothing. Closing after a
    ''' change asks, and キャンセル there keeps the window and the change until the next close.
    ''' </summary>
    <Fact>
    Public Sub BulkSwapMovesThePlacedPieces()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 1)
                   Timetable.Place(2, 4, 3)
                   Timetable.Place(6, 5, 2)

                   SwapWindow(Sub(f, w, h)
                                  Drag(f.PicY, New Drawing.Point(CInt(0.5 * w), 5), New Drawing.Point(CInt(3.5 * w), 5))
                                  f._Command1_2.PerformClick()
                              End Sub)
                   Assert.Equal({"1-1"}, Pieces(1))

                   SwapWindow(Sub(f, w, h)
                                  ' 月 and 木; periods 1 and 2; cell 金2 and 水6.
                                  Drag(f.PicY, New Drawing.Point(CInt(0.5 * w), 5), New Drawing.Point(CInt(3.5 * w), 5))
                                  Drag(f.PicJ, New Drawing.Point(5, CInt(0.5 * h)), New Drawing.Point(5, CInt(1.5 * h)))
                                  Drag(f.Picture1, New Drawing.Point(CInt(4.5 * w), CInt(0.5 * h)), New Drawing.Point(CInt(2.5 * w), CInt(5.5 * h)))
                                  f._Command1_0.PerformClick()
                              End Sub)
                   Assert.Equal({"4-2"}, Pieces(1))
                   Assert.Equal({"1-3"}, Pieces(2))
                   Assert.Equal({"3-6", "5-3"}, Pieces(6))
                   Assert.Equal({20, 20}, JUGYO(6).intHOPT.Skip(1).Take(2).Select(Function(o) CInt(o)))
                   Assert.Equal(4, JUGYO(1).numMAX)

                   ' 水1 takes what is on 木2; closed, キャンセル keeps the window and the change, and
                   ' the next close asks again.
                   Dim seen = SwapWindow(Sub(f, w, h)
                                             Dim cell As New Drawing.Point(CInt(2.5 * w), CInt(0.5 * h))
                                             Drag(f.Picture1, cell, cell)
                                             CallPrivate(f.Picture1, "OnDoubleClick", EventArgs.Empty)
                                             f.Close()
                                             Assert.True(f.Visible)
                                             f.Close()
                                         End Sub, cancels:=1)
                   Assert.Equal(2, seen.Where(Function(s) s.Contains("一括入替えを行いますか")).Count())
                   Assert.Equal({"3-1", "4-2"}, Pieces(1))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' frmMerDayHourSet, as 一括入替え opens it on a double-clicked cell (gintSelDD/gintSelHH hold the
    ''' cell's day and period, 0 for 授業無し), shows them on both lists; closed untouched, it asks
    ''' nothing and keeps them. Changed and closed, キャンセル keeps it open until the next close.
    ''' </summary>
    <Fact>
    Public Sub DayHourDialogShowsTheCellAndClosesUntouched()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim shown As New List(Of String)
                   Dim seen As New List(Of String)
                   For Each cell In {({3, 1}), ({0, 0})}
                       gintSelDD = cell(0) : gintSelHH = cell(1)
                       seen.AddRange(UI.Answering(Sub() Call New frmMerDayHourSet().ShowDialog(mdi2020.Instance),
                                                  Function(d)
                                                      If TypeOf d Is frmMerDayHourSet Then
                                                          Dim pick = CType(d, frmMerDayHourSet)
                                                          shown.Add(pick.ComboDD.SelectedIndex & "-" & pick.ComboHH.SelectedIndex)
                                                          d.BeginInvoke(Sub() pick.Close())
                                                          Return DialogResult.None
                                                      End If
                                                      Return DialogResult.No
                                                  End Function))
                       Assert.Equal(cell, {gintSelDD, gintSelHH})
                   Next
                   Assert.Equal({"3-1", "0-0"}, shown)
                   Assert.DoesNotContain(seen, Function(s) s.Contains("曜日と時限の指定を変更しますか"))

                   ' Changed and closed, キャンセル keeps it open; the next close asks again, and はい
                   ' takes the day and period chosen.
                   Dim stayed As Boolean
                   seen = UI.Answering(Sub() Call New frmMerDayHourSet().ShowDialog(mdi2020.Instance),
                                       Function(d)
                                           If TypeOf d Is frmMerDayHourSet Then
                                               Dim pick = CType(d, frmMerDayHourSet)
                                               d.BeginInvoke(Sub()
                                                                 pick.ComboDD.SelectedIndex = 4
                                                                 pick.ComboHH.SelectedIndex = 2
                                                                 pick.Close()
                                                                 stayed = pick.Visible
                                                                 pick.Close()
                                                             End Sub)
                                               Return DialogResult.None
                                           End If
                                           Return If(stayed, DialogResult.Yes, DialogResult.Cancel)
                                       End Function)
                   Assert.True(stayed)
                   Assert.Equal(2, seen.Where(Function(s) s.Contains("曜日と時限の指定を変更しますか")).Count())
                   Assert.Equal({4, 2}, {gintSelDD, gintSelHH})
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 帯の設定 (frmObiOption) keeps the band frame, start number and fixed periods; 帯スライドの実行
    ''' (frmObisasikae) numbers the band periods from the start number on and moves every piece to
    ''' the period that now carries its band, past a fixed period, which becomes a lesson of its own
    ''' for every class and teacher; a cell double-clicked takes the band chosen in frmObiDayHourSet.
    ''' Unplaced pieces stay, and so do (unplaced) those of a band no period carries. Closing after a
    ''' change asks as 一括入替え does. A start number outside the bands, and a double click on a
    ''' fixed period, are refused with messages.
    ''' </summary>
    <Fact>
    Public Sub BandSlideMovesThePiecesWithTheirBands()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 1)
                   Timetable.Place(2, 2, 1)
                   Timetable.Place(6, 5, 2)
                   Timetable.Place(3, 1, 6)
                   ' 選択A on 金5.
                   Timetable.PlaceElective(5, 5)
                   Assert.Equal(5, Sentaku(1).intDnum(1))
                   mdi2020.Instance.menuObiO_Click(mdi2020.Instance.menuObiO, EventArgs.Empty)
                   Dim o = Application.OpenForms.OfType(Of frmObiOption)().Single()
                   Dim seen = UI.AnsweringOK(Sub()
                                                 Type(o, o._Text2_0, "5", "Text2_Leave")
                                                 Type(o, o._Text2_1, "6", "Text2_Leave")
                                                 Type(o, o.Text1, "31", "Text1_Leave")
                                                 Type(o, o.Text1, "7", "Text1_Leave")
                                                 For Each box In {o._Text3_2, o._Text3_3, o._Text3_4, o._Text3_5, o._Text3_6}
                                                     Type(o, box, "", "Text3_Leave")
                                                 Next
                                                 Type(o, o._Text6_1, "", "Text6_Leave")
                                                 Type(o, o._Text6_2, "", "Text6_Leave")
                                                 ' A fixed period, 学活 on 水6.
                                                 Type(o, o._Text3_1, "水", "Text3_Leave")
                                                 Type(o, o._Text4_1, "6", "Text4_Leave")
                                                 Type(o, o._Text5_1, "学活", "Text5_Leave")
                                             End Sub)
                   Assert.Contains(seen, Function(s) s.Contains("開始の番号は、帯の範囲内で指定してください"))
                   Assert.Equal(7, ketugou.gintObiStart)
                   Assert.Equal("3", GetSetting("belneDexT", "OBI", "FD1"))

                   seen = UI.Answering(Sub() o.com2.PerformClick(),
                                       Function(f)
                                           If TypeOf f Is frmObisasikae Then
                                               f.BeginInvoke(Sub()
                                                                 Dim slide = CType(f, frmObisasikae)
                                                                 Dim w = slide.Picture1.ClientRectangle.Width / 5
                                                                 Dim h = slide.Picture1.ClientRectangle.Height / 6
                                                                 For Each cell In {New Drawing.Point(CInt(2.5 * w), CInt(5.5 * h)), New Drawing.Point(CInt(3.5 * w), CInt(5.5 * h))}
                                                                     CallPrivate(slide.Picture1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X, cell.Y, 0))
                                                                     CallPrivate(slide.Picture1, "OnDoubleClick", EventArgs.Empty)
                                                                 Next
                                                                 ' 月5 dragged onto 月4 and back; closed, キャンセル keeps the
                                                                 ' window and the changes, and the next close asks again.
                                                                 Drag(slide.Picture1, New Drawing.Point(CInt(0.5 * w), CInt(4.5 * h)), New Drawing.Point(CInt(0.5 * w), CInt(3.5 * h)))
                                                                 Drag(slide.Picture1, New Drawing.Point(CInt(0.5 * w), CInt(3.5 * h)), New Drawing.Point(CInt(0.5 * w), CInt(4.5 * h)))
                                                                 slide.Close()
                                                                 slide.Close()
                                                                 slide._Command1_0.PerformClick()
                                                             End Sub)
                                               Return DialogResult.None
                                           End If
                                           If f.Text = "終了" Then Return DialogResult.Cancel
                                           If TypeOf f Is frmObiDayHourSet Then
                                               f.BeginInvoke(Sub()
                                                                 Dim pick = CType(f, frmObiDayHourSet)
                                                                 pick.ComboObi.SelectedIndex = 1
                                                                 pick._Command1_1.PerformClick()
                                                             End Sub)
                                               Return DialogResult.None
                                           End If
                                           ' 番号を振りなおしますか: いいえ.
                                           If f.Text = "確認" AndAlso f.Controls.Cast(Of Control)().Any(Function(c) c.Text = "No") Then Return DialogResult.No
                                           Return Timetable.NotSaving(f)
                                       End Function)
                   Assert.Contains(seen, Function(s) s.Contains("固定の時間の設定済みです"))
                   Assert.Equal(2, seen.Where(Function(s) s.Contains("帯スライド処理を行いますか")).Count())
                   Assert.Contains(seen, Function(s) s.Contains("帯スライドを実行しますか"))
                   ' From 月1 on the periods carry bands 7, 8, ... (水6, fixed, left out; 30 wraps
                   ' to 1): 火1's piece (band 7) is on 月1, 月1's (1) on 金2, 金2-3's (26, 27) on
                   ' 木3-4; 木6 took band 1 by the double click. No period carries 月6 (6) or 金5
                   ' (29): their pieces stay, unplaced.
                   Assert.Equal({"1-1"}, Pieces(2))
                   Assert.Equal({"4-6", "5-2"}, Pieces(1))
                   Assert.Equal({"4-3", "4-4"}, Pieces(6))
                   Assert.Equal(5, JUGYO(1).numMAX)
                   Assert.Empty(Pieces(3))
                   Assert.Equal(4, JUGYO(3).numMAX)
                   Assert.True(Sentaku(1).intDnum.Skip(1).Take(2).All(Function(d) d = 0))
                   Assert.Equal(2, Sentaku(1).numMAX)
                   Assert.Equal(4, gintClass)
                   Assert.Equal("学活", Trim(Class_Renamed(4).strName))
                   Assert.Equal(7 + 3 + 4, gintJyugyo)
                   Assert.All(Enumerable.Range(8, 7), Sub(j) Assert.Equal({"3-6"}, Pieces(j)))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ' --- helpers ---

    ''' <summary>The day-period ("d-p") of each placed piece of JUGYO(lesson), sorted.</summary>
    Private Shared Function Pieces(ByVal lesson As Integer) As String()
        Return Enumerable.Range(1, JUGYO(lesson).numMAX).Where(Function(k) JUGYO(lesson).intDnum(k) > 0).
            Select(Function(k) JUGYO(lesson).intDnum(k) & "-" & JUGYO(lesson).intHnum(k)).OrderBy(Function(p) p).ToArray()
    End Function

    ''' <summary>結合オプション: every box on or off, then 閉じる.</summary>
    Private Shared Sub MergeOptions(ByVal onoff As Boolean)
        mdi2020.Instance.menuketugoOP_Click(mdi2020.Instance.menuketugoOP, EventArgs.Empty)
        Dim o = Application.OpenForms.OfType(Of frmMerOption)().Single()
        For Each box In {o.CheckC, o.CheckR, o.CheckL, o.CheckT, o.CheckAdd, o.CheckSAdd, o.CheckDB, o.Checkdbl}
            box.CheckState = If(onoff, CheckState.Checked, CheckState.Unchecked)
        Next
        o.Command1.PerformClick()
        Assert.Equal(If(onoff, 1, 0), ketugou.gintOPTMC)
        Assert.Equal(If(onoff, 1, 0), ketugou.gintOPTDbl)
    End Sub


    ''' <summary>
    ''' Opens 一括入替え (modeless) and lets act drag, click and close it (given the form and its
    ''' cell width and height); the messages are answered OK/Yes (the first cancels 「終了」 boxes
    ''' キャンセル) and frmMerDayHourSet with 木曜日 2.
    ''' </summary>
    Private Shared Function SwapWindow(ByVal act As Action(Of frmMersasikae, Double, Double), Optional ByVal cancels As Integer = 0) As List(Of String)
        Return UI.Answering(Sub()
                                mdi2020.Instance.menuketuSASIKAE.PerformClick()
                                Dim f = Application.OpenForms.OfType(Of frmMersasikae)().Single()
                                act(f, f.Picture1.ClientRectangle.Width / gintDay, f.Picture1.ClientRectangle.Height / gintHour)
                                Timetable.Settle(Function() Not f.Visible)
                            End Sub,
                            Function(f)
                                If TypeOf f Is frmMerDayHourSet Then
                                    f.BeginInvoke(Sub()
                                                      Dim pick = CType(f, frmMerDayHourSet)
                                                      pick.ComboDD.SelectedIndex = 4
                                                      pick.ComboHH.SelectedIndex = 2
                                                      pick._Command1_1.PerformClick()
                                                  End Sub)
                                    Return DialogResult.None
                                End If
                                If f.Text = "終了" AndAlso cancels > 0 Then cancels -= 1 : Return DialogResult.Cancel
                                Return Timetable.NotSaving(f)
                            End Function)
    End Function

    ''' <summary>A mouse drag on control c, pressed at one point and let go at another.</summary>
    Private Shared Sub Drag(ByVal c As Control, ByVal from As Drawing.Point, ByVal upto As Drawing.Point)
        CallPrivate(c, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, from.X, from.Y, 0))
        CallPrivate(c, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, upto.X, upto.Y, 0))
    End Sub

    ''' <summary>Types text into one of frmObiOption's boxes and leaves it (its check runs).</summary>
    Private Shared Sub Type(ByVal form As Form, ByVal box As Control, ByVal text As String, ByVal leave As String)
        box.Text = text
        CallPrivate(form, leave, box, EventArgs.Empty)
    End Sub

End Class

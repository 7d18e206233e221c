Option Strict Off
Option Explicit On

''' <summary>
''' Options (frmOption's tabs, frmOptionSP), auto colours, the info window, mark help, the
''' detail-window layout items, the undo menu and the settings menu's enabling.
''' </summary>
Public Class OptionTests

    ''' <summary>
    ''' Keeps the named registry sections of the program as they are and puts them back when
    ''' disposed: keys added since are deleted, changed ones rewritten. Keys that did not change
    ''' are not written, so the USER section's other values stay untouched.
    ''' </summary>
    Private Class SavedRegistry
        Implements IDisposable
        Private ReadOnly saved As New Dictionary(Of String, Dictionary(Of String, String))

        Public Sub New(ParamArray sections() As String)
            For Each s In sections
                saved(s) = Settings(s)
            Next
        End Sub

        Private Shared Function Settings(ByVal section As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            Dim all As String(,) = Nothing
            Try
                all = GetAllSettings(DefinitionOfL.gconstRegName, section)
            Catch ex As ArgumentException
            End Try
            If all IsNot Nothing Then
                For i = 0 To all.GetUpperBound(0)
                    d(all(i, 0)) = all(i, 1)
                Next
            End If
            Return d
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each s In saved.Keys
                Dim now = Settings(s)
                For Each k In now.Keys
                    If Not saved(s).ContainsKey(k) Then DeleteSetting(DefinitionOfL.gconstRegName, s, k)
                Next
                For Each kv In saved(s)
                    If Not now.ContainsKey(kv.Key) OrElse now(kv.Key) <> kv.Value Then SaveSetting(DefinitionOfL.gconstRegName, s, kv.Key, kv.Value)
                Next
            Next
        End Sub
    End Class

    Private Shared Function Reg(ByVal section As String, ByVal key As String) As String
        Return GetSetting(DefinitionOfL.gconstRegName, section, key, "(none)")
    End Function

    Private Shared Sub CloseIfOpen(ByVal f As Form)
        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
    End Sub

    ''' <summary>
    ''' オプション: each menu item opens frmOption on its own tab, filled from the option globals
    ''' (as start-up reads them); a box changed there goes into its global and into the key that
    ''' start-up reads (section OPTION), and closing the window writes the options into the
    ''' current option set (section OPTION and the set's number).
    ''' </summary>
    <Fact>
    Public Sub OptionTabsShowTheGlobalsAndSaveEachChangeWhereStartUpReadsIt()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Using New SavedRegistry("OPTION", "OPTION0", "USER")
                       SaveSetting(DefinitionOfL.gconstRegName, "USER", "gstrOptReg", "0")
                       gintOPTMAX = 5
                       gintOPTREN = -4
                       gintSIKO = 6
                       gintJOHOV = 1
                       gintItteView = 0
                       CloseIfOpen(frmOption.Instance)
                       UI.AnsweringOK(Sub()
                                          main.menuOption1_Click(main.menuOption1, EventArgs.Empty)
                                          Settle()
                                      End Sub)
                       Dim f = frmOption.Instance
                       Try
                           Assert.True(f.Visible)
                           Assert.Same(f.TabKoma, f.TabOptions.SelectedTab)
                           Assert.Equal(CheckState.Checked, f.CheckJIKAN.CheckState)
                           Assert.Equal("5", f.TextDAY.Text)
                           Assert.Equal(CheckState.Unchecked, f.CheckREN.CheckState)
                           Assert.Equal("4", f.TextRen.Text)
                           Assert.False(f.TextRen.Enabled)
                           Assert.True(f._Option1_6.Checked)

                           ' A number kept with its sign: ticking brings back the size.
                           f.CheckREN.CheckState = CheckState.Checked
                           Assert.Equal(4, gintOPTREN)
                           Assert.True(f.TextRen.Enabled)
                           Assert.Equal("4", Reg("OPTION", "OPTREN"))
                           f._Option1_18.Checked = True
                           Assert.Equal(18, gintSIKO)
                           Assert.Equal("18", Reg("OPTION", "SIKO"))

                           ' 表示＆その他ｵﾌﾟｼｮﾝを開く: the other tab, filled when it is shown.
                           UI.AnsweringOK(Sub() f.Command5.PerformClick())
                           Assert.Same(f.TabHyoji, f.TabOptions.SelectedTab)
                           Assert.Equal(CheckState.Checked, f.CheckRY.CheckState)
                           f.CheckRY.CheckState = CheckState.Unchecked
                           Assert.Equal(0, gintJOHOV)
                           Assert.Equal("0", Reg("OPTION", "JOHOV"))
                           ' Blue frames: every remembered change, then only the last one.
                           Assert.False(f.CheckItteV.Enabled)
                           f.CheckItteVA.CheckState = CheckState.Checked
                           Assert.Equal(2, gintItteView)
                           Assert.True(f.CheckItteV.Enabled)
                           f.CheckItteV.CheckState = CheckState.Checked
                           Assert.Equal(1, gintItteView)
                           Assert.Equal("1", Reg("OPTION", "ITTEVIEW"))

                           ' The piece tab's own item brings the same window back to its tab.
                           main.menuOptionV_Click(main.menuOptionV, EventArgs.Empty)
                           Assert.Same(f.TabHyoji, f.TabOptions.SelectedTab)
                           main.menuOption1_Click(main.menuOption1, EventArgs.Empty)
                           Assert.Same(f, frmOption.Instance)
                           Assert.Same(f.TabKoma, f.TabOptions.SelectedTab)

                           ' 閉じる: the options go into the current set too.
                           f.Command1.PerformClick()
                           Assert.True(f.IsDisposed)
                           Assert.Equal("4", Reg("OPTION0", "OPTREN"))
                           Assert.Equal("18", Reg("OPTION0", "SIKO"))
                           Assert.Equal("5", Reg("OPTION0", "OPTMAX"))
                       Finally
                           CloseIfOpen(f)
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' The number boxes take a number in their range (full-width digits too), keep the sign of
    ''' their check box, and refuse anything else with their message, keeping the value.
    ''' </summary>
    <Fact>
    Public Sub NumberBoxesRefuseAValueOutOfRangeWithTheirMessage()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Using New SavedRegistry("OPTION", "OPTION0", "USER")
                       gintOPTREN = 4
                       gintOPT1JKN = -1
                       gintTryLIMIT = 30
                       CloseIfOpen(frmOption.Instance)
                       UI.AnsweringOK(Sub()
                                          mdi2020.Instance.menuOption1_Click(mdi2020.Instance.menuOption1, EventArgs.Empty)
                                          Settle()
                                      End Sub)
                       Dim f = frmOption.Instance
                       Try
                           f.TextRen.Text = "２"
                           f.TextRen.ForceLeave()
                           Assert.Equal(2, gintOPTREN)
                           Assert.Equal("2", Reg("OPTION", "OPTREN"))
                           For Each wrong In {"7", "0", "x"}
                               f.TextRen.Text = wrong
                               Dim seen = UI.AnsweringOK(Sub() f.TextRen.ForceLeave())
                               Assert.Contains(seen, Function(s) s.Contains("時限数は１～一日の時限数までの範囲で"))
                               Assert.Equal(2, gintOPTREN)
                               Assert.Equal("2", Reg("OPTION", "OPTREN"))
                           Next
                           ' The refused box keeps the focus until it holds a number it takes.
                           f.TextRen.Text = "2"

                           ' 一日に最低何時間空ける: fewer than the periods of a day (6).
                           f.Check1Jikan.CheckState = CheckState.Checked
                           Assert.Equal(1, gintOPT1JKN)
                           f.Text1JKN.Text = "6"
                           Dim refused = UI.AnsweringOK(Sub() f.Text1JKN.ForceLeave())
                           Assert.Contains(refused, Function(s) s.Contains("時限数は１日の時限数より少ない範囲で"))
                           Assert.Equal(1, gintOPT1JKN)
                           f.Text1JKN.Text = "2"
                           f.Text1JKN.ForceLeave()
                           Assert.Equal(2, gintOPT1JKN)
                           Assert.Equal("2", Reg("OPTION", "OPT1JKN"))

                           ' The time limit: 5 to 600 seconds.
                           f.TextTRY.Text = "700"
                           refused = UI.AnsweringOK(Sub() f.TextTRY.ForceLeave())
                           Assert.Contains(refused, Function(s) s.Contains("考慮時間は５～６００秒の範囲で"))
                           Assert.Equal(30, gintTryLIMIT)
                           f.TextTRY.Text = "120"
                           f.TextTRY.ForceLeave()
                           Assert.Equal(120, gintTryLIMIT)
                           Assert.Equal("120", Reg("OPTION", "OPTTRYLIMIT"))
                       Finally
                           CloseIfOpen(f)
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' A teacher's own 一日に最低何時間空ける, once ticked, keeps a count of 1 or more: a 0 typed into it
    ''' is refused again when the tick box is left, and the count stays.
    ''' </summary>
    <Fact>
    Public Sub TeacherFreePeriodsCountRefusesZero()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   frmShows.TeaShow("1")
                   Settle()
                   Dim t = mdi2020.Instance.MdiChildren.OfType(Of frmTeachS)().Single()
                   Try
                       t.CheckNJKN.CheckState = CheckState.Checked
                       Assert.Equal(1, Teach(1).optNJKN)
                       UI.AnsweringOK(Sub() t.Text1JKN.Text = "0")
                       Dim refused = UI.AnsweringOK(Sub() CallPrivate(t, "CheckNJKN_Leave", t.CheckNJKN, EventArgs.Empty))
                       Assert.Contains(refused, Function(s) s.Contains("時限数は１日の時限数より少ない範囲で"))
                       Assert.Equal(1, Teach(1).optNJKN)
                       Assert.Equal(CheckState.Checked, t.CheckNJKN.CheckState)
                   Finally
                       CloseIfOpen(t)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' オプション設定の切り替え: leaving a set keeps its values in its own section, choosing a set
    ''' brings its values back (and remembers it for the next start), 全解除 switches the options
    ''' off and remembers the set it came from; a double-click renames a set (an empty name keeps
    ''' the old one).
    ''' </summary>
    <Fact>
    Public Sub SwitchingOptionSetsKeepsEachSetsValues()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Using New SavedRegistry("OPTION", "OPTION0", "OPTION1", "OPTION2", "OPTION4", "USER")
                       SaveSetting(DefinitionOfL.gconstRegName, "USER", "gstrOptReg", "0")
                       gintOPTREN = 4
                       gintOPTMAX = 5
                       gintABC = 1
                       CloseIfOpen(frmOption.Instance)
                       UI.AnsweringOK(Sub()
                                          mdi2020.Instance.menuOption1_Click(mdi2020.Instance.menuOption1, EventArgs.Empty)
                                          Settle()
                                      End Sub)
                       Dim f = frmOption.Instance
                       Try
                           Assert.True(f._Option2_0.Checked)

                           f._Option2_1.Checked = True
                           Assert.Equal("1", gstrOptReg)
                           Assert.Equal("1", Reg("USER", "gstrOptReg"))
                           Assert.Equal("4", Reg("OPTION0", "OPTREN"))
                           f.CheckREN.CheckState = CheckState.Unchecked
                           Assert.Equal(-4, gintOPTREN)

                           f._Option2_0.Checked = True
                           Assert.Equal("-4", Reg("OPTION1", "OPTREN"))
                           Assert.Equal(4, gintOPTREN)
                           Assert.Equal(CheckState.Checked, f.CheckREN.CheckState)

                           f._Option2_4.Checked = True
                           Assert.Equal("4", Reg("USER", "gstrOptReg"))
                           Assert.Equal("0", Reg("USER", "gstrPRVOptReg"))
                           Assert.Equal(-4, gintOPTREN)
                           Assert.Equal(-5, gintOPTMAX)
                           Assert.Equal(0, gintABC)
                           Assert.Equal(CheckState.Unchecked, f.CheckREN.CheckState)
                           Assert.Equal(CheckState.Unchecked, f.CheckJIKAN.CheckState)

                           f._Option2_0.Checked = True
                           Assert.Equal(4, gintOPTREN)
                           Assert.Equal(5, gintOPTMAX)
                           Assert.Equal(1, gintABC)

                           ' A double-click on a set's button asks for its name.
                           Dim press = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
                           For Each name In {"夏の設定", "  "}
                               Dim asked = UI.Answering(Sub() press.Invoke(f._Option2_2, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)}),
                                                        Function(box)
                                                            box.Controls.OfType(Of TextBox)().Single().Text = name
                                                            Return DialogResult.OK
                                                        End Function)
                               Assert.Contains(asked, Function(s) s.Contains("オプション設定名変更"))
                           Next
                           Assert.Equal("夏の設定", f._Option2_2.Text)
                           Assert.Equal("夏の設定", Reg("OPTION2", "SetteiName"))
                       Finally
                           CloseIfOpen(f)
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' カラー自動設定: 自動設定 gives each class and teacher a colour and ticks its box; 全クリア
    ''' takes the colours away and unticks it.
    ''' </summary>
    <Fact>
    Public Sub AutoColoursColourTheClassesAndTeachers()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   main.menuColor_Click(main.menuColor, EventArgs.Empty)
                   Dim c = frmColor.Instance
                   Try
                       Assert.True(c.Visible)
                       c._Command1_0.PerformClick()
                       c._Command4_0.PerformClick()
                       For i = 1 To gintClass
                           Assert.NotEqual(0, Class_Renamed(i).lngColor)
                       Next
                       For i = 1 To gintTeach
                           Assert.NotEqual(0, Teach(i).lngColor)
                       Next
                       ' Names with another first letter get another colour.
                       Assert.NotEqual(Teach(1).lngColor, Teach(2).lngColor)
                       Assert.Equal(CheckState.Checked, c.Check1.CheckState)
                       Assert.Equal(1, gintCColorFlg)
                       Assert.Equal(1, gintTColorFlg)

                       c._Command1_1.PerformClick()
                       For i = 1 To gintClass
                           Assert.Equal(0, Class_Renamed(i).lngColor)
                       Next
                       Assert.Equal(CheckState.Unchecked, c.Check1.CheckState)
                       Assert.Equal(0, gintCColorFlg)
                       Assert.NotEqual(0, Teach(1).lngColor)
                   Finally
                       CloseIfOpen(c)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Before any timetable is opened or made (no days and periods, no classes yet), the info
    ''' window's 状況１ asks for a timetable file to be opened or made first.
    ''' </summary>
    <Fact>
    Public Sub InfoWindowBeforeAnyTimetableAsksToOpenOrMakeOne()
        UI.Run(Sub()
                   Timetable.NewEmpty()
                   Dim main = mdi2020.Instance
                   CloseIfOpen(frmAutoReport.Instance)
                   gintDay = 0 : gintHour = 0
                   Try
                       main.menuView_Click(main.menuView, EventArgs.Empty)
                       Settle()
                       Dim report = frmAutoReport.Instance
                       Assert.True(report.Visible)
                       Assert.Contains("クラス設定：未設定", report._Label2_1.Text)
                       Assert.Equal("状況１：時間割ファイルを開いて読み込むか新規に設定して下さい", report._Label3_1.Text)
                   Finally
                       CloseIfOpen(frmAutoReport.Instance)
                       gintDay = 5 : gintHour = 6
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' 情報表示 opens the info window with the timetable's counts and ticks the item; the item
    ''' again closes it. マークヘルプ shows the mark legend, and again brings the same window.
    ''' </summary>
    <Fact>
    Public Sub InfoWindowAndMarkHelpOpenFromTheirItems()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   CloseIfOpen(frmAutoReport.Instance)
                   Assert.False(main.menuView.Checked)
                   main.menuView_Click(main.menuView, EventArgs.Empty)
                   Settle()
                   Dim report = frmAutoReport.Instance
                   Assert.True(report.Visible)
                   Assert.True(main.menuView.Checked)
                   Assert.Contains("3 クラス", report._Label2_1.Text)
                   Assert.Contains("4 人", report._Label2_4.Text)
                   Assert.Contains("テスト時間割", report._Label1_1.Text)
                   main.menuView_Click(main.menuView, EventArgs.Empty)
                   Assert.True(report.IsDisposed)
                   Assert.False(main.menuView.Checked)

                   CloseIfOpen(frmMark.Instance)
                   main.menuMKHelp_Click(main.menuMKHelp, EventArgs.Empty)
                   Dim mark = frmMark.Instance
                   Try
                       Assert.True(mark.Visible)
                       Assert.NotNull(mark.Picture1.Image)
                       main.menuMKHelp_Click(main.menuMKHelp, EventArgs.Empty)
                       Assert.Same(mark, frmMark.Instance)
                       Assert.Equal(1, main.MdiChildren.Count(Function(f) f.Name = "frmMark"))
                   Finally
                       CloseIfOpen(mark)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' 詳細表示の設定 and タイル表示の設定 (the same four items): 上部を隠す / 隠さず hide or show the top
    ''' of every detail window, 設定モード / 手直しモード switch them between setting and fixing; an
    ''' open teacher window follows at once.
    ''' </summary>
    <Fact>
    Public Sub DetailLayoutItemsSwitchEveryDetailWindow()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   frmShows.TeaShow("1")
                   Settle()
                   Dim t = main.MdiChildren.OfType(Of frmTeachS)().Single()
                   Try
                       main.menuLock.PerformClick()
                       Assert.All(Enumerable.Range(1, gintTeach), Sub(i) Assert.Equal(10, Teach(i).iLock))
                       Assert.Equal(10, Class_Renamed(1).iLock)
                       Assert.False(t.TabControl1.Visible)
                       Assert.Equal("全て表示", t.comMODE.Text)

                       main.menuZen22.PerformClick()
                       Assert.Equal(11, Teach(2).iLock)
                       Assert.Equal(11, Lesson(1).iLock)
                       Assert.True(t.Frame3.Visible)
                       Assert.Equal("設定へ", t.Command2.Text)

                       main.menuUnlock2.PerformClick()
                       Assert.Equal(1, Teach(1).iLock)
                       Assert.Equal(1, Room(1).iLock)
                       Assert.True(t.TabControl1.Visible)

                       main.menuZen1.PerformClick()
                       Assert.Equal(0, Teach(1).iLock)
                       Assert.True(t.Frame2.Visible)
                       Assert.Equal("手直しへ", t.Command2.Text)

                       main.menuLock2.PerformClick()
                       main.menuZen2.PerformClick()
                       Assert.Equal(11, Teach(3).iLock)
                       main.menuUnlock.PerformClick()
                       main.menuZen12.PerformClick()
                       Assert.Equal(0, Teach(3).iLock)
                   Finally
                       CloseIfOpen(t)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' 一手戻し: changes to the lesson and teacher tables (a lesson placed in 授業の設定, the
    ''' teachers' auto colours) are remembered step by step; 一手戻す restores the tables one step at
    ''' a time, 一手戻しUndo applies the steps again, 記憶のクリア forgets them (undo then changes
    ''' nothing); the menu tells how many steps it remembers each way.
    ''' </summary>
    <Fact>
    Public Sub UndoRestoresAChangeAndRedoReappliesIt()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   ' Remembering on, as start-up reads it (USER ITTE).
                   gintItteFLG = 1
                   subMenuSET()
                   main.menuIttecls_Click(main.menuIttecls, EventArgs.Empty)
                   main.menuItte.ShowDropDown()
                   Assert.False(main.menuItteModosi.Enabled)
                   main.menuItte.HideDropDown()

                   Timetable.Place(1, 2, 3)
                   Assert.Equal(2, JUGYO(1).intDnum(1))
                   main.menuColor_Click(main.menuColor, EventArgs.Empty)
                   Dim c = frmColor.Instance
                   Try
                       Dim colours = Function() Enumerable.Range(1, gintTeach).Select(Function(i) Teach(i).lngColor).ToArray()
                       Dim plain = colours()
                       c._Command4_0.PerformClick()
                       Dim coloured = colours()
                       Assert.NotEqual(plain, coloured)

                       main.menuItte.ShowDropDown()
                       Assert.True(main.menuItteModosi.Enabled)
                       Assert.Equal(" (2手記憶)", main.MenuIttebar.Text)
                       Assert.False(main.menuItteModosiUndo.Enabled)
                       main.menuItte.HideDropDown()

                       main.menuItteModosi_Click(main.menuItteModosi, EventArgs.Empty)
                       Assert.Equal(plain, colours())
                       Assert.Equal(2, JUGYO(1).intDnum(1))
                       main.menuItteModosi_Click(main.menuItteModosi, EventArgs.Empty)
                       Assert.Equal(0, JUGYO(1).intDnum(1))
                       Assert.Equal(0, JUGYO(1).intHnum(1))
                       main.menuItte.ShowDropDown()
                       Assert.False(main.menuItteModosi.Enabled)
                       Assert.True(main.menuItteModosiUndo.Enabled)
                       Assert.Equal(" (2手記憶)", main.MenuIttebarU.Text)
                       main.menuItte.HideDropDown()

                       main.menuItteModosiUndo_Click(main.menuItteModosiUndo, EventArgs.Empty)
                       Assert.Equal(2, JUGYO(1).intDnum(1))
                       Assert.Equal(3, JUGYO(1).intHnum(1))
                       Assert.Equal(plain, colours())
                       main.menuItteModosiUndo_Click(main.menuItteModosiUndo, EventArgs.Empty)
                       Assert.Equal(coloured, colours())

                       main.menuIttecls_Click(main.menuIttecls, EventArgs.Empty)
                       Assert.Equal(0, ItteCount)
                       main.menuItteModosi_Click(main.menuItteModosi, EventArgs.Empty)
                       Assert.Equal(coloured, colours())
                       Assert.Equal(2, JUGYO(1).intDnum(1))
                       main.menuItte.ShowDropDown()
                       Assert.False(main.menuItteModosi.Enabled)
                       Assert.False(main.menuItteModosiUndo.Enabled)
                       main.menuItte.HideDropDown()
                   Finally
                       CloseIfOpen(c)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' 記憶しない: nothing is remembered (undo leaves the change) and the choice is saved for the
    ''' next start; 処理優先の控えめ記憶: the history is capped by the timetable's size, so the
    ''' oldest step goes once the cap is passed.
    ''' </summary>
    <Fact>
    Public Sub RememberingOffAndModestRememberingAreSavedAndKeepTheirHistory()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Using New SavedRegistry("USER")
                       gintItteFLG = 1
                       subMenuSET()
                       main.menuColor_Click(main.menuColor, EventArgs.Empty)
                       Dim c = frmColor.Instance
                       Try
                           main.menuItteNot_Click(main.menuItteNot, EventArgs.Empty)
                           Assert.True(main.menuItteNot.Checked)
                           Assert.Equal(0, gintItteFLG)
                           Assert.Equal("0", Reg("USER", "ITTE"))
                           c._Command1_0.PerformClick()
                           main.menuItteModosi_Click(main.menuItteModosi, EventArgs.Empty)
                           Assert.NotEqual(0, Class_Renamed(1).lngColor)

                           main.menuItteNot_Click(main.menuItteNot, EventArgs.Empty)
                           Assert.False(main.menuItteNot.Checked)
                           Assert.Equal(1, gintItteFLG)
                           Assert.Equal("1", Reg("USER", "ITTE"))
                           Assert.Equal(0, ItteCount)

                           main.menuItteLittle_Click(main.menuItteLittle, EventArgs.Empty)
                           Assert.True(main.menuItteLittle.Checked)
                           Assert.Equal(2, gintItteFLG)
                           Assert.Equal("2", Reg("USER", "ITTE"))
                           Assert.Equal(gintClass * 10, ItteCMAX)
                           ' Each auto colouring remembers every class: the cap (10 a class) is
                           ' passed at the twelfth, which drops the oldest step.
                           For k = 1 To 12
                               c._Command1_0.PerformClick()
                           Next
                           Assert.Equal(11, ItteCount)
                           main.menuItteModosi_Click(main.menuItteModosi, EventArgs.Empty)
                           Assert.Equal(10, ItteCount)

                           main.menuItteLittle_Click(main.menuItteLittle, EventArgs.Empty)
                           Assert.False(main.menuItteLittle.Checked)
                           Assert.Equal(1, gintItteFLG)
                           Assert.Equal("1", Reg("USER", "ITTE"))
                       Finally
                           CloseIfOpen(c)
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' 青枠: 記憶している変更を青枠で示す shows every remembered change, 直前の一手の変更だけ shows
    ''' only the last; switching the latter off goes back to every change; each choice is saved
    ''' where start-up reads it and the menu shows it. A piece moved in the last step is framed
    ''' only while one of them is on.
    ''' </summary>
    <Fact>
    Public Sub BlueFrameItemsChooseWhichChangesAreFramed()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Using New SavedRegistry("OPTION")
                       gintItteView = 0
                       gintItteFLG = 1
                       subMenuSET()
                       main.menuIttecls_Click(main.menuIttecls, EventArgs.Empty)
                       Timetable.Place(1, 2, 3)
                       ' A piece of the last step is framed only while a blue-frame item is on.
                       Assert.Equal(0, sItteModosiTZN(1, 1, 0, 2, 3))
                       main.menuItteViewAll_Click(main.menuItteViewAll, EventArgs.Empty)
                       Assert.Equal(2, gintItteView)
                       Assert.Equal("2", Reg("OPTION", "ITTEVIEW"))
                       Assert.True(main.menuItteViewAll.Checked)
                       Assert.Equal(1, sItteModosiTZN(1, 1, 0, 2, 3))
                       Assert.Equal(0, sItteModosiTZN(1, 3, 1, 0, 0))
                       main.menuItteView_Click(main.menuItteView, EventArgs.Empty)
                       Assert.Equal(1, gintItteView)
                       Assert.True(main.menuItteView.Checked)
                       Assert.False(main.menuItteViewAll.Checked)
                       Assert.Equal(1, sItteModosiTZN(1, 1, 0, 2, 3))
                       main.menuItteView_Click(main.menuItteView, EventArgs.Empty)
                       Assert.Equal(2, gintItteView)
                       Assert.False(main.menuItteView.Checked)
                       Assert.True(main.menuItteViewAll.Checked)
                       Assert.Equal("2", Reg("OPTION", "ITTEVIEW"))
                       main.menuItteViewAll_Click(main.menuItteViewAll, EventArgs.Empty)
                       Assert.Equal(0, gintItteView)
                       Assert.False(main.menuItteViewAll.Checked)
                       Assert.Equal("0", Reg("OPTION", "ITTEVIEW"))
                       Assert.Equal(0, sItteModosiTZN(1, 1, 0, 2, 3))
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' 設定と表示 opening: the lesson items wait until classes, rooms, subjects and teachers exist
    ''' (the info window says so), and are usable once they do.
    ''' </summary>
    <Fact>
    Public Sub SettingsMenuEnablesTheLessonItemsOnceNamesExist()
        UI.Run(Sub()
                   Timetable.NewEmpty()
                   Dim main = mdi2020.Instance
                   main.menuSettei.ShowDropDown()
                   main.menuSettei.HideDropDown()
                   Assert.False(main.menuJyugyo.Enabled)
                   Assert.False(main.menuSjyugyo.Enabled)
                   Assert.False(main.menuSjyugyoA.Enabled)
                   main.menuView_Click(main.menuView, EventArgs.Empty)
                   Timetable.Settle()
                   Assert.Contains("ｸﾗｽ等の登録が必須", frmAutoReport.Instance._Label2_5.Text)

                   Timetable.NewSmall()
                   main.menuJyugyo.Enabled = False
                   main.menuSettei.ShowDropDown()
                   main.menuSettei.HideDropDown()
                   Assert.True(main.menuJyugyo.Enabled)
                   Assert.True(main.menuSjyugyo.Enabled)
                   Assert.True(main.menuSjyugyoA.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' 提案マスクの設定: a click on a period of the mask panel masks it or clears it, saved where
    ''' start-up reads the mask. 科目の組合せ設定: a double-click on an A/B/C cell puts the subject
    ''' list over it and Enter keeps the choice (the blank row takes a new combination); 無効
    ''' switches a row off and 行削除 deletes it; each change can be undone.
    ''' </summary>
    <Fact>
    Public Sub MaskAndSubjectCombinationPanelsEditTheirTables()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   Using New SavedRegistry("OPTION", "OPTION0", "USER")
                       gintItteFLG = 1
                       gintMASK = New tbl1416(True)
                       gintMASK.iNM(0, 0) = 1
                       gintABC = 1
                       Array.Clear(gintOPTKam, 0, gintOPTKam.Length)
                       gintOPTKamMAX = 0
                       CloseIfOpen(frmOption.Instance)
                       UI.AnsweringOK(Sub()
                                          main.menuOption1_Click(main.menuOption1, EventArgs.Empty)
                                          Settle()
                                      End Sub)
                       Dim f = frmOption.Instance
                       Try
                           f.CommandMASK.PerformClick()
                           Assert.True(f.Picture5.Visible)
                           Dim up = GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance)
                           Dim cell = New MouseEventArgs(MouseButtons.Left, 1, CInt(f.Picture1.ClientRectangle.Width / gintDay * 1.5), CInt(f.Picture1.ClientRectangle.Height / gintHour * 2.5), 0)
                           up.Invoke(f.Picture1, {cell})
                           Assert.Equal(1, gintMASK.iNM(2, 3))
                           Assert.Equal(1, MainAndSub.fstriNMExpand(Reg("OPTION", "OPTMASK")).iNM(2, 3))
                           up.Invoke(f.Picture1, {cell})
                           Assert.Equal(0, gintMASK.iNM(2, 3))
                           Assert.Equal(0, MainAndSub.fstriNMExpand(Reg("OPTION", "OPTMASK")).iNM(2, 3))
                           f.Command4.PerformClick()
                           Assert.False(f.Picture5.Visible)

                           f.CommandABC.PerformClick()
                           Assert.True(f.Picture2.Visible)
                           Dim dbl = GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                           Dim enter = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
                           For Each pick In {(2, "数学"), (3, "理科")}
                               dbl.Invoke(f.grdABC, {New DataGridViewCellMouseEventArgs(pick.Item1, 1, 5, 5, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))})
                               Assert.True(f.ComboL.Visible)
                               f.ComboL.SelectedIndex = Array.IndexOf(Timetable.SubjectNames, pick.Item2) + 1
                               enter.Invoke(f.ComboL, {New KeyPressEventArgs(Chr(13))})
                               Assert.False(f.ComboL.Visible)
                               Assert.Equal(pick.Item2, f.grdABC.Item(pick.Item1, 1).Value)
                           Next
                           Assert.Equal(1, gintOPTKamMAX)
                           Assert.Equal(2, gintOPTKam(1, 1))
                           Assert.Equal(3, gintOPTKam(2, 1))

                           dbl.Invoke(f.grdABC, {New DataGridViewCellMouseEventArgs(1, 1, 5, 5, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))})
                           Assert.Equal(-2, gintOPTKam(1, 1))
                           Assert.Equal("無効", f.grdABC.Item(1, 1).Value)
                           main.menuItteModosi_Click(main.menuItteModosi, EventArgs.Empty)
                           Assert.Equal(2, gintOPTKam(1, 1))
                           f.CommandABC.PerformClick()
                           Assert.Equal("", f.grdABC.Item(1, 1).Value)
                           Assert.Equal("数学", f.grdABC.Item(2, 1).Value)
                           Assert.Equal(3, f.grdABC.RowCount)

                           dbl.Invoke(f.grdABC, {New DataGridViewCellMouseEventArgs(0, 1, 5, 5, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))})
                           Assert.Equal(0, gintOPTKamMAX)
                           Assert.Equal(0, gintOPTKam(1, 1))
                           f.Command2.PerformClick()
                           Assert.False(f.Picture2.Visible)
                       Finally
                           CloseIfOpen(f)
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' スクールパック・オプション設定 (frmOptionSP): its boxes show the flags and save a change where
    ''' start-up reads it.
    ''' </summary>
    <Fact>
    Public Sub SchoolPackOptionsSaveTheirBoxes()
        UI.Run(Sub()
                   ProgramSetup.Start()
                   Using New SavedRegistry("OPTION")
                       gSPFlg = 0
                       gintClassMASK = 1
                       CloseIfOpen(frmOptionSP.Instance)
                       UI.AnsweringOK(Sub()
                                          frmOptionSP.Instance.Show()
                                          Settle()
                                      End Sub)
                       Dim f = frmOptionSP.Instance
                       Try
                           Assert.Equal(CheckState.Unchecked, f.CheckTNULL.CheckState)
                           Assert.Equal(CheckState.Checked, f.CheckMASKC.CheckState)
                           Assert.True(f.CommandMASKC.Enabled)
                           f.CheckTNULL.CheckState = CheckState.Checked
                           Assert.Equal(5, gSPFlg)
                           Assert.Equal("5", Reg("OPTION", "GSPFLG"))
                           f.CheckMASKC.CheckState = CheckState.Unchecked
                           Assert.Equal(0, gintClassMASK)
                           Assert.False(f.CommandMASKC.Enabled)
                           Assert.Equal("0", Reg("OPTION", "OPTMASKC"))
                           f.Command1.PerformClick()
                           Assert.True(f.IsDisposed)
                       Finally
                           CloseIfOpen(f)
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' The AI overview's 一手戻し and 一手戻しUndo buttons: once every step is undone the undo menu
    ''' goes off, and the step applied again can be undone from the menu (and its shortcut) at once.
    ''' </summary>
    <Fact>
    Public Sub RedoAfterUndoingEveryStepEnablesUndoAgain()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim main = mdi2020.Instance
                   gintItteFLG = 1
                   subMenuSET()
                   main.menuIttecls_Click(main.menuIttecls, EventArgs.Empty)
                   Timetable.Place(1, 2, 3)
                   UI.AnsweringOK(Sub() main.menuITIRAN.PerformClick())
                   Dim overview = frmTenall2.Instance
                   Timetable.Settle()
                   overview.Command6.PerformClick()
                   Assert.Equal(0, JUGYO(1).intDnum(1))
                   Assert.False(main.menuItteModosi.Enabled)
                   overview.Command8.PerformClick()
                   Assert.Equal(2, JUGYO(1).intDnum(1))
                   Assert.True(main.menuItteModosi.Enabled)
                   Timetable.CloseAll()
               End Sub)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Printing and output (issue 13): print settings, preview and print through the printer (CUPS with
''' cups-pdf, whose PDF files are read back), text (CSV) output, image output and HTML output, each
''' through the File menu item's own handler and the windows it opens.
''' </summary>
Public Class PrintTests

    ''' <summary>
    ''' 印刷設定＆プレビュー＆印刷: PrnSet (先生時間割, its own preview's pages, a memo through
    ''' PrnSetT), プレビュー → PrnFrm1 (OK with nothing ticked is refused; three teachers ticked
    ''' in a chosen order) → frmPreView (pages, zoom) → 印刷 → the printer's PDF holds those three
    ''' timetables in that order, their lessons and the memo, and not the fourth teacher.
    ''' </summary>
    <Fact>
    Public Sub PrintingPutsTheTickedTeachersTimetablesOnThePrinterInTheTickedOrder()
        Dim since = Date.Now
        Dim settingsPages As New List(Of String), previewPages As New List(Of String)
        Dim refused As List(Of String) = Nothing, ticking As List(Of String) = Nothing, printed As List(Of String) = Nothing
        Dim zoom As Double, zoomed As Double, arrows As Boolean
        UI.Run(Sub()
                   NewPlaced()
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   Dim settings = PrnSet.Instance
                   settings.optSenakuPrn1(5).Checked = True
                   settings.optSenakuPrn1(4).Checked = True
                   ' The settings window's own preview shows every teacher, a page each.
                   settingsPages.Add(settings.Label9.Text)
                   settings._Command2_1.PerformClick()
                   settingsPages.Add(settings.Label9.Text)
                   ' 日付や頁、メモなどの印刷設定: every heading, and a memo under the timetables.
                   settings._comPrnSetOK_5.PerformClick()
                   PrnSetT.Instance.CheckNoPage.CheckState = CheckState.Unchecked
                   PrnSetT.Instance.CheckCMT.CheckState = CheckState.Checked
                   PrnSetT.Instance.TextCMT.Text = "職員室に掲示"
                   PrnSetT.Instance.CommandOK.PerformClick()

                   settings._comPrnSetOK_1.PerformClick()
                   Dim choose = PrnFrm1.Instance
                   refused = UI.AnsweringOK(Sub() choose._comSenPrn1_0.PerformClick())
                   ticking = Tick(choose.chkSenPrn1, Teach, gintTeach, "江藤", "青木", "井上")
                   choose._comSenPrn1_0.PerformClick()

                   Dim preview = frmPreView.Instance
                   previewPages.Add(preview.Label9.Text & If(preview._Command2_1.Enabled, " 次頁", ""))
                   preview._Command2_1.PerformClick()
                   preview._Command2_1.PerformClick()
                   previewPages.Add(preview.Label9.Text & If(preview._Command2_1.Enabled, " 次頁", ""))
                   preview._Command2_2.PerformClick()
                   previewPages.Add(preview.Label9.Text & If(preview._Command2_2.Enabled, " 前頁", ""))
                   preview.CheckZoom.CheckState = CheckState.Checked
                   arrows = preview._Command1_0.Enabled AndAlso preview._Command1_3.Enabled
                   zoom = preview.PicPreview.Zoom
                   preview._Command1_4.PerformClick()
                   zoomed = preview.PicPreview.Zoom

                   printed = UI.AnsweringOK(Sub() preview._Command2_0.PerformClick())
                   preview.Command11.PerformClick()
                   Timetable.CloseAll()
               End Sub)

        Assert.Equal({" 1 頁", " 2 頁"}, settingsPages)
        Assert.Contains(refused, Function(m) m.Contains("何も選択されていません"))
        Assert.Empty(ticking)
        Assert.Equal({" 1 頁 次頁", " 3 頁", " 2 頁 前頁"}, previewPages)
        Assert.True(arrows)
        Assert.Equal(zoom + 0.1, zoomed, 3)
        Assert.Contains(printed, Function(m) m.StartsWith("Print:"))
        Assert.Contains(printed, Function(m) m.Contains("印刷が終了しました"))

        Dim pdf = PrintedText(since)
        Assert.Equal({"江藤", "青木", "井上"}, Text.RegularExpressions.Regex.Matches(pdf, "先生名\s+(\S+)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value))
        Assert.Equal(3, pdf.Split(ChrW(12)).Count(Function(p) p.Trim() <> ""))
        Assert.DoesNotContain("上田", pdf)
        For Each word In {"国語", "数学", "体育", "1-1", "1-3", "職員室に掲示"}
            Assert.Contains(word, pdf)
        Next
    End Sub

    ''' <summary>
    ''' 科目一覧印刷 with フォントサイズを自動調整して印刷を用紙サイズに合わせる, no side margin and 9
    ''' letters a cell: the font fitted to the five days leaves the width 4.8 days' columns. A page
    ''' takes the whole days that fit (月 to 木), and 金, with 国語's lesson on 金6, goes on the next
    ''' page, not past the paper's right edge. So too with 全て印刷 (the preview has a next page).
    ''' </summary>
    <Fact>
    Public Sub PrintingTheSubjectListFittedToThePaperPutsTheDaysPastItsEdgeOnTheNextPage()
        Dim since = Date.Now
        Dim printed As List(Of String) = Nothing
        Dim nextPage, nextPageAll As Boolean
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(1, 5, 6)
                   Dim was = {gintRPriterYokoyo, gintLetters, gintPageSizeFlg, gintPageSizeFlg2, gintPrintNPP}
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   Dim settings = PrnSet.Instance
                   settings.optSenakuPrn1(12).Checked = True
                   settings.CheckSIZE.CheckState = CheckState.Checked
                   settings.cmbPrnSet3.SelectedIndex = 0
                   settings.TextLetter.Text = "9"
                   CallPrivate(settings, "TextLetter_Leave", settings.TextLetter, EventArgs.Empty)
                   settings._comPrnSetOK_1.PerformClick()
                   Tick(PrnFrm6.Instance.chkSenPrn2, Lesson, gintLesson, "国語")
                   printed = UI.AnsweringOK(Sub()
                                                PrnFrm6.Instance._comSenPrn2_0.PerformClick()
                                                PreviewDrawn()
                                                nextPage = frmPreView.Instance._Command2_1.Enabled
                                                frmPreView.Instance._Command2_0.PerformClick()
                                                frmPreView.Instance.Command11.PerformClick()
                                            End Sub)
                   PrnSet.Instance.CheckPrnALL.CheckState = CheckState.Checked
                   PrnSet.Instance._comPrnSetOK_1.PerformClick()
                   Tick(PrnFrm6.Instance.chkSenPrn2, Lesson, gintLesson, "国語")
                   UI.AnsweringOK(Sub()
                                      PrnFrm6.Instance._comSenPrn2_0.PerformClick()
                                      PreviewDrawn()
                                      nextPageAll = frmPreView.Instance._Command2_1.Enabled
                                      frmPreView.Instance.Command11.PerformClick()
                                  End Sub)
                   PrnSet.Instance.CheckPrnALL.CheckState = CheckState.Unchecked
                   Timetable.CloseAll()
                   ' The print settings stay a setting of this test only.
                   gintRPriterYokoyo = was(0) : gintLetters = was(1) : gintPageSizeFlg = was(2) : gintPageSizeFlg2 = was(3) : gintPrintNPP = was(4)
                   subSetPrinterReg()
               End Sub)

        Assert.True(nextPage)
        Assert.True(nextPageAll)
        Assert.Contains(printed, Function(m) m.Contains("印刷が終了しました"))
        Dim pages = PrintedText(since).Split(ChrW(12)).Where(Function(p) p.Trim() <> "").ToArray()
        Assert.True(pages.Length = 2, String.Join(vbLf & "----" & vbLf, pages))
        Assert.Contains("月曜日", pages(0))
        Assert.DoesNotContain("金曜日", pages(0))
        Assert.Contains("金曜日", pages(1))
        Assert.Contains("青木", pages(1))
    End Sub

    ''' <summary>
    ''' 先生の授業設定 printed at a font so large that 井上's eight lessons outrun a page: the rows past
    ''' the page's last row go on to the next page (with the heading again), none below the paper.
    ''' </summary>
    <Fact>
    Public Sub PrintingATeachersLessonSettingsBreaksThePageInsideALongBlock()
        Dim since = Date.Now
        Dim names As String() = Nothing, rows As Integer, printed As List(Of String) = Nothing
        UI.Run(Sub()
                   NewPlaced()
                   mdi2020.Instance.menuJyugyo_Click(mdi2020.Instance.menuJyugyo, EventArgs.Empty)
                   AddLessons("井上", "体育", 1, {"1-1", "1-2"})
                   AddLessons("井上", "国語", 1, {"1-3"})
                   AddLessons("井上", "理科", 1, {"1-2", "1-3"})
                   frmJyugyo.Instance.Close()
                   Dim teacher = Timetable.Index(Teach, gintTeach, "井上")
                   names = Enumerable.Range(1, gintJyugyo).Where(Function(j) JUGYO(j).CRLT(0).intT = teacher).Select(Function(j) Trim(JUGYO(j).strName)).ToArray()

                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   PrnSet.Instance.optSenakuPrn1(1).Checked = True
                   PrnSet.Instance._comPrnSetOK_1.PerformClick()
                   Dim choose = PrnFrm1.Instance
                   Tick(choose.chkSenPrn1, Teach, gintTeach, "井上")
                   ' A font so large that a page holds 8 rows: 井上's block (name, heading, 8 lessons)
                   ' does not fit one page.
                   Dim size = gintRFontSize
                   Try
                       gintRFontSize = 100
                       printed = UI.AnsweringOK(Sub()
                                                    choose._comSenPrn1_0.PerformClick()
                                                    rows = gintprnRowALL
                                                    PreviewDrawn()
                                                    frmPreView.Instance._Command2_0.PerformClick()
                                                    frmPreView.Instance.Command11.PerformClick()
                                                End Sub)
                   Finally
                       gintRFontSize = size
                   End Try
                   Timetable.CloseAll()
               End Sub)

        Assert.Equal(8, names.Length)
        Assert.True(rows < 10, "rows a page: " & rows)
        Assert.Contains(printed, Function(m) m.Contains("印刷が終了しました"))
        ' Page 1 holds the title only (the block does not fit under it), page 2 the name, the
        ' heading and the first lessons, page 3 the title again and the last lessons.
        Dim pages = PrintedText(since).Split(ChrW(12)).Where(Function(p) p.Trim() <> "").ToArray()
        Assert.True(pages.Length = 3, String.Join(vbLf & "----" & vbLf, pages))
        Assert.Contains("先生名", pages(1))
        Assert.Contains(names.First(), pages(1))
        Assert.Contains(names.Last(), pages(2))
    End Sub

    ''' <summary>
    ''' 残り駒 printed with the second short names (略称２): PrnSet → PrnFrm4 (印刷) → frmPreView → 印刷
    ''' → the printer's PDF gives the heading's columns in their order, 授業ＩＤ, 選択授業, 先生名,
    ''' 科目名, クラス名, 教室名, with the subject column between the teacher and the class.
    ''' </summary>
    <Fact>
    Public Sub RemainingPiecesPrintedWithTheSecondShortNamesKeepTheSubjectColumn()
        Dim since = Date.Now
        Dim printed As List(Of String) = Nothing
        Dim was As Integer
        UI.Run(Sub()
                   NewPlaced()
                   was = gintprnRYAKU
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   Dim settings = PrnSet.Instance
                   settings.optSenakuPrn1(6).Checked = True
                   settings._Option1_2.Checked = True
                   settings._comPrnSetOK_1.PerformClick()
                   printed = UI.AnsweringOK(Sub()
                                                PrnFrm4.Instance._comSenPrn4_0.PerformClick()
                                                PreviewDrawn()
                                                frmPreView.Instance._Command2_0.PerformClick()
                                                frmPreView.Instance.Command11.PerformClick()
                                                Timetable.CloseAll()
                                            End Sub)
                   ' The short names stay a setting of this test only.
                   gintprnRYAKU = was
                   subSetPrinterReg()
               End Sub)

        Assert.Contains(printed, Function(m) m.Contains("印刷が終了しました"))
        Dim pdf = PrintedText(since)
        Dim heading = pdf.Split({vbCrLf, vbLf}, StringSplitOptions.None).First(Function(l) l.Contains("先生名"))
        Dim columns = {"授業ＩＤ", "選択授業", "先生名", "科目名", "クラス名", "教室名"}.Select(Function(c) heading.IndexOf(c)).ToArray()
        Assert.True(columns.All(Function(i) i >= 0), heading)
        Assert.Equal(columns.OrderBy(Function(i) i), columns)
    End Sub

    ''' <summary>
    ''' クラス先生授業設定印刷 with 全て印刷 (the class and teacher list): class 1-1 and teacher 江藤
    ''' ticked in PrnFrm12 → preview → 印刷: 江藤's row holds his own lesson, 体育 in 1-3.
    ''' </summary>
    <Fact>
    Public Sub PrintingTheClassAndTeacherListPutsTheTeachersOwnLessonsInHisRow()
        Dim since = Date.Now
        Dim ticking As List(Of String) = Nothing, printed As List(Of String) = Nothing
        UI.Run(Sub()
                   NewPlaced()
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   Dim settings = PrnSet.Instance
                   settings.optSenakuPrn1(13).Checked = True
                   settings.ChkTate.CheckState = CheckState.Unchecked
                   settings.CheckPrnALL.CheckState = CheckState.Checked
                   settings._comPrnSetOK_1.PerformClick()
                   Dim choose = PrnFrm12.Instance
                   ticking = Tick(choose.chkSenPrn2, Class_Renamed, gintClass, "1-1")
                   ticking.AddRange(Tick(choose.chkSenPrn1, Teach, gintTeach, "江藤"))
                   choose._comSenPrn1_0.PerformClick()
                   printed = UI.AnsweringOK(Sub()
                                                PreviewDrawn()
                                                frmPreView.Instance._Command2_0.PerformClick()
                                                frmPreView.Instance.Command11.PerformClick()
                                            End Sub)
                   PrnSet.Instance.CheckPrnALL.CheckState = CheckState.Unchecked
                   Timetable.CloseAll()
               End Sub)

        Assert.Empty(ticking)
        Assert.Contains(printed, Function(m) m.Contains("印刷が終了しました"))
        Dim pdf = PrintedText(since)
        For Each word In {"1-1", "国語", "江藤", "体育", "1-3"}
            Assert.Contains(word, pdf)
        Next
    End Sub

    ''' <summary>
    ''' テキストファイル(CSV)出力: PrnSet1 shows the text of the chosen output (the remaining pieces,
    ''' then the class timetables) → テキスト出力 → PrnFrm2 (1-3 then 1-1 ticked) → a cancelled save
    ''' dialog writes nothing; again (the order kept) → the file named holds those two timetables
    ''' in that order and not 1-2.
    ''' </summary>
    <Fact>
    Public Sub TextOutputWritesTheTickedClassTimetablesToTheFileNamed()
        Dim file = IO.Path.Combine(NewFolder(), "時間割.csv")
        Dim remaining = "", shown = ""
        Dim ticking As List(Of String) = Nothing, cancelled As List(Of String) = Nothing, written As List(Of String) = Nothing
        Dim writtenAfterCancel As Boolean, kept As CheckState() = Nothing
        UI.Run(Sub()
                   NewPlaced()
                   mdi2020.Instance.menuTEXTS_Click(mdi2020.Instance.menuTEXTS, EventArgs.Empty)
                   Dim settings = PrnSet1.Instance
                   settings.Option3(6).Checked = True
                   remaining = settings.TextBox1.Text
                   settings.Option3(5).Checked = True
                   shown = settings.TextBox1.Text

                   settings._comPrnSetOK_2.PerformClick()
                   Dim choose = PrnFrm2.Instance
                   ticking = Tick(choose.chkSenPrn2, Class_Renamed, gintClass, "1-3", "1-1")
                   cancelled = UI.ChoosingFile(Nothing, Sub() choose._comSenPrn2_0.PerformClick())
                   writtenAfterCancel = IO.File.Exists(file)

                   settings._comPrnSetOK_2.PerformClick()
                   choose = PrnFrm2.Instance
                   kept = ClassNames.Select(Function(n) choose.chkSenPrn2(Timetable.Index(Class_Renamed, gintClass, n)).CheckState).ToArray()
                   written = UI.ChoosingFile(file, Sub() choose._comSenPrn2_0.PerformClick())
                   Timetable.CloseAll()
               End Sub)

        Assert.Empty(ticking)
        Assert.Contains("＜残り駒＞", remaining)
        Assert.Contains("""数学""", remaining)
        Assert.Contains("＜クラスの授業時間割＞", shown)
        Assert.Contains("""国語""", shown)
        Assert.Contains(cancelled, Function(m) m.StartsWith("出力先のテキストファイル名を指定"))
        Assert.DoesNotContain(cancelled, Function(m) m.Contains("ファイルへの出力が終了しました"))
        Assert.False(writtenAfterCancel)
        Assert.Equal({CheckState.Checked, CheckState.Unchecked, CheckState.Checked}, kept)
        Assert.Contains(written, Function(m) m.Contains("ファイルへの出力が終了しました"))

        Dim csv = ReadOutput(file)
        Dim first = csv.IndexOf("""クラス名 "",""1-3""")
        Assert.True(first > 0 AndAlso csv.IndexOf("""クラス名 "",""1-1""") > first, csv)
        Assert.DoesNotContain("""クラス名 "",""1-2""", csv)
        Assert.Contains("""１"",""国語""", csv)
        Assert.Contains("""青木""", csv)
        Assert.Contains("""体育""", csv)
    End Sub

    ''' <summary>
    ''' Text output through its other windows: 学事システム用出力 (PrnSet3, 設定例１, 出力へ → PrnFrm2)
    ''' writes a line per placed lesson of the ticked class; 残り駒 (PrnFrm4, クラス順) writes the
    ''' pieces not yet placed, by class; 科目一覧 (PrnFrm6) the ticked subjects.
    ''' </summary>
    <Fact>
    Public Sub TextOutputForTheSchoolSystemRemainingPiecesAndSubjectsWritesTheirFiles()
        Dim folder = NewFolder()
        Dim school = IO.Path.Combine(folder, "学事.txt"), remaining = IO.Path.Combine(folder, "残り駒.txt"), subjects = IO.Path.Combine(folder, "科目.txt")
        Dim ticking As List(Of String) = Nothing
        UI.Run(Sub()
                   NewPlaced()
                   mdi2020.Instance.menuTEXTS_Click(mdi2020.Instance.menuTEXTS, EventArgs.Empty)
                   Dim settings = PrnSet1.Instance
                   settings.Option3(37).Checked = True
                   settings._comPrnSetOK_4.PerformClick()
                   PrnSet3.Instance._comSenPrn2_10.PerformClick()
                   PrnSet3.Instance._comPrnSetOK_2.PerformClick()
                   Dim choose = PrnFrm2.Instance
                   ticking = Tick(choose.chkSenPrn2, Class_Renamed, gintClass, "1-1")
                   UI.ChoosingFile(school, Sub() choose._comSenPrn2_0.PerformClick())

                   settings = PrnSet1.Instance
                   settings.Option3(6).Checked = True
                   settings._comPrnSetOK_2.PerformClick()
                   PrnFrm4.Instance._OptJun_1.Checked = True
                   UI.ChoosingFile(remaining, Sub() PrnFrm4.Instance._comSenPrn4_0.PerformClick())

                   settings = PrnSet1.Instance
                   settings.Option3(12).Checked = True
                   settings._comPrnSetOK_2.PerformClick()
                   ticking.AddRange(Tick(PrnFrm6.Instance.chkSenPrn2, Lesson, gintLesson, "体育", "国語"))
                   UI.ChoosingFile(subjects, Sub() PrnFrm6.Instance._comSenPrn2_0.PerformClick())
                   Timetable.CloseAll()
               End Sub)

        Assert.Empty(ticking)
        Dim lines = ReadOutput(school).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(2, lines.Length)
        Assert.StartsWith("月,１,国語,1-1,1-1,国語,青木,", lines(0))
        Assert.StartsWith("火,２,数学,1-1,1-1,数学,井上,", lines(1))

        ' The pieces not placed, a line each (a block of periods once, an elective's per class),
        ' class 1-1's first, then 1-2's and 1-3's.
        Dim pieces = ReadOutput(remaining).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) ClassNames.Any(Function(c) l.Contains("""" & c & """,")))
        Dim classOf = Function(l As String) ClassNames.First(Function(c) l.Contains("""" & c & ""","))
        Assert.Equal({7, 10, 5}, ClassNames.Select(Function(c) pieces.Count(Function(l) classOf(l) = c)))
        Assert.Equal(pieces.Select(classOf).OrderBy(Function(c) c), pieces.Select(classOf))
        Assert.Equal(3, pieces.Count(Function(l) l.StartsWith("""国語""") AndAlso classOf(l) = "1-1"))
        Assert.Equal(1, pieces.Count(Function(l) l.StartsWith("""体育""") AndAlso classOf(l) = "1-3"))
        Assert.Equal(2, pieces.Count(Function(l) l.StartsWith("""選択A""")))

        ' The subjects ticked (in the subjects' own order), each with its lessons' rows.
        Dim list = ReadOutput(subjects)
        Assert.StartsWith("""＜科目の授業時間割一覧＞""", list)
        Assert.Equal({"国語", "体育"}, list.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split(","c)(0).Trim(""""c)).Where(Function(c) SubjectNames.Contains(c)))
        Assert.Contains("""国語"",""青木"",""""", list)
    End Sub

    ''' <summary>
    ''' HTMLファイル出力: PrnSet2 → クラス時間割 → PrnFrm2; キャンセル goes back to PrnSet2 and writes
    ''' nothing; two classes ticked → one page with a table each. With frames: 先生時間割 → PrnFrm1
    ''' (two teachers) → the frame page, its list and a page per teacher.
    ''' </summary>
    <Fact>
    Public Sub HtmlOutputWritesTheTickedTimetablesOnOnePageOrInFrames()
        Dim folder = NewFolder()
        Dim classes = IO.Path.Combine(folder, "class.html"), teachers = IO.Path.Combine(folder, "teach.html")
        Dim backAfterCancel As Boolean, ticking As New List(Of String)
        UI.Run(Sub()
                   NewPlaced()
                   ' Teacher names plain, whatever colour setting an earlier test left on.
                   gintTColorFlg = 0
                   mdi2020.Instance.menuhtmlS_Click(mdi2020.Instance.menuhtmlS, EventArgs.Empty)
                   PrnSet2.Instance.CheckFRAME.CheckState = CheckState.Unchecked
                   PrnSet2.Instance._comHTML_15.PerformClick()
                   PrnFrm2.Instance._comSenPrn2_1.PerformClick()
                   backAfterCancel = PrnSet2.Instance.Visible

                   PrnSet2.Instance._comHTML_15.PerformClick()
                   Dim choose = PrnFrm2.Instance
                   ticking.AddRange(Tick(choose.chkSenPrn2, Class_Renamed, gintClass, "1-1", "1-3"))
                   UI.ChoosingFile(classes, Sub() choose._comSenPrn2_0.PerformClick())

                   PrnSet2.Instance.CheckFRAME.CheckState = CheckState.Checked
                   PrnSet2.Instance._comHTML_14.PerformClick()
                   ticking.AddRange(Tick(PrnFrm1.Instance.chkSenPrn1, Teach, gintTeach, "青木", "江藤"))
                   UI.ChoosingFile(teachers, Sub() PrnFrm1.Instance._comSenPrn1_0.PerformClick())
                   Timetable.CloseAll()
               End Sub)

        Assert.True(backAfterCancel)
        Assert.Empty(ticking)
        Assert.Equal({"class.html", "teach.html", "teach000.html", "teach001.html", "teach002.html"}, IO.Directory.GetFiles(folder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        ' Names are set in their colours when the colour option (gintJColorFlg, kept in the registry
        ' from an earlier run) says so: the font tags are left out here.
        Dim page = Text.RegularExpressions.Regex.Replace(ReadOutput(classes), "</?font[^>]*>", "")
        Assert.Contains("<A NAME=""1-1"">クラス：　1-1</A>", page)
        Assert.Contains("<A NAME=""1-3"">クラス：　1-3</A>", page)
        Assert.DoesNotContain("クラス：　1-2", page)
        Assert.Contains("国語<br>青木<br>1-1", page)
        Assert.Contains("体育<br>江藤<br>1-3", page)

        Assert.Contains("src=""teach000.html""", ReadOutput(teachers))
        Dim list = ReadOutput(IO.Path.Combine(folder, "teach000.html"))
        Assert.Contains("<A href=""teach001.html"" target=""mainA"">青木</A>", list)
        Assert.Contains("<A href=""teach002.html"" target=""mainA"">江藤</A>", list)
        Assert.Contains("先生：　江藤", ReadOutput(IO.Path.Combine(folder, "teach002.html")))
    End Sub

    ''' <summary>
    ''' 画像出力: PrnPICS opens without size warnings; 画像出力＆保存 saves the teacher list as a
    ''' bitmap of the size set, with a lesson's text in its teacher's cell only; then the class
    ''' list. Unticking every item shown is refused.
    ''' </summary>
    <Fact>
    Public Sub ImageOutputSavesTheTeacherAndClassListsAsBitmaps()
        ' Each bitmap goes to a folder of its own: Mono's file dialog, shown on a folder that holds a
        ' picture, makes its thumbnail on another thread, and pressing 保存 meanwhile deadlocks it.
        Dim teachers = IO.Path.Combine(NewFolder(), "teach.bmp"), classes = IO.Path.Combine(NewFolder(), "class.bmp")
        Dim opening As List(Of String) = Nothing, refused As List(Of String) = Nothing
        Dim itemsLeft As Boolean, slots As Integer
        UI.Run(Sub()
                   NewPlaced()
                   opening = UI.AnsweringOK(Sub()
                                                mdi2020.Instance.menuPICS.PerformClick()
                                                Timetable.Settle()
                                            End Sub)
                   Dim pics = PrnPICS.Instance
                   pics.Option5_0.Checked = True
                   slots = gintDay * gintHour
                   pics.txtPicHoriz.Text = CStr(80 * (slots + 1))
                   pics.txtPicVert.Text = "250"
                   pics._Option1_0.Checked = True
                   UI.ChoosingFile(teachers, Sub() pics.btnFileFind.PerformClick())
                   pics._Option1_1.Checked = True
                   pics.txtPicVert.Text = "200"
                   UI.ChoosingFile(classes, Sub() pics.btnFileFind.PerformClick())

                   refused = UI.AnsweringOK(Sub()
                                                For Each item In {pics._Check1_0, pics._Check1_1, pics._Check1_2, pics._Check1_3}
                                                    item.CheckState = CheckState.Unchecked
                                                Next
                                            End Sub)
                   itemsLeft = {pics._Check1_0, pics._Check1_1, pics._Check1_2, pics._Check1_3}.Any(Function(c) c.CheckState = CheckState.Checked)
                   pics.BtnClose.PerformClick()
                   Timetable.CloseAll()
               End Sub)

        Assert.Empty(opening)
        ' Rows: the heading, then 青木, 井上, 上田, 江藤; columns: the names, then 月1 ... 金6.
        Dim picture = New Picture(teachers)
        Assert.Equal(New Drawing.Size(80 * (slots + 1), 250), picture.Size)
        Assert.True(picture.Drawn(1, 1, slots + 1, 5) > 0)
        Assert.Equal(0, picture.Drawn(1, 2, slots + 1, 5))
        Assert.True(picture.Drawn(8, 2, slots + 1, 5) > 0)
        Assert.Equal(0, picture.Drawn(8, 1, slots + 1, 5))
        Assert.True(picture.Drawn(15, 4, slots + 1, 5) > 0)
        ' Rows: the heading, then 1-1, 1-2, 1-3.
        picture = New Picture(classes)
        Assert.Equal(New Drawing.Size(80 * (slots + 1), 200), picture.Size)
        Assert.True(picture.Drawn(1, 1, slots + 1, 4) > 0)
        Assert.Equal(0, picture.Drawn(1, 2, slots + 1, 4))
        Assert.True(picture.Drawn(15, 3, slots + 1, 4) > 0)
        Assert.Contains(refused, Function(m) m.Contains("どれかひとつにチェックをつける必要があります"))
        Assert.True(itemsLeft)
    End Sub

    ''' <summary>
    ''' PrnFrm1's order boxes: three teachers ticked get 1, 2, 3; 0 typed into the second's box
    ''' (Enter) is no order, and the three keep 1, 2, 3.
    ''' </summary>
    <Fact>
    Public Sub ZeroTypedIntoAnOrderBoxKeepsTheOrder()
        Dim ticking As List(Of String) = Nothing, before As String() = Nothing, after As String() = Nothing
        UI.Run(Sub()
                   NewPlaced()
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   PrnSet.Instance.optSenakuPrn1(4).Checked = True
                   PrnSet.Instance._comPrnSetOK_1.PerformClick()
                   Dim choose = PrnFrm1.Instance
                   choose._comSenPrn1_3.PerformClick()
                   ticking = Tick(choose.chkSenPrn1, Teach, gintTeach, "青木", "井上", "上田")
                   Dim boxes = {"青木", "井上", "上田"}.Select(Function(n) choose.txtSenPrin(Timetable.Index(Teach, gintTeach, n))).ToArray()
                   before = boxes.Select(Function(b) b.Text).ToArray()
                   boxes(1).Text = "0"
                   CallPrivate(choose, "txtSenPrin_KeyPress", boxes(1), New KeyPressEventArgs(ChrW(13)))
                   after = boxes.Select(Function(b) b.Text).ToArray()
                   Timetable.CloseAll()
               End Sub)

        Assert.Empty(ticking)
        Assert.Equal({"1", "2", "3"}, before)
        Assert.Equal({"1", "2", "3"}, after)
    End Sub

    ''' <summary>
    ''' PrnFrm12 (クラス先生授業設定印刷): 1-1 and 1-2 ticked get 1, 2, and the teachers 青木, 井上, 上田
    ''' follow them as 3, 4, 5. 0 typed into 1-2's box (Enter) keeps the classes' order; 3 typed into
    ''' 上田's box puts 上田 first of the teachers. Applied and opened again, the boxes show the same.
    ''' </summary>
    <Fact>
    Public Sub NumberTypedIntoTheClassAndTeacherOrderMovesOnlyThatTeacher()
        Dim ticking As List(Of String) = Nothing, classes As String() = Nothing, moved As String() = Nothing, reopened As String() = Nothing
        UI.Run(Sub()
                   NewPlaced()
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   PrnSet.Instance.optSenakuPrn1(13).Checked = True
                   PrnSet.Instance._comPrnSetOK_1.PerformClick()
                   Dim choose = PrnFrm12.Instance
                   ticking = Tick(choose.chkSenPrn2, Class_Renamed, gintClass, "1-1", "1-2")
                   ticking.AddRange(Tick(choose.chkSenPrn1, Teach, gintTeach, "青木", "井上", "上田"))
                   Dim teachers = Function() {"青木", "井上", "上田"}.Select(Function(n) PrnFrm12.Instance.txtSenPrin1(Timetable.Index(Teach, gintTeach, n)).Text).ToArray()
                   Dim classBox = choose.txtSenPrin2(Timetable.Index(Class_Renamed, gintClass, "1-2"))
                   classBox.Text = "0"
                   CallPrivate(choose, "txtSenPrin2_KeyPress", classBox, New KeyPressEventArgs(ChrW(13)))
                   classes = {"1-1", "1-2"}.Select(Function(n) choose.txtSenPrin2(Timetable.Index(Class_Renamed, gintClass, n)).Text).ToArray()
                   Dim box = choose.txtSenPrin1(Timetable.Index(Teach, gintTeach, "上田"))
                   box.Text = "3"
                   CallPrivate(choose, "txtSenPrin1_KeyPress", box, New KeyPressEventArgs(ChrW(13)))
                   moved = teachers()
                   choose._comSenPrn1_6.PerformClick()
                   PrnSet.Instance._comPrnSetOK_1.PerformClick()
                   reopened = teachers()
                   Timetable.CloseAll()
               End Sub)

        Assert.Empty(ticking)
        Assert.Equal({"1", "2"}, classes)
        Assert.Equal({"4", "5", "3"}, moved)
        Assert.Equal({"4", "5", "3"}, reopened)
    End Sub

    ''' <summary>
    ''' 印刷設定's multiplier box (倍率): 40000, a number past the 16-bit range, gets the range
    ''' message and leaves the multiplier as it was.
    ''' </summary>
    <Fact>
    Public Sub MultiplierPastTheRangeIsRefusedWithItsMessage()
        Dim refused As List(Of String) = Nothing
        Dim kept As Integer, was As Integer
        UI.Run(Sub()
                   NewPlaced()
                   UI.AnsweringOK(Sub() mdi2020.Instance.menuInsatuS_Click(mdi2020.Instance.menuInsatuS, EventArgs.Empty))
                   Dim settings = PrnSet.Instance
                   was = gintPrintKeiMulti
                   settings.TextKeiMulti.Text = "40000"
                   refused = UI.AnsweringOK(Sub() CallPrivate(settings, "TextKeiMulti_Leave", settings.TextKeiMulti, EventArgs.Empty))
                   kept = gintPrintKeiMulti
                   Timetable.CloseAll()
               End Sub)

        Assert.Contains(refused, Function(m) m.Contains("倍率は１～９９の範囲で指定してください"))
        Assert.Equal(was, kept)
    End Sub

    ''' <summary>
    ''' The fixture's timetable with three lessons placed: 国語 1-1 (青木) on 月1, 数学 1-1 (井上) on
    ''' 火2, 体育 1-3 (江藤) on 水3.
    ''' </summary>
    Private Sub NewPlaced()
        Timetable.NewSmall()
        Timetable.Place(1, 1, 1)
        Timetable.Place(3, 2, 2)
        Timetable.Place(7, 3, 3)
    End Sub

    ''' <summary>
    ''' Ticks the named entries (Class_Renamed, Teach, ...) in a choice window's check boxes, in that
    ''' order, as a user clicks them; returns the messages shown meanwhile.
    ''' </summary>
    Private Function Tick(Of T)(ByVal boxes As CheckBox(), ByVal table As T(), ByVal count As Integer, ByVal ParamArray names As String()) As List(Of String)
        Return UI.AnsweringOK(Sub()
                                  For Each name In names
                                      boxes(Timetable.Index(table, count, name)).CheckState = CheckState.Checked
                                  Next
                              End Sub)
    End Function

    ''' <summary>
    ''' A file the program wrote: its text output goes through VB's FileOpen, which writes the ANSI
    ''' code page (Shift_JIS) on Japanese Windows and UTF-8 under Mono.
    ''' </summary>
    Private Function ReadOutput(ByVal path As String) As String
        Dim bytes = IO.File.ReadAllBytes(path)
        Try
            Return New Text.UTF8Encoding(False, True).GetString(bytes)
        Catch ex As Text.DecoderFallbackException
            Return Text.Encoding.GetEncoding("shift_jis").GetString(bytes)
        End Try
    End Function

    ''' <summary>
    ''' Waits until the preview has drawn its pages, as a user sees them before pressing 印刷: Mono's
    ''' preview draws its pages by printing the same document, and one drawn only while the job is
    ''' printing takes the job's pages into the preview (no job reaches the printer).
    ''' </summary>
    Private Sub PreviewDrawn()
        Dim pages = GetType(PrintPreviewControl).GetField("page_infos", BindingFlags.NonPublic Or BindingFlags.Instance)
        frmPreView.Instance.PicPreview.Refresh()
        Timetable.Settle(Function() pages Is Nothing OrElse pages.GetValue(frmPreView.Instance.PicPreview) IsNot Nothing)
    End Sub

    ''' <summary>
    ''' The text (pdftotext) of the PDF the printer (cups-pdf, into ~/PDF) writes after since; a page
    ''' ends with a form feed.
    ''' </summary>
    Private Function PrintedText(ByVal since As Date) As String
        Dim folder = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        For i = 1 To 120
            Dim pdf = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.pdf").FirstOrDefault(Function(f) IO.File.GetLastWriteTime(f) >= since), Nothing)
            If pdf IsNot Nothing Then
                Thread.Sleep(500)
                Dim info As New ProcessStartInfo("pdftotext", "-layout """ & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
                Using p = Process.Start(info)
                    Dim text = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    Return text
                End Using
            End If
            Thread.Sleep(250)
        Next
        Throw New Exception("no PDF from the printer in " & folder)
    End Function

    ''' <summary>
    ''' A 32-bit bitmap file as the program saves it: what is drawn is opaque, the rest stays
    ''' transparent (alpha 0), which the bitmap readers at hand drop, so the pixels are read here.
    ''' </summary>
    Private Class Picture
        Private ReadOnly bytes As Byte()
        Public ReadOnly Size As Drawing.Size

        Public Sub New(ByVal path As String)
            bytes = IO.File.ReadAllBytes(path)
            Assert.Equal("BM", Text.Encoding.ASCII.GetString(bytes, 0, 2))
            Assert.Equal(32, BitConverter.ToInt16(bytes, 28))
            Size = New Drawing.Size(BitConverter.ToInt32(bytes, 18), BitConverter.ToInt32(bytes, 22))
        End Sub

        ''' <summary>Drawn pixels inside cell (column, row) of columns by rows equal cells, the cell's border left out.</summary>
        Public Function Drawn(ByVal column As Integer, ByVal row As Integer, ByVal columns As Integer, ByVal rows As Integer) As Integer
            Dim w = Size.Width / columns, h = Size.Height / rows
            Dim offset = BitConverter.ToInt32(bytes, 10)
            Dim count = 0
            For x = CInt(column * w) + 4 To CInt((column + 1) * w) - 5
                For y = CInt(row * h) + 4 To CInt((row + 1) * h) - 5
                    ' Rows are stored bottom up, 4 bytes a pixel (blue, green, red, alpha).
                    If bytes(offset + ((Size.Height - 1 - y) * Size.Width + x) * 4 + 3) > 0 Then count += 1
                Next
            Next
            Return count
        End Function
    End Class
End Class

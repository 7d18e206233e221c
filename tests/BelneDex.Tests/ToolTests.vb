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
    ''' other across the main window; アイコンの整列 lines up the minimised ones.
    ''' </summary>
    <Fact>
    Public Sub WindowMenuLaysOutTheChildWindows()
        UI.Run(Sub()
                   ProgramSetup.Start()
                   Dim main = mdi2020.Instance
                   main.menuketugoOP_Click(main.menuketugoOP, EventArgs.Empty)
                   frmAutoReport.Instance.Show()
                   Dim children = main.MdiChildren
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

                       ' Mono lines minimised children up as they are minimised: アイコンの整列 only
                       ' has to run.
                       For Each c In children : c.WindowState = FormWindowState.Minimized : Next
                       main._windowitem_2.PerformClick()
                   Finally
                       For Each c In children : c.Close() : Next
                   End Try
               End Sub)
    End Sub

End Class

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

End Class

Option Strict Off
Option Explicit On

Public Class StartTests

    ''' <summary>
    ''' The trial check stays in force: an unregistered start shows the trial's message box (「体験版の
    ''' 試用期限を超過しました。」) over the main window, and answering it ends the program.
    ''' </summary>
    <Fact>
    Public Sub UnregisteredStartShowsTheTrialMessageAndEnds()
        Dim home = IO.Path.Combine(IO.Path.GetTempPath(), "belnedex-home-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(home)
        Dim start As New ProcessStartInfo("mono", """" & AppDir & "BelneDex.exe""") With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using program = Process.Start(start)
            Dim box As String = Nothing
            For i = 1 To 120
                box = Windows().FirstOrDefault(Function(w) w.Contains("""" & DefinitionOfL.gconstProgramName & """"))
                If box IsNot Nothing Then Exit For
                Thread.Sleep(500)
            Next
            Assert.NotNull(box)
            Assert.False(program.HasExited)
            ' Mono's message box draws its text itself; Ctrl+C copies its caption and text to the clipboard.
            Dim window = box.Trim().Split(" "c)(0)
            Dim copied As String = ""
            For i = 1 To 20
                Process.Start("xdotool", "key --window " & window & " ctrl+c").WaitForExit()
                Thread.Sleep(500)
                UI.Run(Sub() copied = Clipboard.GetText())
                If copied.Contains(DefinitionOfL.gconstProgramName) Then Exit For
            Next
            Assert.Contains("体験版の試用期限を超過しました。", copied)
            Process.Start("xdotool", "key --window " & window & " Return").WaitForExit()
            Assert.True(program.WaitForExit(30000), "the program goes on after the trial message")
        End Using
    End Sub

    Private Function Windows() As String()
        Dim info As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        info.EnvironmentVariables("LANG") = "C.UTF-8"
        Using p = Process.Start(info)
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function
End Class

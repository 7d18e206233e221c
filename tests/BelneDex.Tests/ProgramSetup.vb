Option Strict Off
Option Explicit On

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on one STA thread with a message loop, as the program's own UI thread: every form
''' and the program's globals live there, and a modal dialog pumps it while a test answers it.
''' </summary>
Public Module UI
    Private uiThread As Thread
    Private invoker As Control

    Public Sub Run(ByVal body As Action)
        If invoker Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            uiThread = New Thread(Sub()
                                      invoker = New Control()
                                      invoker.CreateControl()
                                      ready.Set()
                                      Application.Run()
                                  End Sub)
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.IsBackground = True
            uiThread.Start()
            ready.WaitOne()
        End If
        Dim failure As Exception = Nothing
        invoker.Invoke(Sub()
                           Try
                               body()
                           Catch ex As Exception
                               failure = ex
                           End Try
                       End Sub)
        If failure IsNot Nothing Then Throw New Exception("on the UI thread: " & failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Answers the modal windows (MsgBox, dialogs) that open while body runs: each one's caption and
    ''' text go to the returned list, and answer decides which button closes it.
    ''' </summary>
    Public Function Answering(ByVal body As Action, ByVal answer As Func(Of Form, DialogResult)) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 100}
        ' A dialog closed earlier may stay among the open forms, hidden, and be shown again.
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible))
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.Modal AndAlso Not known.Contains(f) AndAlso IsUp(f) Then
                                           known.Add(f)
                                           ' Mono's message box draws its text itself, from msgbox_text.
                                           Dim boxText = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           seen.Add(f.Text & ": " & If(boxText IsNot Nothing, boxText.GetValue(f) & " ", "") & String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                           Dim r = answer(f)
                                           If r <> DialogResult.None Then
                                               f.DialogResult = r
                                               f.Close()
                                           End If
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Whether a dialog is up: its Load may pump messages (DoEvents) before it joins its handlers.
    ''' Mono raises Load while it shows the form (is_changing_visible_state) and marks the first
    ''' showing in shown_raised.
    ''' </summary>
    Private Function IsUp(ByVal f As Form) As Boolean
        Dim shown = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim showing = GetType(Form).GetField("is_changing_visible_state", BindingFlags.NonPublic Or BindingFlags.Instance)
        If shown Is Nothing OrElse showing Is Nothing Then Return True
        Return CBool(shown.GetValue(f)) AndAlso CInt(showing.GetValue(f)) = 0
    End Function

    ''' <summary>
    ''' Answers the program's file dialog (Mono's own) that opens while body runs: types path into its
    ''' file-name box and presses Open/Save, again on each tick while the dialog stays up; path
    ''' Nothing presses Cancel. Other modal windows are answered by answer (default:
    ''' Timetable.NotSaving). The dialog starts in the file's folder, as a user browses there: Mono's
    ''' dialog otherwise starts in the last folder it used, or on a Desktop that may not exist.
    ''' </summary>
    Public Function ChoosingFile(ByVal path As String, ByVal body As Action, Optional ByVal answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim isFileDialog = Function(f As Form) f.GetType().Name = "DialogForm"
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 100}
        Dim typing = False
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) isFileDialog(f) AndAlso f.Visible)
                                   If dialog Is Nothing OrElse typing Then Exit Sub
                                   typing = True
                                   dialog.BeginInvoke(Sub()
                                                          Dim all = Descendants(dialog)
                                                          If path Is Nothing Then
                                                              all.OfType(Of Button)().First(Function(c) c.Text = "Cancel").PerformClick()
                                                          Else
                                                              all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                                              all.OfType(Of Button)().First(Function(c) c.Text = "Open" OrElse c.Text = "Save").PerformClick()
                                                          End If
                                                          typing = False
                                                      End Sub)
                               End Sub
        If path IsNot Nothing Then
            mdi2020.Instance.CmnDialogOpen.InitialDirectory = IO.Path.GetDirectoryName(path)
            mdi2020.Instance.CmnDialogSave.InitialDirectory = IO.Path.GetDirectoryName(path)
        End If
        If answer Is Nothing Then answer = AddressOf Timetable.NotSaving
        timer.Start()
        Try
            Return Answering(body, Function(f) If(isFileDialog(f), DialogResult.None, answer(f)))
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
    End Function

    Private Function Descendants(ByVal c As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In c.Controls
            all.Add(child)
            all.AddRange(Descendants(child))
        Next
        Return all
    End Function

    ''' <summary>
    ''' Answers every modal window with its accept button (OK or Yes), or OK where it has none. Mono's
    ''' message boxes give their buttons no DialogResult: the button's own click sets the answer.
    ''' </summary>
    Public Function AnsweringOK(ByVal body As Action) As List(Of String)
        Return Answering(body, Function(f)
                                   If f.AcceptButton Is Nothing Then Return DialogResult.OK
                                   If f.AcceptButton.DialogResult <> DialogResult.None Then Return f.AcceptButton.DialogResult
                                   f.BeginInvoke(Sub() f.AcceptButton.PerformClick())
                                   Return DialogResult.None
                               End Function)
    End Function
End Module

''' <summary>
''' Sets the program up as mdi2020_Load and MainAndSub.Main do after the trial check: the check itself
''' (fiRegCheck -> LicRegCheck) stays in force and ends an unregistered start, so the tests begin behind it.
''' </summary>
Public Module ProgramSetup
    Private started As Boolean

    Public ReadOnly Property AppDir As String
        Get
            Return IO.Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        End Get
    End Property

    Public Sub Start()
        If started Then Exit Sub
        started = True
        Dim main As mdi2020 = mdi2020.Instance
        ' mdi2020_Load begins with MainAndSub.Main, whose trial check ends the process: the tests run
        ' the rest of Load and Main themselves.
        Dim load = GetType(mdi2020).GetMethod("mdi2020_Load", BindingFlags.NonPublic Or BindingFlags.Instance)
        RemoveHandler main.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), main, load), EventHandler)
        CallPrivate(main, "HandlerofMenu")
        prin.EncodeofSJis = System.Text.Encoding.GetEncoding("shift-jis")

        ' MainAndSub.Main after fiRegCheck, which also reads the program folder from the registry
        ' (written by the installer) and sets gintUsers = 1 in this edition.
        ' The program is made for Japanese Windows: Chr of Shift_JIS double-byte codes (the name
        ' readers' Chr(&H8168S)) needs the Japanese code page 932 of the ja-JP culture, on every
        ' thread (the culture flows from a test's thread into UI.Run).
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("ja-JP")
        Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        gintCores = Environment.ProcessorCount
        GSngSysFntHRatio = 12.0 / System.Drawing.SystemFonts.DefaultFont.Height
        gintResolution = Screen.PrimaryScreen.Bounds.Width
        gstrAplPath = AppDir
        gintUsers = 1
        ' After the check, LicRegCheck reads the chosen print and text-output setting sets and the
        ' undo setting (一手戻し: 2 = on by default).
        gstrPrtReg = GetSetting(gconstRegName, "USER", "gstrPrtReg", "0")
        gstrCSVReg = GetSetting(gconstRegName, "USER", "gstrCSVReg", "0")
        gintItteFLG = GetSetting(gconstRegName, "USER", "ITTE", 2)
        gintSIKO = 4
        gintSEIGEN = 300
        subInitTBL()
        For i = 0 To 63
            ClsO(i) = Global.BelneDex.My.Resources.Resources.ResourceManager.GetObject("New_Mark_" & i.ToString)
        Next
        For i = 0 To 7
            SinG(i) = Global.BelneDex.My.Resources.Resources.ResourceManager.GetObject("i2000m" & (i + 1).ToString)
            SinK(i) = Global.BelneDex.My.Resources.Resources.ResourceManager.GetObject("i2000n" & (i + 1).ToString)
        Next
        PictIcnDrg = New Cursor(Global.BelneDex.My.Resources.Resources._2003point2.Handle)
        PictIcnMou = Cursors.Default
        TENAOSI.TenaAflg = 0
        gintPrinter = True
        subGetReg(0)
        main.menuOptionSP.Visible = False
        main.Visible = True

        ' The rest of mdi2020_Load.
        main.menuClassJM = Enumerable.Range(0, 11).Select(Function(n) New ToolStripMenuItem()).ToArray()
        CallPrivate(main, "HNDmake")
        subGetRecentFiles()
        subMenuSET()
    End Sub

    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function
End Module

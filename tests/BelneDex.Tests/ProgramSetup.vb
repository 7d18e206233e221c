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
                                   ' A dialog still coming up may have no window or controls yet: the next tick tries again.
                                   If Not dialog.IsHandleCreated Then typing = False : Exit Sub
                                   dialog.BeginInvoke(Sub()
                                                          Try
                                                              Dim all = Descendants(dialog)
                                                              If path Is Nothing Then
                                                                  all.OfType(Of Button)().First(Function(c) c.Text = "Cancel").PerformClick()
                                                              Else
                                                                  all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                                                  all.OfType(Of Button)().First(Function(c) c.Text = "Open" OrElse c.Text = "Save").PerformClick()
                                                              End If
                                                          Catch ex As InvalidOperationException
                                                          Finally
                                                              typing = False
                                                          End Try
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
    ''' message boxes give their buttons no DialogResult: the button's own click sets the answer. A
    ''' click made while a box is still coming up does nothing (its button cannot be selected yet),
    ''' so Mono's own boxes (a message box, the print dialog) still up half a second later are clicked
    ''' again.
    ''' </summary>
    Public Function AnsweringOK(ByVal body As Action) As List(Of String)
        Return Answering(body, Function(f)
                                   If f.AcceptButton Is Nothing Then Return DialogResult.OK
                                   If f.AcceptButton.DialogResult <> DialogResult.None Then Return f.AcceptButton.DialogResult
                                   f.BeginInvoke(Sub() f.AcceptButton.PerformClick())
                                   If f.GetType().Name = "MessageBoxForm" OrElse f.GetType().Name = "DialogForm" Then
                                       Dim again As New System.Windows.Forms.Timer() With {.Interval = 500}
                                       AddHandler again.Tick, Sub()
                                                                  If f.IsDisposed OrElse Not f.Visible Then
                                                                      again.Dispose()
                                                                  Else
                                                                      f.AcceptButton.PerformClick()
                                                                  End If
                                                              End Sub
                                       again.Start()
                                   End If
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
        ' After the check, LicRegCheck reads the chosen print and text-output setting sets.
        gstrPrtReg = GetSetting(gconstRegName, "USER", "gstrPrtReg", "0")
        gstrCSVReg = GetSetting(gconstRegName, "USER", "gstrCSVReg", "0")
        ' Then fiRegCheck (MainAndSub.StartupSettings.vb) reads the undo setting (一手戻し), the options (the chosen
        ' option set's over them) and the merge switches; its GSPFLG.. reads are for gintUsers = 5 only.
        gintItteFLG = GetSetting("belneDexT", "USER", "ITTE", 2)
        gintItteView = GetSetting("belneDexT", "OPTION", "ITTEVIEW", 0)
        gintSaveAuto = GetSetting("belneDexT", "OPTION", "SAVEAUTO", 3)
        gstrSavePath = GetSetting("belneDexT", "OPTION", "SAVEPATH", IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "自動バックアップ.idex"))
        GIntSortTypeOfNokori = GetSetting("belneDexT", "OPTION", "NOKORITYPE", 0)
        gintSIKO = GetSetting("belneDexT", "OPTION", "SIKO", 4)
        gintABC = GetSetting("belneDexT", "OPTION", "ABC", 0)
        gintNoTndm = GetSetting("belneDexT", "OPTION", "NOTNDM", 0)
        gintONAJI = GetSetting("belneDexT", "OPTION", "ONAJI", 1)
        gintONAJIJS = GetSetting("belneDexT", "OPTION", "ONAJIJS", 0)
        gintONAJIJSEN = GetSetting("belneDexT", "OPTION", "ONAJIJSEN", 0)
        gintOPTMAX = GetSetting("belneDexT", "OPTION", "OPTMAX", -5)
        gintOPTREN = GetSetting("belneDexT", "OPTION", "OPTREN", -4)
        gintOPTRENBRK = GetSetting("belneDexT", "OPTION", "OPTRENBRK", 0)
        gintOPTDBLV = GetSetting("belneDexT", "OPTION", "OPTDBLV", 0)
        gintOPTGOZEN = GetSetting("belneDexT", "OPTION", "OPTGOZEN", 0)
        gintOPTYOKO = GetSetting("belneDexT", "OPTION", "OPTYOKO", 0)
        gintRENDO = GetSetting("belneDexT", "OPTION", "RENDO", 0)
        gintAIRENDO = GetSetting("belneDexT", "OPTION", "AIRENDO", 1)
        gintOBIFLG = GetSetting("belneDexT", "OPTION", "OBIFLG", -4)
        gintOSIDASI = GetSetting("belneDexT", "OPTION", "OSIDASI", 1)
        gintOSIDASIRoom = GetSetting("belneDexT", "OPTION", "OSIDASIR", 1)
        gintTEIAN = GetSetting("belneDexT", "OPTION", "TEIAN", 0)
        gintOPTCHO = GetSetting("belneDexT", "OPTION", "OPTCHOU", 0)
        gintTryLIMIT = GetSetting("belneDexT", "OPTION", "OPTTRYLIMIT", 5)
        gintTEIANV = GetSetting("belneDexT", "OPTION", "TEIANV", 1)
        gintSINTYOK = GetSetting("belneDexT", "OPTION", "SINTYOK", 1)
        gintOPT1JKN = GetSetting("belneDexT", "OPTION", "OPT1JKN", 0)
        gintOPT1JKI = GetSetting("belneDexT", "OPTION", "OPT1JKI", 1)
        gintJOHOV = GetSetting("belneDexT", "OPTION", "JOHOV", 1)
        gintNIDOBI = GetSetting("belneDexT", "OPTION", "NIDOBI", 1)
        gintTEIANColor = GetSetting("belneDexT", "OPTION", "OPTTEICOLOR", 0)
        gintLCNT = GetSetting("belneDexT", "OPTION", "OPTLCNT", 0)
        gintSSName = GetSetting("belneDexT", "OPTION", "SSName", -1)
        gintGuideMSG = GetSetting("belneDexT", "OPTION", "GUIDEMSG", 0)
        gintGuideMSGB = GetSetting("belneDexT", "OPTION", "GUIDEMSGB", 0)
        gintTCLSRen = GetSetting("belneDexT", "OPTION", "OPTTCLSREN", 0)
        gstrUsrID = GetSetting("belneDexT", "OPTION", "OID", gstrUserID)
        TenaVFLGC = GetSetting("belneDexT", "OPTION", "TenaVFLGC", 1)
        TenaVFLGR = GetSetting("belneDexT", "OPTION", "TenaVFLGR", 0)
        TenaVFLGL = GetSetting("belneDexT", "OPTION", "TenaVFLGL", 0)
        TenaVFLGT = GetSetting("belneDexT", "OPTION", "TenaVFLGT", 1)
        gintMASK = MainAndSub.fstriNMExpand(GetSetting("belneDexT", "OPTION", "OPTMASK", "0"))
        gintTeachMASK = GetSetting("belneDexT", "OPTION", "OPTMASKT", 0)
        gintSMASK = GetSetting("belneDexT", "OPTION", "SMASK", 0)
        gintSEIGEN = GetSetting("belneDexT", "OPTION", "SEIGEN", 300)
        gintHiruyasumi = GetSetting("belneDexT", "USER", "HIRUYASUMI", 4)
        If gintHiruyasumi >= gintHour Then gintHiruyasumi = 0
        gstrOptReg = GetSetting("belneDexT", "USER", "gstrOptReg", "0")
        If gstrOptReg = "4" Then
            gstrOptReg = GetSetting("belneDexT", "USER", "gstrPRVOptReg", "0")
            SaveSetting("belneDexT", "USER", "gstrOptReg", gstrOptReg)
        End If
        If gstrOptReg <> "0" Then
            gintSIKO = GetSetting("belneDexT", "OPTION" + gstrOptReg, "SIKO", gintSIKO)
            gintONAJI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ONAJI", gintONAJI)
            gintONAJIJS = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ONAJIJS", gintONAJIJS)
            gintONAJIJSEN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)
            gintABC = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ABC", gintABC)
            gintOPTMAX = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTMAX", gintOPTMAX)
            gintOPTREN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTREN", gintOPTREN)
            gintOPTRENBRK = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
            gintOPT1JKN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPT1JKN", gintOPT1JKN)
            gintOPT1JKI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPT1JKI", gintOPT1JKI)
            gintOPTGOZEN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
            gintTCLSRen = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTTCLSREN", gintTCLSRen)
            gintOPTYOKO = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTYOKO", gintOPTYOKO)
            gintMASK = MainAndSub.fstriNMExpand(GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTMASK", "0"))
            gintTeachMASK = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTMASKT", gintTeachMASK)
            gintSMASK = GetSetting("belneDexT", "OPTION" + gstrOptReg, "SMASK", gintSMASK)
            gintOBIFLG = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OBIFLG", gintOBIFLG)
            gintNIDOBI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "NIDOBI", gintNIDOBI)
            gintOSIDASI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OSIDASI", gintOSIDASI)
            gintOSIDASIRoom = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OSIDASIR", gintOSIDASIRoom)
            gintTEIAN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "TEIAN", gintTEIAN)
            gintOPTCHO = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTCHOU", gintOPTCHO)
            gintTryLIMIT = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
        End If
        gintOPTMAdd = GetSetting("belneDexT", "OPTION", "OPTMAdd", 1)
        gintOPTMSAdd = GetSetting("belneDexT", "OPTION", "OPTMSAdd", 1)
        gintOPTDbl = GetSetting("belneDexT", "OPTION", "OPTDbl", 1)
        gintOPTMdbl = GetSetting("belneDexT", "OPTION", "OPTMdbl", 1)
        gintOPTMC = GetSetting("belneDexT", "OPTION", "OPTMC", 1)
        gintOPTMR = GetSetting("belneDexT", "OPTION", "OPTMR", 1)
        gintOPTML = GetSetting("belneDexT", "OPTION", "OPTML", 1)
        gintOPTMT = GetSetting("belneDexT", "OPTION", "OPTMT", 1)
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

' Helpers for the MDI main window mdi2020.Instance: opening the PDF guide, enabling or closing its
' child forms, setting its menus from global mode flags, and converting an iNM grid to and from a
' text string. The form routines reach the main window only through mdi2020.Instance, and most of
' them return a count of the open forms left other than one. The help opener keeps the viewer's
' process name in GstrNameOfHelpP and in the user settings, so that later calls can bring that
' window forward instead of starting another. fstriNMComp and fstriNMExpand must run with the same
' gintDay and gintHour, because the string carries no sizes and is read back by fixed positions.
Imports Microsoft
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Controls
Imports System.Linq

Partial Module MainAndSub

    ''' <summary>
    ''' Shows the guide PDF in the application folder. If a window of the recorded viewer already
    ''' shows it, that window is activated; otherwise a new viewer is started and its process name
    ''' is recorded.
    ''' </summary>
    Sub subHELPOpen(ByVal iD As String)
        Try

            If File.Exists(gstrAplPath & "\詳細ガイド.pdf") = False Then
                MsgBox("ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。")
                Exit Sub
            End If

            ' An empty GstrNameOfHelpP means no viewer has been recorded yet, so the search is
            ' skipped and a new viewer is always started.
            If GstrNameOfHelpP <> "" Then
                Dim aPRC As Process() = Process.GetProcessesByName(GstrNameOfHelpP)
                For a = 0 To aPRC.Length - 1
                    ' A viewer process only counts if its window title names the guide file; other
                    ' documents open in the same viewer are ignored.
                    If aPRC(a).MainWindowTitle.Contains("詳細ガイド.pdf") Then
                        AppActivate(aPRC(a).Id)
                        Exit Sub
                    End If
                Next
            End If

            PRCHelp = New Process()
            PINFHelp = New ProcessStartInfo(gstrAplPath & "\詳細ガイド.pdf")
            ' Mono opens no document through the shell on Linux: there the system's viewer is xdg-open.
            If Environment.OSVersion.Platform = PlatformID.Unix Then PINFHelp = New ProcessStartInfo("xdg-open", """" & PINFHelp.FileName.Replace("\", "/") & """")

            PINFHelp.WindowStyle = ProcessWindowStyle.Normal

            PRCHelp.StartInfo = PINFHelp
            PRCHelp.Start()

            ' ProcessName throws when no process was started or it has already exited. The inner
            ' Try keeps that case from being reported as a failure to open, and the earlier
            ' recorded name stays in place.
            Try
                GstrNameOfHelpP = PRCHelp.ProcessName
                ' The name is persisted so that the lookup above also works in later runs of the
                ' program.
                SaveSetting("belneDexT", "USER", "NameOfHelp", GstrNameOfHelpP)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            PRCHelp = Nothing
            MsgBox("ヘルプを開けませんでした。実行中にエラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Sets Enabled on every undisposed MDI child to inST. Despite ByRef, inST is only read. The
    ''' return value is Application.OpenForms.Count - 1; for example, the main window plus three
    ''' children gives 3.
    ''' </summary>
    Function subEnabledAll(ByRef inST As Boolean) As Integer

        Dim aobj As Form

        For Each aobj In mdi2020.Instance.MdiChildren
            If "mdi2020" <> aobj.Name AndAlso aobj.IsDisposed = False Then
                aobj.Enabled = inST
            End If
        Next

        Return Application.OpenForms.Count - 1
    End Function

    ''' <summary>
    ''' Closes every visible open form except the main window and returns how many visible forms
    ''' remain besides one.
    ''' </summary>
    Function subUNLoadAll() As Integer
        ' All children are disabled before any is closed, so none of them can be used while the
        ' loop below works through them.
        Array.ForEach(mdi2020.Instance.MdiChildren, Sub(Aform As Form) Aform.Enabled = False)

LaboUNLoadAll:

        ' Closing a form removes it from OpenForms, so this For Each cannot go on over the changed
        ' collection. After each Close the scan restarts at the label. It ends when a full pass
        ' finds no visible form other than the main one, and hidden forms are left open.
        For Each AAform As Form In Application.OpenForms
            If Not (mdi2020.Instance Is AAform) Then
                If AAform.Visible Then
                    ' Each form is enabled again just before its Close: a disabled form ignores
                    ' Close under Mono, and the scan would then never end.
                    AAform.Enabled = True
                    AAform.Close()
                    ' DoEvents lets the pending close messages run before the collection is
                    ' scanned again.
                    Application.DoEvents()
                    GoTo LaboUNLoadAll
                End If
            End If
        Next

        ' Only windows still shown count: Mono keeps its hidden print status dialogs among the open forms.
        Return Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) - 1
    End Function

    ''' <summary>
    ''' Closes every MDI child not named "mdi2020". When gintSINTYOK is 1, the child named
    ''' "frmTenall2" is restored to normal size and kept open.
    ''' </summary>
    Function subUNLoadAllWithOutAI() As Integer
        ' On Error Resume Next covers the whole ForEach statement. An error raised for one child
        ' ends the loop, and execution resumes at the Return.
        On Error Resume Next
        Array.ForEach(mdi2020.Instance.MdiChildren, Sub(aobj As Form)
                                                        If "mdi2020" <> aobj.Name Then
                                                            If gintSINTYOK = 1 And "frmTenall2" = aobj.Name Then
                                                                aobj.WindowState = FormWindowState.Normal
                                                            Else
                                                                aobj.Close()
                                                            End If
                                                        End If
                                                    End Sub)
        Return Application.OpenForms.Count - 1
    End Function

    ''' <summary>
    ''' Closes the PrnSetT.Instance form, but only when it is one of the MDI children, is not the
    ''' main window and is not already disposed. Then a garbage collection is forced.
    ''' </summary>
    Sub subUNLoadSetteiTOnly()
        On Error Resume Next
        Array.ForEach(mdi2020.Instance.MdiChildren, Sub(aobj As Form)
                                                        If mdi2020.Instance IsNot aobj And PrnSetT.Instance Is aobj Then
                                                            If aobj.IsDisposed = False Then
                                                                aobj.Close()
                                                            End If
                                                        End If
                                                    End Sub)
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Closes every MDI child whose Name differs from strMe. Children that share that name all stay
    ''' open, and the MDI parent is not among the children. Returns Application.OpenForms.Count - 1.
    ''' </summary>
    Function subUNLoadWithoutME(strMe As String) As Integer
        On Error Resume Next
        Array.ForEach(mdi2020.Instance.MdiChildren, Sub(aform As Form)
                                                        If strMe <> aform.Name Then
                                                            aform.Close()
                                                        End If
                                                    End Sub)
        GC.Collect()
        Return Application.OpenForms.Count - 1
    End Function

    ''' <summary>
    ''' Sets the Enabled and Checked states of the main menu for the mode in gintModeFLG. Values
    ''' other than 0 to 3 change nothing, and modes 0, 1 and 3 leave the Itte submenu checks as they
    ''' were.
    ''' </summary>
    Sub subMenuSET()
        On Error Resume Next

        ' In mode 0, only menuFile, menuShinki, menuOpen and menuEnd stay usable. Mode 1 enables
        ' menuShinki, menuOpen, menuEnd and window. Mode 2 enables everything. Mode 3 enables the
        ' save, print and export items but disables menuFile, menuTools, menuSettei, menuITIRAN0,
        ' menuItte, window and menuMake.
        Select Case gintModeFLG
            Case 0
                mdi2020.Instance.menuFile.Enabled = True
                mdi2020.Instance.menuShinki.Enabled = True
                mdi2020.Instance.menuOpen.Enabled = True
                mdi2020.Instance.menuSave.Enabled = False
                mdi2020.Instance.menuSaveAs.Enabled = False
                mdi2020.Instance.menuSaveAuto.Enabled = False
                mdi2020.Instance.menuInsatuS.Enabled = False
                mdi2020.Instance.menuTools.Enabled = False
                mdi2020.Instance.menuTEXTS.Enabled = False
                mdi2020.Instance.menuhtmlS.Enabled = False
                mdi2020.Instance.menuEnd.Enabled = True
                mdi2020.Instance.menuItte.Enabled = False
                mdi2020.Instance.menuSettei.Enabled = False

                mdi2020.Instance.menuITIRAN0.Enabled = False
                mdi2020.Instance.window.Enabled = False
                mdi2020.Instance.menuMake.Enabled = False
            Case 1
                mdi2020.Instance.menuFile.Enabled = False
                mdi2020.Instance.menuShinki.Enabled = True
                mdi2020.Instance.menuOpen.Enabled = True
                mdi2020.Instance.menuSave.Enabled = False
                mdi2020.Instance.menuSaveAs.Enabled = False
                mdi2020.Instance.menuSaveAuto.Enabled = False
                mdi2020.Instance.menuTools.Enabled = False
                mdi2020.Instance.menuInsatuS.Enabled = False
                mdi2020.Instance.menuTEXTS.Enabled = False
                mdi2020.Instance.menuhtmlS.Enabled = False
                mdi2020.Instance.menuEnd.Enabled = True

                mdi2020.Instance.menuSettei.Enabled = False
                mdi2020.Instance.menuITIRAN0.Enabled = False
                mdi2020.Instance.window.Enabled = True
                mdi2020.Instance.menuItte.Enabled = False
                mdi2020.Instance.menuMake.Enabled = False

            Case 2
                mdi2020.Instance.menuFile.Enabled = True
                mdi2020.Instance.menuShinki.Enabled = True
                mdi2020.Instance.menuOpen.Enabled = True
                mdi2020.Instance.menuSave.Enabled = True
                mdi2020.Instance.menuSaveAs.Enabled = True
                mdi2020.Instance.menuSaveAuto.Enabled = True
                mdi2020.Instance.menuInsatuS.Enabled = True
                mdi2020.Instance.menuTEXTS.Enabled = True
                mdi2020.Instance.menuTools.Enabled = True
                mdi2020.Instance.menuhtmlS.Enabled = True
                mdi2020.Instance.menuEnd.Enabled = True
                mdi2020.Instance.menuItte.Enabled = True

                ' When gintItteFLG is 0, menuItteNot is checked and menuItteModosi and menuIttecls
                ' are disabled. When it is 2, menuItteLittle is checked. For any other value both
                ' are unchecked. In those last two cases, menuItteModosi and menuIttecls are
                ' enabled only while ItteCount is above 0.
                If gintItteFLG = 0 Then
                    mdi2020.Instance.menuItteModosi.Enabled = False
                    mdi2020.Instance.menuIttecls.Enabled = False
                    mdi2020.Instance.menuItteLittle.Checked = False
                    mdi2020.Instance.menuItteNot.Checked = True
                Else
                    If gintItteFLG = 2 Then
                        mdi2020.Instance.menuItteLittle.Checked = True
                        mdi2020.Instance.menuItteNot.Checked = False
                        If ItteCount > 0 Then
                            mdi2020.Instance.menuItteModosi.Enabled = True
                            mdi2020.Instance.menuIttecls.Enabled = True
                        Else
                            mdi2020.Instance.menuItteModosi.Enabled = False
                            mdi2020.Instance.menuIttecls.Enabled = False
                        End If
                    Else
                        mdi2020.Instance.menuItteLittle.Checked = False
                        mdi2020.Instance.menuItteNot.Checked = False
                        If ItteCount > 0 Then
                            mdi2020.Instance.menuItteModosi.Enabled = True
                            mdi2020.Instance.menuIttecls.Enabled = True
                        Else
                            mdi2020.Instance.menuItteModosi.Enabled = False
                            mdi2020.Instance.menuIttecls.Enabled = False
                        End If
                    End If
                End If
                ' A gintItteView of 1 checks menuItteView and 2 checks menuItteViewAll. A value of
                ' 0 clears both, and any other value leaves them unchanged.
                If gintItteView = 0 Then
                    mdi2020.Instance.menuItteView.Checked = False
                    mdi2020.Instance.menuItteViewAll.Checked = False
                ElseIf gintItteView = 1 Then
                    mdi2020.Instance.menuItteView.Checked = True
                    mdi2020.Instance.menuItteViewAll.Checked = False
                ElseIf gintItteView = 2 Then
                    mdi2020.Instance.menuItteView.Checked = False
                    mdi2020.Instance.menuItteViewAll.Checked = True
                End If

                mdi2020.Instance.menuSettei.Enabled = True
                mdi2020.Instance.menuITIRAN0.Enabled = True
                mdi2020.Instance.window.Enabled = True
                mdi2020.Instance.menuMake.Enabled = True

            Case 3
                mdi2020.Instance.menuFile.Enabled = False
                mdi2020.Instance.menuShinki.Enabled = True
                mdi2020.Instance.menuOpen.Enabled = True
                mdi2020.Instance.menuSave.Enabled = True
                mdi2020.Instance.menuSaveAs.Enabled = True
                mdi2020.Instance.menuSaveAuto.Enabled = True
                mdi2020.Instance.menuInsatuS.Enabled = True
                mdi2020.Instance.menuTools.Enabled = False
                mdi2020.Instance.menuTEXTS.Enabled = True
                mdi2020.Instance.menuhtmlS.Enabled = True
                mdi2020.Instance.menuEnd.Enabled = True
                mdi2020.Instance.menuSettei.Enabled = False
                mdi2020.Instance.menuITIRAN0.Enabled = False
                mdi2020.Instance.menuItte.Enabled = False
                mdi2020.Instance.window.Enabled = False
                mdi2020.Instance.menuMake.Enabled = False
        End Select

    End Sub

    ''' <summary>
    ''' Serializes InTBL.iNM. Each row 0..gintDay is written as two-digit values for columns
    ''' 0..gintHour and closed by "-". Then "CJ" is added, followed by row 0 columns 0..16 again.
    ''' For example, with gintDay 1, gintHour 2, row 0 = 1,2,3 and row 1 = 4,5,6, the string starts
    ''' "010203-040506-CJ0102...".
    ''' </summary>
    Function fstriNMComp(ByRef InTBL As tbl1416) As String

        Dim strRes As String = ""

        For a = 0 To gintDay
            For b = 0 To gintHour
                'INF*****convert
                strRes &= String.Format("{0:00}", InTBL.iNM(a, b))
            Next
            strRes &= "-"
        Next

        ' The tail is always 2 + 17 × 2 = 36 characters, which is the length fstriNMExpand takes
        ' with Right.
        strRes &= "CJ"

        For a = 0 To 16
            'INF*****convert
            strRes &= String.Format("{0:00}", InTBL.iNM(0, a))
        Next

        Return strRes

    End Function

    ''' <summary>
    ''' Same layout as the tbl1416 overload, but reads a bare integer array. The array needs at
    ''' least 17 columns in row 0, as well as gintDay + 1 rows and gintHour + 1 columns.
    ''' </summary>
    Function fstriNMComp(ByRef InTBL as integer(,)) As String

        Dim strRes As String = ""

        For a = 0 To gintDay
            For b = 0 To gintHour
                'INF*****convert
                strRes &= String.Format("{0:00}", InTBL(a, b))
            Next
            strRes &= "-"
        Next

        strRes &= "CJ"

        For a = 0 To 16
            'INF*****convert
            strRes &= String.Format("{0:00}", InTBL(0, a))
        Next

        Return strRes

    End Function

    ''' <summary>
    ''' Rebuilds a tbl1416 from a string made by fstriNMComp. Any exception is swallowed, so a short
    ''' or malformed string returns the table as filled up to that point.
    ''' </summary>
    Function fstriNMExpand(ByVal inST As String) As tbl1416

        Dim aTBL As New tbl1416(True) : Try
            'inSTの先頭が平日スロット。その後に土/日/休スロット、最後にCJとアルファベットのC/J/Rの１６部門がはいっている。
            Dim intPos As Integer = 1 : Dim strCJ As String

            For a = 0 To gintDay
                For b = 0 To gintHour
                    'INF*****convert
                    aTBL.iNM(a, b) = Val(Mid(inST, intPos, 2))
                    intPos += 2
                Next
                ' This steps over the "-" that ends each row.
                intPos += 1
            Next

            strCJ = Right(inST, 36) 'CJ+________________
            ' The tail is applied only when the last 36 characters begin with "CJ". Without that
            ' marker, row 0 keeps the values read from the grid part.
            If Left(strCJ, 2) = "CJ" Then
                'CJ=復元
                intPos = 3
                For a = 0 To 16
                    'INF*****convert
                    aTBL.iNM(0, a) = Val(Mid(strCJ, intPos, 2))
                    intPos += 2
                Next
            End If

        Catch ex As Exception
        End Try

        Return aTBL

    End Function

End Module

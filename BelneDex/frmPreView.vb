' Shows a print preview of the document attached to the main window's printer and lets the user
' page through it, zoom and pan it, choose among six stored print settings, and print. Every
' preview redraw follows the same pattern: save gintPrinter, force it False, call sINSATU for the
' current page, then restore it. The print button is the only path that forces gintPrinter True
' before calling sINSATU. While the form is open the main window is disabled, and closing the form
' enables it again.
Option Strict Off
Option Explicit On
Partial Public Class frmPreView
    Inherits System.Windows.Forms.Form
    Public Command1() As System.Windows.Forms.Button
    Public Command2() As System.Windows.Forms.Button
    Public Option2() As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Holds gintPrinter while it is temporarily forced True or False around a call to sINSATU, so
    ''' the caller's value can be put back afterward.
    ''' </summary>
    Dim bakgintPrinter As Boolean
    Private Shared _instance As frmPreView
    ''' <summary>
    ''' Closing a form disposes it, so a new instance is created whenever the cached one has been
    ''' disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmPreView
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmPreView
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Zoom on turns AutoZoom off and restores the saved gDblPrintVZoom. Zoom off first stores the
    ''' current zoom into gDblPrintVZoom so it can be restored later. The preview origin is reset to
    ''' 0,0 in both cases.
    ''' </summary>
    Private Sub CheckZoom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckZoom.CheckStateChanged
        gintPrintEViewZoom = CheckZoom.CheckState
        PicPreview.Top = 0
        PicPreview.Left = 0
        If gintPrintEViewZoom > 0 Then
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Checked
            PicPreview.AutoZoom = False
            PicPreview.Zoom = gDblPrintVZoom
        Else
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Unchecked
            gDblPrintVZoom = PicPreview.Zoom
            PicPreview.AutoZoom = True
        End If
        ' Redraws the preview and enables the pan and zoom buttons only when manual zoom is on.
        Call frmPreView_Paint(Me)
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_5.Click, _Command1_4.Click, _Command1_3.Click, _Command1_2.Click, _Command1_1.Click, _Command1_0.Click
        ' Each button's Tag selects its action. Tags 0 to 3 pan by 10 units and tags 4 and 5
        ' change the zoom by 0.1.
        Dim Index As Integer = eventSender.Tag
        Select Case Index
            Case 0
                Call PicPreview.PosChange(0, -10)
            Case 1
                Call PicPreview.PosChange(0, 10)
            Case 2
                Call PicPreview.PosChange(-10, 0)
            Case 3
                Call PicPreview.PosChange(10, 0)
            Case 4
                PicPreview.Zoom = PicPreview.Zoom + 0.1
            Case 5
                ' The zoom is only lowered while it is above 0.1, so at 0.1 or below this button
                ' does nothing.
                If PicPreview.Zoom > 0.1 Then PicPreview.Zoom = PicPreview.Zoom - 0.1
        End Select
    End Sub

    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' The close button is disabled while a command runs and is enabled again at L3.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_2.Click, _Command2_1.Click, _Command2_0.Click
        Dim Index As Short = eventSender.Tag
        Command11.Enabled = False
        Select Case Index
            Case 0
                '印刷しないコマンドがあるので
                bakgintPrinter = gintPrinter
                gintPrinter = True
                ' An inverted range left over from an earlier run, for example From 5 and To 3, is
                ' cleared to 0/0 before the dialog is shown.
                If mdi2020.Instance.CmnDialogPrint.PrinterSettings.ToPage < mdi2020.Instance.CmnDialogPrint.PrinterSettings.FromPage Then
                    'Range.To<Range.From
                    mdi2020.Instance.CmnDialogPrint.PrinterSettings.ToPage = 0
                    mdi2020.Instance.CmnDialogPrint.PrinterSettings.FromPage = 0
                End If
                ' Any error from here on jumps to L2, which restores gintPrinter and shows the
                ' preview again.
                On Error GoTo L2
                ' The dialog is shown again until the range is acceptable. Cancel in the dialog
                ' skips printing and goes straight to L3.
                While True
                    If mdi2020.Instance.CmnDialogPrint.ShowDialog(mdi2020.Instance) = Windows.Forms.DialogResult.Cancel Then
                        gintPrinter = False
                        GoTo L3
                    End If
                    gintPrintRange = mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrintRange
                    gintPrintToPage = mdi2020.Instance.CmnDialogPrint.PrinterSettings.ToPage
                    gintPrintFrPage = mdi2020.Instance.CmnDialogPrint.PrinterSettings.FromPage
                    gintPrintCopies = mdi2020.Instance.CmnDialogPrint.PrinterSettings.Copies
                    ' PrintRange value 2 is SomePages. For example, From 4 and To 2 fails the
                    ' first test, and From 0 and To 3 fails the second. In each failing case the
                    ' dialog is reset to AllPages. OK on the message reopens the dialog, and
                    ' Cancel jumps to L2 without printing.
                    If gintPrintRange = 2 Then
                        If gintPrintFrPage > gintPrintToPage Then
                            mdi2020.Instance.CmnDialogPrint.PrinterSettings.FromPage = 0
                            mdi2020.Instance.CmnDialogPrint.PrinterSettings.ToPage = 0
                            mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages
                            If MsgBox("開始ページは終了ページより小さい値にしてください。", MsgBoxStyle.OkCancel, "ページ指定のエラー") = MsgBoxResult.Cancel Then GoTo L2
                        ElseIf (gintPrintFrPage <= 0) And (gintPrintToPage >= 0) Then
                            mdi2020.Instance.CmnDialogPrint.PrinterSettings.FromPage = 0
                            mdi2020.Instance.CmnDialogPrint.PrinterSettings.ToPage = 0
                            mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages
                            If MsgBox("ページの指定範囲が無効です。", MsgBoxStyle.OkCancel, "ページ指定のエラー") = MsgBoxResult.Cancel Then GoTo L2
                        Else
                            Exit While
                        End If
                    Else
                        Exit While
                    End If
                End While
                ' Page 0 is passed when printing, while gintPrinter is True.
                Call sINSATU(0)
                Me.BringToFront()
L2:             gintPrinter = bakgintPrinter
                PicPreview.Visible = True
                'プレビュー表示設定

                On Error Resume Next
            Case 1    '次ページ
                ' The page number is kept within 1 and gintMAXPage. At the last page the number
                ' stays the same, but the page is still rendered again.
                If gintViewPage < gintMAXPage Then
                    gintViewPage = gintViewPage + 1
                End If
                bakgintPrinter = gintPrinter
                gintPrinter = False
                Call sINSATU(gintViewPage)
                gintPrinter = bakgintPrinter
                PicPreview.StartPage = gintViewPage
                Label9.Text = " " & gintViewPage & " 頁"
                PicPreview.InvalidatePreview()
            Case 2    '前ページ
                If gintViewPage > 1 Then
                    gintViewPage = gintViewPage - 1
                End If
                bakgintPrinter = gintPrinter
                gintPrinter = False
                Call sINSATU(gintViewPage)
                gintPrinter = bakgintPrinter
                Label9.Text = " " & gintViewPage & " 頁"
                PicPreview.StartPage = gintViewPage
                PicPreview.InvalidatePreview()
        End Select
' The navigation buttons are updated from the new page number: Next is disabled on the last page
' and Previous is disabled on page 1.
L3:
        Command11.Enabled = True
        If (Not PicPreview.Visible) And (Not mdi2020.Instance.Enabled) Then mdi2020.Instance.Enabled = True
        If gintViewPage = gintMAXPage Then
            Command2(1).Enabled = False
        Else
            Command2(1).Enabled = True
        End If
        If gintViewPage > 1 Then
            Command2(2).Enabled = True
        Else
            Command2(2).Enabled = False
        End If
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' FormWindowState orders Normal, Minimized, Maximized, so both Normal and Minimized switch
        ' to Maximized here.
        If Me.WindowState < System.Windows.Forms.FormWindowState.Maximized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Command3.Text = "元のサイズ"
        Else
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            Command3.Text = "全画面表示"
        End If
    End Sub
    Private Sub frmPreView_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The preview shows the same PrintDocument that the main window prints with.
        PicPreview.Document = mdi2020.Instance.pdPrinter
        '-----------------------------------------------
        'ツールバーボタンの初期設定

        Command1 = New System.Windows.Forms.Button() {_Command1_0, _Command1_1, _Command1_2, _Command1_3, _Command1_4, _Command1_5}
        ' These control arrays must be built before anything below indexes Command1, Command2 or
        ' Option2.
        Command2 = New System.Windows.Forms.Button() {_Command2_0, _Command2_1, _Command2_2}
        Option2 = New System.Windows.Forms.RadioButton() {_Option2_0, _Option2_1, _Option2_2, _Option2_3, _Option2_4, _Option2_5}

        ' The main window stays disabled until this form closes (see FormClosing).
        mdi2020.Instance.Enabled = False
        gintViewPage = 1
        Dim iTmp As Short
        For iTmp = 0 To 5
            ' A stored setting name replaces an option's caption only when the name is not empty.
            Dim s As String = GetSetting("belneDexT", "Print" & iTmp, "SetteiName")
            If s <> "" Then Option2(iTmp).Text = Trim(s)
        Next
        'レジストリから前回設定の読込

        gintPrintEViewZoom = 0
        CheckZoom.CheckState = System.Windows.Forms.CheckState.Unchecked
        Command1(0).Enabled = False
        Command1(1).Enabled = False
        Command1(2).Enabled = False
        Command1(3).Enabled = False
        Command1(4).Enabled = False
        Command1(5).Enabled = False
        'プレビュー表示設定
        bakgintPrinter = gintPrinter
        gintPrinter = False
        Call sINSATU(gintViewPage)
        gintPrinter = bakgintPrinter
        ' Prefixing "0" turns an empty gstrPrtReg into index 0, and "3" becomes "03", which is 3.
        Option2(CShort("0" & gstrPrtReg)).Checked = True
        If gintViewPage = gintMAXPage Then
            Command2(1).Enabled = False
        Else
            Command2(1).Enabled = True
        End If

        ' The guide text is shown only the first time the preview opens, because MESfrmPreView is
        ' then set to 1.
        If MESfrmPreView = 0 Then
            gstrGuideMES(1) = "印刷前にプレビューで確認し、「印刷」ボタンをクリックして印刷します。" & vbCr & vbCr & "「全画面表示」や拡大や縮小で印刷内容を確認してください。" & vbCr & vbCr & "「閉じる」で印刷しないで戻ります"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmPreView = 1
        End If
    End Sub
    ''' <summary>
    ''' This is called directly rather than from a Paint event. PicPreview.Enabled acts as a busy
    ''' flag, so a call made while a redraw is already running returns at once.
    ''' </summary>
    Private Sub frmPreView_Paint(ByVal eventSender As Object)
        If (Not Me.Enabled) Or (Not PicPreview.Enabled) Then Exit Sub
        PicPreview.Enabled = False

        ' CheckZoom is forced to match gintPrintEViewZoom. CheckStateChanged fires only when the
        ' state actually changes.
        If gintPrintEViewZoom > 0 Then
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If CheckZoom.CheckState Then
            Command1(0).Enabled = True
            Command1(1).Enabled = True
            Command1(2).Enabled = True
            Command1(3).Enabled = True
            Command1(4).Enabled = True
            Command1(5).Enabled = True
        Else
            Command1(0).Enabled = False
            Command1(1).Enabled = False
            Command1(2).Enabled = False
            Command1(3).Enabled = False
            Command1(4).Enabled = False
            Command1(5).Enabled = False
        End If
        Dim iTmp As Short
        For iTmp = 0 To 5
            Dim s As String = GetSetting("belneDexT", "Print" & iTmp, "SetteiName")
            If s <> "" Then Option2(iTmp).Text = Trim(s)
        Next
        If gintPrintEViewZoom >= 1 Then
        End If
        Call FenteRio.ClsP(PicPreview)
        ' gintMAXPage is reset to 1 before the render. The Next button is then enabled only if
        ' gintViewPage differs from the value gintMAXPage holds after sINSATU returns.
        gintMAXPage = 1
        bakgintPrinter = gintPrinter
        gintPrinter = False
        Call sINSATU(gintViewPage)
        gintPrinter = bakgintPrinter
        Command2(1).Enabled = False
        Command2(2).Enabled = (gintViewPage > 1)
        If gintViewPage = gintMAXPage Then
            Command2(1).Enabled = False
        Else
            Command2(1).Enabled = True
        End If
        Label9.Text = " " & gintViewPage & " 頁"
        PicPreview.Enabled = True
    End Sub
    Private Sub frmPreView_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Uses the same busy flag as frmPreView_Paint and also skips the redraw while the preview
        ' is hidden.
        If (Not PicPreview.Enabled) Or (Not PicPreview.Visible) Then Exit Sub
        PicPreview.Enabled = False

        ' The page is redrawn only when 15 times the height is over 610. For example, a height of
        ' 41 gives 615 and redraws, while 40 gives 600 and does not.
        If 15 * (Me.Height) > 610 Then
            If gintPrintEViewZoom >= 1 Then
            End If
            Call FenteRio.ClsP(PicPreview)
            bakgintPrinter = gintPrinter
            gintPrinter = False
            Call sINSATU(gintViewPage)
            gintPrinter = bakgintPrinter
        End If
        PicPreview.Enabled = True
    End Sub

    Private Sub frmPreView_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        mdi2020.Instance.Enabled = True
        ' Enables the main window again and brings up PrnSet when the preview closes.
        PrnSet.Instance.Show()
    End Sub
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option2_0.CheckedChanged, _Option2_1.CheckedChanged, _Option2_2.CheckedChanged, _Option2_3.CheckedChanged, _Option2_4.CheckedChanged, _Option2_5.CheckedChanged
        ' CheckedChanged fires for both the option being cleared and the one being set, so only
        ' the newly checked option acts.
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            ' subSetPrinterReg runs while gstrPrtReg still holds the previous index. The new index
            ' is stored afterward and saved under USER in the registry.
            Call subSetPrinterReg()
            gstrPrtReg = CStr(Index)
            SaveSetting("belneDexT", "USER", "gstrPrtReg", gstrPrtReg)
            ' subGetReg is called with 1 or 0 depending on gintPrinter. Then the preview goes back
            ' to page 1 and is redrawn.
            If gintPrinter Then
                Call subGetReg(1)
            Else
                Call subGetReg(0)
            End If
            gintViewPage = 1
            bakgintPrinter = gintPrinter
            gintPrinter = False
            Call sINSATU(gintViewPage)
            gintPrinter = bakgintPrinter
            Call frmPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If
    End Sub

    Private Sub PicPreview_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicPreview.MouseWheel
        ' Ctrl with the mouse wheel turns manual zoom on, which runs CheckZoom_CheckStateChanged
        ' if the box was unchecked.
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Checked
        End If
    End Sub
End Class

' Manages the print-settings form: it enables or disables the output options for the selected
' print number, numbers the rows in four groups of check boxes, and lays those rows out on screen.
' sEnblCtrl disables every option first and then turns groups back on by case. Each FrameN_SET
' copies its frame's Enabled value onto that frame's child controls, so it has to run after every
' change to FrameN.Enabled. Check-state handlers copy each control's state into shared variables.
' Only while sFin is True do they also react in the UI and refresh TextBox1 from FunTempWrite. The
' row handlers share counter arrays with the matching Paint methods, which place each row by its
' order number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Class PrnSet1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are declared WithEvents so that methods of the class can attach to their events
    ''' through Handles clauses.
    ''' </summary>
    Public WithEvents LineSControl1 As LineSControl
    Public WithEvents LineSControl2 As LineSControl
    Public WithEvents LineSControl3 As LineSControl
    Public WithEvents TableLayoutPanel1 As TableLayoutPanel
    Public WithEvents Panel1 As Panel
    Public WithEvents Panel2 As Panel

    ''' <summary>
    ''' Returns a single shared form. A new one is built when none exists yet or when the last one
    ''' was closed and disposed, so callers never get back a disposed form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As PrnSet1
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New PrnSet1()
            Return _instance
        End Get
    End Property
    ''' <summary>
    ''' Index is read from the sender's Tag and converted late-bound, which Option Strict Off
    ''' allows. Each of the six buttons must therefore carry its numeric index in Tag.
    ''' </summary>
    Private Sub Option2_MouseDoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _Option2_5.MouseDoubleClick, _Option2_4.MouseDoubleClick, _Option2_3.MouseDoubleClick, _Option2_2.MouseDoubleClick, _Option2_1.MouseDoubleClick, _Option2_0.MouseDoubleClick
        Dim Index As Integer = eventSender.Tag
        Option2_DblClick(Index)
    End Sub
    ''' <summary>
    ''' The static Flg lives across calls and is shared by all six buttons, but not by the MouseDown
    ''' and MouseUp handlers. If the event reports two clicks, the call goes to the double-click
    ''' path. Otherwise Flg is set while DoEvents runs, so a queued click that re-enters this
    ''' handler finds Flg True and is also treated as a double click. Flg is then cleared again.
    ''' </summary>
    Private Sub Option2_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_0.MouseClick, _Option2_1.MouseClick, _Option2_2.MouseClick, _Option2_3.MouseClick, _Option2_4.MouseClick, _Option2_5.MouseClick
        Application.DoEvents()
        Static Flg As Boolean = False
        If Flg Or e.Clicks = 2 Then
            Option2_MouseDoubleClick(sender, e)
            Flg = False
        Else
            Flg = True
            Application.DoEvents()
            Flg = False
        End If
    End Sub
    ''' <summary>
    ''' Uses the same re-entry test as the click handler, with its own static Flg, applied to the
    ''' mouse-down event.
    ''' </summary>
    Private Sub Option2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_0.MouseDown, _Option2_1.MouseDown, _Option2_2.MouseDown, _Option2_3.MouseDown, _Option2_4.MouseDown, _Option2_5.MouseDown
        Application.DoEvents()
        Static Flg As Boolean = False
        If Flg Or e.Clicks = 2 Then
            Option2_MouseDoubleClick(sender, e)
            Flg = False
        Else
            Flg = True
            Application.DoEvents()
            Flg = False
        End If
    End Sub
    ''' <summary>
    ''' Uses the same re-entry test again, with a separate static Flg, applied to the mouse-up
    ''' event.
    ''' </summary>
    Private Sub Option2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_0.MouseUp, _Option2_1.MouseUp, _Option2_2.MouseUp, _Option2_3.MouseUp, _Option2_4.MouseUp, _Option2_5.MouseUp
        Application.DoEvents()
        Static Flg As Boolean = False
        If Flg Or e.Clicks = 2 Then
            Option2_MouseDoubleClick(sender, e)
            Flg = False
        Else
            Flg = True
            Application.DoEvents()
            Flg = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the enabled state of all output options from prin.gintPrnBANGO and
    ''' prin.gintCSVSenflg. Everything is switched off first, so any control that a case below does
    ''' not turn back on stays disabled.
    ''' </summary>
    Private Sub sEnblCtrl()
        OptSen(0).Enabled = False
        OptSen(1).Enabled = False
        ChkScls.Enabled = False
        CheckSuchi.Enabled = False
        OptsenM(0).Enabled = False
        OptsenM(1).Enabled = False
        ChkTate.Enabled = False
        CheckPrnALL.Enabled = False
        CheckMoji.Enabled = False
        OptionMoji(0).Enabled = False
        OptionMoji(1).Enabled = False
        OptionMoji(2).Enabled = False
        ChkNaname.Enabled = False
        CheckDATE.Enabled = False
        CommandDate.Enabled = False
        comPrnSetOK(4).Enabled = False

        ' Each frame is disabled and then its SET method runs, which also switches off the frame's
        ' check boxes or option buttons.
        Frame4.Enabled = False
        Frame4_SET()
        Frame5.Enabled = False
        Frame5_SET()
        Frame6.Enabled = False
        Frame6_SET()
        Frame7.Enabled = False
        Frame7_SET()
        Frame8.Enabled = False
        Frame8_SET()
        Frame9.Enabled = False
        Frame9_SET()
        Dim i As Integer
        ' The same print number drives both Select Case blocks. For example, 7 enables Frame4 and
        ' Frame15 in the first block, then the option groups and Frames 6 and 7 in the second.
        i = (prin.gintPrnBANGO)
        Select Case i
            Case Is = 1, 2, 3, 6
                Frame15.Enabled = False
            ' Number 9 has no statements, so Frame15 keeps whatever Enabled value it already had.
            Case Is = 9
            Case 32, 33, 34, 35, 36, 37
                Frame15.Enabled = False
            Case 5, 8
                Frame5.Enabled = True
                Frame5_SET()
                Frame15.Enabled = True
            Case 4, 7
                Frame4.Enabled = True
                Frame4_SET()
                Frame15.Enabled = True
            Case 10, 11
                Frame8.Enabled = True
                Frame8_SET()
                Frame15.Enabled = True
            Case 12
                Frame9.Enabled = True
                Frame9_SET()
                Frame15.Enabled = True
        End Select

        ' When the flag is 1, ChkScls is enabled and CheckSuchi is disabled; any other value
        ' reverses them. OptsenM is enabled either way, although the second block may still
        ' override all three.
        If prin.gintCSVSenflg = 1 Then
            ChkScls.Enabled = True
            OptsenM(0).Enabled = True
            OptsenM(1).Enabled = True
            CheckSuchi.Enabled = False
        Else
            ChkScls.Enabled = False
            OptsenM(0).Enabled = True
            OptsenM(1).Enabled = True
            CheckSuchi.Enabled = True
        End If

        Select Case i
            Case Is = 1, 2, 3, 6
            ' Number 37 enables only comPrnSetOK(4). All other options stay as the earlier steps
            ' left them.
            Case Is = 37
                comPrnSetOK(4).Enabled = True
            Case Is = 32, 33, 34, 35, 36
            ' Numbers 4, 5 and 10 repeat the CSV-flag split above. They also enable the text,
            ' slash and date options and Frames 6 and 7, but leave ChkTate and CheckPrnALL
            ' disabled.
            Case Is = 4, 5, 10
                OptSen(0).Enabled = True
                OptSen(1).Enabled = True
                If prin.gintCSVSenflg = 1 Then
                    ChkScls.Enabled = True
                    OptsenM(0).Enabled = True
                    OptsenM(1).Enabled = True
                    CheckSuchi.Enabled = False
                Else
                    ChkScls.Enabled = False
                    OptsenM(0).Enabled = True
                    OptsenM(1).Enabled = True
                    CheckSuchi.Enabled = True
                End If
                CheckMoji.Enabled = True
                OptionMoji(0).Enabled = True
                OptionMoji(1).Enabled = True
                OptionMoji(2).Enabled = True
                ChkNaname.Enabled = True
                CheckDATE.Enabled = True
                ' The date button is enabled only when the date box is already checked. Otherwise
                ' it stays disabled from the first step.
                If CheckDATE.CheckState = System.Windows.Forms.CheckState.Checked Then
                    CommandDate.Enabled = True
                End If
                Frame6.Enabled = True
                Frame6_SET()
                Frame7.Enabled = True
                Frame7_SET()
            ' Numbers 7, 8, 11 and 12 are the only cases that enable ChkTate and CheckPrnALL. If
            ' OptSen(0) is checked, CheckSuchi is enabled and OptsenM is disabled whatever the CSV
            ' flag says; otherwise OptsenM is enabled and CheckSuchi keeps the value set from the
            ' CSV flag.
            Case Is = 7, 8, 11, 12
                OptSen(0).Enabled = True
                OptSen(1).Enabled = True
                If OptSen(0).Checked = True Then
                    CheckSuchi.Enabled = True
                    OptsenM(0).Enabled = False
                    OptsenM(1).Enabled = False
                Else
                    OptsenM(0).Enabled = True
                    OptsenM(1).Enabled = True
                End If
                ChkTate.Enabled = True
                CheckPrnALL.Enabled = True
                CheckMoji.Enabled = True
                OptionMoji(0).Enabled = True
                OptionMoji(1).Enabled = True
                OptionMoji(2).Enabled = True
                ChkNaname.Enabled = True
                CheckDATE.Enabled = True
                If CheckDATE.CheckState = System.Windows.Forms.CheckState.Checked Then
                    CommandDate.Enabled = True
                End If
                Frame6.Enabled = True
                Frame6_SET()
                Frame7.Enabled = True
                Frame7_SET()
        End Select

    End Sub
    ''' <summary>
    ''' Copies Frame4's Enabled value onto its four chkTea boxes.
    ''' </summary>
    Private Sub Frame4_SET()
        chkTea(0).Enabled = Frame4.Enabled
        chkTea(1).Enabled = Frame4.Enabled
        chkTea(2).Enabled = Frame4.Enabled
        chkTea(3).Enabled = Frame4.Enabled
    End Sub
    ''' <summary>
    ''' Copies Frame5's Enabled value onto its four chkCls boxes.
    ''' </summary>
    Private Sub Frame5_SET()
        chkCls(0).Enabled = Frame5.Enabled
        chkCls(1).Enabled = Frame5.Enabled
        chkCls(2).Enabled = Frame5.Enabled
        chkCls(3).Enabled = Frame5.Enabled
    End Sub
    ''' <summary>
    ''' Copies Frame6's Enabled value onto optLetter(1) through optLetter(6); index 0 is not
    ''' touched.
    ''' </summary>
    Private Sub Frame6_SET()
        optLetter(1).Enabled = Frame6.Enabled
        optLetter(2).Enabled = Frame6.Enabled
        optLetter(3).Enabled = Frame6.Enabled
        optLetter(4).Enabled = Frame6.Enabled
        optLetter(5).Enabled = Frame6.Enabled
        optLetter(6).Enabled = Frame6.Enabled
    End Sub
    ''' <summary>
    ''' Copies Frame7's Enabled value onto the three Option1 buttons.
    ''' </summary>
    Private Sub Frame7_SET()
        Option1(0).Enabled = Frame7.Enabled
        Option1(1).Enabled = Frame7.Enabled
        Option1(2).Enabled = Frame7.Enabled
    End Sub
    ''' <summary>
    ''' Copies Frame8's Enabled value onto its four chkRom boxes.
    ''' </summary>
    Private Sub Frame8_SET()
        chkRom(0).Enabled = Frame8.Enabled
        chkRom(1).Enabled = Frame8.Enabled
        chkRom(2).Enabled = Frame8.Enabled
        chkRom(3).Enabled = Frame8.Enabled
    End Sub
    ''' <summary>
    ''' Copies Frame9's Enabled value onto its four chkLsn boxes.
    ''' </summary>
    Private Sub Frame9_SET()
        chkLsn(0).Enabled = Frame9.Enabled
        chkLsn(1).Enabled = Frame9.Enabled
        chkLsn(2).Enabled = Frame9.Enabled
        chkLsn(3).Enabled = Frame9.Enabled
    End Sub
    ''' <summary>
    ''' Moves each checked row to the slot given by its order number. Unchecked rows then fill the
    ''' slots after the count of checked rows. A slot's Top is slot × 240 × 1/15, which is 16 per
    ''' slot, divided by Define.GSngSysFntHRatio. For example, with a ratio of 1, order 2 gives 32.
    ''' With two rows checked, the first unchecked row lands in slot 3 at 48.
    ''' </summary>
    Private Sub ClsPaint()
        Dim i As Integer
        Dim j As Integer

        j = 0
        For i = 0 To 3
            If chkCls(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Prefixing "0" lets CShort convert empty text, which becomes slot 0. Text that is
                ' not a number would make CShort throw.
                txtCls(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtCls(i).Text)) * 240) / Define.GSngSysFntHRatio
                chkCls(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtCls(i).Text)) * 240) / Define.GSngSysFntHRatio
                j = j + 1
            End If
        Next
        ' j still holds the number of checked rows here, so the unchecked rows are placed right
        ' below the highest expected order number.
        For i = 0 To 3
            If chkCls(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                j = j + 1
                txtCls(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
                chkCls(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same layout as ClsPaint, applied to the chkTea and txtTea rows.
    ''' </summary>
    Private Sub TeaPaint()
        Dim i As Integer
        Dim j As Integer

        j = 0
        For i = 0 To 3
            If chkTea(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                txtTea(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtTea(i).Text)) * 240) / Define.GSngSysFntHRatio
                chkTea(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtTea(i).Text)) * 240) / Define.GSngSysFntHRatio
                j = j + 1
            End If
        Next
        For i = 0 To 3
            If chkTea(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                j = j + 1
                txtTea(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
                chkTea(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the same layout as ClsPaint, applied to the chkRom and txtRom rows.
    ''' </summary>
    Private Sub RomPaint()
        Dim i As Integer
        Dim j As Integer

        j = 0
        For i = 0 To 3
            If chkRom(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                txtRom(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtRom(i).Text)) * 240) / Define.GSngSysFntHRatio
                chkRom(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtRom(i).Text)) * 240) / Define.GSngSysFntHRatio
                j = j + 1
            End If
        Next
        For i = 0 To 3
            If chkRom(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                j = j + 1
                txtRom(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
                chkRom(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the same layout as ClsPaint, applied to the chkLsn and txtLsn rows.
    ''' </summary>
    Private Sub LsnPaint()
        Dim i As Integer
        Dim j As Integer

        j = 0
        For i = 0 To 3
            If chkLsn(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                txtLsn(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtLsn(i).Text)) * 240) / Define.GSngSysFntHRatio
                chkLsn(i).Top = (1 / 15) * (CShort("0" & Microsoft.VisualBasic.Trim(txtLsn(i).Text)) * 240) / Define.GSngSysFntHRatio
                j = j + 1
            End If
        Next
        For i = 0 To 3
            If chkLsn(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                j = j + 1
                txtLsn(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
                chkLsn(i).Top = (1 / 15) * (j * 240) / Define.GSngSysFntHRatio
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores the CheckState enum value (0, 1 or 2) in gintCSVDATE every time. The UI reactions run
    ''' only while sFin is True. Checking the box with no date in gstrCSVDATE(1) opens the date
    ''' dialog right away, through the same handler the button uses.
    ''' </summary>
    Private Sub CheckDATE_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckDATE.CheckStateChanged
        gintCSVDATE = CheckDATE.CheckState
        If sFin Then
            If CheckDATE.CheckState = System.Windows.Forms.CheckState.Checked Then
                CommandDate.Enabled = True
                If gstrCSVDATE(1) = "" Then
                    Call CommandDate_Click(CommandDate, New System.EventArgs())
                End If
            Else
                CommandDate.Enabled = False
            End If
            If sFin Then TextBox1.Text = FunTempWrite()
        End If
    End Sub
    ''' <summary>
    ''' Any state above Unchecked, including Indeterminate, enables the three OptionMoji buttons.
    ''' </summary>
    Private Sub CheckMoji_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckMoji.CheckStateChanged
        gintFileMoji = CheckMoji.CheckState
        If sFin Then
            If gintFileMoji > 0 Then
                OptionMoji(0).Enabled = True
                OptionMoji(1).Enabled = True
                OptionMoji(2).Enabled = True
            Else
                OptionMoji(0).Enabled = False
                OptionMoji(1).Enabled = False
                OptionMoji(2).Enabled = False
            End If
            If sFin Then TextBox1.Text = FunTempWrite()
        End If
    End Sub
    ''' <summary>
    ''' Stores the state in gintCSVALLFLG and refreshes the preview text while sFin is True.
    ''' </summary>
    Private Sub CheckPrnALL_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckPrnALL.CheckStateChanged
        gintCSVALLFLG = CheckPrnALL.CheckState
        If sFin Then TextBox1.Text = FunTempWrite()
    End Sub
    ''' <summary>
    ''' Stores the state in gintCSVSenUchiflg and refreshes the preview text while sFin is True.
    ''' </summary>
    Private Sub CheckSuchi_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckSuchi.CheckStateChanged
        gintCSVSenUchiflg = CheckSuchi.CheckState
        If sFin Then TextBox1.Text = FunTempWrite()
    End Sub
    ''' <summary>
    ''' Keeps the chkCls order numbers. gintCCflg(0) counts the numbered rows, and gintCCflg(1..4)
    ''' holds each row's number, where 0 means none. The handler does nothing while the box is
    ''' disabled, which lets the code below change the state without starting the logic again.
    ''' </summary>
    Private Sub chkCls_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles _chkCls_3.CheckStateChanged, _chkCls_2.CheckStateChanged, _chkCls_1.CheckStateChanged, _chkCls_0.CheckStateChanged
        Dim Index As Integer = eventSender.Tag
        If chkCls(Index).Enabled Then
            If sFin Then
                Dim i, j As Integer
                j = 0
                For i = 0 To 3
                    If chkCls(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        j = j + 1
                    End If
                Next i
                ' If the last checked row was just unchecked, the user is warned. The box is
                ' re-checked while disabled, so the change event that follows is ignored, and the
                ' handler leaves without touching the counters.
                If j = 0 Then
                    MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "出力設定")
                    chkCls(Index).Enabled = False
                    chkCls(Index).CheckState = System.Windows.Forms.CheckState.Checked
                    chkCls(Index).Enabled = True
                    Exit Sub
                End If
                ' An empty, checked row takes the next number. For example, with the counter at 2,
                ' checking the fourth row sets gintCCflg(4) to 3, the counter to 3, and the text
                ' to "3".
                If Microsoft.VisualBasic.Trim(txtCls(Index).Text) = "" And chkCls(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintCCflg(Index + 1) = gintCCflg(0) + 1
                    gintCCflg(0) = gintCCflg(0) + 1
                    txtCls(Index).Text = CStr(gintCCflg(0))
                Else
                    ' Otherwise the row's number j is removed, and every number above j drops by
                    ' one, with its text box rewritten. For example, rows numbered 1, 2 and 3 with
                    ' number 2 removed end up as 1 and 2, and the counter becomes 2.
                    j = CShort("0" & txtCls(Index).Text)
                    txtCls(Index).Text = ""
                    gintCCflg(Index + 1) = 0
                    gintCCflg(0) = gintCCflg(0) - 1
                    For i = 1 To 4
                        If gintCCflg(i) > j Then
                            gintCCflg(i) = gintCCflg(i) - 1
                            If gintCCflg(i) > 0 Then
                                txtCls(i - 1).Text = CStr(gintCCflg(i))
                            Else
                                txtCls(i - 1).Text = ""
                            End If
                        End If
                    Next i
                End If
                ' The new order numbers are applied to the on-screen positions before the preview
                ' text is refreshed.
                Call ClsPaint()

                If sFin Then TextBox1.Text = FunTempWrite()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same numbering as chkCls, with gintLCflg, but chooses between numbering and removal
    ''' by the empty text alone.
    ''' </summary>
    Private Sub chkLsn_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles _chkLsn_3.CheckStateChanged, _chkLsn_2.CheckStateChanged, _chkLsn_1.CheckStateChanged, _chkLsn_0.CheckStateChanged
        Dim Index As Integer = eventSender.Tag
        If chkLsn(Index).Enabled Then
            If sFin Then
                Dim i, j As Integer
                j = 0
                For i = 0 To 3
                    If chkLsn(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        j = j + 1
                    End If
                Next i
                If j = 0 Then
                    MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "出力設定")
                    chkLsn(Index).Enabled = False
                    chkLsn(Index).CheckState = System.Windows.Forms.CheckState.Checked
                    chkLsn(Index).Enabled = True
                    Exit Sub
                End If
                If Microsoft.VisualBasic.Trim(txtLsn(Index).Text) = "" Then
                    gintLCflg(Index + 1) = gintLCflg(0) + 1
                    gintLCflg(0) = gintLCflg(0) + 1
                    txtLsn(Index).Text = CStr(gintLCflg(0))
                Else
                    j = CShort("0" & txtLsn(Index).Text)
                    txtLsn(Index).Text = ""
                    gintLCflg(Index + 1) = 0
                    gintLCflg(0) = gintLCflg(0) - 1
                    For i = 1 To 4
                        If gintLCflg(i) > j Then
                            gintLCflg(i) = gintLCflg(i) - 1
                            If gintLCflg(i) > 0 Then
                                txtLsn(i - 1).Text = CStr(gintLCflg(i))
                            Else
                                txtLsn(i - 1).Text = ""
                            End If
                        End If
                    Next i
                End If
                Call LsnPaint()
                If sFin Then TextBox1.Text = FunTempWrite()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the state in gintCSVKome and refreshes the preview text while sFin is True.
    ''' </summary>
    Private Sub ChkNaname_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ChkNaname.CheckStateChanged
        gintCSVKome = ChkNaname.CheckState
        If sFin Then TextBox1.Text = FunTempWrite()
    End Sub
    ''' <summary>
    ''' Uses the same numbering as chkCls, with gintRCflg and RomPaint. Here sFin is tested before
    ''' the Enabled guard.
    ''' </summary>
    Private Sub chkRom_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles _chkRom_3.CheckStateChanged, _chkRom_2.CheckStateChanged, _chkRom_1.CheckStateChanged, _chkRom_0.CheckStateChanged
        Dim Index As Integer = eventSender.Tag
        If sFin Then
            If chkRom(Index).Enabled Then
                Dim i, j As Integer
                j = 0
                For i = 0 To 3
                    If chkRom(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        j = j + 1
                    End If
                Next i
                If j = 0 Then
                    MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "出力設定")
                    chkRom(Index).Enabled = False
                    chkRom(Index).CheckState = System.Windows.Forms.CheckState.Checked
                    chkRom(Index).Enabled = True
                    Exit Sub
                End If
                If Microsoft.VisualBasic.Trim(txtRom(Index).Text) = "" Then
                    gintRCflg(Index + 1) = gintRCflg(0) + 1
                    gintRCflg(0) = gintRCflg(0) + 1
                    txtRom(Index).Text = CStr(gintRCflg(0))
                Else
                    j = CShort("0" & txtRom(Index).Text)
                    txtRom(Index).Text = ""
                    gintRCflg(Index + 1) = 0
                    gintRCflg(0) = gintRCflg(0) - 1
                    For i = 1 To 4
                        If gintRCflg(i) > j Then
                            gintRCflg(i) = gintRCflg(i) - 1
                            If gintRCflg(i) > 0 Then
                                txtRom(i - 1).Text = CStr(gintRCflg(i))
                            Else
                                txtRom(i - 1).Text = ""
                            End If
                        End If
                    Next i
                End If
                Call RomPaint()
                If sFin Then TextBox1.Text = FunTempWrite()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the state in gintCSVSenClsflg and refreshes the preview text while sFin is True.
    ''' </summary>
    Private Sub ChkScls_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ChkScls.CheckStateChanged
        gintCSVSenClsflg = ChkScls.CheckState
        If sFin Then TextBox1.Text = FunTempWrite()
    End Sub
    ''' <summary>
    ''' CheckPrnALL is enabled only while ChkTate is unchecked. This runs even when sFin is False,
    ''' so the rule also holds while the form is being set up.
    ''' </summary>
    Private Sub ChkTate_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ChkTate.CheckStateChanged
        gintCSVTateFlg = ChkTate.CheckState
        If ChkTate.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            CheckPrnALL.Enabled = True
        Else
            CheckPrnALL.Enabled = False
        End If
        If sFin Then TextBox1.Text = FunTempWrite()
    End Sub
    ''' <summary>
    ''' Uses the same numbering as chkCls, with gintTCflg and TeaPaint, and also tests sFin before
    ''' Enabled.
    ''' </summary>
    Private Sub chkTea_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles _chkTea_3.CheckStateChanged, _chkTea_2.CheckStateChanged, _chkTea_1.CheckStateChanged, _chkTea_0.CheckStateChanged
        Dim Index As Integer = eventSender.Tag
        If sFin Then
            If chkTea(Index).Enabled Then
                Dim i, j As Integer
                j = 0
                For i = 0 To 3
                    If chkTea(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        j = j + 1
                    End If
                Next i
                If j = 0 Then
                    MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "出力設定")
                    chkTea(Index).Enabled = False
                    chkTea(Index).CheckState = System.Windows.Forms.CheckState.Checked
                    chkTea(Index).Enabled = True
                    Exit Sub
                End If
                If Microsoft.VisualBasic.Trim(txtTea(Index).Text) = "" Then
                    gintTCflg(Index + 1) = gintTCflg(0) + 1
                    gintTCflg(0) = gintTCflg(0) + 1
                    txtTea(Index).Text = CStr(gintTCflg(0))
                Else
                    j = CShort("0" & txtTea(Index).Text)
                    txtTea(Index).Text = ""
                    gintTCflg(Index + 1) = 0
                    gintTCflg(0) = gintTCflg(0) - 1
                    For i = 1 To 4
                        If gintTCflg(i) > j Then
                            gintTCflg(i) = gintTCflg(i) - 1
                            If gintTCflg(i) > 0 Then
                                txtTea(i - 1).Text = CStr(gintTCflg(i))
                            Else
                                txtTea(i - 1).Text = ""
                            End If
                        End If
                    Next i
                End If
                Call TeaPaint()
                If sFin Then TextBox1.Text = FunTempWrite()
            End If
        End If
    End Sub
    Private Sub Command1_Click()
    End Sub
    ''' <summary>
    ''' Sets gintPCDateFlg to 1 before opening the date dialog, so the flag is already set while the
    ''' modal dialog runs. ShowDialog blocks this handler until the dialog, owned by the main form
    ''' instance, is closed.
    ''' </summary>
    Private Sub CommandDate_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CommandDate.Click
        gintPCDateFlg = 1
        Call frmDateSet.Instance.ShowDialog(mdi2020.Instance)


    End Sub

End Class

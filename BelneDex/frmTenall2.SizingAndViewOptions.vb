' Lays out the grid picture Pic1, its scroll bars and the lower strip Pic2 from the window size,
' and keeps the view options in per-preset registry sections through SaveSetting/GetSetting. The
' preset number held in sAA picks the section "SIZE" & sAA, so whatever sets sAA decides where
' every later save lands. Selecting a preset in Option2 reloads row and column counts, cell sizes,
' window size and check states, then calls frmTenall2_Resize. The other option handlers store one
' value and re-layout. Every CheckedChanged handler does nothing until sFin is True.
Option Strict Off
Option Explicit On

Partial Public Class frmTenall2
	Inherits System.Windows.Forms.Form


#Region "Windows フォーム デザイナーで生成されたコード "
#End Region


    ''' <summary>
    ''' Yoko is ByRef, so when BSF is set a caller's 0 comes back as 1. YMAX is first clamped to the
    ''' row count of the current mode (teachers, classes or rooms in vRoomNo(0, 0)); a negative
    ''' value is also reset to that count.
    ''' </summary>
    Private Sub XYDiffReSize(ByRef Yoko As Integer, ByVal BSF As Boolean)
        If BSF Then
            If Yoko = 0 Then Yoko = 1
        End If
        Pic1.Width = Me.ClientRectangle.Width - Vbar.Width - 3 / gSngSysFntHRatio '変更ない
        If _Option1_0.Checked = True Then 'クラス表示
            If YMAX > gintTeach OrElse YMAX < 0 Then YMAX = gintTeach
        ElseIf _Option1_1.Checked = True Then    '教室表示
            If YMAX > gintClass OrElse YMAX < 0 Then YMAX = gintClass

        Else
            If YMAX > vRoomNo(0, 0) OrElse YMAX < 0 Then YMAX = vRoomNo(0, 0)
        End If
        ' With Yoko = 1 every column in Narabi is shown, so XMAX becomes Narabi, and BSF also
        ' widens YMAX to every row. Otherwise the stored XMAX is kept and only the cell width is
        ' recomputed.
        If Yoko = 1 Then
            XMAX = Narabi
            Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)
            If BSF = True Then
                If _Option1_0.Checked = True Then
                    YMAX = gintTeach
                ElseIf _Option1_1.Checked = True Then
                    YMAX = gintClass
                Else
                    YMAX = vRoomNo(0, 0)
                End If
            End If
            Vbar.LargeChange = YMAX
            If _Option1_0.Checked = True Then
                Vbar.Maximum = gintTeach
                Slider1.Maximum = gintTeach
            ElseIf _Option1_1.Checked = True Then
                Vbar.Maximum = gintClass
                Slider1.Maximum = gintClass
            Else
                Vbar.Maximum = vRoomNo(0, 0)
                Slider1.Maximum = vRoomNo(0, 0)
            End If
        Else
            Vbar.LargeChange = YMAX
            If _Option1_0.Checked = True Then
                Vbar.Maximum = gintTeach
                Slider1.Maximum = gintTeach
            ElseIf _Option1_1.Checked = True Then
                Vbar.Maximum = gintClass
                Slider1.Maximum = gintClass
            Else
                Vbar.Maximum = vRoomNo(0, 0)
                Slider1.Maximum = vRoomNo(0, 0)
            End If
            Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)
        End If
        ' Stops Vbar from getting a maximum of zero or less when the current mode has no rows.
        If Vbar.Maximum <= 0 Then Vbar.Maximum = 1
        ' The free height is split into YMAX + 2 rows, or YMAX + 5 when ChkDisp2 is checked, and
        ' Pic1 takes YMAX + 1 of them. For example, a 523-pixel remainder with YMAX = 8 and the
        ' box unchecked gives about 52 per row, and Pic1 uses 9 of the 10 rows.
        If ChkDisp2.Checked = True Then
            Ydiff = (Me.ClientSize.Height - Hbar.Height - 10 - TableLayoutPanel2.Bottom) / (YMAX + 5)
        Else
            Ydiff = (Me.ClientSize.Height - Hbar.Height - 10 - TableLayoutPanel2.Bottom) / (YMAX + 2)
        End If
        Pic1.Height = Ydiff * (YMAX + 1)
        Vbar.Left = Pic1.Left + Pic1.Width + 1
        Vbar.Top = Pic1.Top
        Vbar.Height = Pic1.Height
        If YMAX - gintDisp2 * 3 > 0 Then
            NewLargeChange = YMAX - gintDisp2 * 3
        Else
            NewLargeChange = 1
        End If
        Hbar.Left = Pic1.Left
        Hbar.Top = Pic1.Bottom + 1
        Hbar.Width = Pic1.Width
        NewLargeChange = XMAX
        ' Hbar.Maximum is raised by the change in LargeChange before LargeChange itself is set,
        ' then replaced outright on the next lines. Since LargeChange equals XMAX, the final
        ' Maximum equals Narabi, so 30 columns shown 12 at a time give a highest reachable Value
        ' of 30 - 12 + 1 = 19.
        Hbar.Maximum = Hbar.Maximum + NewLargeChange - Hbar.LargeChange
        Hbar.LargeChange = NewLargeChange
        Hbar.Maximum = Narabi - XMAX + 1 + Hbar.LargeChange - 1 '古いディスプレイのページ数
        Pic2.Top = Hbar.Bottom + 1
        Pic2.Left = Pic1.Left
        ' The strip is one row high, plus three rows for each unit of gintDisp2, plus 4 pixels;
        ' Ydiff = 20 with gintDisp2 = 1 gives 84.
        Pic2.Height = Ydiff + Ydiff * 3 * gintDisp2 + 4
        Pic2.Width = Pic1.Width
        Pic2.Visible = True

        ' In VB a True comparison is -1, so the divisor is 2 when iLcnt is 1 and 1.3 × iLcnt
        ' otherwise. Ydiff = 40, iLcnt = 1 and gintFontRatio = 10 give 40 / 2 × 10 / 13.33, about
        ' 15.
        P1FS = Ydiff / (0.3 * iLcnt - (iLcnt = 1) * 0.7 + iLcnt) * gintFontRatio / 13.33F

        ' Pulls Vbar back so that a full page still fits after the maximum shrank; Maximum 40 with
        ' LargeChange 10 moves a Value of 35 to 31, and Ystart follows it.
        If Vbar.LargeChange + Vbar.Value > Vbar.Maximum Then
            Vbar.Value = Vbar.Maximum - Vbar.LargeChange + 1
        End If
        Ystart = Vbar.Value
        Call SaveREG()
    End Sub

    ''' <summary>
    ''' Restoring from minimized before SaveREG keeps the saved size and position from being taken
    ''' from a minimized window. On Error Resume Next lets the menu and TeDDS resets run even if the
    ''' save fails.
    ''' </summary>
    Private Sub frmTenall2_FormClosing(eventSender As Object, eventArgs As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
        Call SaveREG()
        mdi2020.Instance.menuITIRAN.Checked = False
        TeDDS.sCC = 0
        TeDDS.sTT = 0
        TeDDS.sTC = 0
    End Sub
    ''' <summary>
    ''' Sizes are scaled by 15 when stored and divided by 15 when Option2_CheckedChanged reads them
    ''' back. Top and left go into the shared "SIZE" section, so the window position is the same for
    ''' all presets.
    ''' </summary>
    Private Sub SaveREG()
        SaveSetting("belneDexT", "SIZE" & sAA, "YMAX", YMAX)
        SaveSetting("belneDexT", "SIZE" & sAA, "XMAX", XMAX)
        SaveSetting("belneDexT", "SIZE" & sAA, "Hiritu", Hiritu)
        SaveSetting("belneDexT", "SIZE" & sAA, "TenaHei", 15 * Me.Height)
        SaveSetting("belneDexT", "SIZE" & sAA, "Tenawid", 15 * Me.Width)
        SaveSetting("belneDexT", "SIZE" & sAA, "Ydiff", Ydiff) '単位ピクセル数
        SaveSetting("belneDexT", "SIZE" & sAA, "Xdiff", Xdiff) '単位ピクセル数
        SaveSetting("belneDexT", "SIZE" & sAA, "DISP2", gintDisp2)
        SaveSetting("belneDexT", "SIZE", "ATOP", 15 * Me.Top)
        SaveSetting("belneDexT", "SIZE", "ALEFT", 15 * Me.Left)
    End Sub

    ''' <summary>
    ''' Dropping onto the frame clears TeDDS.sCC and TeDDS.sTT. The same reset appears in the Hbar
    ''' and Hbar2 drop handlers.
    ''' </summary>
    Private Sub Frame1_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        TeDDS.sCC = 0 : TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' A horizontal scroll redraws the columns with subXDisp and then calls subSDisp with a fresh
    ''' zero argument.
    ''' </summary>
    Private Sub Hbar_Change(ByVal newScrollValue As Integer)
        subXDisp() '重複表示 
        Dim iSDisp As Integer = 0
        subSDisp(iSDisp)
    End Sub
    Private Sub Hbar_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        TeDDS.sCC = 0 : TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Hbar_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Escape sets gintCHUDAN only while gintDAME is 1. The character goes through Asc/Chr and
    ''' comes back unchanged, and only a NUL character is marked handled. The other KeyPress
    ''' handlers here follow the same pattern.
    ''' </summary>
    Private Sub Hbar_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Hbar.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Hbar_Scroll_Renamed(ByVal newScrollValue As Integer)
    End Sub
    Private Sub Hbar2_Change(ByVal newScrollValue As Integer)
        Disp0(newScrollValue)
    End Sub
    Private Sub Hbar2_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        TeDDS.sCC = 0 : TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Hbar2_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Option1_CheckedChanged(eventSender As Object, eventArgs As System.EventArgs) Handles _Option1_2.CheckedChanged, _Option1_0.CheckedChanged, _Option1_1.CheckedChanged
        If sFin = False Then Exit Sub
        ' CheckedChanged fires for the button being cleared as well, so only the newly checked one
        ' acts. Its Tag is the mode index stored as "AOption".
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            ' Each mode goes back to the first row and relabels two check boxes after the two
            ' groupings it does not list by.
            If _Option1_0.Checked = True Then Vbar.Value = Vbar.Minimum : _Check1_0.Text = "クラス名" : _Check1_3.Text = "教室名"
            If _Option1_1.Checked = True Then Vbar.Value = Vbar.Minimum : _Check1_0.Text = "先生名" : _Check1_3.Text = "教室名"
            If _Option1_2.Checked = True Then Vbar.Value = Vbar.Minimum : _Check1_0.Text = "先生名" : _Check1_3.Text = "クラス名"
            SaveSetting("belneDexT", "SIZE" & sAA, "AOption", Index)
            SaveSetting("belneDexT", "SIZE" & sAA, "Chk10", _Check1_0.CheckState)
            SaveSetting("belneDexT", "SIZE" & sAA, "Chk11", _Check1_1.CheckState)
            SaveSetting("belneDexT", "SIZE" & sAA, "Chk12", _Check1_2.CheckState)
            SaveSetting("belneDexT", "SIZE" & sAA, "Chk13", _Check1_3.CheckState)
            ' The layout is skipped while the form is disabled; the settings above are still
            ' saved.
            If Me.Enabled = True Then frmTenall2_Resize(Me, New System.EventArgs())
        End If
    End Sub
    Private Sub Option1_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Option1_2.KeyPress, _Option1_0.KeyPress, _Option1_1.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Option2_CheckedChanged(eventSender As Object, eventArgs As System.EventArgs) Handles _Option2_4.CheckedChanged, _Option2_3.CheckedChanged, _Option2_2.CheckedChanged, _Option2_1.CheckedChanged
        If sFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            On Error Resume Next
            ' The guard tests the previously selected preset in iSizeSEL, not the one just
            ' clicked. On Error Resume Next skips any line whose registry value fails to convert,
            ' leaving the earlier value in place.
            If Option2(iSizeSEL).Enabled = False Then Exit Sub
            Hbar.Value = Hbar.Minimum
            Vbar.Value = Vbar.Minimum
            ' From here on sAA names the new preset, so SaveREG and the later SaveSetting calls
            ' write to its section.
            sAA = Trim(Index)
            ' A preset with no stored name whose caption still contains "デザイン" asks for a name,
            ' but only while the form is visible.
            If gstrItiranSettei(Index) = "" AndAlso Option2(Index).Text.Contains("デザイン") AndAlso Me.Visible Then
                Dim sAA_I As String = InhInputBox("四文字以下で「ｸﾗｽ用」や「教師用」など分かり易い表示設定名を入力してください", "表示設定名変更", gstrItiranSettei(Index), -1, -1)
                If Trim(sAA_I) <> "" Then
                    Option2(Index).Text = Trim(sAA_I)
                    ' The length tests are multiplied by zero, so the size passed to NFontSize is
                    ' 8 for any name length.
                    Option2(Index).Font = NFontSize(Option2(Index).Font, 8 + ((Len(Trim(sAA_I)) > 4) + (Len(Trim(sAA_I)) > 6) + (Len(Trim(sAA_I)) > 7)) * 0)
                    gstrItiranSettei(Index) = Option2(Index).Text
                End If
                SaveSetting("belneDexT", "SIZE" & sAA, "SetteiName", gstrItiranSettei(Index))
            End If
            ' Stored values of zero or less fall back to 8 rows, 12 columns and a ratio of 8. The
            ' default Xdiff is Ydiff × Hiritu / 5, so Ydiff = 40 with Hiritu = 8 gives 64.
            If Option2(Index).Enabled = True Then
                YMAX = CShort(GetSetting("belneDexT", "SIZE" & sAA, "YMAX", YMAX))
                If YMAX <= 0 Then YMAX = 8
                XMAX = CShort(GetSetting("belneDexT", "SIZE" & sAA, "XMAX", XMAX))
                If XMAX <= 0 Then XMAX = 12
                Hiritu = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Hiritu", Hiritu))
                If Hiritu <= 0 Then Hiritu = 8
                Ydiff = CInt(GetSetting("belneDexT", "SIZE" & sAA, "Ydiff", (15 * Me.Height - 2320) / (YMAX + 1.0F))) '単位ピクセル数
                Xdiff = CInt(GetSetting("belneDexT", "SIZE" & sAA, "Xdiff", Ydiff * Hiritu / 5)) '単位ピクセル数
                iYOKOFLG = CShort(GetSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", iYOKOFLG))
                iNokoriDisp = CShort(GetSetting("belneDexT", "SIZE" & sAA, "iNokoriDisp", 10))
                BSFLG = CBool(GetSetting("belneDexT", "SIZE" & sAA, "BSFLG", True))
                gintFontRatio = CShort(GetSetting("belneDexT", "SIZE" & sAA, "FontRatio", gintFontRatio))
                ' Only the ratios 7, 10 and 12 have an Option4 button, which is indexed by the
                ' ratio itself.
                If gintFontRatio = 7 Or gintFontRatio = 10 Or gintFontRatio = 12 Then
                    Option4(gintFontRatio).Checked = True
                End If
            End If
            If WindowState = FormWindowState.Normal Then
                ' Math.Abs keeps a negative stored size from becoming a negative dimension, and
                ' the size is applied only in the normal window state.
                Me.Height = 1 / 15 * Math.Abs(CDbl(GetSetting("belneDexT", "SIZE" & sAA, "TenaHei", 15 * Me.Height)))
                Me.Width = 1 / 15 * Math.Abs(CDbl(GetSetting("belneDexT", "SIZE" & sAA, "Tenawid", 15 * Me.Width)))
            End If
            ' The extra display rows are loaded only when gintUsers is 5; for any other value they
            ' are forced off.
            If gintUsers = 5 Then
                gintDisp2 = CShort(GetSetting("belneDexT", "SIZE" & sAA, "DISP2", 0))
            Else
                gintDisp2 = 0
            End If
            ChkDisp2.Enabled = False : ChkDisp2.CheckState = gintDisp2 : ChkDisp2.Enabled = True
            _Check1_0.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk10", 1))
            _Check1_1.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk11", 1))
            _Check1_2.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk12", 0))
            _Check1_3.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk13", 0))
            ' Checking the stored mode (default 1) runs Option1_CheckedChanged, which saves into
            ' the new section and may re-layout.
            Option1(CInt(GetSetting("belneDexT", "SIZE" & sAA, "AOption", 1))).Checked = True
            ' The chosen preset number goes into the shared "SIZE" section, so it is the same for
            ' all presets.
            If Option2(Index).Enabled = True Then iSizeSEL = Index : SaveSetting("belneDexT", "SIZE", "iSizeSEL", iSizeSEL) : frmTenall2_Resize(Me, New System.EventArgs())
        End If
    End Sub
    ''' <summary>
    ''' Renames a preset without selecting it. Setting sAA here also sends later SaveREG writes to
    ''' this preset's section. An empty or blank answer keeps the old name but still re-saves it.
    ''' </summary>
    Private Sub Option2_DoubleClick(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles _Option2_4.MouseDoubleClick, _Option2_3.MouseDoubleClick, _Option2_2.MouseDoubleClick, _Option2_1.MouseDoubleClick
        Dim Index As Integer = eventSender.tag
        sAA = Index.ToString
        Dim sAA_I As String = InhInputBox("四文字以下で「ｸﾗｽ用」や「教師用」など分かり易い表示設定名を入力してください", "表示設定名変更", gstrItiranSettei(Index), -1, -1)
        If Trim(sAA_I) <> "" Then
            Option2(Index).Text = Trim(sAA_I)
            Option2(Index).Font = NFontSize(Option2(Index).Font, 8 + ((Len(Trim(sAA_I)) > 4) + (Len(Trim(sAA_I)) > 6) + (Len(Trim(sAA_I)) > 7)) * 0)
            gstrItiranSettei(Index) = Option2(Index).Text
        End If
        SaveSetting("belneDexT", "SIZE" & sAA, "SetteiName", gstrItiranSettei(Index))
    End Sub
    ''' <summary>
    ''' Same rename as the mouse double-click handler, hooked to the plain DoubleClick event.
    ''' </summary>
    Private Sub Option2_DoubleClick2(ByVal sender As Object, ByVal e As EventArgs) Handles _Option2_4.DoubleClick, _Option2_3.DoubleClick, _Option2_2.DoubleClick, _Option2_1.DoubleClick
        Dim Index As Integer = sender.tag
        sAA = Index.ToString
        Dim sAA_I As String = InhInputBox("四文字以下で「ｸﾗｽ用」や「教師用」など分かり易い表示設定名を入力してください", "表示設定名変更", gstrItiranSettei(Index), -1, -1)
        If Trim(sAA_I) <> "" Then
            Option2(Index).Text = Trim(sAA_I)
            Option2(Index).Font = NFontSize(Option2(Index).Font, 8 + ((Len(Trim(sAA_I)) > 4) + (Len(Trim(sAA_I)) > 6) + (Len(Trim(sAA_I)) > 7)) * 0)
            gstrItiranSettei(Index) = Option2(Index).Text
        End If
        SaveSetting("belneDexT", "SIZE" & sAA, "SetteiName", gstrItiranSettei(Index))
    End Sub
    Private Sub Option2_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Option2_4.KeyPress, _Option2_3.KeyPress, _Option2_2.KeyPress, _Option2_1.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Option3_CheckedChanged(eventSender As Object, eventArgs As System.EventArgs) Handles _Option3_3.CheckedChanged, _Option3_2.CheckedChanged, _Option3_1.CheckedChanged, _Option3_0.CheckedChanged
        If sFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            If Option3(Index).Enabled = True Then
                ' Tags 0 to 3 map to 10, 20, 30 and 40. Disp0(0) redraws after the re-layout.
                iNokoriDisp = 10 + Index * 10
                SaveSetting("belneDexT", "SIZE" & sAA, "iNokoriDisp", iNokoriDisp)
                frmTenall2_Resize(Me, New System.EventArgs())
                Disp0(0)
            End If
        End If
    End Sub
    Private Sub Option3_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Option3_3.KeyPress, _Option3_2.KeyPress, _Option3_1.KeyPress, _Option3_0.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Option4_CheckedChanged(eventSender As Object, eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_12.CheckedChanged
        If sFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            ' The button's Tag becomes the font ratio directly, and it is saved in the current
            ' preset's section before the re-layout.
            gintFontRatio = Index
            SaveSetting("belneDexT", "SIZE" & sAA, "FontRatio", gintFontRatio)
            frmTenall2_Resize(Me, New System.EventArgs())
        End If
    End Sub

End Class

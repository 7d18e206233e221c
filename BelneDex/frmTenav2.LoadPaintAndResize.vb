' Lays out, draws and saves a grid view whose rows are teachers, classes or rooms (chosen by
' Option1) and whose columns scroll across Narabi positions. Load reads size preset iSizeSEL and
' its registry section "v2SIZE" & sAA. It builds gintobiNum and the vRoomNo table, sizes Pic1,
' both scroll bars and Slider1, then calls OnResize so the Resize handler does the final fit.
' Resize and Paint redraw every cell through Disp1 into Pic1.Image and write the layout back to
' the same section, as FormClosing also does. SFin, PaintBusy and ResizeBusy gate these handlers,
' and sAA must be set by Load before any save.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTenav2
    Inherits System.Windows.Forms.Form

    ' 2003.02.09      「簡易グラフ表示」

    Private ShownDone As Boolean

    Private Sub frmTenav2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        Dim i, J, oneD, oneS As Integer
        Dim II As Integer

        ' Shown comes once per window. Mono raises it again when Visible turns True below, so a
        ' second one is ignored.
        If ShownDone Then Exit Sub
        ShownDone = True

        ' Option2 slot 0 and every Option4 slot except 7, 10 and 12 are Nothing, so an index can
        ' be a stored value used directly: a preset number 1 to 4, or a font ratio of 7, 10 or 12.
        Option1 = {_Option1_0, _Option1_1, _Option1_2}

        Option2 = {Nothing, _Option2_1, _Option2_2, _Option2_3, _Option2_4}
        Option4 = {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, _Option4_12}

        SFin = True

        mdi2020.Instance.menuITIRAN.Checked = True

        sNarabiSET()
        'gintKihonから時限数と日数を求める

        On Error Resume Next

        ' From here on, On Error Resume Next skips any failing statement, such as a CShort on a
        ' non-numeric stored setting, and the target keeps its previous value. Clearing first
        ' leaves every unused day/hour cell at 0.
        Array.Clear(gintobiNum, 0, gintobiNum.Length)

        Array.Clear(iCTN, 0, iCTN.Length)

        '帯番号の初期化
        gintObiMax = 0 '全体の帯数
        ' Active cells are numbered in order, day by day and then hour by hour. Example: day 1
        ' with hours 1 and 3 in use and day 2 with hour 1 in use get numbers 1, 2 and 3, and
        ' gintObiMax ends at 3.
        For J = 1 To gintDay
            For i = 1 To gintHour
                If gintKihon.iNM(J, i) > 0 Then
                    gintObiMax = gintObiMax + 1 '帯数をカウント
                    gintobiNum(J, i) = gintObiMax
                End If
            Next i
        Next J

        '----------
        Me.Visible = False

        For II = 1 To 4
            sAA = CStr(II)
            ' Each of the four preset slots can carry a saved name, which replaces that radio
            ' button's caption.
            gstrItiranSetteiv2(II) = GetSetting("belneDexT", "v2SIZE" & sAA, "SetteiName", "")
            If gstrItiranSetteiv2(II) <> "" Then
                Option2(II).Text = gstrItiranSetteiv2(II)
                ' A True comparison adds -1, so the size argument is 8 for names of up to 3
                ' characters, 7 for 4, and 6 for 5 or more, because the last term is multiplied by
                ' 0.
                Option2(II).Font = NFontSize(Option2(II).Font, 8 + (Len(Trim(gstrItiranSetteiv2(II))) > 3) + (Len(Trim(gstrItiranSetteiv2(II))) > 4) + (Len(Trim(gstrItiranSetteiv2(II))) > 5) * 0)
            End If

        Next II

        ' The chosen preset also becomes the suffix sAA, which selects the registry section that
        ' every later read and save uses.
        iSizeSEL = CShort(GetSetting("belneDexT", "v2SIZE", "iSizeSEL", 1))

        Option2(iSizeSEL).Enabled = False
        Option2(iSizeSEL).Checked = True
        Option2(iSizeSEL).Enabled = True
        sAA = CStr(iSizeSEL)

        iYOKOFLG = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", 0))
        BSFLG = GetSetting("belneDexT", "v2SIZE" & sAA, "BSFLG", True)
        YMAX = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "YMAX", 8)) '縦表示数
        If YMAX <= 0 Then YMAX = 8
        XMAX = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "XMAX", 12)) '横表示数
        If XMAX <= 0 Then XMAX = 12
        Hiritu = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Hiritu", 4)) '表示エリアの比率
        ' A stored zero or negative ratio falls back to 8, not to the default of 4.
        If Hiritu <= 0 Then Hiritu = 8

        gintFontRatiov2 = CShort(GetSetting("belneDexT", "SIZE" & sAA, "FontRatiov2", 10))

        ' Only the three values that have an Option4 button get one checked; any other ratio is
        ' still used for font sizing but checks nothing.
        If gintFontRatiov2 = 12 Or gintFontRatiov2 = 10 Or gintFontRatiov2 = 7 Then
            Option4(gintFontRatiov2).Checked = True
        End If

        ' Sizes are saved as 15 times the pixel value, so multiplying by 1/15 restores pixels; the
        ' default height of 7830 gives 522. ATOP and ALEFT come from the shared "v2SIZE" section,
        ' so the position is the same for every preset.
        Me.Height = 0.06666666666666667 * Math.Abs(CDbl(GetSetting("belneDexT", "v2SIZE" & sAA, "TenaHei", 7830)))
        Me.Width = 0.06666666666666667 * Math.Abs(CDbl(GetSetting("belneDexT", "v2SIZE" & sAA, "Tenawid", 14820))) ' (15 * 988)
        Me.Top = 0.06666666666666667 * Math.Abs(CDbl(GetSetting("belneDexT", "v2SIZE", "ATOP", "240")))
        Me.Left = 0.06666666666666667 * Math.Abs(CDbl(GetSetting("belneDexT", "v2SIZE", "ALEFT", "240")))
        _Check1_0.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk10", 1)) : _Check1_1.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk11", 1))
        _Check1_2.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk12", 0)) : _Check1_3.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk13", 0))

        ' A saved height of 163 pixels or less (2450/15) is replaced by 521, and a width of 341 or
        ' less by 988.
        If 15 * Me.Height <= 2450 Then Me.Height = 521 ' (15 * 521)
        If 15 * Me.Width <= 5120 Then Me.Width = 988 ' (15 * 988)
        Timer1.Enabled = True

        Me.Visible = True

        Nstart = 1
        ' Column 0 of vRoomNo is a header whose (0,0) cell holds the total count. Each later
        ' column k holds k, the room J, and the position inside that room. Example: rooms with
        ' intLEN 2 and 1 give (1,1,1), (2,1,2), (3,2,1), with vRoomNo(0,0) = 3.
        ReDim vRoomNo(2, 1)
        oneS = 0
        For J = 1 To gintRoom
            ReDim Preserve vRoomNo(2, oneS + Room(J).intLEN + 1)
            For oneD = 1 To Room(J).intLEN
                oneS = oneS + 1
                vRoomNo(0, oneS) = oneS
                vRoomNo(1, oneS) = J
                vRoomNo(2, oneS) = oneD
                vRoomNo(0, 0) = oneS
            Next oneD
        Next J

        ' Each checked box adds 1 to iLcnt, which divides the cell height when the font size is
        ' set.
        iLcnt = _Check1_0.CheckState + _Check1_1.CheckState + _Check1_2.CheckState + _Check1_3.CheckState

        Ydiff = CInt(GetSetting("belneDexT", "v2SIZE" & sAA, "Ydiff", (15 * Me.Height - 1620) / (YMAX + 2) / 15))

        Xdiff = CInt(GetSetting("belneDexT", "v2SIZE" & sAA, "Xdiff", Ydiff * Hiritu / 5)) '表示エリアの比率

        If XMAX <= 0 Then XMAX = 7
        If XMAX > Narabi Then XMAX = Narabi

        If Me.Height - 138 / gSngSysFntHRatio > 0 Then Pic1.Height = Me.Height - 138 / gSngSysFntHRatio

        ' Example: Ydiff 41, iLcnt 2 and ratio 10 give 41 / 2.5 / 21 ≈ 0.78 as the size argument.
        Pic1.Font = CFontSize(Pic1.Font, Ydiff / (1 / 2 + iLcnt) / 21 * gintFontRatiov2 / 10)
        aida = CInt(Ydiff * 0.04)
        With Vbar
            .Width = .Width / gSngSysFntHRatio
        End With

        Pic1.Width = Me.ClientRectangle.Width - Vbar.Width - 3 / gSngSysFntHRatio

        ' The paint loops run from 0 to YMAX and from 0 to XMAX, so there are YMAX + 1 rows and
        ' XMAX + 1 columns. Hiritu stores the width-to-height ratio times 5: cells 80 wide and 40
        ' high give 10.
        Ydiff = Pic1.ClientRectangle.Height / (YMAX + 1)

        Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)
        Hiritu = CInt(Xdiff / Ydiff * 5)
        Xstart = 1 : Ystart = 1

        ' The three scrolling controls stay disabled until all their ranges are set, and are
        ' re-enabled together below.
        Vbar.Enabled = False : Hbar.Enabled = False
        Slider1.Enabled = False

        Vbar.Height = Pic1.Height

        Vbar.Minimum = 1
        Vbar.Value = 1

        J = YMAX
        Vbar.Maximum = Vbar.Maximum + J

        Vbar.LargeChange = J

        If _Option1_0.Checked = True Then
            Vbar.Maximum = gintTeach
        ElseIf _Option1_1.Checked = True Then
            Vbar.Maximum = gintClass
        Else
            Vbar.Maximum = vRoomNo(0, 0)
        End If

        Hbar.Width = Pic1.Width
        With Hbar
            .Height = .Height / gSngSysFntHRatio
        End With
        Hbar.Minimum = 1
        Hbar.Value = 1

        J = XMAX
        ' A user can reach at most Maximum - LargeChange + 1. Setting Maximum to Narabi - XMAX +
        ' LargeChange caps Value at Narabi - XMAX + 1, the last start column that still shows XMAX
        ' columns. Example: Narabi 30 and XMAX 12 give a Maximum of 30 and a last start of 19.
        Hbar.Maximum = Hbar.Maximum + J - Hbar.LargeChange
        Hbar.LargeChange = J
        Hbar.Maximum = Narabi - XMAX + 1 + Hbar.LargeChange - 1

        Slider1.Minimum = 1

        ' Slider1 ranges to one past the row count of the current mode, and YMAX is cut so it
        ' never shows more rows than exist.
        If _Option1_0.Checked = True Then
            Slider1.Maximum = gintTeach + 1
            If YMAX > gintTeach Then
                YMAX = gintTeach
            End If
        ElseIf _Option1_1.Checked = True Then
            Slider1.Maximum = gintClass + 1
            If YMAX > gintClass Then
                YMAX = gintClass
            End If
        Else
            Slider1.Maximum = vRoomNo(0, 0) + 1
            If YMAX > vRoomNo(0, 0) Then
                YMAX = vRoomNo(0, 0)
            End If
        End If
        If Slider1.Maximum < 1 Then Slider1.Maximum = 1

        Slider1.Enabled = False

        ' If either count is nonzero, the slider starts YMAX below its top, for example 31 - 8 + 1
        ' = 24; otherwise it starts at its minimum.
        If (gintJyugyo = 0 And gintSJyugyo = 0) = False Then
            Slider1.Value = Slider1.Maximum - YMAX + Slider1.Minimum
        Else
            Slider1.Value = Slider1.Minimum
        End If

        iNokoriDisp = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "iNokoriDisp", 10))

        Vbar.Enabled = True
        Hbar.Enabled = True
        Slider1.Enabled = True
        ' The mode saved in AOption is applied only now, so the Vbar and Slider1 ranges above were
        ' computed for the Option1 button that was checked before this line.
        II = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "AOption", 1))
        Option1(II).Checked = True
        ' If every row fits in the view, BSFLG is set, all Narabi columns are shown, and Command7
        ' offers the partial view ("部分表示"). Otherwise it offers the whole view ("全体表示").
        If gintSINTYOK > 0 And gintDAME > 0 Then
            If _Option1_0.Checked = True Then
                If YMAX = gintTeach Then
                    BSFLG = True
                    XMAX = Narabi
                    Hiritu = CInt(Xdiff / Ydiff * 5)
                    Command7.Text = "部分表示"
                Else
                    Command7.Text = "全体表示"
                    BSFLG = False
                End If
            ElseIf _Option1_1.Checked = True Then
                If YMAX = gintClass Then
                    BSFLG = True
                    XMAX = Narabi
                    Hiritu = CInt(Xdiff / Ydiff * 5)
                    Command7.Text = "部分表示"
                Else
                    Command7.Text = "全体表示"
                    BSFLG = False
                End If
            Else
                If YMAX = vRoomNo(0, 0) Then
                    BSFLG = True
                    XMAX = Narabi
                    Hiritu = CInt(Xdiff / Ydiff * 5)
                    Command7.Text = "部分表示"
                Else
                    Command7.Text = "全体表示"
                    BSFLG = False
                End If

            End If
        End If

        sTeTCRTClear(TeDDS)
        sTeTCRTClear(TeDDD)

        ' The guide text and frmAutoReport are shown only the first time, while MESfrmTenav2 is
        ' still 0.
        If MESfrmTenav2 = 0 Then

            gstrGuideMES(1) = "ＡＩ一覧表示の補助表示です。配置された授業を先生・クラス・教室で一覧出来ます。" & vbCr & vbCr & "この補助表示を見ながら、ＡＩ一覧表示でコマの配置調整を行います"

            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTenav2 = 1
        End If

        SFin = True
        ' OnResize raises the Resize event, so frmTenav2_Resize fits the grid to the loaded sizes;
        ' SFin was set True above so that it does not return early.
        OnResize(New EventArgs) ' 17/02/23

        Exit Sub
    End Sub

    Private Sub frmTenav2_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
        On Error Resume Next

        TeDDS.sCC = 0 : TeDDS.sTT = 0 : TeDDS.sTC = 0

    End Sub

    ''' <summary>
    ''' This is called directly rather than handling an event. It redraws all (XMAX + 1) × (YMAX +
    ''' 1) cells, for example 13 × 9 = 117 Disp1 calls, then saves the layout. Unlike Resize, it
    ''' does not save BSFLG.
    ''' </summary>
    Public Sub frmTenav2_Paint(ByVal eventSender As System.Object)
        Dim g As Graphics

        On Error Resume Next

        ' PaintBusy stops a nested call from redrawing while a redraw is in progress.
        If PaintBusy = True Then Exit Sub
        PaintBusy = True

        ClsP(Pic1)
        Dim X, Y As Integer
        g = System.Drawing.Graphics.FromImage(Pic1.Image)

        For X = 0 To XMAX ' time
            For Y = 0 To YMAX ' クラス
                Call Disp1(X, Y, 0, g)

            Next Y
        Next X
        g.Dispose()

        PaintBusy = False

        SaveSetting("belneDexT", "v2SIZE" & sAA, "YMAX", YMAX) '縦表示数
        SaveSetting("belneDexT", "v2SIZE" & sAA, "XMAX", XMAX) '横表示数
        SaveSetting("belneDexT", "v2SIZE" & sAA, "Hiritu", Hiritu) '表示エリアの比率
        SaveSetting("belneDexT", "v2SIZE" & sAA, "TenaHei", 15 * Me.Height)
        SaveSetting("belneDexT", "v2SIZE" & sAA, "Tenawid", 15 * Me.Width) ' (15 * 988)
        SaveSetting("belneDexT", "v2SIZE" & sAA, "Ydiff", Ydiff)
        SaveSetting("belneDexT", "v2SIZE" & sAA, "Xdiff", Xdiff)
        SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", iYOKOFLG)
    End Sub

    ''' <summary>
    ''' Cell height comes from Pic1's height and the row count, cell width from the saved ratio
    ''' Hiritu, and the column count from how many of those widths fit. The grid is then redrawn,
    ''' and the scroll ranges and settings are updated.
    ''' </summary>
    Private Sub frmTenav2_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim Status As Integer

        If SFin = False Then Exit Sub
        ' ResizeBusy stops reentry, because setting Me.Height or Me.Width below raises Resize again.
        If ResizeBusy = True Or Me.Enabled = False Or Me.Visible = False Then Exit Sub

        ResizeBusy = True

        Vbar.Enabled = False : Hbar.Enabled = False
        Slider1.Enabled = False

        On Error Resume Next

        ' While minimized, the layout is skipped but the scroll bars are still re-enabled below.
        If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then

            ' The same lower limits as in Load: 2450/15 and 5120/15 pixels, scaled by
            ' gSngSysFntHRatio.
            If 15 * Me.Height < 2450 Then Me.Height = 163.33333333333334 / gSngSysFntHRatio ' (15 * 521)
            If 15 * Me.Width < 5120 Then Me.Width = 341.3333333333333 / gSngSysFntHRatio ' (15 * 988)

            iLcnt = _Check1_0.CheckState + _Check1_1.CheckState + _Check1_2.CheckState + _Check1_3.CheckState
            ' With no boxes checked there are no lines per cell, so nothing is laid out.
            If iLcnt = 0 Then
                ResizeBusy = False
                Exit Sub
            End If
            If _Option1_0.Checked = True Then
                Slider1.Maximum = gintTeach + 1
                If YMAX > gintTeach Then
                    YMAX = gintTeach
                End If
            ElseIf _Option1_1.Checked = True Then
                Slider1.Maximum = gintClass + 1
                If YMAX > gintClass Then
                    YMAX = gintClass
                End If
            Else
                Slider1.Maximum = vRoomNo(0, 0) + 1
                If YMAX > vRoomNo(0, 0) Then
                    YMAX = vRoomNo(0, 0)
                End If
            End If

            Ydiff = Pic1.ClientRectangle.Height / (YMAX + 1)
            If Hiritu <= 0 Then Hiritu = 1
            Xdiff = Ydiff * Hiritu / 5

            ' XMAX is the number of cells that fit, rounded, minus the header column. Example:
            ' width 900, Ydiff 40 and Hiritu 10 give Xdiff 80, then 11.25 + 0.5, which truncates
            ' to 11, so XMAX is 10. A nonzero iYOKOFLG forces all Narabi columns.
            XMAX = Int(Pic1.ClientRectangle.Width / Xdiff + 1 / 2) - 1
            If XMAX <= 0 Then XMAX = 1
            If XMAX > Narabi Or iYOKOFLG Then XMAX = Narabi

            If Me.Height - 138 / gSngSysFntHRatio > 0 Then Pic1.Height = Me.Height - 138 / gSngSysFntHRatio
            Pic1.Font = CFontSize(Pic1.Font, Ydiff / (1 / 2 + iLcnt) / 21 * gintFontRatiov2 / 10)

            aida = CInt(Ydiff * 0.04)
            ' aida is 4% of the cell height, for example 2 for Ydiff 60; values above 20 become
            ' 21.
            If aida > 20 Then aida = 21

            Hiritu = CInt(Xdiff / Ydiff * 5)
            If Hiritu <= 1 Or XMAX = 0 Then
                _Command2_0.Enabled = False : Hiritu = 1
            Else
                _Command2_0.Enabled = True
            End If

            ' Columns are stretched to fill the width exactly: 900 / 11 ≈ 81.8.
            Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)

            Vbar.Height = Pic1.Height
            Status = YMAX
            Vbar.Maximum = Vbar.Maximum + Status
            Vbar.LargeChange = Status

            If _Option1_0.Checked = True Then
                Vbar.Maximum = gintTeach
            ElseIf _Option1_1.Checked = True Then
                Vbar.Maximum = gintClass
            Else
                Vbar.Maximum = vRoomNo(0, 0)
            End If

            Hbar.Width = Pic1.Width
            Status = XMAX
            Hbar.Maximum = Hbar.Maximum + Status - Hbar.LargeChange
            Hbar.LargeChange = Status
            ' This caps the start column the same way as in Load.
            Hbar.Maximum = Narabi - XMAX + 1 + Hbar.LargeChange - 1

            ' Example: Ydiff 40, iLcnt 2 and gintFontRatio 10 give 40 / 2.5 × 10 / 13.33 ≈ 12.
            P1FS = Ydiff / (1 / 2 + iLcnt) * gintFontRatio / 13.33

            ' If the view now runs past the last column, it is shifted left. Example: Narabi 30,
            ' XMAX 12 and Xstart 25 move Xstart and Hbar to 19.
            If Xstart + XMAX > Narabi Then
                If XMAX > Narabi = False Then
                    Xstart = Narabi - XMAX + 1
                    Hbar.Value = Xstart
                End If
            End If

            ClsP(Pic1)
            Dim X, Y As Integer
            Dim g As Graphics
            g = System.Drawing.Graphics.FromImage(Pic1.Image)

            For X = 0 To XMAX ' time
                For Y = 0 To YMAX ' クラス
                    Call Disp1(X, Y, 0, g)

                Next Y
            Next X
            g.Dispose()
            ' iCTN slots 0 to 8 are zeroed before subSDisp(0) runs.
            For X = 0 To 8
                iCTN(X) = 0
            Next X

            Call subSDisp(0)

            SaveSetting("belneDexT", "v2SIZE" & sAA, "YMAX", YMAX) '縦表示数
            SaveSetting("belneDexT", "v2SIZE" & sAA, "XMAX", XMAX) '横表示数
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Hiritu", Hiritu) '表示エリアの比率
            SaveSetting("belneDexT", "v2SIZE" & sAA, "TenaHei", 15 * Me.Height)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Tenawid", 15 * Me.Width) ' (15 * 988)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Ydiff", Ydiff)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Xdiff", Xdiff)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", iYOKOFLG)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "BSFLG", BSFLG)

        End If

        Vbar.Enabled = True : Hbar.Enabled = True

        ' If the vertical page now ends past Maximum, Vbar_Scroll is called with the last
        ' full-page start. Example: Maximum 40, LargeChange 8 and Value 35 scroll to 33, and only
        ' when that is above Minimum.
        If Vbar.Value + Vbar.LargeChange + 1 > Vbar.Maximum Then
            If Vbar.Maximum - Vbar.LargeChange + 1 > Vbar.Minimum Then
                Call Vbar_Scroll(Vbar, New ScrollEventArgs(ScrollEventType.SmallIncrement, Vbar.Maximum - Vbar.LargeChange + 1))
            End If
        End If

        Slider1.Enabled = True

        ResizeBusy = False
    End Sub

    Private Sub frmTenav2_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A minimized window reports placeholder position and size, so the normal state is
            ' restored first and real values are saved. ATOP and ALEFT go to the shared section;
            ' the rest go to the preset's section. Any exception is swallowed, so closing always
            ' proceeds.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then WindowState = System.Windows.Forms.FormWindowState.Normal
            SaveSetting("belneDexT", "v2SIZE" & sAA, "YMAX", YMAX) '縦表示数
            SaveSetting("belneDexT", "v2SIZE" & sAA, "XMAX", XMAX) '横表示数
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Hiritu", Hiritu) '表示エリアの比率
            SaveSetting("belneDexT", "v2SIZE" & sAA, "TenaHei", 15 * Me.Height)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Tenawid", 15 * Me.Width) ' (15 * 988)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Ydiff", Ydiff)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "Xdiff", Xdiff)
            SaveSetting("belneDexT", "v2SIZE", "ATOP", 15 * Me.Top)
            SaveSetting("belneDexT", "v2SIZE", "ALEFT", 15 * Me.Left)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", iYOKOFLG)
            SaveSetting("belneDexT", "v2SIZE" & sAA, "BSFLG", BSFLG)

            TeDDS.sCC = 0 : TeDDS.sTT = 0 : TeDDS.sTC = 0

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Frame1_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        ' Unlike LostFocus and FormClosing, this leaves sTC unchanged.
        TeDDS.sCC = 0 : TeDDS.sTT = 0
    End Sub

    ''' <summary>
    ''' The columns are redrawn through subXDisp first, then subSDisp(0) runs, in the same order as
    ''' other scroll updates.
    ''' </summary>
    Private Sub Hbar_Change(ByVal newScrollValue As Integer)

        Call subXDisp()

        Call subSDisp(0)
    End Sub

    Private Sub Hbar_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

        TeDDS.sCC = 0 : TeDDS.sTT = 0
    End Sub

    Private Sub Hbar_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)

    End Sub

End Class

''' <summary>
''' Renders a grid-shaped timetable picture into an off-screen bitmap, previews it in a scrolling
''' panel and saves it as a BMP. Columns are the day/period slots with a nonzero gintKihon.iNM entry
''' inside the chosen day range, which sNarabiSET counts into XMAX. Rows are the teachers, classes
''' or rooms picked by the option buttons and the from/to combos, counted in YMAX. The picture size
''' comes either from a fixed pixel width and height (Option5_0) or from per-cell sizes Xdiff/Ydiff
''' times the cell counts (Option5_1), and every size is checked against a pixel-area budget that
''' Load sets. Load must finish and set sFin before the change handlers resize or redraw, and the
''' settings are read from and written back to the BMPPublish registry section.
''' </summary>
Public Class PrnPICS
    ''' <summary>
    ''' Parallel arrays filled by sNarabiSET: entry s, counted from 1, gives the day and the period
    ''' of column s. Index 0 is left unused.
    ''' </summary>
    Private WKintNarabiD() As Integer
    Private WKintNarabiH() As Integer
    Public Xend As Integer, Xstart As Integer, Xon As Integer, Yend As Integer, Ystart As Integer, Yon As Integer
    Public iXdiff As Single, Xdiff As Single
    Public jYdiff As Single, Ydiff As Single
    Public aida As Single
    Private StrY As Single
    Private MThread As Threading.Thread
    Public iLcnt As Integer
    Private wkintAntiAlias As Integer
    Private wkintRedYellow As Integer
    Private indexofOption1 As Integer = 0
    ''' <summary>
    ''' Raised while the kind option is being switched, so that the combo and text handlers it calls
    ''' cannot each start a redraw. RedrawPic1 exits while this is True.
    ''' </summary>
    Private forbidRedraw As Boolean = False
    ''' <summary>
    ''' Number of slot columns. The setter also widens Pic1 to (XMAX + 1) * Xdiff when Load has
    ''' finished and per-cell mode is on; the extra column is index 0, which the redraw loop also
    ''' draws. For example, XMAX 30 and Xdiff 30 give 930 pixels.
    ''' </summary>
    Private Property XMAX As Integer
        Get
            Return wkxmax
        End Get
        Set(value As Integer)
            wkxmax = value
            If XMAX > 0 AndAlso Xdiff > 0 Then
                If sFin AndAlso Option5_1.Checked Then
                    Pic1.Width = (XMAX + 1) * Xdiff
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Number of output rows. The setter follows the same pattern as XMAX and sets Pic1.Height to
    ''' (YMAX + 1) * Ydiff, where row 0 is included, once sFin is set and per-cell mode is on.
    ''' </summary>
    Private Property YMAX As Integer
        Get
            Return wkymax
        End Get
        Set(value As Integer)
            wkymax = value
            If XMAX > 0 AndAlso Xdiff > 0 Then
                If sFin AndAlso Option5_1.Checked Then
                    Pic1.Height = (YMAX + 1) * Ydiff
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain wrapper over BSFG with no side effects.
    ''' </summary>
    Private Property BSFLG As Boolean
        Get
            Return BSFG
        End Get
        Set(value As Boolean)
            BSFG = value
        End Set
    End Property
    Private wkxmax As Integer
    Private wkymax As Integer
    Private iTT As Integer
    Private iRR_Renamed As Integer
    Private iCC As Integer
    Private iLL As Integer
    Private iSJ As Integer
    Private SCCount As Integer
    Private iJJ As Integer
    Private iSS As Integer
    Private SCflg As Integer
    Private BSFG As Boolean
    Private IntDateOfGstrDay As Integer = 0
    Public Nstart As Integer
    Public Hiritu As Integer
    Public iNokoriDisp As Integer
    Public NewLargeChange As Integer
    Private Pic1DGI As Cursor = Cursors.Default
    Private Pic1MSI As Cursor = Cursors.Default
    Public Pic3DGI As Cursor = Cursors.Default
    Private iCTN(8) As Integer
    Private iYOKOFLG As Integer
    ''' <summary>
    ''' Stays False until the end of PrnPICS_Load. The handlers test it so that filling the controls
    ''' during Load neither resizes the picture nor redraws it.
    ''' </summary>
    Private sFin As Boolean = False
    Private iSizeSEL As Integer
    Private sAA As String

    Public Timer1Thr As Threading.Thread

    Private curOptLesx As Integer
    Private curOptLesy As Integer

    Private curOptLesxM As Integer
    Private curOptLesyM As Integer

    Private curOptLesxMS As Integer
    Private curOptLesyMS As Integer

    Private IntDRAGMOVE As Int16 = 0
    Private Painted As Boolean = True

    Private curOptLesxN As Integer
    Private curNokMX As Single
    Private curNokMY As Single
    Public TimerP As Boolean
    Private Const LimitOfWidth As Integer = 60000
    Private Const LimitOfHeight As Integer = 60000
    ''' <summary>
    ''' Exclusive upper bound on a typed pixel width or height.
    ''' </summary>
    Private MaxWidHei As Integer = 32767

    Private Const maxsizeofXY64 As Long = 536657200 ' DotNet ver 4.5 VistaのPCのAvailableMBベース x64
    Private Const maxsizeofXYx86 As Long = 268328600 ' DotNet ver 4.5 VistaのPCのAvailableMBベース x86
    ''' <summary>
    ''' Pixel-area budget that ExamineXY compares width times height against. It stays 0 until Load
    ''' sets it, so every area check before Load fails.
    ''' </summary>
    Private maxsizeofXYCurrent As Long = 0
    Private maxPicsizeXY As Long

    Private DPIXY As Single
    Private publishType As Int16
    Private Publishimage As Bitmap

    Private wkDayoutMax As Integer
    Private wkDayoutMin As Integer
    Private wkRowsOutMax As Integer
    Private wkRowsOutMin As Integer

    Private wkBlue As Integer
    Shared _instance As PrnPICS
    ' New Singleton APIのインスタンスを返す
    Public Shared ReadOnly Property Instance() As PrnPICS
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnPICS()
            End If
            Return _instance
        End Get
    End Property


    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MdiParent = mdi2020.Instance
        ' The form always opens as an MDI child of the mdi2020 instance, and that parent is shown
        ' first.
        mdi2020.Instance.Show()

    End Sub


    Public BolAccept As Boolean = False
    Private AnnNo As Integer
    Private AnnNo2 As Integer
    ''' <summary>
    ''' Font size for cell text, derived from the row height and the number of checked lines.
    ''' RedrawPic1 recomputes it on every redraw.
    ''' </summary>
    Private P1FS As Single = 0.1F

    Private Sub Option5_CheckedChanged(sender As Object, e As EventArgs) Handles Option5_1.CheckedChanged, Option5_0.CheckedChanged
        ' Enables only the panel of the chosen sizing mode, stores the mode and re-runs that
        ' mode's text handlers, so Pic1 is resized from the new mode's inputs at once.
        If Option5_0.Checked Then
            Panel5_0.Enabled = True
            Panel5_1.Enabled = False
            publishType = 0
            SaveSetting("belneDexT", "BMPPublish", "PublishType", "0")
            Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
            Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())

        ElseIf Option5_1.Checked Then
            Panel5_1.Enabled = True
            Panel5_0.Enabled = False
            Call txtXDiff_TextChanged(txtXDiff, New EventArgs())
            Call txtYDiff_TextChanged(txtYDiff, New EventArgs())
            publishType = 1
            SaveSetting("belneDexT", "BMPPublish", "PublishType", "1")
        End If
    End Sub

    Private Sub txtPicVert_TextChanged(sender As Object, e As EventArgs) Handles txtPicVert.TextChanged
        Dim hei As Integer
        Dim txt As String = txtPicVert.Text
        ' A height is accepted only below 32767 and only when height times the current width fits
        ' the budget. Setting Text re-raises this handler, so each replacement value goes through
        ' the same checks again.
        If Integer.TryParse(txt, hei) AndAlso hei < MaxWidHei Then
            If Pic1.Width > 0 AndAlso ExamineXY(hei, Pic1.Width) Then
                Pic1.Height = hei
            ElseIf Pic1.Width > 0 Then
                MsgBox("メモリが確保できない可能性があるサイズです。自動的に適正な値に変換します。", , "イデアのＡＩ時間割 2021 Pro 体験版　")
                ' Replaces the input with the largest height that fits. For example, with a budget
                ' of 10,000,000 and a width of 2400 this gives Int(4166.67 - 1) = 4165. The
                ' re-raised handler then applies it, so this pass exits.
                txtPicVert.Text = CInt(Int((maxsizeofXYCurrent / Pic1.Width) - 1))
                Exit Sub
            End If

        Else
            ' Text that does not parse, or is too large, falls back to the current height, which
            ' also re-enters this handler.
            txtPicVert.Text = Pic1.Height.ToString
        End If
        ' In fixed-size mode the per-cell sizes are derived from the picture, so they are
        ' recomputed after every size change.
        If sFin Then Call XYDiffReSize(iYOKOFLG, True)
    End Sub

    ''' <summary>
    ''' Mirror of txtPicVert_TextChanged for the width, checked against the current height.
    ''' </summary>
    Private Sub txtPicHoriz_TextChanged(sender As Object, e As EventArgs) Handles txtPicHoriz.TextChanged
        Dim yoko As Integer
        Dim txt As String = txtPicHoriz.Text

        If Integer.TryParse(txt, yoko) AndAlso yoko < MaxWidHei Then
            If Pic1.Height > 0 AndAlso ExamineXY(yoko, Pic1.Height) Then
                Pic1.Width = yoko
            ElseIf Pic1.Width > 0 Then
                MsgBox("メモリが確保できない可能性があるサイズです。自動的に適正な値に変換します。", , "イデアのＡＩ時間割 2021 Pro 体験版　")
                txtPicHoriz.Text = CInt(Int((maxsizeofXYCurrent / Pic1.Height) - 1))
                Exit Sub
            End If
        Else
            txtPicHoriz.Text = Pic1.Width.ToString
        End If
        If sFin Then Call XYDiffReSize(iYOKOFLG, True)
    End Sub

    Private Sub txtYDiff_TextChanged(sender As Object, e As EventArgs) Handles txtYDiff.TextChanged
        Dim txt As String = txtYDiff.Text
        Dim ydiffp As Single

        If Single.TryParse(txt, ydiffp) Then
            ' A cell height must be at least 1 pixel, and the whole picture, (XMAX + 1) * Xdiff
            ' wide by (YMAX + 1) * ydiffp high, must fit the budget.
            If ydiffp >= 1 AndAlso ExamineXY((XMAX + 1) * Xdiff, ((YMAX + 1) * ydiffp)) Then
                Ydiff = ydiffp
            Else
                MsgBox("描画できない可能性があるサイズです。自動的に適正な値に変換します。", , "イデアのＡＩ時間割 2021 Pro 体験版　")

                ' Largest whole cell height that fits. For example, a budget of 10,000,000, XMAX
                ' 29 and Xdiff 30 (900 px wide), with YMAX 39 (40 rows), gives Int(10,000,000 /
                ' 900 / 40) = 277.
                txtYDiff.Text = Int(maxsizeofXYCurrent / ((XMAX + 1) * Xdiff) / (YMAX + 1))
            End If
        Else
            txtYDiff.Text = CInt(Ydiff)
        End If
        ' Runs even when the input was rejected, so Pic1 always follows the last accepted Ydiff.
        Pic1.Height = Ydiff * (YMAX + 1)
    End Sub

    Private Sub txtXDiff_TextChanged(sender As Object, e As EventArgs) Handles txtXDiff.TextChanged
        Dim txt As String = txtXDiff.Text
        Dim xdiffp As Single

        If Single.TryParse(txt, xdiffp) Then
            ' Same rule for the cell width, checked against the current total height (YMAX + 1) *
            ' Ydiff.
            If xdiffp >= 1 AndAlso ExamineXY(((XMAX + 1) * xdiffp), (YMAX + 1) * Ydiff) Then
                Xdiff = xdiffp
            Else
                MsgBox("描画できない可能性があるサイズです。自動的に適正な値に変換します。", , "イデアのＡＩ時間割 2021 Pro 体験版　")
                txtXDiff.Text = Int(maxsizeofXYCurrent / ((YMAX + 1) * Ydiff) / (XMAX + 1))
            End If
        Else
            txtXDiff.Text = CInt(Xdiff)
        End If
        Pic1.Width = Xdiff * (XMAX + 1)
    End Sub
    Private Function ExamineXY(wid As Double, hei As Double) As Boolean
        ' The area is computed in Double, so large sizes do not overflow before the compare. Zero
        ' or negative areas are refused, which includes an unset Pic1 size.
        Dim xystructWH As Double = wid * hei

        If xystructWH <= 0 Then
            Return False
        End If
        ' Both branches compare with the same field, because Load already picked the budget that
        ' matches the process bitness.
        If Environment.Is64BitProcess Then
            If xystructWH > maxsizeofXYCurrent Then   '  64bit
                Return False
            End If
        Else
            If xystructWH > maxsizeofXYCurrent Then  '  86bit
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub CheckBlue_CheckStateChanged(sender As Object, e As EventArgs) Handles ChkBlue.CheckStateChanged
        ' CheckState values 0, 1 and 2 give 0, 2 or 4. Only this stored number matters: Load
        ' treats any value above 0 as checked.
        wkBlue = CInt(ChkBlue.CheckState) * 2
    End Sub

    Private Sub chkAntiAliasing_CheckedChanged(sender As Object, e As EventArgs) Handles chkAntiAliasing.CheckedChanged
        wkintAntiAlias = CInt(chkAntiAliasing.CheckState)
    End Sub

    Private Sub btnFileFind_Click(sender As Object, e As EventArgs) Handles btnFileFind.Click
        Dim fname As String = ""

        ' Redraws first so the file matches the current settings. If the redraw is skipped (sFin
        ' False or forbidRedraw True), the previous bitmap is what gets saved.
        Call RedrawPic1()
        ' Asks for a target path with request code 11; an empty result means nothing is saved.
        fname = MainAndSub.fstrGetPathName(11, fname)
        If fname <> "" Then
            Try
                With Publishimage
                    .Save(fname, Imaging.ImageFormat.Bmp)
                    txtpath.Text = fname
                End With
            Catch ex As Exception
                MsgBox("保存中にエラーが発生しました。：" & ex.ToString, , "画像の保存エラー")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Room index table built in Load. Row 1 holds the room number and row 2 the sequence within
    ''' that room for each running entry, and (0, 0) holds the total entry count, which XYDiffReSize
    ''' uses as the room row limit.
    ''' </summary>
    Private vRoomNo(,) As Integer
    ''' <summary>
    ''' Shared by the three kind buttons, whose Tag holds 0, 1 or 2. The event of the button being
    ''' unchecked is ignored because its Checked is False.
    ''' </summary>
    Private Sub _Option1_0_CheckedChanged(sender As Object, e As EventArgs) Handles _Option1_2.CheckedChanged, _Option1_1.CheckedChanged, _Option1_0.CheckedChanged
        If sFin AndAlso Option5_0.Checked Then
            Call XYDiffReSize(1, True)
        End If

        If sender.Checked = True Then
            If sender.Tag Is Nothing = False Then
                If Integer.TryParse(sender.Tag, indexofOption1) Then
                    ' Combo and text handlers triggered by the refill below would redraw on their
                    ' own; they are held off here and a single redraw runs at the end.
                    forbidRedraw = True
                    Call SCombSetTCR(CmbOutFrom, indexofOption1, 0)
                    Select Case indexofOption1
                        Case 0
                            YMAX = gintTeach
                        Case 1
                            YMAX = gintClass
                        Case 2
                            YMAX = gintRoom
                    End Select
                    ' CmbOutTo starts at the last entry, index YMAX - 1, so by default every
                    ' teacher, class or room is output.
                    Call SCombSetTCR(CmbOutTo, indexofOption1, YMAX - 1)
                    If Option5_0.Checked Then
                        Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
                        Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())

                    ElseIf Option5_1.Checked Then
                        Call txtYDiff_TextChanged(txtYDiff, New EventArgs())
                        Call txtXDiff_TextChanged(txtXDiff, New EventArgs())

                    End If

                    If sFin AndAlso Option5_0.Checked Then
                        Call XYDiffReSize(1, True)
                    End If
                    forbidRedraw = False
                    Call RedrawPic1()
                End If
            End If
        End If
    End Sub
    Private Sub Check1_CheckedChanged(sender As Object, e As EventArgs) Handles _Check1_0.CheckedChanged, _Check1_1.CheckedChanged, _Check1_2.CheckedChanged, _Check1_3.CheckedChanged
        ' Counts checked lines out of four. An indeterminate box counts as 2, since CheckState is
        ' converted directly.
        iLcnt = CInt(_Check1_0.CheckState) + CInt(_Check1_1.CheckState) + CInt(_Check1_2.CheckState) + CInt(_Check1_3.CheckState)
        Call RedrawPic1()
    End Sub

    Private Sub txtDPI_TextChanged(sender As Object, e As EventArgs) Handles txtDPI.TextChanged
        Dim val As Single
        Dim txt As String = txtDPI.Text

        ' Only values of 92 or more change DPIXY; lower or unparsable text leaves the previous
        ' DPIXY in force.
        If Single.TryParse(txt, val) Then
            If val >= 92 Then
                DPIXY = val
            Else
                val = 92
            End If
        End If

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Timer1 is started at the end of RedrawPic1. Its first tick clears the status text and
        ' the progress bar and stops the timer, so the completion message stays for one interval.
        ToolStripStatusLabel1.Text = ""
        ToolStripProgressBar1.Value = 0
        Timer1.Enabled = False
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        Call RedrawPic1()
    End Sub

    Private Sub CmbOutFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbOutFrom.SelectedIndexChanged
        If sFin Then
            ' Ystart is the 1-based first row. YMAX becomes the number of rows in the range, To
            ' index + 2 - Ystart; for example, From index 2 (Ystart 3) and To index 9 give 8 rows.
            ' The count falls back to 1 when it would be zero or less.
            Ystart = CmbOutFrom.SelectedIndex + 1
            If CmbOutTo.SelectedIndex + 2 - Ystart > 0 Then YMAX = CmbOutTo.SelectedIndex + 2 - Ystart Else YMAX = 1
            ' When To lies before From, To is moved up to match. Its own handler then resizes and
            ' redraws, so this pass stops.
            If CmbOutTo.SelectedIndex < CmbOutFrom.SelectedIndex Then
                CmbOutTo.SelectedIndex = CmbOutFrom.SelectedIndex
                Exit Sub
            End If

            If Option5_0.Checked Then

                Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
                Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())

            ElseIf Option5_1.Checked Then

                Call txtYDiff_TextChanged(txtYDiff, New EventArgs())
                Call txtXDiff_TextChanged(txtXDiff, New EventArgs())

            End If
            Call RedrawPic1()
            PanelPic.Focus()
        End If
    End Sub

    Private Sub CmbOutTo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbOutTo.SelectedIndexChanged

        If sFin Then
            ' Uses the Ystart left by the last From change, or 1 from Load. If To is moved before
            ' From, From is pulled down and its handler finishes the work.
            If CmbOutTo.SelectedIndex + 2 - Ystart > 0 Then YMAX = CmbOutTo.SelectedIndex + 2 - Ystart Else YMAX = 1
            If CmbOutTo.SelectedIndex < CmbOutFrom.SelectedIndex Then
                CmbOutFrom.SelectedIndex = CmbOutTo.SelectedIndex
                Exit Sub
            End If

            If Option5_0.Checked Then

                Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
                Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())

            ElseIf Option5_1.Checked Then

                Call txtYDiff_TextChanged(txtYDiff, New EventArgs())
                Call txtXDiff_TextChanged(txtXDiff, New EventArgs())

            End If
            Call RedrawPic1()
            PanelPic.Focus()
        End If

    End Sub

    Private Sub chkDPI_CheckedChanged(sender As Object, e As EventArgs) Handles chkDPI.CheckedChanged
        Dim val As Single

        ' A blank DPI box is refilled with 92, which raises txtDPI_TextChanged and sets DPIXY to
        ' 92.
        If txtDPI.Text = "" OrElse txtDPI.Text.Trim = "" Then
            txtDPI.Text = 92
            Exit Sub
        End If

        If Single.TryParse(txtDPI.Text, val) Then
            ' Here any value of 1 or more is accepted, which is a lower limit than the 92 used by
            ' txtDPI_TextChanged.
            If val >= 1 Then
                DPIXY = val
            Else
                val = 92
            End If
        Else
            txtDPI.Text = 92
        End If
    End Sub

    Private Sub CmbDaysFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDaysFrom.SelectedIndexChanged
        If sFin Then
            If CmbDaysFrom.SelectedIndex >= 0 Then
                ' Day indexes are 1-based. The columns are rebuilt at once, so XMAX reflects the
                ' new day range before any resizing.
                wkDayoutMin = CmbDaysFrom.SelectedIndex + 1

                Call sNarabiSET()

                If sFin AndAlso Option5_0.Checked Then
                    Call XYDiffReSize(1, True)
                End If

                ' When From passes To, To is moved, and To's handler performs the resize and the
                ' redraw instead.
                If CmbDaysFrom.SelectedIndex > CmbDaysTo.SelectedIndex Then
                    CmbDaysTo.SelectedIndex = CmbDaysFrom.SelectedIndex
                Else
                    If Option5_0.Checked Then
                        Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
                        Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())

                    ElseIf Option5_1.Checked Then

                        Call txtYDiff_TextChanged(txtYDiff, New EventArgs())
                        Call txtXDiff_TextChanged(txtXDiff, New EventArgs())
                    End If
                    Call RedrawPic1()

                End If
            End If
        End If
        PanelPic.Focus()

    End Sub

    Private Sub CmbDaysTo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDaysTo.SelectedIndexChanged
        If sFin Then
            If CmbDaysTo.SelectedIndex >= 0 Then
                ' Same steps as CmbDaysFrom for the last day; when From would pass To, From is
                ' moved down and its handler does the rest.
                wkDayoutMax = CmbDaysTo.SelectedIndex + 1

                Call sNarabiSET()

                If sFin AndAlso Option5_0.Checked Then
                    Call XYDiffReSize(1, True)
                End If

                If CmbDaysFrom.SelectedIndex > CmbDaysTo.SelectedIndex Then
                    CmbDaysFrom.SelectedIndex = CmbDaysTo.SelectedIndex
                Else
                    If Option5_0.Checked Then
                        Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
                        Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())

                    ElseIf Option5_1.Checked Then
                        Call txtYDiff_TextChanged(txtYDiff, New EventArgs())
                        Call txtXDiff_TextChanged(txtXDiff, New EventArgs())

                    End If
                    Call RedrawPic1()

                End If
            End If
        End If
        PanelPic.Focus()

    End Sub

    Public Sub sNarabiSET()
        ' Numbers each slot with a nonzero iNM from 1, going through the day range and then every
        ' period. For example, days 2 to 3 with 6 periods, where day 2 has all six and day 3 has
        ' periods 1 to 4, give XMAX 10, WKintNarabiD(7) = 3 and WKintNarabiH(7) = 1.
        Dim i As Integer, h As Integer, s As Integer
        ' Reallocated on every call, so entries from an earlier, wider range never remain. The
        ' capacity is 225 slots, with index 0 unused.
        ReDim WKintNarabiD(225)
        ReDim WKintNarabiH(225)
        s = 0
        For i = wkDayoutMin To wkDayoutMax
            For h = 1 To gintHour
                If gintKihon.iNM(i, h) > 0 Then
                    s = s + 1
                    WKintNarabiD(s) = i
                    WKintNarabiH(s) = h
                End If
            Next
        Next
        XMAX = s
    End Sub

    Private Sub PrnPICS_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Order matters: the budget, the room table and the slot numbering come first, then the
        ' combos and the settings, and sFin is set only after that, so handlers raised while
        ' loading do not resize or redraw.
        GC.Collect()

        ' This counter reports available physical memory in kilobytes. Where it is not provided (Mono
        ' reads 0) the fixed limits stay.
        Dim pmem As New Diagnostics.PerformanceCounter("Memory", "Available KBytes")
        ' Each bitness starts from its fixed limit. When the counter reports less free memory than
        ' the threshold, the budget scales with it instead; for example, 1,000,000 KB on 64-bit
        ' gives 242,688 * 1,000,000 / 1000 = 242,688,000.
        If Environment.Is64BitProcess Then
            maxsizeofXYCurrent = maxsizeofXY64
            If pmem.RawValue > 0 AndAlso pmem.RawValue < 2200000 Then
                maxsizeofXYCurrent = 242688 * pmem.RawValue / 1000
            End If
        Else
            maxsizeofXYCurrent = maxsizeofXYx86
            If pmem.RawValue > 0 AndAlso pmem.RawValue < 1200000 Then
                maxsizeofXYCurrent = 222208 * pmem.RawValue / 1000
            End If
        End If
        pmem.Dispose()
        ReDim vRoomNo(2, 1)

        ' 使用教室スキップ対応
        ' 列挙列番号以外の索引Ｃｎｔ, (0,i)以外教室スキップ順のときの教室番号, 1
        ' 列挙列番号索引Ｃｎｔ, 1
        Dim Cnt As Integer = 0
        Dim rm As Integer, rmCnt As Integer
        For rm = 1 To gintRoom
            ' ReDim Preserve can only grow the last dimension, so the table is widened room by
            ' room to hold that room's entries.
            ReDim Preserve vRoomNo(2, Cnt + Room(rm).intLEN + 1)
            ' 画面に表示されないが、データ順に戻すための行索引登録　vRoomNo(0,i) = iの値を踏襲する

            For rmCnt = 1 To Room(rm).intLEN
                Cnt = Cnt + 1
                vRoomNo(0, Cnt) = Cnt '     列挙列番号索引登録
                vRoomNo(1, Cnt) = rm
                vRoomNo(2, Cnt) = rmCnt
                vRoomNo(0, 0) = Cnt '   列挙するpPctrl.DisplayText に表示する件数 = MaxRows
            Next
        Next

        ' Unlike sNarabiSET, this numbering covers every day, and gintObiMax ends as the total
        ' count of slots with a nonzero iNM.
        Array.Clear(gintobiNum, 0, gintobiNum.Length)
        Array.Clear(iCTN, 0, iCTN.Length)

        gintObiMax = 0
        Dim i As Integer, h As Integer
        For i = 1 To gintDay
            For h = 1 To gintHour
                If gintKihon.iNM(i, h) > 0 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(i, h) = gintObiMax
                End If
            Next
        Next

        Call SCombSetDays(CmbDaysFrom, gstrDay(1))
        Call SCombSetDays(CmbDaysTo, gstrDay(gintDay))
        ' The day range starts as all days, matching the combo selections set just above.
        wkDayoutMax = gintDay
        wkDayoutMin = 1
        Call sNarabiSET()

        ' Checking the button below raises the kind handler. With sFin still False, that handler
        ' only refills the combos and sizes; it cannot redraw.
        indexofOption1 = CInt(GetSetting("belneDexT", "BMPPublish", "PublishKind", "0"))

        Select Case indexofOption1
            Case 0
                YMAX = gintTeach
                _Option1_0.Checked = True
            Case 1
                YMAX = gintClass
                _Option1_1.Checked = True
            Case 2
                YMAX = gintRoom
                _Option1_2.Checked = True
        End Select
        Call SCombSetTCR(CmbOutFrom, indexofOption1, 0)
        Call SCombSetTCR(CmbOutTo, indexofOption1, YMAX - 1)

        publishType = CInt(GetSetting("belneDexT", "BMPPublish", "PublishType", "0"))
        Ydiff = CSng(GetSetting("belneDexT", "BMPPublish", "Ydiff", "30"))
        Xdiff = CSng(GetSetting("belneDexT", "BMPPublish", "Xdiff", "30"))
        txtPicVert.Text = GetSetting("belneDexT", "BMPPublish", "PicHei", "2000")
        txtPicHoriz.Text = GetSetting("belneDexT", "BMPPublish", "PicWid", "2400")
        ChkBlue.Checked = (CInt(GetSetting("belneDexT", "BMPPublish", "Blue", "0")) > 0)
        ' The fallback default is the current field value, which is 0 before any box has been
        ' toggled.
        chkAntiAliasing.Checked = (CInt(GetSetting("belneDexT", "BMPPublish", "AntiA", CStr(wkintAntiAlias))) > 0)
        chkRedYellow.Checked = (CInt(GetSetting("belneDexT", "BMPPublish", "RedY", CStr(wkintRedYellow))) > 0)
        If GetSetting("belneDexT", "BMPPublish", "DPIValue", "") <> "" Then
            txtDPI.Text = GetSetting("belneDexT", "BMPPublish", "DPIValue", "")
        End If
        ' The stored 0, 1 or 2 maps directly onto CheckState.
        chkDPI.CheckState = CInt(GetSetting("belneDexT", "BMPPublish", "DPIYN", "0"))

        Xstart = 1 : Ystart = 1
        txtYDiff.Text = CInt(Ydiff)
        txtXDiff.Text = CInt(Xdiff)

        ' From here on the handlers react. Setting a mode button that is already checked raises no
        ' event, which is why the sizing handlers are also called explicitly below.
        sFin = True
        If publishType = 0 Then
            Option5_0.Checked = True
        Else
            Option5_1.Checked = True
        End If

        If Option5_0.Checked Then
            Call txtPicVert_TextChanged(txtPicVert, New EventArgs())
            Call txtPicHoriz_TextChanged(txtPicHoriz, New EventArgs())
        Else
            Pic1.Height = Ydiff * (YMAX + 1)
            Pic1.Width = Xdiff * (XMAX + 1)
        End If

        ' Final per-cell sizes are taken from Pic1's actual client size in either mode.
        Call XYDiffReSize(1, True)

    End Sub

    Private Sub PrnPICS_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Refresh()
        ' The thread only posts RedrawPic1 back to the UI thread through BeginInvoke, so the first
        ' drawing runs after the form has been shown and painted; the drawing itself still runs on
        ' the UI thread.
        Dim LowPriorityThread As Threading.Thread = New Threading.Thread(Sub()
                                                                             Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                                                  Call RedrawPic1()
                                                                                                              End Sub))

                                                                         End Sub)
        LowPriorityThread.Start()

    End Sub
    Private Sub RedrawPic1()
        If Not sFin OrElse forbidRedraw Then Exit Sub

        GC.Collect()
        ToolStripStatusLabel1.Text = "画像の出力中..."
        Refresh()

        SuspendLayout()

        ' The old background and the old bitmap are disposed before a new one of Pic1's size is
        ' allocated, to keep two large bitmaps from being alive at once.
        If Pic1.BackgroundImage IsNot Nothing Then Pic1.BackgroundImage.Dispose()

        GC.Collect()
        If Publishimage IsNot Nothing Then Publishimage.Dispose()
        GC.Collect()

        Publishimage = New Bitmap(Pic1.Width, Pic1.Height)
        Dim g As Graphics = Graphics.FromImage(Publishimage)
        ' In VB a True comparison is -1, so the term -(iLcnt = 1) * 0.7 adds 0.7 only for a single
        ' line. One line gives a divisor of 2.0 and two lines give 2.6; with Ydiff 30 and two
        ' lines the size is 30 / 2.6 * 12 / 13.33, about 10.39.
        P1FS = CSng(Ydiff / (0.3 * iLcnt - 0 - (iLcnt = 1) * 0.7 + iLcnt) * 12 / 13.33F)

        ' With DPI output on, the Graphics is recreated in pixel units and the bitmap is stamped
        ' with DPIXY; the font size uses the same formula.
        If chkDPI.Checked AndAlso DPIXY > 0 Then
            P1FS = CSng(Ydiff / (0.3 * iLcnt - 0 - (iLcnt = 1) * 0.7 + iLcnt) * 12 / 13.33F)
            g.Dispose()
            g = Graphics.FromImage(Publishimage)
            g.PageUnit = GraphicsUnit.Pixel
            Publishimage.SetResolution(DPIXY, DPIXY)
        End If
        If chkAntiAliasing.Checked Then g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim totalcount As Integer = 0
        Dim tocalX As Integer
        ' Every cell is visited, including row 0 and column 0, and each cell is passed to Disp1
        ' with the shared Graphics.
        For i As Integer = 0 To XMAX
            For k As Integer = 0 To YMAX
                If XMAX <> 0 AndAlso YMAX <> 0 Then
                    totalcount += 1
                    ' Progress divides by XMAX * YMAX, but there are (XMAX + 1) * (YMAX + 1)
                    ' cells, hence the cap. For example, XMAX 10 and YMAX 5 give 66 cells, and the
                    ' bar reaches 100 at cell 50. The progress update is skipped when either count
                    ' is 0, which avoids a division by zero.
                    tocalX = CInt((totalcount * 100) / XMAX / YMAX)
                    If tocalX > 100 Then tocalX = 100
                    ToolStripProgressBar1.Value = tocalX
                End If
                Call Disp1(i, k, 0, g)
            Next
        Next
        g.Dispose()
        GC.Collect()
        ToolStripStatusLabel1.Text = "画像出力が完了しました。"
        ResumeLayout()
        Dim BsetFlg As Boolean = False

        ' A picture smaller than the panel in either direction is shown as Pic1's background.
        ' Otherwise the background is cleared, and PanelPic_Paint copies only the
        ' scrolled-into-view part.
        Dim wid As Integer = PanelPic.ClientRectangle.Width
        Dim hei As Integer = PanelPic.ClientRectangle.Height
        If Publishimage.Width < wid Then BsetFlg = True
        If Publishimage.Height < hei Then BsetFlg = True
        If BsetFlg Then
            Pic1.BackgroundImage = Publishimage
            PanelPic.Invalidate()
        Else
            Pic1.BackgroundImage = Nothing
        End If

        Timer1.Enabled = True

    End Sub
    Private Sub Check1_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles _Check1_0.CheckStateChanged, _Check1_1.CheckStateChanged, _Check1_2.CheckStateChanged, _Check1_3.CheckStateChanged
        If Not sFin Then Exit Sub

        ' The box's Tag holds its index.
        Dim Index As Integer = eventSender.Tag
        Dim hime As String = CStr(Index)

        ' At least one line must stay checked. Unchecking the last box shows a message and
        ' re-checks the sender, which raises both checkbox handlers again.
        iLcnt = CInt(_Check1_0.CheckState) + CInt(_Check1_1.CheckState) + CInt(_Check1_2.CheckState) + CInt(_Check1_3.CheckState)
        If iLcnt = 0 Then
            MsgBox("どれかひとつにチェックをつける必要があります", MsgBoxStyle.Information, "表示項目の選択")
            eventSender.CheckState = CheckState.Checked
            Exit Sub
        End If

    End Sub
    '--------------------------------------------------------------------------------------------------------------
    '
    ' XY軸を等倍にリサイズする
    '
    '--------------------------------------------------------------------------------------------------------------
    Private Sub XYDiffReSize(ByRef Yoko As Integer, BSF As Boolean)
        ' Clamps YMAX to 0 up to the count of the selected kind (room entries come from vRoomNo(0,
        ' 0)), then divides Pic1's client area by the cell counts so that the grid fills it. For
        ' example, a 930 x 600 client area with XMAX 30 and YMAX 19 gives Xdiff 30 and Ydiff 30.
        iLcnt = CInt(_Check1_0.CheckState) + CInt(_Check1_1.CheckState) + CInt(_Check1_2.CheckState) + CInt(_Check1_3.CheckState)

        If _Option1_0.Checked = True Then
            If YMAX > gintTeach OrElse YMAX < 0 Then YMAX = gintTeach
        ElseIf _Option1_1.Checked = True Then
            If YMAX > gintClass OrElse YMAX < 0 Then YMAX = gintClass
        Else
            If YMAX > vRoomNo(0, 0) OrElse YMAX < 0 Then YMAX = vRoomNo(0, 0)
        End If
        If Yoko = 1 Then
            Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)
        Else
            Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)
        End If
        Ydiff = Pic1.ClientRectangle.Height / (YMAX + 1)
        ' RedrawPic1 recomputes P1FS with its own extra scaling before drawing, so this value
        ' holds only until the next redraw.
        P1FS = CSng(Ydiff / (0.3 * iLcnt - 0 - (iLcnt = 1) * 0.7 + iLcnt))

    End Sub


    Private Sub GnumSort(ByRef gnum As Integer)
        ' Maps code ranges onto other codes in place through ByRef; for example, 12 becomes 58 and
        ' 20 becomes 6. Codes not listed, such as 5 or 14, are returned unchanged.
        Select Case gnum
            Case 0 To 3
                gnum = 0
            Case 10
                gnum = 2
            Case 11 To 13
                gnum = 58
            Case 20
                gnum = 6
            Case 21 To 23
                gnum = 62
            Case 30
                gnum = 3
            Case 31 To 33
                gnum = 59
            Case 40
                gnum = 4
            Case 41 To 43
                gnum = 60
            Case 90 To 91
                gnum = 41
            Case 99
                gnum = 49

        End Select
    End Sub


    Public Sub siCRLTJSClear()
        ' Resets all seven shared counters to zero.
        iCC = 0
        iRR_Renamed = 0
        iLL = 0
        iTT = 0
        iJJ = 0
        iSS = 0
        iSJ = 0

    End Sub

    Private Sub PrnPICS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The timer is stopped first so that its tick cannot touch the status controls of a
        ' closing form, then the settings are saved and the bitmap is released.
        Timer1.Enabled = False
        Call SaveRegPrnPics()
        Publishimage.Dispose()
        Publishimage = Nothing
        GC.Collect()
    End Sub

    Private Sub SaveRegPrnPics()
        Try

            ' Most values are saved from the text boxes rather than from the fields, so what is
            ' saved is what was on screen. Load reads the same keys, and any error while writing
            ' is swallowed.
            SaveSetting("belneDexT", "BMPPublish", "PublishKind", indexofOption1.ToString)
            SaveSetting("belneDexT", "BMPPublish", "PublishType", CStr(publishType))
            SaveSetting("belneDexT", "BMPPublish", "Ydiff", txtYDiff.Text)
            SaveSetting("belneDexT", "BMPPublish", "Xdiff", txtXDiff.Text)
            SaveSetting("belneDexT", "BMPPublish", "PicHei", txtPicVert.Text)
            SaveSetting("belneDexT", "BMPPublish", "PicWid", txtPicHoriz.Text)
            SaveSetting("belneDexT", "BMPPublish", "Blue", wkBlue.ToString)
            SaveSetting("belneDexT", "BMPPublish", "AntiA", wkintAntiAlias.ToString)
            SaveSetting("belneDexT", "BMPPublish", "RedY", wkintRedYellow.ToString)
            SaveSetting("belneDexT", "BMPPublish", "DPIValue", txtDPI.Text)
            SaveSetting("belneDexT", "BMPPublish", "DPIYN", CInt(chkDPI.CheckState).ToString)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub PanelPic_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' One wheel notch (Delta 120) scrolls one row height; a negative Delta scrolls down.
        ' AutoScrollPosition reads as negative and is set as positive, hence the 0 - forms.
        Dim ScrollPixels As Integer = CInt(Ydiff)
        If PanelPic.VerticalScroll.Visible Then
            ' Three step sizes are tried in turn: a full row, a fifth of a row, then 1 pixel. Each
            ' applies only if the new top stays at or above 0 and the top plus LargeChange stays
            ' within Maximum. For example, with Ydiff 30 near the bottom the step becomes 6, then
            ' 1, then nothing.
            If 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 * ScrollPixels >= 0 _
                    AndAlso 0 - PanelPic.AutoScrollPosition.Y + PanelPic.VerticalScroll.LargeChange + e.Delta / -120 * ScrollPixels _
                     <= PanelPic.VerticalScroll.Maximum _
                    AndAlso 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 * ScrollPixels <= PanelPic.VerticalScroll.Maximum Then
                PanelPic.AutoScrollPosition = New Point(0 - PanelPic.AutoScrollPosition.X, 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 * ScrollPixels)
            ElseIf 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 * CInt(ScrollPixels / 5) >= 0 _
                    AndAlso 0 - PanelPic.AutoScrollPosition.Y + PanelPic.VerticalScroll.LargeChange + e.Delta / -120 * CInt(ScrollPixels / 5) _
                     <= PanelPic.VerticalScroll.Maximum _
                    AndAlso 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 * CInt(ScrollPixels / 5) <= PanelPic.VerticalScroll.Maximum Then
                PanelPic.AutoScrollPosition = New Point(0 - PanelPic.AutoScrollPosition.X, 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 * CInt(ScrollPixels / 5))
            ElseIf 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120 >= 0 _
                    AndAlso 0 - PanelPic.AutoScrollPosition.Y + PanelPic.VerticalScroll.LargeChange _
                    <= PanelPic.VerticalScroll.Maximum _
                    AndAlso 0 - PanelPic.AutoScrollPosition.Y + 1 <= PanelPic.VerticalScroll.Maximum Then
                PanelPic.AutoScrollPosition = New Point(0 - PanelPic.AutoScrollPosition.X, 0 - PanelPic.AutoScrollPosition.Y + e.Delta / -120)
            Else
                Exit Sub
            End If
        End If
        ' The panel is repainted through PanelPic_Paint, which draws the newly exposed region.
        GC.Collect()
        PanelPic.Refresh()
    End Sub

    Private Sub chkRedYellow_CheckStateChanged(sender As Object, e As EventArgs) Handles chkRedYellow.CheckStateChanged
        ' Stores 0, 1 or 2 from CheckState. Only this number is persisted, and Load treats values
        ' above 0 as checked.
        wkintRedYellow = CInt(chkRedYellow.CheckState)
    End Sub

    Private Sub PanelPic_Paint(sender As Object, e As PaintEventArgs) Handles PanelPic.Paint
        Try
            If Publishimage IsNot Nothing Then
                ' bset marks a picture smaller than the panel in either direction. That case is
                ' shown as Pic1's background, set in RedrawPic1, and nothing is drawn here.
                Dim bset As Boolean = False
                Dim wid As Integer = PanelPic.ClientRectangle.Width
                Dim hei As Integer = PanelPic.ClientRectangle.Height
                Dim sz As Size = Publishimage.Size
                If sz.Width < wid Then
                    wid = sz.Width
                    bset = True
                End If
                If sz.Height < hei Then
                    hei = sz.Height
                    bset = True
                End If

                Dim bmp As New Bitmap(wid, hei)
                Dim g2 As Graphics = Graphics.FromImage(bmp)
                If chkDPI.Checked AndAlso DPIXY > 0 Then
                    bmp.SetResolution(DPIXY, DPIXY)
                End If
                ' Trims the copy to the part of the image left below and to the right of the
                ' scroll offset. For example, an image 3000 high scrolled to -2700 in a 500-high
                ' panel leaves 300.
                If sz.Height + PanelPic.AutoScrollPosition.Y < hei Then
                    hei = sz.Height + PanelPic.AutoScrollPosition.Y
                End If
                If sz.Width + PanelPic.AutoScrollPosition.X < wid Then
                    wid = sz.Width + PanelPic.AutoScrollPosition.X
                End If
                If Not bset AndAlso hei > 0 AndAlso wid > 0 Then
                    Try
                        ' Copies only the visible rectangle at the scroll offset. If Clone fails,
                        ' the blank panel-sized bitmap is drawn instead.
                        Dim clip As Bitmap = Publishimage.Clone(New Rectangle(New Point(0 - PanelPic.AutoScrollPosition.X, 0 - PanelPic.AutoScrollPosition.Y), New Size(wid, hei)), Publishimage.PixelFormat)
                        g2.Dispose()
                        bmp.Dispose()
                        bmp = clip

                    Catch ex As Exception

                    End Try
                End If
                ' While a scrollbar is visible, the drawn size is reduced by 18 scaled by
                ' GSngSysFntHRatio, so that the image stops short of the bar area.
                If Not bset AndAlso (PanelPic.VerticalScroll.Visible OrElse PanelPic.HorizontalScroll.Visible) AndAlso wid > 18 AndAlso hei > 18 Then
                    e.Graphics.DrawImage(bmp, 0, 0, wid - 18 / GSngSysFntHRatio, hei - 18 / GSngSysFntHRatio)

                ElseIf Not bset Then
                    e.Graphics.DrawImage(bmp, 0, 0, wid, hei)
                End If
                g2.Dispose()
                bmp.Dispose()
                GC.Collect()

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub PrnPICS_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' Repaints after a resize, so PanelPic_Paint recomputes the visible region for the new
        ' panel size.
        Refresh()

    End Sub


End Class

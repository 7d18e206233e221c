' Shows a paged grid of tiles, one per numbered entry in TenatblVI, each a PictureBox with a name
' line and a day-by-hour grid of coloured cells. Load sizes the form from saved or default values
' and works out how many tiles fit across (XX) and down (yy). frmJohoV_Paint redoes that layout on
' every resize, page or zoom button. It rebuilds the four PictureBox arrays, places the tiles of
' the current page, and hands each tile to the paint routine for its kind. A double-click on a
' tile opens or raises the matching detail window. Closing saves the sizes and zeroes XX so that
' later layout calls do nothing.
Option Explicit On

Public Class frmJohoV
    ''' <summary>
    ''' Number of tile columns that fit across the form. It stays 0 until Load runs and is reset to
    ''' 0 on closing, which frmJohoV_Paint reads as "do not lay out".
    ''' </summary>
    Dim XX As Integer
    ''' <summary>
    ''' Tiles per page, always XX * yy once computed; it is the step used by the next and previous
    ''' buttons.
    ''' </summary>
    Dim Pcount As Integer
    ''' <summary>
    ''' Number of tile rows that fit down the form.
    ''' </summary>
    Dim yy As Integer
    ''' <summary>
    ''' 1-based index into TenatblVI of the first entry shown on the current page.
    ''' </summary>
    Dim CurPoint As Integer
    Dim modeFLG As Integer
    Dim updateFLG As Integer
    Dim popupMODE As Integer
    ''' <summary>
    ''' fonSZ is the zoom step that drives tile size and font size. fonSZW is one more and sizes the
    ''' title band. pX and pY are the drawn cell sizes, which are 80% of the cell pitch pXX and pYY.
    ''' </summary>
    Dim fonSZ As Single, fonSZW As Single, pX As Single, pY As Single, pXX As Single, pYY As Single
    Dim busy As Integer
    ''' <summary>
    ''' Each array is indexed directly by the entry number SNO taken from TenatblVI, so slot n holds
    ''' the tile for entry n of that kind.
    ''' </summary>
    Public Picture1() As PictureBox
    Public Picture2() As PictureBox
    Public Picture3() As PictureBox
    Public Picture4() As PictureBox
    Private Shared _instance As frmJohoV
    ''' <summary>
    ''' Returns the single live form, building a new one when none exists yet or the previous one
    ''' was disposed after closing.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmJohoV
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJohoV
            End If
            Return _instance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Closing runs FormClosing, which saves the sizes; errors raised there are ignored here.
        On Error Resume Next

        Close()
    End Sub

    Public Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles _Command3_2.Click, _Command3_3.Click
        ' The button's Tag picks the action: 0 next page, 1 previous page, 2 zoom in, 3 zoom out.
        ' Every branch repaints at once through frmJohoV_Paint.
        Select Case CInt(eventSender.Tag)
            Case 0  'aitoki 次へ
                ' Moves forward only while a full step stays within gintTeach, so the page start
                ' never passes that count.
                If CurPoint + Pcount <= gintTeach Then
                    CurPoint = CurPoint + Pcount
                    frmJohoV_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()

                End If
            Case 1  'zento   前へ
                If CurPoint > 1 Then
                    ' Steps back one page and clamps at 1. For example, CurPoint 4 with Pcount 6
                    ' gives -2, which becomes 1.
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then CurPoint = 1

                    frmJohoV_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Case 3  '縮小
                ' Zoom out stops at fonSZ 2. Tile sizes follow fonSZ: with gintDay 5, gintHour 6
                ' and fonSZ going from 10 to 9, ViewXpV becomes 5*20*9 = 900 and ViewYpV becomes
                ' 6*20*9 + 180 = 1260, the extra 20*fonSZ being the title band.
                If fonSZ > 2 Then
                    fonSZ = fonSZ - 1
                    ViewXpV = (gintDay * 20 * fonSZ)
                    ViewYpV = (gintHour * 20 * fonSZ + 20 * fonSZ)
                    frmJohoV_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()
                End If

            Case 2  '拡大
                ' Zoom in is allowed only while one more day column (gintDay*20) still keeps
                ' ViewXpV below fifteen times the MDI parent's width. Otherwise a single tile
                ' could outgrow the main window.
                If ViewXpV + gintDay * 20 < 15 * mdi2020.Instance.Width Then
                    fonSZ = fonSZ + 1
                    ViewXpV = (gintDay * 20 * fonSZ)
                    ViewYpV = (gintHour * 20 * fonSZ + 20 * fonSZ)
                    frmJohoV_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()

                End If

        End Select

    End Sub

    Private Sub frmJohoV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Only slots 2 and 3 of the Command3 array hold real buttons; slots 0 and 1 are left
        ' empty.
        Command3 = New System.Windows.Forms.Button() {Nothing, Nothing, _Command3_2, _Command3_3}

        ReDim Picture1(-1)
        ReDim Picture2(-1)
        ReDim Picture3(-1)
        ReDim Picture4(-1)
        CntMake.PictureBoxARM(Picture1, TenatblVICnt, True)
        CntMake.PictureBoxARM(Picture2, TenatblVICnt, True)
        CntMake.PictureBoxARM(Picture3, TenatblVICnt, True)
        CntMake.PictureBoxARM(Picture4, TenatblVICnt, True)
        ' The form stays disabled while its size and grid counts are being worked out, and is
        ' enabled again once Pcount is set.
        Me.Enabled = False

        Dim intCnt As Integer
        intCnt = 0
        modeFLG = 0
        CurPoint = 1

        ' The switch button for the other view is hidden when gintUsers is 1.
        If gintUsers = 1 Then
            Command2.Visible = False
        Else
            Command2.Visible = True
        End If
        ' A ViewXFV of 0 means no saved window size, so a default is used. With GSngSysFntHRatio 1
        ' this gives 6400/15 = 427 by 5120/15 = 341 pixels. Saved sizes are divided by the same
        ' ratio they were multiplied by when saved in FormClosing.
        If ViewXFV = 0 Then
            Me.Width = CInt(6400 / 15 / GSngSysFntHRatio)
            Me.Height = CInt(5120 / 15 / GSngSysFntHRatio)
        Else
            Me.Width = CInt(1 / 15 * ViewXFV / GSngSysFntHRatio)
            Me.Height = CInt(1 / 15 * ViewYFV / GSngSysFntHRatio)

        End If

        ' Setting Width and Height above raises Resize, but frmJohoV_Paint returns at once because
        ' XX is still 0 at that point.
        Me.Top = 227
        Me.Left = 0
        ' With no saved tile size, each day column and hour row gets 200 units, plus 200 for the
        ' title band. For example, gintDay 5 and gintHour 6 give 1000 by 1400.
        If ViewXpV = 0 Then
            ViewXpV = gintDay * 200
            ViewYpV = gintHour * 200 + 200
        End If
        ' Tile sizes are kept at fifteen times pixel units, so the form width is scaled by 15.
        ' Side margins are removed and each tile gets 5% spacing. For example, Width 800 at ratio
        ' 1 gives (12000 - 60) / (1000*1.05) = 11.37, so XX = 11.
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpV * 1.05))
        ' The same for rows, keeping 820 units for the buttons and title area. For example, Height
        ' 600 gives (9000 - 820) / (1400*1.05) = 5.56, so yy = 5 and Pcount = 55.
        yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpV * 1.05))
        ' If even one tile does not fit, the form is widened or heightened to hold exactly one, so
        ' Pcount is never 0.
        If XX = 0 Then
            Me.Width = CInt(1 / 15 * (ViewXpV * 1.05) / GSngSysFntHRatio)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = CInt(1 / 15 * (ViewYpV * 1.05 + 822) / GSngSysFntHRatio)
            yy = 1
        End If

        Pcount = XX * yy
        Me.Enabled = True

        ' Boxes built by CntMake.PictureBoxARM are put on the form only if they already carry an
        ' image.
        Array.ForEach(Of PictureBox)(Picture1, Sub(pbox) If Not pbox.Image Is Nothing Then Me.Controls.Add(pbox))
        Array.ForEach(Of PictureBox)(Picture2, Sub(pbox) If Not pbox.Image Is Nothing Then Me.Controls.Add(pbox))

        Array.ForEach(Of PictureBox)(Picture3, Sub(pbox) If Not pbox.Image Is Nothing Then Me.Controls.Add(pbox))

        Array.ForEach(Of PictureBox)(Picture4, Sub(pbox) If Not pbox.Image Is Nothing Then Me.Controls.Add(pbox))

    End Sub

    ''' <summary>
    ''' Called on resize, on page and zoom changes, and from outside. It rebuilds every tile each
    ''' time rather than updating existing ones.
    ''' </summary>
    Public Sub frmJohoV_Paint(ByVal eventSender As System.Object)
        Dim intCnt As Integer

        ' Skips layout before Load, after closing (XX is 0 in both) and while minimized, when
        ' Width and Height would give no usable grid.
        If XX = 0 Or Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Exit Sub
        End If
        ' Same column and row fit as in Load, recomputed because the form may have been resized.
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpV * 1.05))
        yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpV * 1.05))
        If XX = 0 Then
            Me.Width = CInt(1 / 15 * (ViewXpV * 1.05))
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = CInt(1 / 15 * (ViewYpV * 1.05 + 822))
            yy = 1
        End If
        Pcount = XX * yy
        ' The font step is the smaller of the per-column and per-row zoom. For example, ViewXpV
        ' 1000 with gintDay 5 gives 10, and ViewYpV 1400 with gintHour 6 gives 11.67, so fonSZ =
        ' 10 and fonSZW = 11.
        fonSZ = ViewXpV / 20 / gintDay
        If fonSZ > ViewYpV / 20 / gintHour Then fonSZ = ViewYpV / 20 / gintHour
        fonSZW = fonSZ + 1
        ' Cell geometry in pixels, with the title band removed from the height. With the numbers
        ' above: pXX = 980/5/15 = 13.07 and pX = 200*0.8/15 = 10.67. pYY = (1380/15 - 11*1.333)/6
        ' = 12.89 and pY = 10.31.
        pX = ViewXpV / gintDay * 0.8 / 15
        pXX = (ViewXpV - 20) / gintDay / 15
        pY = ((ViewYpV - 20) / 15 - fonSZW * 1.333) / gintHour * 0.8
        pYY = ((ViewYpV - 20) / 15 - fonSZW * 1.333) / gintHour
        ' CurPoint is snapped onto a page start so a resize that changes Pcount keeps whole pages.
        ' For example, Pcount = 6 and CurPoint = 7 gives Int(6 / 6) * 6 + 1 = 7.
        If Pcount > 1 Then
            CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1
        End If
        ' A page start beyond gintTeach, for example after the data shrank, falls back to the
        ' first page.
        If CurPoint > gintTeach Then
            CurPoint = 1
        End If

        ' All existing tiles are disposed. ReDim without Preserve then leaves every slot Nothing,
        ' so each tile of the current page is built fresh below. Each array is sized by its own
        ' count, so SNO must not exceed that count.
        Array.ForEach(Picture1, Sub(pic) If Not pic Is Nothing Then pic.Dispose())
        Array.ForEach(Picture2, Sub(pic) If Not pic Is Nothing Then pic.Dispose())
        Array.ForEach(Picture3, Sub(pic) If Not pic Is Nothing Then pic.Dispose())
        Array.ForEach(Picture4, Sub(pic) If Not pic Is Nothing Then pic.Dispose())
        ReDim Picture1(gintClass)
        ReDim Picture2(gintRoom)
        ReDim Picture3(gintTeach)
        ReDim Picture4(gintLesson)
        If TenatblVICnt > 0 Then
            Dim SNO As Integer
            ' Walks all entries but builds only those whose index falls in [CurPoint, CurPoint +
            ' Pcount). Entries with SNO 0 or less are skipped.
            For intCnt = 1 To TenatblVICnt
                SNO = TenatblVI(intCnt).crltNumV
                If SNO > 0 Then
                    ' The kind code chooses the array: 1 goes to Picture1, 2 to Picture2, 4 to
                    ' Picture3 and 3 to Picture4. The code and array numbers differ for the last
                    ' two.
                    Select Case TenatblVI(intCnt).crltV
                        Case 1
                            If intCnt >= CurPoint And intCnt < CurPoint + Pcount Then
                                'パラメータ値はGCNT
                                '        表示オブジェクト名称－表示編集設定－コントロール配列名
                                If Picture1(SNO) Is Nothing Then
                                    Picture1(SNO) = New PictureBox
                                End If
                                Picture1(SNO).BorderStyle = BorderStyle.Fixed3D
                                ' Tag carries the entry number to the paint and double-click
                                ' handlers.
                                Picture1(SNO).Tag = SNO
                                '        表示オブジェクト名称－表示編集設定－コントロール配置－表示最大数での表示数
                                Picture1(SNO).Width = CInt(1 / 15 * ViewXpV)
                                Picture1(SNO).Height = CInt(1 / 15 * ViewYpV)
                                ' Position is worked out from the entry's place on its page. For
                                ' example, with XX 3 and Pcount 6, entry 7 has (7-1) Mod 3 = 0 as
                                ' its column and Int(((7-1) Mod 6)/3) = 0 as its row. It lands
                                ' top-left, 10/15 px from the left edge and 600/15 = 40 px down at
                                ' ratio 1, which leaves room for the buttons.
                                Picture1(SNO).Left = CInt(1 / 15 * (((intCnt - 1) Mod XX) * ViewXpV * 1.05 + 10))
                                Picture1(SNO).Top = CInt(1 / 15 * (Int(((intCnt - 1) Mod Pcount) / XX) * ViewYpV * 1.05 + 600 / GSngSysFntHRatio))


                                Picture1(SNO).Visible = True
                                Picture1_Paint(Picture1(SNO))
                            End If
                        Case 2
                            If intCnt >= CurPoint And intCnt < CurPoint + Pcount Then
                                'パラメータ値はGCNT
                                '        表示オブジェクト名称－表示編集設定－コントロール配列名
                                If Picture2(SNO) Is Nothing Then
                                    Picture2(SNO) = New PictureBox
                                End If
                                Picture2(SNO).BorderStyle = BorderStyle.Fixed3D
                                Picture2(SNO).Tag = SNO
                                '        表示オブジェクト名称－表示編集設定－コントロール配置－表示最大数での表示数
                                Picture2(SNO).Width = CInt(1 / 15 * ViewXpV)
                                Picture2(SNO).Height = CInt(1 / 15 * ViewYpV)
                                Picture2(SNO).Left = CInt(1 / 15 * (((intCnt - 1) Mod XX) * ViewXpV * 1.05 + 10))
                                Picture2(SNO).Top = CInt(1 / 15 * (Int(((intCnt - 1) Mod Pcount) / XX) * ViewYpV * 1.05 + 600 / GSngSysFntHRatio))

                                Picture2(SNO).Visible = True
                                Picture2_Paint(Picture2(SNO))
                            End If
                        Case 4
                            If intCnt >= CurPoint And intCnt < CurPoint + Pcount Then
                                'パラメータ値はGCNT
                                '        表示オブジェクト名称－表示編集設定－コントロール配列名
                                If Picture3(SNO) Is Nothing Then
                                    Picture3(SNO) = New PictureBox
                                End If
                                Picture3(SNO).BorderStyle = BorderStyle.Fixed3D
                                Picture3(SNO).Tag = SNO
                                '        表示オブジェクト名称－表示編集設定－コントロール配置－表示最大数での表示数
                                Picture3(SNO).Width = CInt(1 / 15 * ViewXpV)
                                Picture3(SNO).Height = CInt(1 / 15 * ViewYpV)
                                Picture3(SNO).Left = CInt(1 / 15 * (((intCnt - 1) Mod XX) * ViewXpV * 1.05 + 10))
                                Picture3(SNO).Top = CInt(1 / 15 * (Int(((intCnt - 1) Mod Pcount) / XX) * ViewYpV * 1.05 + 600 / GSngSysFntHRatio))

                                Picture3(SNO).Visible = True
                                Picture3_Paint(Picture3(SNO))
                            End If
                        Case 3
                            If intCnt >= CurPoint And intCnt < CurPoint + Pcount Then
                                'パラメータ値はGCNT
                                '        表示オブジェクト名称－表示編集設定－コントロール配列名
                                If Picture4(SNO) Is Nothing Then
                                    Picture4(SNO) = New PictureBox
                                End If

                                Picture4(SNO).BorderStyle = BorderStyle.Fixed3D
                                Picture4(SNO).Tag = SNO
                                '        表示オブジェクト名称－表示編集設定－コントロール配置－表示最大数での表示数
                                Picture4(SNO).Width = CInt(1 / 15 * ViewXpV)
                                Picture4(SNO).Height = CInt(1 / 15 * ViewYpV)
                                Picture4(SNO).Left = CInt(1 / 15 * (((intCnt - 1) Mod XX) * ViewXpV * 1.05 + 10))
                                Picture4(SNO).Top = CInt(1 / 15 * (Int(((intCnt - 1) Mod Pcount) / XX) * ViewYpV * 1.05 + 600 / GSngSysFntHRatio))

                                Picture4(SNO).Visible = True
                                Picture4_Paint(Picture4(SNO))
                            End If
                    End Select
                End If
            Next
        End If
        ' New boxes join the form's controls only once, after all tiles of the page have been
        ' placed and painted.
        Array.ForEach(Picture1, Sub(pic) If Not pic Is Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        Array.ForEach(Picture2, Sub(pic) If Not pic Is Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        Array.ForEach(Picture3, Sub(pic) If Not pic Is Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        Array.ForEach(Picture4, Sub(pic) If Not pic Is Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        ' Removing the handler before adding it leaves each box with exactly one double-click
        ' handler, even if this routine reaches a box more than once.
        Array.ForEach(Picture1, Sub(pic)
                                    If Not pic Is Nothing And Me.Contains(pic) Then
                                        RemoveHandler pic.DoubleClick, AddressOf Picture1_DoubleClick
                                        AddHandler pic.DoubleClick, AddressOf Picture1_DoubleClick
                                    End If
                                End Sub)
        Array.ForEach(Picture2, Sub(pic)
                                    If Not pic Is Nothing And Me.Contains(pic) Then
                                        RemoveHandler pic.DoubleClick, AddressOf Picture2_DoubleClick
                                        AddHandler pic.DoubleClick, AddressOf Picture2_DoubleClick
                                    End If
                                End Sub)

        Array.ForEach(Picture3, Sub(pic)
                                    If Not pic Is Nothing And Me.Contains(pic) Then
                                        RemoveHandler pic.DoubleClick, AddressOf Picture3_DoubleClick
                                        AddHandler pic.DoubleClick, AddressOf Picture3_DoubleClick
                                    End If
                                End Sub)

        Array.ForEach(Picture4, Sub(pic)
                                    If Not pic Is Nothing And Me.Contains(pic) Then
                                        RemoveHandler pic.DoubleClick, AddressOf Picture4_DoubleClick
                                        AddHandler pic.DoubleClick, AddressOf Picture4_DoubleClick
                                    End If
                                End Sub)

    End Sub

    Private Sub frmJohoV_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        ' Every resize reflows the whole page, because the number of columns and rows may change.
        frmJohoV_Paint(Me)


    End Sub

    Private Sub frmJohoV_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The window state is returned to Normal first, so the width and height saved below are
        ' those of the normal window, not a maximized one.
        Me.WindowState = FormWindowState.Normal
        gTeachAFLG = 0
        '   アプリケーションの設定を保存する
        On Error Resume Next
        ' Sizes are saved at fifteen times pixel units, multiplied by GSngSysFntHRatio. Load
        ' divides by the same ratio, so the pair round-trips.
        ViewXFV = 15 * Me.Width
        ViewYFV = 15 * Me.Height
        Call SaveSetting(gconstRegName, "SIZE", "ViewXpV", CStr(ViewXpV))
        Call SaveSetting(gconstRegName, "SIZE", "ViewYpV", CStr(ViewYpV))
        Call SaveSetting(gconstRegName, "SIZE", "ViewXFV", CStr(ViewXFV * GSngSysFntHRatio))
        Call SaveSetting(gconstRegName, "SIZE", "ViewYFV", CStr(ViewYFV * GSngSysFntHRatio))
        ' Zeroing XX makes any later Resize-driven call to frmJohoV_Paint return at once while the
        ' form is torn down.
        XX = 0
    End Sub
    Private Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Static, so the flag is kept across calls. A second double-click that arrives while
        ' DoEvents runs inside a first one is ignored.
        Static busyFLG As Boolean
        Dim i As Integer
        Dim tempForm As Object
        i = eventSender.Tag
        If busyFLG Then Exit Sub
        busyFLG = True
        ' The chosen entry number is published in gintCNO before a new detail window is created.
        gintCNO = i
        Me.WindowState = FormWindowState.Normal
        ' Children are reached late-bound through Object. AndAlso makes sure lblClass is read only
        ' on windows named frmClassS. A window already showing this entry is restored and raised
        ' instead of opening a duplicate.
        For Each tempForm In mdi2020.Instance.MdiChildren
            If "frmClassS" = tempForm.Name AndAlso Val(tempForm.lblClass.Text) = i Then
                tempForm.Show()
                tempForm.WindowState = FormWindowState.Normal
                tempForm.BringToFront()
                busyFLG = False
                Exit Sub
            End If
        Next
        Dim obj As New frmClassS
        obj.Show()
        obj.BringToFront()
        busyFLG = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
        ' Switches the saved view option to 1 and stores it, shows the other view, and then closes
        ' this one.
        gintSPv3 = 1
        frmTenav3.Instance.Show()
        frmTenav3.Instance.BringToFront()

        Call SaveSetting(gconstRegName, "OPTION", "SPv3", gintSPv3)

        Me.Close()
    End Sub
    Public Sub Picture1_Paint(ByVal eventSender As System.Object)
        Static busyFLG As Boolean
        Dim p2 As String
        Dim L As Single
        Dim J, M, N As Integer
        Dim i As Integer
        Dim AA As Single

        ' The index comes from the Tag set during layout. Indices above gintClass are ignored.
        i = eventSender.Tag

        If i > gintClass Then
            Exit Sub
        End If
        ' From here on errors are skipped, so a failure in one drawing step does not stop the rest
        ' of the tile.
        On Error Resume Next
        If Picture1(i).Visible = False Or fonSZ = 0 Then
            Exit Sub
        End If
        ' A nested call made while this one is still drawing returns without doing anything.
        If busyFLG Then Exit Sub
        busyFLG = True

        Call ClsP(Picture1(i))
        ' Drawing goes onto the box's Image through gx, after ClsP has been called on the box.
        Dim gx As Graphics = Graphics.FromImage(Picture1(i).Image)
        ' The text colour comes from the entry's own colour only when gintCColorFlg is on;
        ' otherwise it is black.
        If gintCColorFlg > 0 Then
            Picture1(i).ForeColor = ColorTranslator.FromOle(Class_Renamed(i).lngColor)
        Else

            Picture1(i).ForeColor = ColorTranslator.FromOle(0)
        End If
        p2 = ""
        Dim pjc, pjd, pje As Integer
        Dim pja, pjb As Integer
        ' Only the sign of fCJcheck's result is used. Positive means more lessons than slots, with
        ' a highlight, a suffix and a tooltip. Negative means fewer, with a different highlight.
        ' Zero gives the plain grey background.
        pjc = fCJcheck(i, pjb, pjd, pja, pje)
        If pjc > 0 Then
            Picture1(i).BackColor = ColorTranslator.FromOle(&HCCCCFF)
            p2 = "　授業過多"
            ToolTip1.SetToolTip(Picture1(i), "授業可能な時間数より登録されている授業が多くあります")
        ElseIf pjc < 0 Then
            Picture1(i).BackColor = ColorTranslator.FromOle(&HFFCCCC) 'RGB(204, 204, 255)
            p2 = "　空き時間あり"
            ToolTip1.SetToolTip(Picture1(i), "授業の登録数が授業可能な時間数より少なくなっています")
        Else
            Picture1(i).BackColor = ColorTranslator.FromOle(&HE0E0E0)

        End If

        ' The font is scaled to the current zoom step, and the name plus any warning suffix is
        ' drawn from the top-left corner.
        Picture1(i).Font = CFontSize(Picture1(i).Font, fonSZ)
        Dim PP11, PP12 As Single
        PP11 = 0
        PP12 = 0
        PSTRMaker(PP11, PP12, Picture1(i).Font, Picture1(i).ForeColor, gx, Trim(Class_Renamed(i).strName) & p2)

        ' Set after the overload tooltip, so when both apply this message replaces the earlier
        ' one.
        If pjb < 5 And pja > 20 Then
            ToolTip1.SetToolTip(Picture1(i), "選択・合同・展開・ＴＴ授業の割合が多いため入りにくくなっています")
        End If

        Dim mojiY As Integer, mojiX As Integer

        ' A third of the smaller cell pitch, halved for the other axis, with floors of 1 and 2.
        ' With pXX 13.07 and pYY 12.89, mojiY = 4 and mojiX = 2.
        If pXX > pYY Then
            mojiY = (pYY) / 3
            mojiX = mojiY / 2
        Else
            mojiY = pXX / 3
            mojiX = mojiY / 2
        End If
        If mojiX < 1 Then mojiX = 1
        If mojiY < 2 Then mojiY = 2
        For J = 1 To gintDay

            ' Picture1 columns are shifted right by a tenth of a cell. For example, day 2 with pXX
            ' 13.07 starts at 14.38. Rows start below a title band of fonSZW*1.333.
            L = pXX * (J - 1) + pXX * 0.1
            For M = 1 To gintHour
                AA = pYY * (M - 1) + fonSZW * 1.333
                N = Class_Renamed(i).iOPT.iNM(J, M)

                ' The cell code starts from iNM. The slot category then overrides it: 10 becomes
                ' 2, 11 to 13 become 58, and 22 becomes 62. Categories 0 to 3, and any value not
                ' listed, keep the iNM code.
                Select Case InClass2020(i).DDHH(J)(M).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10  '選択
                        N = 2
                    Case 11, 12, 13
                        N = 58
                    Case 20  '選択
                        N = 6
                    Case 21, 22, 23
                        N = 62
                    Case 30  '選択
                        N = 3
                    Case 31, 32, 33
                        N = 59
                    Case 40  '選択
                        N = 4
                    Case 41, 42, 43
                        N = 60
                    Case 90, 91
                        N = 41
                    Case 99
                        N = 49
                End Select
                PRcaMaker(ClsO(N), gx, L, AA, pX, pY)
            Next
        Next
        ' The guard is cleared only after every cell is drawn. DoEvents then lets the new image
        ' show before the next tile is painted.
        busyFLG = False

        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub Picture2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static busyFLG As Boolean
        Dim i As Integer
        Dim tempForm As Object
        ' Same find-or-open pattern as for Picture1, keyed on lblRoom and publishing gintRNO.
        i = eventSender.Tag
        If busyFLG Then Exit Sub
        busyFLG = True
        gintRNO = i
        Me.WindowState = FormWindowState.Normal
        For Each tempForm In mdi2020.Instance.MdiChildren
            If "frmRoomS" = tempForm.Name AndAlso Val(tempForm.lblRoom.Text) = i Then
                tempForm.Show()
                tempForm.WindowState = FormWindowState.Normal
                tempForm.BringToFront()
                busyFLG = False
                Exit Sub
            End If
        Next
        Dim obj As New frmRoomS
        obj.Show()
        obj.BringToFront()

        busyFLG = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Picture2_Paint(ByVal eventSender As System.Object)
        Static busyFLG As Boolean
        Dim p2 As String
        Dim J, jj, N As Integer
        Dim pjc, pjd, pje As Integer
        Dim pja, pjb As Integer
        Dim i As Integer

        ' Unlike the other paint routines, this one has no busy check. It also has only two
        ' background states, because only a positive fRJcheck result is flagged.
        i = eventSender.Tag
        If i > gintRoom Then
            Exit Sub
        End If
        On Error Resume Next
        If Picture2(i).Visible = False Or fonSZ = 0 Then
            Exit Sub
        End If
        Call ClsP(Picture2(i))
        Dim gx As Graphics = Graphics.FromImage(Picture2(i).Image)
        If gintRColorFlg > 0 Then
            Picture2(i).ForeColor = ColorTranslator.FromOle(Room(i).lngColor)
        Else
            Picture2(i).ForeColor = ColorTranslator.FromOle(0)
        End If
        p2 = ""

        pjc = fRJcheck(i, pjd, pja, pjb, pje)
        If pjc > 0 Then
            Picture2(i).BackColor = ColorTranslator.FromOle(&HCCCCFF)
            p2 = "　授業過多"
            ToolTip1.SetToolTip(Picture2(i), "配置可能な時間数より登録されている授業が多くあります")
        Else
            Picture2(i).BackColor = ColorTranslator.FromOle(&HE0E0E0)

        End If

        Picture2(i).Font = CFontSize(Picture2(i).Font, fonSZ)
        Dim PP11, PP12 As Single
        PP11 = 0
        PP12 = 0
        PSTRMaker(PP11, PP12, Picture2(i).Font, Picture2(i).ForeColor, gx, Trim(Room(i).strName) & p2)

        Dim mojiY As Integer, mojiX As Integer

        If pXX > pYY Then
            mojiY = (pYY) / 3
            mojiX = mojiY / 2
        Else
            mojiY = pXX / 3
            mojiX = mojiY / 2
        End If

        If mojiX < 1 Then mojiX = 1
        If mojiY < 2 Then mojiY = 2
        For J = 1 To gintDay
            For jj = 1 To gintHour
                N = Room(i).iOPT.iNM(J, jj)
                Select Case InRoom2020(i).DDHH(J)(jj).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10  '選択
                        N = 2
                    Case 11, 12, 13
                        N = 58
                    Case 20  '選択
                        N = 6
                    Case 21, 22, 23
                        N = 62
                    Case 30  '選択
                        N = 3
                    Case 31, 32, 33
                        N = 59
                    Case 40  '選択
                        N = 4
                    Case 41, 42, 43
                        N = 60
                    Case 90, 91
                        N = 41
                    Case 99
                        N = 49
                End Select
                ' Cells are drawn with no horizontal offset, using the same category mapping as
                ' Picture1.
                PRcaMaker(ClsO(N), gx, pXX * (J - 1), pYY * (jj - 1) + fonSZW * 1.333, pX, pY)
            Next jj
        Next J
        busyFLG = False

        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub Picture3_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static busyFLG As Boolean
        Dim i As Integer
        Dim tempForm As Object
        i = eventSender.Tag
        ' Any error in the lookup or in opening the window jumps to a message box about low memory
        ' or disk space.
        On Error GoTo ERR1
        If busyFLG Then Exit Sub
        busyFLG = True
        gintTNO = i
        Me.WindowState = FormWindowState.Normal
        For Each tempForm In mdi2020.Instance.MdiChildren
            If "frmTeachS" = tempForm.Name AndAlso Val(tempForm.LblTeach.Text) = i Then
                tempForm.Show()
                tempForm.WindowState = FormWindowState.Normal
                tempForm.BringToFront()
                busyFLG = False
                Exit Sub
            End If
        Next
        Dim obj As New frmTeachS
        obj.Show()
        obj.BringToFront()

        busyFLG = False
        System.Windows.Forms.Application.DoEvents()
        Exit Sub

ERR1:
        System.Windows.Forms.Application.DoEvents()
        Resume ERR1MSG
ERR1MSG:
        MsgBox("メモリまたはディスク容量が不足してきました", , "システムリソース不足")
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub Picture3_Paint(ByVal eventSender As System.Object)
        Static busyFLG As Boolean
        Dim p2 As String
        Dim J, M, N As Integer
        Dim i As Integer
        Dim pcj, pck, pcl, pcm As Integer

        i = eventSender.Tag
        ' Index 0 and indices above gintTeach are ignored.
        If i > gintTeach Or i = 0 Then

            Exit Sub
        End If

        On Error Resume Next

        If Picture3(i).Visible = False Or fonSZ = 0 Then
            Exit Sub
        End If
        If busyFLG Then Exit Sub
        busyFLG = True

        Call ClsP(Picture3(i))

        Dim gx As Graphics = Graphics.FromImage(Picture3(i).Image)
        If gintTColorFlg > 0 Then
            Picture3(i).ForeColor = ColorTranslator.FromOle(Teach(i).lngColor)
        Else

            Picture3(i).ForeColor = ColorTranslator.FromOle(0)
        End If

        p2 = ""
        Dim pji As Integer = fTJcheck(i, pck, pcj, pcl, pcm)
        ' The tile is highlighted when the result lies above -gintDay and its negation does not
        ' exceed Int(pcl/gintHour + 0.9). For example, gintDay 5, gintHour 6 and pcl 20 give a
        ' limit of 4. A result of -4 is highlighted, and -5 or below is grey.
        If pji > -gintDay Then
            If -pji > Int(pcl / gintHour + 0.9) Then
                Picture3(i).BackColor = ColorTranslator.FromOle(&HE0E0E0)
            Else
                Picture3(i).BackColor = ColorTranslator.FromOle(&HCCCCFF)

                p2 = "　持ち時間多い"
                ToolTip1.SetToolTip(Picture3(i), "授業の持ち時間が多いため入りにくくなっています")

            End If
        Else
            Picture3(i).BackColor = ColorTranslator.FromOle(&HE0E0E0)

        End If

        Picture3(i).Font = CFontSize(Picture3(i).Font, fonSZ)
        Dim PP11, PP12 As Single
        PP11 = 0
        PP12 = 0
        PSTRMaker(PP11, PP12, Picture3(i).Font, Picture3(i).ForeColor, gx, Trim(Teach(i).strName) & p2)

        If pck < 5 And pcl > 20 Then
            ToolTip1.SetToolTip(Picture3(i), "選択・合同・展開・ＴＴ授業の割合が多いため入りにくくなっています")
        End If
        ' Checked last, so when it applies, this combined message replaces both earlier tooltips.
        If pck <= 5 And pji <= 0 And Math.Abs(pji) <= gintDay Then
            ToolTip1.SetToolTip(Picture3(i), "選択・合同・展開・ＴＴ授業の割合が多く、授業の持ち時間が多いために入りにくくなっています。")
        End If

        Dim mojiY As Integer, mojiX As Integer

        If pXX > pYY Then
            mojiY = (pYY) / 3
            mojiX = mojiY / 2
        Else
            mojiY = pXX / 3
            mojiX = mojiY / 2
        End If
        If mojiX < 1 Then mojiX = 1
        If mojiY < 2 Then mojiY = 2
        For J = 1 To gintDay
            For M = 1 To gintHour
                N = Teach(i).iOPT.iNM(J, M)
                ' Before the category override, iNM codes 90 and 91 become 41 and 99 becomes 49.
                ' Picture1 and Picture2 do not do this step.
                Select Case N
                    Case 90, 91
                        N = 41
                    Case 99
                        N = 49
                End Select

                Select Case InTeach2020(i).DDHH(J)(M).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10  '選択
                        N = 2
                    Case 11, 12, 13
                        N = 58
                    Case 20  '選択
                        N = 6
                    Case 21, 22, 23
                        N = 62
                    Case 30  '選択
                        N = 3
                    Case 31, 32, 33
                        N = 59
                    Case 40  '選択
                        N = 4
                    Case 41, 42, 43
                        N = 60
                    Case 90, 91
                        N = 41
                    Case 99
                        N = 49
                End Select
                PRcaMaker(ClsO(N), gx, pXX * (J - 1), pYY * (M - 1) + fonSZW * 1.333, pX, pY)
            Next M
        Next J
        busyFLG = False

        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub Picture4_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static busyFLG As Boolean
        Dim i As Integer
        Dim tempForm As Object
        i = eventSender.Tag
        If busyFLG Then Exit Sub
        busyFLG = True
        gintLNO = i
        Me.WindowState = FormWindowState.Normal
        For Each tempForm In mdi2020.Instance.MdiChildren
            If "frmLessonS" = tempForm.Name AndAlso Val(tempForm.lblLesson.Text) = i Then
                tempForm.Show()
                tempForm.WindowState = FormWindowState.Normal
                tempForm.BringToFront()
                busyFLG = False
                Exit Sub
            End If
        Next
        Dim obj As New frmLessonS
        obj.Show()
        obj.BringToFront()

        busyFLG = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Picture4_Paint(ByVal eventSender As System.Object)
        Static busyFLG As Boolean
        Dim J, M, N As Integer
        Dim i As Integer

        i = eventSender.Tag
        ' Index 0 and indices above gintLesson are ignored. Lesson tiles show only the name, with
        ' no warning suffix or tooltip.
        If i > gintLesson Or i = 0 Then
            Exit Sub
        End If
        On Error Resume Next
        If Picture4(i).Visible = False Or fonSZ = 0 Then
            Exit Sub
        End If
        If busyFLG Then Exit Sub
        busyFLG = True
        Call ClsP(Picture4(i))
        Dim gx As Graphics = Graphics.FromImage(Picture4(i).Image)

        If gintLColorFlg > 0 Then
            Picture4(i).ForeColor = ColorTranslator.FromOle(Lesson(i).lngColor)
        Else

            Picture4(i).ForeColor = ColorTranslator.FromOle(0)
        End If

        Picture4(i).Font = CFontSize(Picture4(i).Font, fonSZ)
        Dim PP11, PP12 As Single
        PP11 = 0
        PP12 = 0
        PSTRMaker(PP11, PP12, Picture4(i).Font, Picture4(i).ForeColor, gx, Trim(Lesson(i).strName))

        Dim mojiY As Integer, mojiX As Integer

        If pXX > pYY Then
            mojiY = (pYY) / 3
            mojiX = mojiY / 2
        Else
            mojiY = pXX / 3
            mojiX = mojiY / 2
        End If
        If mojiX < 1 Then mojiX = 1
        If mojiY < 2 Then mojiY = 2

        For J = 1 To gintDay
            For M = 1 To gintHour
                ' Same pre-mapping of 90, 91 and 99 as the Picture3 tiles, followed by the shared
                ' category override.
                N = Lesson(i).iOPT.iNM(J, M)
                Select Case N
                    Case 90, 91
                        N = 41
                    Case 99
                        N = 49
                End Select

                Select Case InLesson2020(i).DDHH(J)(M).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10  '選択
                        N = 2
                    Case 11, 12, 13
                        N = 58
                    Case 20  '選択
                        N = 6
                    Case 21, 22, 23
                        N = 62
                    Case 30  '選択
                        N = 3
                    Case 31, 32, 33
                        N = 59
                    Case 40  '選択
                        N = 4
                    Case 41, 42, 43
                        N = 60
                    Case 90, 91
                        N = 41
                    Case 99
                        N = 49
                End Select
                PRcaMaker(ClsO(N), gx, pXX * (J - 1), pYY * (M - 1) + fonSZW * 1.333, pX, pY)
            Next M
        Next J
        busyFLG = False

        System.Windows.Forms.Application.DoEvents()

    End Sub


    Private Sub frmJohoV_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Boxes still on the form when it closes are disposed with it.
        Array.ForEach(Picture1, Sub(pbox) If Me.Contains(pbox) Then pbox.Dispose())
        Array.ForEach(Picture2, Sub(pbox) If Me.Contains(pbox) Then pbox.Dispose())
        Array.ForEach(Picture3, Sub(pbox) If Me.Contains(pbox) Then pbox.Dispose())
        Array.ForEach(Picture4, Sub(pbox) If Me.Contains(pbox) Then pbox.Dispose())

    End Sub
End Class

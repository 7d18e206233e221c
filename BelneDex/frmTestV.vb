' Shows a paged grid of small timetable previews, one per entry of Picture1 (indexed 1 to
' gintClass) whose trimmed class name ends in 試験時間割. Load and frmTestV_Paint both work out how
' many previews fit across (XX) and down (yy) from the form size and ViewXpVT/ViewYpVT; Paint then
' places the page that starts at CurPoint and calls Picture1_Paint to draw each day/hour cell. The
' command buttons page through the previews or zoom by changing the view size and repainting.
' Double-clicking a preview opens or focuses its frmClassT child, and closing hands control to
' frmTTeachSEL and then frmAutoReport.
Imports VB = Microsoft.VisualBasic
Public Class frmTestV
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
#End Region
    ''' <summary>
    ''' Number of preview columns that fit in the form width; the layout code never leaves it at 0,
    ''' so Paint treats 0 as "layout not yet computed".
    ''' </summary>
    Private XX As Integer
    ''' <summary>
    ''' Page size, always XX * yy, used both as the paging step and as the count of previews shown
    ''' at once.
    ''' </summary>
    Private Pcount As Integer
    Private yy As Integer
    ''' <summary>
    ''' 1-based position, among qualifying previews only, of the first preview on the current page;
    ''' Paint snaps it to a page boundary.
    ''' </summary>
    Private CurPoint As Integer
    Private modeFLG As Integer
    Private updateFLG As Integer
    Private popupMODE As Integer
    ''' <summary>
    ''' fonSZ is the scale derived from the view size; pXX/pYY are the per-day and per-hour steps in
    ''' pixels, and pX/pY are the drawn cell sizes.
    ''' </summary>
    Private fonSZ As Single, fonSZW As Single, pX As Single, pY As Single, pXX As Single, pYY As Single
    Public Picture1() As PictureBox
    'マルチフォームのため　2013-08-16
    Private Shared _instance As frmTestV
    ''' <summary>
    ''' Returns one shared form, creating a new one after the previous one has been disposed, so
    ''' reopening after a close gives a fresh instance.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmTestV
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTestV
            End If
            Return _instance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        ' With gintSJyugyo unset, warns and opens the preview at index gintShikenCC instead of
        ' closing; the length check keeps that index inside the array.
        If gintSJyugyo = 0 Then
            MsgBox("学年別の試験科目と待機する先生を設定してください", MsgBoxStyle.Critical, "試験科目未設定")
            If Picture1.Length > gintShikenCC Then
                Picture1_DoubleClick(Picture1(gintShikenCC), New EventArgs())
            End If
        Else
            Me.Close()
            Exit Sub

        End If
    End Sub
    Private busy As Integer
    Private sFin As Boolean = False
    Public Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _Command3_2.Click, _Command3_3.Click
        ' The sender's Tag selects the action: 0 next page, 1 previous page, 2 enlarge, 3 shrink.
        Select Case CInt(eventSender.Tag)
            Case 0
                '送り
                If (CurPoint + Pcount) > gintTeach Then Exit Sub
                ' Refused when the next page would start past gintTeach: gintTeach 10, Pcount 6,
                ' CurPoint 7 gives 13 > 10, so it stays on 7.
                CurPoint = CurPoint + Pcount
                Me.frmTestV_Paint(Me)
                Application.DoEvents()
            Case 1
                'もどし
                If CurPoint > 1 Then
                    ' A partial first page is clamped to 1, e.g. CurPoint 4 with Pcount 6 gives
                    ' -2, then 1.
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then CurPoint = 1
                    Me.frmTestV_Paint(Me)
                    Application.DoEvents()
                End If
            Case 3
                '縮小
                If fonSZ > 2 Then
                    ' Each step rebuilds the view size as 20 units per day and per hour, times
                    ' fonSZ, plus one header row: gintDay 6, gintHour 7, fonSZ 4 gives 480 by 640.
                    fonSZ = fonSZ - 1
                    ViewXpVT = gintDay * 20 * fonSZ
                    ViewYpVT = gintHour * 20 * fonSZ + 20 * fonSZ
                    Me.frmTestV_Paint(Me)
                    Application.DoEvents()
                End If
            Case 2
                '拡大 　2013-09-21
                If (ViewXpVT + gintDay * 20) >= (15 * mdi2020.Instance.Width) Then
                Else
                    fonSZ = fonSZ + 1
                    ViewXpVT = gintDay * 20 * fonSZ
                    ViewYpVT = gintHour * 20 * fonSZ + 20 * fonSZ

                    Me.frmTestV_Paint(Me)
                    Application.DoEvents()
                End If
        End Select

    End Sub
    Private Sub frmTestV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' The form stays disabled while its size and grid are computed.
        Me.Enabled = False
        i = 0
        modeFLG = 0

        CurPoint = 1
        gintDAME = 0
        ' A zero ViewXFVT means no saved form size, so the minimum default size is used.
        If ViewXFVT = 0 Then
            Me.Width = 400 / 0.9375 / GSngSysFntHRatio
            Me.Height = 320 / 0.9375 / GSngSysFntHRatio
        Else
            Me.Width = 1 / 15 * ViewXFVT
            Me.Height = 1 / 15 * ViewYFVT
        End If
        Me.Top = 0
        Me.Left = 0

        ' Default preview size when none is saved: 500 units per day, and 350 per hour plus 200
        ' for the header.
        If ViewXpVT = 0 Then
            ViewXpVT = gintDay * 500
            ViewYpVT = gintHour * 350 + 200
        End If

        ' Example: width 800, ratio 1, ViewXpVT 3000 gives Int((12000 - 60) / 3150) = 3 columns;
        ' 1.05 leaves a 5% gap between previews.
        XX = VB.Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpVT * 1.05))
        yy = VB.Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpVT * 1.05))
        ' If not even one preview fits, the form grows to hold one, so XX and yy are never 0 after
        ' this.
        If XX = 0 Then
            Me.Width = 1 / 15 * (ViewXpVT * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 1 / 15 * (ViewYpVT * 1.05 + 822 / GSngSysFntHRatio)
            yy = 1
        End If

        If Me.Width < 400 / 0.9375 / GSngSysFntHRatio Then Me.Width = 400 / 0.9375 / GSngSysFntHRatio
        If Me.Height < 320 / 0.9375 / GSngSysFntHRatio Then Me.Height = 320 / 0.9375 / GSngSysFntHRatio

        Pcount = XX * yy 'インクリメントがXですべてとはならない

        Me.Enabled = True

        ' Resize repaints only once this is set, so resize events raised during Load do not
        ' trigger layout early.
        sFin = True
        frmTestV_Paint(Me)
        Application.DoEvents()
        ' Set to 2 while the form is open; FormClosed sets it back to 1.
        GintFileState = 2
    End Sub
    ''' <summary>
    ''' Called directly rather than as a Paint handler. It recomputes the grid on every call, so it
    ''' also serves resize, paging and zoom.
    ''' </summary>
    Public Sub frmTestV_Paint(ByVal eventSender As Object)
        ' Static in an instance method, so once per form instance the first paint also runs
        ' Command3_Click for _Command3_2.
        Static wd As Integer
        Dim ll As Integer, Err_Renamed As Integer
        Dim x As Integer

        On Error Resume Next
        Err_Renamed = 0

        If XX = 0 Or Me.WindowState = FormWindowState.Minimized Then Exit Sub    '起動じまい用　2012-10-18"
lll10:

        If Picture1 Is Nothing Then
            CntMake.PictureBoxARM(Picture1, gintClass, False)
        End If


        If ViewXpVT = 0 Then
            ViewXpVT = gintDay * 500
            ViewYpVT = gintHour * 350 + 200
        End If

        XX = VB.Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpVT * 1.05))
        yy = VB.Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpVT * 1.05))
        If XX = 0 Then
            Me.Width = 1 / 15 * (ViewXpVT * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 1 / 15 * (ViewYpVT * 1.05 + 822 / GSngSysFntHRatio)
            yy = 1
        End If

        Pcount = XX * yy 'インクリメントがXですべてとはならない

        ' The scale is the smaller of width per day and height per hour over 20: 3000/20/6 = 25
        ' and 2650/20/7 ≈ 18.9 give 18.9.
        fonSZ = ViewXpVT / 20 / gintDay
        If fonSZ > (ViewYpVT / 20 / gintHour) Then
            fonSZ = ViewYpVT / 20 / gintHour
        End If
        fonSZW = fonSZ * 1.333F

        ' Example: (3000 - 80) / 6 / 15 ≈ 32.4 pixels per day for pXX, and 80% of that, ≈ 26, for
        ' the drawn width pX.
        pX = ((ViewXpVT - 80) / gintDay) * 0.8 / 15 'マジック苦肉の業
        pXX = ((ViewXpVT - 80) / gintDay) / 15
        pY = ((ViewYpVT - fonSZW - 80) / gintHour) * 0.8 / 18

        pYY = (ViewYpVT - fonSZW - 80) / gintHour / 17
        If Pcount > 1 Then
            ' Snaps CurPoint to the first slot of its page. With Pcount = 6, CurPoint 8 gives
            ' Int(7 / 6) * 6 + 1 = 7; CurPoint 1 stays 1.
            CurPoint = VB.Int(((CurPoint - 1) / Pcount)) * Pcount + 1
        End If
        ' Wraps to the first page when the page start has passed gintTeach.
        If CurPoint > gintTeach Then CurPoint = 1
        ll = 1

        ' ll counts only qualifying previews, so those before the page are skipped but still
        ' counted, and non-qualifying boxes are always hidden.
        For x = 1 To gintClass
            If ll >= CurPoint And ll < (CurPoint + Pcount) Then

                If VB.Right(VB.Trim(Class_Renamed(x).strName), 5) = "試験時間割" Then
                    Picture1(x).Font = CFontSize(Picture1(x).Font, fonSZ * 0.35F)
                    Picture1(x).Width = 1 / 15 * ViewXpVT
                    Picture1(x).Height = 1 / 15 * ViewYpVT
                    ' Column is (ll-1) Mod XX and row is ((ll-1) Mod Pcount) \ XX: XX 3, Pcount 6,
                    ' ll 8 gives column 1, row 0 on the second page.
                    Picture1(x).Left = 1 / 15 * ((((ll - 1) Mod XX) * (ViewXpVT * 1.05)) + 10)
                    Picture1(x).Top = 1 / 15 * (VB.Int(((ll - 1) Mod Pcount) / XX) * (ViewYpVT * 1.05) + 600 / GSngSysFntHRatio)
                    Picture1(x).Visible = True


                    Picture1_Paint(Picture1(x))
                    ' Removing before adding keeps repeated paints from attaching the double-click
                    ' handler more than once.
                    RemoveHandler Picture1(x).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(x).DoubleClick, AddressOf Picture1_DoubleClick
                    ll = ll + 1
                Else
                    Picture1(x).Visible = False
                End If
            Else
                If VB.Right(VB.Trim(Class_Renamed(x).strName), 5) = "試験時間割" Then ll = ll + 1
                Picture1(x).Visible = False
            End If
        Next

        ' The whole array is added to Controls once, using element 1 as the marker.
        If Not (Me.Controls.Contains(Picture1(1))) Then
            Me.Controls.AddRange(Picture1)
        End If
        System.Windows.Forms.Application.DoEvents()
        If wd = 0 Then
            wd = 1
            Command3_Click(_Command3_2, New System.EventArgs())
            System.Windows.Forms.Application.DoEvents()
        End If
        Application.DoEvents()
        Exit Sub
        '奇怪なことに、起動で変わってしまう。　2012-10-18
frmTestV_Paint_Err:
        Select Case Err().Number
            Case 7     ' メモリ不足
                If Err_Renamed = 11 Then    '10回やってだめなら終了
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical, "memory error")
                    Me.Close()
                    Exit Sub
                End If
                Err_Renamed = Err_Renamed + 1
                System.Windows.Forms.Application.DoEvents()
                Resume
            Case Else
                MsgBox("Load Error " & Err().Number, MsgBoxStyle.Critical, "Load Error")
        End Select
        Resume Next
    End Sub

    Private Sub frmTestV_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If Not sFin Then Exit Sub
        frmTestV_Paint(Me)
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub frmTestV_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' When the application or the MDI parent is closing, the hand-off below is skipped and the
        ' form just closes.
        If UnloadMode = CloseReason.ApplicationExitCall Or UnloadMode = CloseReason.MdiFormClosing Then Exit Sub
        System.Windows.Forms.Application.DoEvents()
        On Error Resume Next
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        gTeachAFLG = 0
        On Error Resume Next

        ' The form is hidden, not cancelled, so it still closes after frmTTeachSEL's modal dialog
        ' returns.
        Me.Visible = False

        frmTTeachSEL.Instance.ShowDialog(mdi2020.Instance)

        gintDAME = 0
        frmAutoReport.Instance.Enabled = True '再表示
        frmAutoReport.Instance.Show()
        frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)

    End Sub
    Dim Picture1DoubleClickBusy As Boolean
    Private Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The box's Tag holds its class index, which is stored in gintCNO before any form is shown
        ' or created.
        Dim Index As Integer = eventSender.Tag
        ' Picture1DoubleClickBusy blocks re-entry while DoEvents runs during form creation.
        If Picture1DoubleClickBusy Then Exit Sub
        Picture1DoubleClickBusy = True
        gintCNO = Index
        Me.WindowState = FormWindowState.Normal
        ' Late-bound search for an open frmClassT whose lblClass text is this index; if one is
        ' found it is brought forward instead of opening a duplicate.
        For Each f As Object In mdi2020.Instance.MdiChildren
            If f.Name = "frmClassT" Then
                If Val(f.lblClass.Text) = Index Then
                    f.Show()
                    f.WindowState = FormWindowState.Normal
                    f.BringToFront()
                    Picture1DoubleClickBusy = False
                    Exit Sub
                End If
            End If
        Next
        System.GC.Collect()
        System.Windows.Forms.Application.DoEvents()
        With New frmClassT
            .Show()
            .BringToFront()
        End With
        Picture1DoubleClickBusy = False
    End Sub

    Public Sub Picture1_Paint(ByVal eventSender As Object)
        ' Static per instance; it blocks nested repaints caused by the DoEvents call at the end.
        Static wf As Boolean
        Dim Index As Integer = eventSender.Tag
        Dim dd As Integer, ll As Integer, nn As Integer
        Dim strSZY As String
        Dim ccr As Integer, ccl As Integer, ddd As Integer, lll As Integer '2011/2/1

        ' Tags beyond gintClass, and hidden or unscaled boxes, are ignored.
        If Index > gintClass Then
            Exit Sub

            '起動じまい用　2012-10-18
        End If
        On Error Resume Next

        If Picture1(Index).Visible = False Or fonSZ = 0 Then Exit Sub

        If wf Then Exit Sub
        wf = True

        ' Drawing goes onto the box's Image, so the clear has to come first or old cells would
        ' stay visible.
        ClsP(Picture1(Index)) '現在表示中のデータをクリア後、再描画(_Paintイベント以外で呼び出された場合)
        Dim g As Graphics = Graphics.FromImage(Picture1(Index).Image)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        If gintCColorFlg > 0 Then
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Index).lngColor)
        Else
            Picture1(Index).ForeColor = ColorTranslator.FromOle(0)
        End If
        strSZY = ""
        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.65)
        ' The class name is drawn at the top left, at 0.65 of the scale.
        PSTRMaker(1, 1, Picture1(Index).Font, Picture1(Index).ForeColor, g, VB.Trim(Class_Renamed(Index).strName) & strSZY) 'クラス名描画

        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.65)

        If pXX > pYY Then
            ccr = (pYY) / 3
            ccl = (ccr) / 2
        Else
            ccr = (pXX) / 3
            ccl = (ccr) / 2
        End If
        If ccl < 1 Then ccl = 1
        If ccr < 2 Then ccr = 2

        For dd = 1 To gintDay
            ' x offset of a day column with a 10% left margin: pXX 32.4, day 2 gives 32.4 + 3.2,
            ' stored as 36.
            ddd = ((pXX) * (dd - 1)) + ((pXX) * 0.1) 'マジック苦肉の業
            For ll = 1 To gintHour
                ' Hour rows start below a header of height fonSZW.
                lll = ((pYY) * (ll - 1)) + fonSZW
                ' The class's own option code is the default symbol; codes 0 to 3 in intHOPT(1)
                ' keep it, and the other listed codes replace it.
                nn = Class_Renamed(Index).iOPT.iNM(dd, ll)

                ' Within each tens group, the code ending in 0 and the codes ending in 1 to 3 map
                ' to two different symbol numbers.
                Select Case InClass2020(Index).DDHH(dd)(ll).intHOPT(1)
                    Case 0, 1, 2, 3

                    Case 10
                        nn = 2
                    Case 11, 12, 13
                        nn = 58
                    Case 20
                        nn = 6
                    Case 21, 22, 23
                        nn = 62
                    Case 30
                        nn = 3
                    Case 31, 32, 33
                        nn = 59
                    Case 40
                        nn = 4
                    Case 41, 42, 43
                        nn = 60
                    Case 90, 91
                        nn = 41
                    Case 99
                        nn = 49
                End Select

                PRcaMaker(ClsO(nn), g, ddd, lll, pX, pY)
                ' Symbols 6/62 label the cell with the first character of the lesson name via
                ' JUGYO, and 4/60 via Sentaku.
                If nn = 6 Or nn = 62 Then
                    PSTRMaker(ddd, lll, Picture1(Index).Font, Picture1(Index).ForeColor, g, VB.Left(Lesson(JUGYO(InClass2020(Index).DDHH(dd)(ll).intNum(1)).CRLT(0).intL).strName, 1))
                End If
                If nn = 4 Or nn = 60 Then
                    ' The padding lets Mid return a character, a space, even when the lesson name
                    ' is empty.
                    PSTRMaker(ddd, lll, Picture1(Index).Font, Picture1(Index).ForeColor, g, VB.Mid(Lesson(Sentaku(InClass2020(Index).DDHH(dd)(ll).intNum(1)).CRLT(1).intL).strName & "   ", 1, 1))
                End If
            Next
        Next
        ' The Graphics object is released and the re-entry flag cleared before DoEvents lets other
        ' paints run.
        g.Dispose()
        wf = False
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub frmTestV_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The preview size is saved under belneDexT/SIZE after the boxes are disposed.
        Array.ForEach(Picture1, Sub(pic) pic.Dispose())
        SaveSetting("belneDexT", "SIZE", "ViewXpVT", ViewXpVT)
        SaveSetting("belneDexT", "SIZE", "ViewYpVT", ViewYpVT)
        SaveSetting("belneDexT", "SIZE", "ViewXFVT", ViewXFVT)
        SaveSetting("belneDexT", "SIZE", "ViewYFVT", ViewYFVT)
        GintFileState = 1
    End Sub
End Class

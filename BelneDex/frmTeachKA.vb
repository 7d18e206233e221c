' Shows one tile per teacher in a paged grid and lets the user toggle blocked half-days for each
' teacher by clicking the tiles. Load, Paint and Resize each work out the grid size (XX columns by
' yy rows, Pcount tiles per page) and the cell metrics pX, pY, pXX and pYY from ViewXpTK and
' ViewYpTK. Picture1_Paint draws each tile with those metrics, and Picture1_MouseUp hit-tests
' clicks against the same values before calling sKinseiCHG. Resize does nothing until Load has set
' sFin. FormClosing saves the sizes with SaveSetting and sets XX to 0, which makes any later Paint
' return at once.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTeachKA
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Column count of the tile grid; Paint treats 0 as "not laid out" and returns early.
    ''' </summary>
    Dim XX As Integer
    ''' <summary>
    ''' Tiles per page, always XX * yy after a layout pass.
    ''' </summary>
    Dim Pcount As Integer
    Dim yy As Integer
    ''' <summary>
    ''' 1-based index of the first teacher tile on the current page.
    ''' </summary>
    Dim CurPoint As Integer
    Dim modeFLG As Integer
    Dim updateFLG As Integer
    Dim popupMODE As Integer
    ''' <summary>
    ''' Base font size for the tiles; ViewXpTK and ViewYpTK are rebuilt from it when zooming.
    ''' </summary>
    Dim fonSZ As Single
    Dim fonSZW As Single
    ''' <summary>
    ''' Cell metrics in pixels: pXX and pYY are the pitch of one day column and one half-day row,
    ''' and pX and pY are the drawn size, 82% of that pitch.
    ''' </summary>
    Dim pX As Single
    Dim pY As Single
    Dim pXX As Single
    Dim pYY As Single
    Dim busy As Integer
    ''' <summary>
    ''' Set at the end of Load so Resize leaves the layout fields alone until they have been
    ''' computed.
    ''' </summary>
    Dim sFin As Boolean = False

    Private Shared _instance As frmTeachKA

    ''' <summary>
    ''' Builds a new form whenever the cached one is missing or disposed, so callers can keep asking
    ''' for it after the form is closed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmTeachKA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTeachKA()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Toggles value 90 for hours iST..iED of day iD for teacher TT. If any hour in the range
    ''' already holds 90, the whole range goes back to gintKihon. Otherwise every hour gets 90, but
    ''' an hour whose InTeach2020 intNum(0) is positive changes only when Check1 is checked, and
    ''' only then is AIgogo.TsjOut called. Example: range 1..4 with hour 3 at 90 restores all four
    ''' hours.
    ''' </summary>
    Private Sub sKinseiCHG(ByRef iST As Integer, ByRef iED As Integer, ByRef TT As Integer, ByRef iD As Integer)
        Dim i As Integer
        Dim intFlg As Integer
        intFlg = 0
        For i = iST To iED
            If Teach(TT).iOPT.iNM(iD, i) = 90 Then
                intFlg = 1
                Exit For
            End If
        Next
        If intFlg = 0 Then
            For i = iST To iED
                If InTeach2020(TT).DDHH(iD)(i).intNum(0) > 0 Then
                    If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Teach(TT).iOPT.iNM(iD, i) = 90
                        AIgogo.TsjOut(TT, iD, i, 2)
                    End If
                Else
                    Teach(TT).iOPT.iNM(iD, i) = 90
                End If
            Next i
        Else
            For i = iST To iED
                Teach(TT).iOPT.iNM(iD, i) = gintKihon.iNM(iD, i)
            Next i
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Public Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command3_3.Click, _Command3_2.Click, _Command3_1.Click, _Command3_0.Click
        Dim PAa
        ' The Tag of the clicked button picks the action: 0 next page, 1 previous page, 2 zoom in,
        ' 3 zoom out.
        Dim Index As Integer = eventSender.Tag

        On Error Resume Next
        Select Case Index
            Case 0
                ' Moves forward only when the next page starts inside the list. Example:
                ' gintTeach=10, Pcount=4, CurPoint=5 gives 9, which is at most 10, so the page
                ' moves; from 9 it stays.
                If CurPoint + Pcount <= gintTeach Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each PAa In Picture1
                        Next
                    End If
                    CurPoint = CurPoint + Pcount
                    Call frmTeachKA_Paint(Me)
                End If
            Case 1
                If CurPoint > 1 Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each PAa In Picture1
                        Next
                    End If
                    ' Steps back one page and clamps at 1 in case CurPoint was not on a page
                    ' boundary.
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then
                        CurPoint = 1
                    End If
                    Call frmTeachKA_Paint(Me)
                End If
            Case 3
                ' Zooming out stops at fonSZ 2. The tile size follows from the font: with
                ' gintDay=6 and fonSZ=5, ViewXpTK = 600 and ViewYpTK = 300, and Paint gets fonSZ
                ' back as 600/20/6 = 5.
                If fonSZ > 2 Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each PAa In Picture1
                        Next
                    End If
                    fonSZ = fonSZ - 1
                    ViewXpTK = gintDay * 20 * fonSZ
                    ViewYpTK = 40 * fonSZ + 20 * fonSZ
                    Call frmTeachKA_Paint(Me)
                End If
            Case 2
                ' Zooming in is allowed only while one more step of gintDay*20 still keeps a tile
                ' narrower than the main window, measured in 1/15 pixel.
                If ViewXpTK + gintDay * 20 < 15 * mdi2020.Instance.Width Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each PAa In Picture1
                        Next
                    End If
                    fonSZ = fonSZ + 1
                    ViewXpTK = gintDay * 20 * fonSZ
                    ViewYpTK = 40 * fonSZ + 20 * fonSZ
                    Call frmTeachKA_Paint(Me)
                End If
        End Select

    End Sub
    Private Sub frmTeachKA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim VbMsgBoxResult As Microsoft.VisualBasic.MsgBoxResult
        Dim count As Integer
        Dim i As Integer
        ' Builds the button and picture-box arrays from the designer controls. Picture1 starts
        ' with only element 0, which stays hidden, and the code below indexes tiles 1..gintTeach
        ' after CntMake.PictureBoxARM is called.
        Me.Command3 = New System.Windows.Forms.Button(3) {}
        Me.Command3(0) = _Command3_0
        Me.Command3(1) = _Command3_1
        Me.Command3(2) = _Command3_2
        Me.Command3(3) = _Command3_3
        Me.Picture1 = New System.Windows.Forms.PictureBox(0) {}
        Me.Picture1(0) = _Picture1_0
        Picture1(0).Visible = False
        ' The form and its siblings are disabled while the layout is built, and enabled again near
        ' the end of Load.
        Me.Enabled = False
        Me.Height = (360 + 26.666666666666667) / GSngSysFntHRatio
        Me.Width = 540 / GSngSysFntHRatio
        Call CntMake.PictureBoxARM(Picture1, gintTeach, False)
        gTeachAFLG = 1
        count = 0
        modeFLG = 0
        updateFLG = 0
        popupMODE = 0
        CurPoint = 1
        Call sfrmEnableALLnMe(Me, False)
        Picture1(0).Refresh()
        On Error GoTo Load1
        ' A zero saved form size means nothing was saved, so the default size is used. A saved
        ' size is held in 1/15 pixel, hence the division.
        If ViewXFTK = 0 Then
            Me.Height = (360 + 26.666666666666667) / GSngSysFntHRatio
            Me.Width = 540 / GSngSysFntHRatio
        Else
            Me.Width = 1 / 15 * ViewXFTK
            Me.Height = 1 / 15 * ViewYFTK
        End If
        ' Default tile size when none was saved: 130 per day wide, 410 high, in 1/15 pixel.
        If ViewXpTK = 0 Then
            ViewXpTK = gintDay * 130
            ViewYpTK = 410
        End If
        ' Number of tiles that fit across and down, each with a 5% gap. Example with ratio 1,
        ' Width 540, gintDay 6: (8100 - 60) / (780 * 1.05) gives XX = 9.
        XX = Int(((15 * Me.Width) - 60 / GSngSysFntHRatio) / (ViewXpTK * 1.05))
        yy = Int(((15 * Me.Height) - 820 / GSngSysFntHRatio) / (ViewYpTK * 1.05))
        ' At least one tile must fit, so the form grows to one tile's width or height and the
        ' count is forced to 1.
        If XX = 0 Then
            Me.Width = 1 / 15 * (ViewXpTK * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 1 / 15 * (ViewYpTK * 1.05 + 822)
            yy = 1
        End If
        ' The font follows the width per day but is capped so two half-day rows still fit in the
        ' height. Example: 780/20/6 = 6.5 against a cap of 410/40 = 10.25 keeps 6.5.
        fonSZ = ViewXpTK / 20 / gintDay
        If fonSZ > ViewYpTK / 20 / 2 Then
            fonSZ = ViewYpTK / 20 / 2
        End If
        fonSZW = fonSZ + 1
        ' Splits the tile, minus an 80 margin, into gintDay columns and into two rows under the
        ' name line, which is fonSZW*15 high. Example: (780 - 80) / 6 / 15 gives pXX ≈ 7.78 and pX
        ' ≈ 6.38.
        pX = (ViewXpTK - 80) / gintDay * 0.82 / 15
        pXX = (ViewXpTK - 80) / gintDay / 15
        pY = (ViewYpTK - fonSZW * 15 - 80) / 2 * 0.82 / 15
        pYY = (ViewYpTK - fonSZW * 15 - 80) / 2 / 15
        Pcount = XX * yy
        If gintTeach > 0 Then
            ' CurPoint is 1 here, so only the first page is placed, using plain row and column
            ' maths; the rest are hidden.
            For i = 1 To gintTeach
                If i > Pcount + 1 Then
                    Exit For
                End If
                Picture1(i).Width = 1 / 15 * ViewXpTK
                Picture1(i).Height = 1 / 15 * ViewYpTK
                If i >= CurPoint And i < CurPoint + Pcount Then
                    Picture1(i).Left = 1 / 15 * (((i - 1) Mod XX) * ViewXpTK * 1.05 + 10)
                    Picture1(i).Top = 1 / 15 * ((Int((i - 1) / XX) * ViewYpTK * 1.05) + (780 / GSngSysFntHRatio))
                    Picture1(i).Visible = True
                    Call Picture1_Paint(Picture1(i))
                Else
                    Picture1(i).Visible = False
                End If
            Next i
        End If

        Call PicHelp_Paint()
        ' The tiles are added to the form and wired to the click handlers only after they have
        ' been sized and drawn.
        Me.Controls.AddRange(Picture1)
        Call Handlers.ControlDoubleClick(Picture1, AddressOf Me.Picture1_DoubleClick)
        Call Handlers.ControlMouseUp(Picture1, AddressOf Me.Picture1_MouseUp)
        Call sfrmEnableALLnMe(Me, True)
        Me.Enabled = True
        ' The guide text is shown through frmAutoReport only the first time, because MESfrmTeachKA
        ' is set to 1 afterwards.
        If MESfrmTeachKA = 0 Then
            gstrGuideMES(1) = "先生の禁制時間を半日あるいは一日単位で設定、変更します。" + vbCr + vbCr + _
                              "タイル表示の明細部分をクリックして修正したり、" + vbCr + _
                              "名称をダブルクリックして詳細設定のウインドウを開いて編集できます"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTeachKA = 1
        End If
        sFin = True
        Exit Sub
' Error 7, out of memory, re-runs the failing statement up to six times and then closes the form.
' Any other error shows its number and skips the statement.
Load1:
        Select Case Err.Number
            Case 7
                If count > 5 Then
                    VbMsgBoxResult = MsgBox("メモリまたはディスクの作業領域が不足しています。" + _
                                  "処理を正常に続けられません。", _
                                  MsgBoxStyle.Critical + MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "memory error")
                    Me.Close()
                    Exit Sub
                End If
                count = count + 1
                Resume '元の位置から再実行します
        End Select
        VbMsgBoxResult = MsgBox("Load Error " & CStr(Err.Number), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "Load Error")
        Resume Next

    End Sub

    Public Sub frmTeachKA_Paint(ByVal eventSender As System.Object)
        Dim PAa
        Dim count As Integer
        On Error GoTo Frm_Paint_Error
        ' Returns when no layout exists (XX is 0 before Load or after FormClosing) or when the
        ' form is minimized.
        If XX = 0 Or WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        Call sfrmEnableALLnMe(Me, False)
        ' gintDAME is set to 2 only if it was free, and cleared only if it is still 2, so a value
        ' set elsewhere is left as it is.
        If gintDAME = 0 Then
            gintDAME = 2
        End If
        XX = Int(((15 * Me.Width) - 60 / GSngSysFntHRatio) / (ViewXpTK * 1.05))
        ' Same grid maths as Load but with a 1120 top margin instead of 820, so Paint and Resize
        ' may fit fewer rows than Load did.
        yy = Int(((15 * Me.Height) - 1120 / GSngSysFntHRatio) / (ViewYpTK * 1.05))
        If XX = 0 Then
            Me.Width = 1 / 15 * (ViewXpTK * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 1 / 15 * (ViewYpTK * 1.05 + 1120)
            yy = 1
        End If
        fonSZ = ViewXpTK / 20 / gintDay
        If fonSZ > ViewYpTK / 20 / 2 Then
            fonSZ = ViewYpTK / 20 / 2
        End If
        fonSZW = fonSZ + 1
        pX = (ViewXpTK - 80) / gintDay * 0.82 / 15
        pXX = (ViewXpTK - 80) / gintDay / 15
        pY = (ViewYpTK - fonSZW * 15 - 80) / 2 * 0.82 / 15
        pYY = (ViewYpTK - fonSZW * 15 - 80) / 2 / 15
        Pcount = XX * yy
        If Pcount > 1 Then
            ' Snaps CurPoint to the first tile of its page after Pcount changes. With Pcount = 4,
            ' CurPoint 7 becomes Int(6/4)*4+1 = 5.
            CurPoint = (Int((CurPoint - 1) / Pcount) * Pcount) + 1
        End If
        If CurPoint > gintTeach Then
            CurPoint = 1
        End If
        If gintTeach > 0 Then
            ' Hides every tile first, including element 0, so tiles from the previous page don't
            ' stay on screen.
            For Each PAa In Picture1
                PAa.Visible = False
            Next
        End If

        On Error GoTo Frm_Paint_Error1
        If gintTeach > 0 Then
            For count = 1 To gintTeach
                If count >= CurPoint And count < CurPoint + Pcount Then
                    Picture1(count).Width = 1 / 15 * ViewXpTK
                    Picture1(count).Height = 1 / 15 * ViewYpTK
                    Picture1(count).Left = 1 / 15 * (((count - 1) Mod XX) * ViewXpTK * 1.05 + 10)
                    ' Mod Pcount restarts the rows on each page. Example: XX=3, Pcount=6, tile 8
                    ' gives (7 Mod 6)/3, row 0, and 7 Mod 3, column 1.
                    Picture1(count).Top = 1 / 15 * ((Int(((count - 1) Mod Pcount) / XX) * ViewYpTK * 1.05) + (780 / GSngSysFntHRatio))
                    Picture1(count).Visible = True
                    Call Picture1_Paint(Picture1(count))
                Else
                    Picture1(count).Visible = False
                End If
            Next count
        End If

        Call PicHelp_Paint()
        On Error Resume Next
        Call sfrmEnableALLnMe(Me, True)
        If gintDAME = 2 Then
            gintDAME = 0
        End If
        Exit Sub
Frm_Paint_Error1:
        ' Error 340, a missing array element, skips that tile; control then falls to the handler
        ' below, which also resumes.
        If Err.Number = 340 Then
            Resume Next
        End If
Frm_Paint_Error:
        Resume Next
    End Sub

    Private Sub frmTeachKA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim count As Integer
        ' Frame1 is resized only when the form is wider than 3200 (1/15 pixel).
        If (15 * Me.Width) > 3200 Then
            Frame1.Width = Me.Width - 4 * 47
        End If
        If sFin = False Then Exit Sub

        ' Repeats Paint's grid and paging maths but keeps the current fonSZ and cell metrics.
        XX = Int(((15 * Me.Width) - 60 / GSngSysFntHRatio) / (ViewXpTK * 1.05))
        yy = Int(((15 * Me.Height) - 1120 / GSngSysFntHRatio) / (ViewYpTK * 1.05))
        If XX = 0 Then
            Me.Width = 1 / 15 * (ViewXpTK * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 1 / 15 * (ViewYpTK * 1.05 + 1120)
            yy = 1
        End If
        Pcount = XX * yy
        If Pcount > 1 Then
            CurPoint = (Int((CurPoint - 1) / Pcount) * Pcount) + 1
        End If
        If CurPoint > gintTeach Then
            CurPoint = 1
        End If
        If gintTeach > 0 Then
            For count = 1 To gintTeach
                If count >= CurPoint And count < CurPoint + Pcount Then
                    Picture1(count).Width = 1 / 15 * ViewXpTK
                    Picture1(count).Height = 1 / 15 * ViewYpTK
                    Picture1(count).Left = 1 / 15 * (((count - 1) Mod XX) * ViewXpTK * 1.05 + 10)
                    Picture1(count).Top = 1 / 15 * ((Int(((count - 1) Mod Pcount) / XX) * ViewYpTK * 1.05) + (780 / GSngSysFntHRatio))
                    Picture1(count).Visible = True
                    ' Only tiles that have never been drawn are painted here, so resizing does not
                    ' redraw every visible tile.
                    If Picture1(count).Image Is Nothing Then
                        Call Picture1_Paint(Picture1(count))
                    End If
                Else
                    Picture1(count).Visible = False
                End If
            Next count
        End If

        Call PicHelp_Paint()
    End Sub
    Private Sub frmTeachKA_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim bbb
        On Error Resume Next
        ' Restoring the normal window state makes the saved Width and Height the restored size
        ' rather than the minimized one.
        WindowState = FormWindowState.Normal
        gTeachAFLG = 0
        On Error Resume Next
        ' Closes every open frmTeachS window together with this form.
        For Each bbb In mdi2020.Instance.MdiChildren
            If "frmTeachS" = bbb.Name Then
                bbb.Close()
            End If
        Next

        ' Stored in 1/15 pixel, and Load divides by 15 again. SaveSetting writes the values to the
        ' registry under belneDexT\SIZE.
        ViewXFTK = 15 * Me.Width
        ViewYFTK = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewXpTK", CStr(ViewXpTK))
        SaveSetting("belneDexT", "SIZE", "ViewYpTK", CStr(ViewYpTK))
        SaveSetting("belneDexT", "SIZE", "ViewXFTK", CStr(ViewXFTK))
        SaveSetting("belneDexT", "SIZE", "ViewYFTK", CStr(ViewYFTK))
        ' Zeroing XX makes any later frmTeachKA_Paint call return without touching the tiles.
        XX = 0
    End Sub
    Private Sub PicHelp_Paint()
        Dim xx As Single
        Dim yy As Single
        Dim hh As Single
        PicHelp.Width = Frame1.Width - 110
        Call ClsP(PicHelp)
        Dim g As Graphics = Graphics.FromImage(PicHelp.BackgroundImage)
        ' hh is measured from the font the legend had before it is set to 9 points.
        hh = PicHelp.Font.SizeInPoints * 1.333F / GSngSysFntHRatio
        PicHelp.Font = New Font(PicHelp.Font.FontFamily, 9)
        xx = 2 + 2 / 3
        yy = 1
        Call PSTRMaker(xx, yy, PicHelp.Font, PicHelp.ForeColor, g, "上段＝午前　下段＝午後")
        xx = (6 + 2 / 3) / GSngSysFntHRatio
        yy = PicHelp.Font.SizeInPoints * 1.5F / GSngSysFntHRatio
        Call PSTRMaker(xx, yy, PicHelp.Font, PicHelp.ForeColor, g, "　　=空き 　　=授業あり 　　=確定あり　　　　　　=一部禁制 　　=全禁制")
        xx = (6 + 2 / 3) / GSngSysFntHRatio
        yy = PicHelp.Font.SizeInPoints * 2.9F / GSngSysFntHRatio
        Call PSTRMaker(xx, yy, PicHelp.Font, PicHelp.ForeColor, g, "☆ 先生名クリックで詳細表示、午前・午後クリックで禁制の設定／解除")
        ' Draws a swatch before each legend label. The ClsO indexes 1, 2, 6, 41, 42, 46 and 4 are
        ' the same codes Picture1_Paint picks for its cells, so the legend matches the tiles.
        Call PRcaMaker(ClsO(1), g, (9 + 1 / 3) / GSngSysFntHRatio, hh * 1.1, hh, hh)
        Call PRcaMaker(ClsO(2), g, (8 + 2 / 3) / GSngSysFntHRatio + hh * 4, hh * 1.1, hh, hh)
        Call PRcaMaker(ClsO(6), g, (5 + 1 / 3) / GSngSysFntHRatio + hh * 10, hh * 1.1, hh, hh)
        Call PRcaMaker(ClsO(41), g, (3 + 1 / 3) / GSngSysFntHRatio + hh * 16, hh * 1.1, hh, hh)
        Call PRcaMaker(ClsO(42), g, (4 + 1 / 3) / GSngSysFntHRatio + hh * 17, hh * 1.1, hh, hh)
        Call PRcaMaker(ClsO(46), g, 5.866666666666666 / GSngSysFntHRatio + hh * 18, hh * 1.1, hh, hh)
        Call PRcaMaker(ClsO(4), g, (11 + 1 / 3) / GSngSysFntHRatio + hh * 24, hh * 1.1, hh, hh)
        g.Dispose()
    End Sub

    Public Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' Static flag that blocks a second double-click while a detail window is being found or
        ' opened.
        Static dblBusy As Boolean
        Dim Index As Integer = eventSender.Tag
        Dim bbb
        Dim Curs As frmTeachS
        On Error GoTo ErrorHandlerF

        If dblBusy Then Exit Sub
        dblBusy = True

        ' gintTNO is set to the clicked teacher before any frmTeachS is shown or created.
        gintTNO = Index
        WindowState = FormWindowState.Normal
        On Error Resume Next
        ' An existing frmTeachS whose LblTeach shows this teacher's index is brought forward
        ' instead of opening a second one.
        For Each bbb In mdi2020.Instance.MdiChildren
            If "frmTeachS" = bbb.Name Then
                If Val(bbb.LblTeach.Text) = Index Then
                    bbb.Show()
                    bbb.WindowState = 0
                    bbb.BringToFront()
                    dblBusy = False
                    Exit Sub
                End If
            End If
        Next
        Curs = New frmTeachS
        Curs.Show()
        Curs.BringToFront()
        dblBusy = False
        Exit Sub
' An error routes to the resource warning; dblBusy stays True on that path.
ErrorHandlerF:
        Resume LBL1
LBL1:
        MsgBox("メモリまたはディスク容量が不足してきました", MsgBoxStyle.OkOnly, "システムリソース不足")
    End Sub
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' Dividing MouseButtons by &H100000 maps Left to 1 and Right to 2.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim Index As Integer = eventSender.Tag
        Dim yoku As Integer
        Dim jig As Integer
        Dim tt As Integer

        ' A right click hands the tile index and current page to popupDEF1 before showing the
        ' teacher popup menu at the click point.
        If Button = 2 Then
            popupDEF1.popTINDEX = Index
            popupDEF1.gcurPoint = CurPoint
            mdi2020.Instance.popupTeach.Show(eventSender, CInt(X), CInt(Y))
        ElseIf Button = 1 And fonSZ > 0 Then
            yoku = 0
            ' Hit-tests the day grid: from 0 to gintDay columns across, and from the name line to
            ' the bottom of the second row down. These are the same bounds Picture1_Paint uses for
            ' its cells.
            If X >= 0 And X <= pXX * gintDay + 0 And _
               Y >= 0 + fonSZW And Y <= pYY + pY + fonSZW Then
                ' Counters and sItteT(Index) run before the change is made.
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                Call sItteT(Index)
                ' Day column from the click position. Example: pXX ≈ 7.78 and X = 20 gives
                ' Int(2.57) + 1 = 3.
                jig = CInt((Int((X - 0) / pXX) + 1))
                ' The lower row covers hours after gintHiruyasumi and the upper row covers hours
                ' up to it. With gintHiruyasumi = 0 both rows cover every hour.
                If Y >= pYY + fonSZW Then
                    tt = gintHiruyasumi + 1
                    Call sKinseiCHG(tt, gintHour, Index, jig)
                Else
                    If gintHiruyasumi > 0 Then
                        tt = 1
                        Call sKinseiCHG(tt, gintHiruyasumi, Index, jig)
                    Else
                        tt = 1
                        Call sKinseiCHG(tt, gintHour, Index, jig)
                    End If
                End If
                ' Every form is repainted so the toggled marks show everywhere.
                Call sfrmPaintALL()
            Else
                ' A left click outside the day grid, for example on the name, opens the detail
                ' window like a double-click.
                Picture1_DoubleClick(Picture1(Index), eventArgs)
            End If
        End If
    End Sub

    Public Sub Picture1_Paint(ByVal eventSender As System.Object)
        ' Static guard that stops a nested paint of any tile while one is drawing.
        Static pSem As Boolean
        Dim ohiru As Integer
        Dim ogogo As Integer
        Dim shiru As Integer
        Dim sgogo As Integer

        Dim okara As Integer
        Dim ofix As Integer
        Dim skara As Integer
        Dim sfix As Integer
        Dim Index As Integer = eventSender.Tag
        Dim x As Single
        Dim y As Single
        Dim tp As Integer
        Dim ty As Integer
        Dim tt As Integer
        If Index > gintTeach Then
            Exit Sub
        End If
        On Error Resume Next
        If Not Picture1(Index).Visible Or fonSZ = 0 Then
            Exit Sub
        End If
        If pSem Then
            Exit Sub
        End If
        pSem = True
        Call ClsP(Picture1(Index))

        Dim g As Graphics = Graphics.FromImage(Picture1(Index).Image)
        If gintTColorFlg > 0 Then
            Picture1(Index).ForeColor = ColorTranslator.FromOle(Teach(Index).lngColor)
        Else
            Picture1(Index).ForeColor = ColorTranslator.FromOle(RGB(0, 0, 0))
        End If
        ' The name is drawn at a font derived from fonSZ; the day cells start at fonSZW, one unit
        ' lower.
        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ / 1.333F)
        Call PSTRMaker(1, 0, Picture1(Index).Font, Picture1(Index).ForeColor, g, VB.Trim(Teach(Index).strName))
        For tp = 1 To gintDay
            x = pXX * (tp - 1) + pXX * 0.1
            ohiru = 0
            ogogo = 0
            shiru = 0
            sgogo = 0
            okara = 0
            ofix = 0
            skara = 0
            sfix = 0
            ' Hours up to gintHiruyasumi count toward the upper row and later hours toward the
            ' lower row. In iNM, 90 or 91 sets the o-flags, 0 and 99 are ignored, and any other
            ' value sets the s-flags. The intHOPT(1) codes set okara/ofix, and the 20s and 40s
            ' also set skara/sfix.
            For ty = 1 To gintHour
                tt = Teach(Index).iOPT.iNM(tp, ty)

                Select Case tt
                    Case Is = 0
                    Case Is = 90, 91
                        If gintHiruyasumi < ty Then ogogo = 1 Else ohiru = 1
                    Case Is = 99
                    Case Else
                        If gintHiruyasumi < ty Then sgogo = 1 Else shiru = 1
                End Select

                Select Case InTeach2020(Index).DDHH(tp)(ty).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10, 11, 12, 13, 30, 31, 32, 33
                        If gintHiruyasumi < ty Then ofix = 1 Else okara = 1
                    Case 20, 21, 22, 23, 40, 41, 42, 43
                        If gintHiruyasumi < ty Then
                            ofix = 1
                            sfix = 1
                        Else
                            okara = 1
                            skara = 1
                        End If
                End Select
            Next ty
            y = (1 + fonSZW)
            tt = 1
            ' Picks the upper cell's ClsO index: 0 with no flags, 1 for s only, 4 for 90/91 only,
            ' 41 for both. 1 then becomes 6 if skara is set, otherwise 2 if okara is set, and 41
            ' becomes 46 or 42 the same way. Example: s only with skara gives 6.
            If ohiru = 0 And shiru = 0 Then
                tt = 0
            End If
            If ohiru = 0 And shiru = 1 Then
                tt = 1
            End If
            If ohiru = 1 And shiru = 0 Then
                tt = 4
            End If
            If ohiru = 1 And shiru = 1 Then
                tt = 41
            End If
            If tt = 1 And skara = 1 Then
                tt = 6
            End If
            If tt = 1 And okara = 1 Then
                tt = 2
            End If
            If tt = 41 And skara = 1 Then
                tt = 46
            End If
            If tt = 41 And okara = 1 Then
                tt = 42
            End If
            Call PRcaMaker(ClsO(tt), g, x, y, pX, pY)
            ' The lower cell starts one row pitch below the upper one and follows the same rules
            ' using the fix flags.
            y = pYY + fonSZW + 1
            tt = 1
            If ogogo = 0 And sgogo = 0 Then
                tt = 0
            End If
            If ogogo = 0 And sgogo = 1 Then
                tt = 1
            End If
            If ogogo = 1 And sgogo = 0 Then
                tt = 4
            End If
            If ogogo = 1 And sgogo = 1 Then
                tt = 41
            End If
            If tt = 1 And sfix = 1 Then
                tt = 6
            End If
            If tt = 1 And ofix = 1 Then
                tt = 2
            End If
            If tt = 41 And sfix = 1 Then
                tt = 46
            End If
            If tt = 41 And ofix = 1 Then
                tt = 42
            End If
            Call PRcaMaker(ClsO(tt), g, x, y, pX, pY)
        Next
        g.Dispose()
        pSem = False

    End Sub


    Private Sub frmTeachKA_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Forces one Resize pass after the form is first shown, now that sFin is set and the real
        ' size is known.
        OnResize(New System.EventArgs)
    End Sub

    Private Sub frmTeachKA_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every tile, including the hidden element 0, when the form closes.
        Array.ForEach(Picture1, Sub(pbox As PictureBox) pbox.Dispose())
    End Sub
End Class

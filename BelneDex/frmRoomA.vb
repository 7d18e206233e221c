' Shows every registered room as a tile in a paged grid of picture boxes, with XX columns by yy
' rows (Pcount tiles) visible starting at room CurPoint. frmRoomA_Paint derives the grid, font
' size and cell metrics from the tile size ViewXpR/ViewYpR and the form size, then positions the
' tiles on the current page and calls Picture1_Paint for each. Picture1_Paint draws either a
' day-by-hour cell grid or a text summary, depending on MojFLGR. The checkboxes and the page, zoom
' and add buttons change shared globals and then repaint. sFin stays False until the form is first
' shown, so checkbox and resize events raised during Load do not paint.
Option Strict Off
Option Explicit On
Partial Public Class frmRoomA
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Number of tile columns that fit across the form; zero means the grid has not been laid out
	''' yet, and frmRoomA_Paint then returns at once.
	''' </summary>
	Dim XX As Integer
	''' <summary>
	''' Tiles per page, XX times yy; paging and the position of each tile are computed modulo this
	''' value.
	''' </summary>
	Dim Pcount As Integer
	
	Dim yy As Integer
	
	''' <summary>
	''' One-based number of the first room on the current page; frmRoomA_Paint snaps it to a page
	''' start (a multiple of Pcount plus one).
	''' </summary>
	Dim CurPoint As Integer
	Dim modeFLG As Integer
	Dim updateFLG As Integer
	Dim popupMODE As Integer
	
	''' <summary>
	''' Base font size for tile text, recomputed from the tile size on every repaint; fonSZW is
	''' fonSZ times 1.333 and is used as the height of the title strip above the cell grid.
	''' </summary>
	Dim fonSZ As Single
	Dim fonSZW As Single
	''' <summary>
	''' pX/pY are the drawn width and height of one cell, and pXX/pYY are the step between cells; pX
	''' is 0.8 of pXX, which leaves a gap between cells.
	''' </summary>
	Dim pX As Single
	Dim pY As Single
	Dim pXX As Single
	Dim pYY As Single
    Dim busy As Integer
    ''' <summary>
    ''' Stays False through Load so that setting the checkbox states and the initial resizes do not
    ''' trigger painting; frmRoomA_Shown sets it after the first paint.
    ''' </summary>
    Dim sFin As Boolean = False
	
	''' <summary>
	''' Tile controls indexed by room number; the layout and paint loops use indices 1 to gintRoom,
	''' and each tile's Tag carries its room number.
	''' </summary>
	Public Picture1() As System.Windows.Forms.PictureBox

    Private Shared _instance As frmRoomA

    ''' <summary>
    ''' Creates the form on first use, and again after the previous instance was disposed, so
    ''' callers always get a usable form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmRoomA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmRoomA
            Return _instance
        End Get
    End Property
	
	''' <summary>
	''' When checked, tiles show the text summary instead of the cell grid; CheckR is disabled then
	''' because lesson abbreviations are drawn only in grid mode.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
        If sFin = False Then Exit Sub
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            MojFLGR = 1
            Me.CheckR.Enabled = False
        Else
            MojFLGR = 0
            Me.CheckR.Enabled = True
        End If
        sfrmPaintALL()
    End Sub
	
	''' <summary>
	''' Turning room colours on when no room has a colour yet offers to assign colours automatically
	''' before repainting.
	''' </summary>
	Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
        If sFin = False Then Exit Sub
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            gintRColorFlg = 1
			If gintRoom <= 0 Then GoTo PAINTALL
			Dim COLFLG As Integer = 0
			For I As Integer = 1 To gintRoom
				If Room(I).lngColor <> 0 Then
					COLFLG = 1
					Exit For
				End If
			Next 
			If COLFLG = 0 Then
                ' Two passes. The first clears every colour and gives a room the glngNENColor
                ' entry whose gstrNEN (1 to 19) matches strZoku1. The second gives each room still
                ' uncoloured the next glngColorTBL entry whenever the first character of its name
                ' changes, wrapping after 32. Example: uncoloured rooms "A1", "A2", "B1" get
                ' entries 1, 1, 2.
                If MsgBox("教室のカラーを自動設定しますか", MsgBoxStyle.YesNo + MsgBoxStyle.OkOnly, "カラーの使用") = MsgBoxResult.Yes Then
					For I As Integer = 1 To gintRoom
						Room(I).lngColor = 0
						If Trim(Room(I).strZoku1) = "" Then GoTo NXTI
						For J As Integer = 1 To 19
							If Trim(Room(I).strZoku1) = gstrNEN(J) Then
								Room(I).lngColor = glngNENColor(J)
								Exit For
							End If
						Next 
NXTI: 
					Next 
					' CHARBAK starts empty, so the first uncoloured room always advances CC from 0
					' to 1.
					Dim CHARBAK As String = ""
					Dim CC As Integer = 0
					For I As Integer = 1 To gintRoom
						If Room(I).lngColor <> 0 Then GoTo NXTI2
						If Microsoft.VisualBasic.Left(Room(I).strName, 1) <> CHARBAK Then
							CHARBAK = Microsoft.VisualBasic.Left(Room(I).strName, 1)
							CC = CC + 1
							If CC > 32 Then CC = 1
						End If
						Room(I).lngColor = glngColorTBL(CC)
NXTI2: 
					Next 
				End If
			End If
        Else
            gintRColorFlg = 0
        End If
PAINTALL: 
		Call sfrmPaintALL()
        System.Windows.Forms.Application.DoEvents()
    End Sub
	
	''' <summary>
	''' Toggles whether lesson abbreviations are drawn in the cells, and persists the choice to the
	''' registry settings.
	''' </summary>
	Private Sub CheckR_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckR.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckR.CheckState = System.Windows.Forms.CheckState.Checked Then
            RyakFLGR = 1
        Else
            RyakFLGR = 0
        End If
        SaveSetting("belneDexT", "SIZE", "RyakFLGR", CStr(RyakFLGR))
        Call sfrmPaintALL()
    End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        Me.Close()
	End Sub
	
    ''' <summary>
    ''' Appends a room. sItteR is called with the new index before gintRoom is incremented, and
    ''' ReDim Preserve grows the arrays while keeping existing rooms. If the new room falls past the
    ''' current page, CurPoint jumps to its page. Example: Pcount 6, CurPoint 1, gintRoom now 13:
    ''' 13+1-6 = 8 &gt; 1, so CurPoint = Int(12/6)*6+1 = 13.
    ''' </summary>
    Public Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        TesuCNT += 1
        ItteCount += 1
        sItteR(gintRoom + 1)
        gintRoom += 1
        ReDim Preserve Room(gintRoom)
        ReDim Preserve InRoom2020(gintRoom)
        ReDim Preserve InRoom2020(gintRoom)
        ' Errors from here to the end of the handler are ignored, so the room is still counted
        ' even if an initialisation step fails.
        On Error Resume Next
        Room(gintRoom) = New Define.tblClass(gintKihon)
        Room(gintRoom).intNum = gintRoom
        Room(gintRoom).strsCHOOL = gstrGakkoFLG
        Room(gintRoom).intLEN = 1
        InRoom2020(gintRoom) = New TblIN2020(True)
        If gintRoom + 1 - Pcount > CurPoint Then
            CurPoint = Int((gintRoom - 1) / Pcount) * Pcount + 1
        End If
        frmRoomA_Paint(Me)
    End Sub
	
	''' <summary>
	''' Shared by four buttons, which Load wires up; the button's Tag selects the action: 0 next
	''' page, 1 previous page, 2 zoom in, 3 zoom out.
	''' </summary>
	Public Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.tag
		On Error Resume Next
		
		Select Case Index
			Case 0
				' Moves forward only when at least one room exists at the new page start.
				If CurPoint + Pcount <= gintRoom Then 
                    CurPoint = CurPoint + Pcount

                    frmRoomA_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()
                End If
			Case 1
				If CurPoint > 1 Then 
                    ' Steps back a page, clamped to room 1.
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then CurPoint = 1

                    frmRoomA_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Case 3
                ' Zooming out lowers fonSZ by 1, never below 2, and rebuilds the tile size with an
                ' extra row for the title. Example: gintDay 5, gintHour 6, fonSZ 4 to 3 gives
                ' ViewXpR 300 and ViewYpR 360+60 = 420.
                If fonSZ > 2 Then
                    fonSZ = fonSZ - 1
                    ViewXpR = gintDay * 20 * fonSZ
                    ViewYpR = gintHour * 20 * fonSZ + 20 * fonSZ

                    frmRoomA_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Case 2
                ' Zooms in by 2 while the current tile width plus one step stays under 15 times
                ' the MDI parent's width.
                If ViewXpR + (gintDay * 20) < 15 * mdi2020.Instance.Width Then
                    fonSZ = fonSZ + 2

                    ViewXpR = gintDay * 20 * fonSZ
                    ViewYpR = gintHour * 20 * fonSZ + 20 * fonSZ

                    frmRoomA_Paint(Me)
                    System.Windows.Forms.Application.DoEvents()
                End If
		End Select
	End Sub
	
	''' <summary>
	''' After the sort dialog closes, rooms are renumbered and every window is repainted so the
	''' tiles follow the new order.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        frmRSort.Instance.ShowDialog(mdi2020.Instance)
        ReNumRoom()
        sfrmPaintALL()
    End Sub
	
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        frmMeisyoAdd.Instance.Meisyou.Text = "教室"
        frmMeisyoAdd.Instance.ShowDialog(mdi2020.Instance)
    End Sub
	
	''' <summary>
	''' The form is disabled while it is set up. Each handler is removed before it is added, so a
	''' repeated Load does not attach Command3_Click twice. The checkbox states are copied from the
	''' globals while sFin is still False, so their handlers exit without painting.
	''' </summary>
	Private Sub frmRoomA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Enabled = False
        gRoomAFLG = 1

        Dim ERFLG As Integer = 0
		
		
		modeFLG = 0
		updateFLG = 0
		popupMODE = 0
		
		CurPoint = 1
		RemoveHandler _Command3_0.Click, AddressOf Command3_Click
		AddHandler _Command3_0.Click, AddressOf Command3_Click
		RemoveHandler _Command3_1.Click, AddressOf Command3_Click
		AddHandler _Command3_1.Click, AddressOf Command3_Click
		RemoveHandler _Command3_2.Click, AddressOf Command3_Click
		AddHandler _Command3_2.Click, AddressOf Command3_Click
		RemoveHandler _Command3_3.Click, AddressOf Command3_Click
		AddHandler _Command3_3.Click, AddressOf Command3_Click
		
		Check1.CheckState = MojFLGR
		Check2.CheckState = gintRColorFlg
		CheckR.CheckState = RyakFLGR
		
		On Error GoTo LOADERR
        ' A zero saved frame size means none was stored, so the default size is used; otherwise
        ' the stored value is scaled by 15/225.
        If ViewXFR = 0 Then
            Me.Width = 386
            Me.Height = 271
        Else
            Me.Width = (15 / 225) * ViewXFR
            Me.Height = (15 / 225) * ViewYFR
        End If

        ' Default tile size is 130 per day across and 130 per hour down, plus one extra 130 row
        ' for the title.
        If ViewXpR = 0 Then
            ViewXpR = gintDay * 130
            ViewYpR = gintHour * 130 + 130
        End If

        ' Each tile takes 1.05 times its size, which leaves a 5% gap. Example: width 386 gives
        ' 5790; minus 60 (font ratio 1) gives 5730; with ViewXpR 650 that is 5730/682.5 = 8.39, so
        ' XX = 8. frmRoomA_Paint later recomputes yy with a larger margin of 1120.
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpR * 1.05))
        yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpR * 1.05))
        If XX = 0 Then XX = 1
        If yy = 0 Then yy = 1

        Pcount = XX * yy
        Call CntMake.PictureBoxARM(Picture1, gintRoom, False)

        Me.Enabled = True
		

        ' MESfrmRoomA is set only in the branch with rooms, so the first-use guide reappears on
        ' every open until at least one room exists.
        If MESfrmRoomA = 0 Then
            If gintRoom = 0 Then
                gstrGuideMES(1) = "教室（施設）の登録や編集を行います。[追加]や[ファイルから追加取込]ボタンで教室を登録します。" + vbCr + vbCr + "[追加]ボタンを一度クリックすると末尾に「新規」の名称の教室が登録されます。" + vbCr + vbCr + "これをダブルクリックして詳細ウインドウを開き名称の編集や詳細設定を行います。" + vbCr + vbCr + "名称の簡単設定を行うとまとめて初期入力が可能です"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
            Else
                gstrGuideMES(1) = "教室の編集や追加登録をおこないます。拡大や縮小のボタンで表示サイズを変更出来ます。" + vbCr + vbCr + "タイルのように表示されている教室をダブルクリックすると詳細設定のウインドウがひらきます。" + vbCr + vbCr + "名称や略称の編集や教室毎のオプションは詳細設定ウインドウで行います"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmRoomA = 1
            End If
        End If
        Exit Sub

' Error 7 is retried through Resume after pumping messages; after six retries ERFLG exceeds 5, and
' a message is shown and the form closes. Any other error is reported and execution continues at
' the next statement.
LOADERR: 
		Select Case Err.Number
			Case 7
				If ERFLG > 5 Then
					MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "memory error")
					Me.Close()
					Exit Sub
				Else
					ERFLG = ERFLG + 1
                    System.Windows.Forms.Application.DoEvents()
                    Resume
                End If
		End Select
		MsgBox("Load Error " & Err.Number, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Load Error")
		Resume Next
	End Sub
	
    ''' <summary>
    ''' Called on show, resize, paging, zoom and add. It recomputes the layout and redraws only the
    ''' tiles on the current page.
    ''' </summary>
    Public Sub frmRoomA_Paint(ByVal eventSender As System.Object)
        If XX = 0 Or Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Exit Sub
        End If
        Check2.CheckState = gintRColorFlg
        ' gintDAME is raised to 2 for the duration of the repaint and reset at the end only if it
        ' is still 2, so a value set elsewhere is preserved.
        If gintDAME = 0 Then gintDAME = 2
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpR * 1.05))
        yy = Int((15 * Me.Height - 1120 / GSngSysFntHRatio) / (ViewYpR * 1.05))
        ' If not even one tile fits, the form is enlarged to hold exactly one tile (plus the 1120
        ' margin vertically) and the count is forced to 1.
        If XX = 0 Then
            Me.Width = (15 / 225) * (ViewXpR * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = (15 / 225) * (ViewYpR * 1.05 + 1120)
            yy = 1
        End If
        Pcount = XX * yy
        ' Inverse of the zoom formulas, taking the smaller of the two axes. Example: ViewXpR 300,
        ' gintDay 5 gives 3; ViewYpR 420, gintHour 6 gives 3.5; fonSZ = 3.
        fonSZ = ViewXpR / 20 / gintDay
        If fonSZ > ViewYpR / 20 / gintHour Then fonSZ = ViewYpR / 20 / gintHour
        fonSZW = fonSZ * 1.333
        ' Cells split the tile width (minus 80) evenly over the days, and the height (minus the
        ' title strip and 80) over the hours; the drawn sizes are 80%, 78% and 86% of the step.
        pX = (15 / 225) * ((ViewXpR - 80) / gintDay) * 0.8
        pXX = (15 / 225) * ((ViewXpR - 80) / gintDay)
        pY = (15 / 225) * ((ViewYpR - fonSZW - 80) / gintHour) * 0.78
        pYY = (15 / 225) * ((ViewYpR - fonSZW - 80) / gintHour) * 0.86
        ' Snaps to the start of the page after a resize changes Pcount. Example: Pcount 6,
        ' CurPoint 9 gives 7. If rooms were deleted and the page is now past the end, it returns
        ' to the first page.
        If Pcount > 1 Then CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1
        If CurPoint > gintRoom Then CurPoint = 1

        Me.SuspendLayout()

        Me.Text = "教室(施設)：　" + CStr(gintRoom) + "教室"
        Dim I As Integer
        If gintRoom >= 0 Then
            ' The tile array is rebuilt only when its size no longer matches the room count.
            If Picture1.Length - 1 <> gintRoom Then
                CntMake.PrePictureBox(Me, Picture1, gintRoom)
            End If
        End If
        System.Windows.Forms.Application.DoEvents()
        If gintRoom > 0 Then
            For I = 1 To gintRoom
                ' Column is (I-1) Mod XX and row is Int(((I-1) Mod Pcount)/XX), measured from the
                ' page start. Example: XX 3, Pcount 6, I = 11 gives column 1, row 1.
                If I >= CurPoint And I < CurPoint + Pcount Then
                    Picture1(I).Width = (15 / 225) * ViewXpR
                    Picture1(I).Height = (15 / 225) * ViewYpR
                    Picture1(I).Left = (15 / 225) * (((I - 1) Mod XX) * (ViewXpR * 1.05) + 10)
                    Picture1(I).Top = (15 / 225) * (Int(((I - 1) Mod Pcount) / XX) * (ViewYpR * 1.05) + 52 * 15 / GSngSysFntHRatio)
                    Picture1(I).Visible = True
                    Picture1_Paint(Picture1(I))

                    ' Removing the handler before adding it keeps repeated repaints from stacking
                    ' duplicate DoubleClick and MouseUp handlers.
                    RemoveHandler Picture1(I).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(I).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(I).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(I).MouseUp, AddressOf Picture1_MouseUp
                Else
                    Picture1(I).Visible = False
                    ' Off-page tiles are hidden and taken out of the form's controls.
                    Me.Controls.Remove(Picture1(I))
                End If
            Next

        End If
        Me.Controls.AddRange(Picture1)
        Me.ResumeLayout(False)
        If gintDAME = 2 Then gintDAME = 0

        System.Windows.Forms.Application.DoEvents()
    End Sub
	
	''' <summary>
	''' Ignored until the form has been shown; after that, every size change re-lays out the grid.
	''' </summary>
	Private Sub frmRoomA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If sFin = False Then Exit Sub
        Call frmRoomA_Paint(Me)
        System.Windows.Forms.Application.DoEvents()
    End Sub
	
	''' <summary>
	''' Closes every open room-detail window and restores the normal window state, so Width and
	''' Height are the normal size. The frame and tile sizes are then saved and read back by the
	''' next Load.
	''' </summary>
	Private Sub frmRoomA_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        System.Windows.Forms.Application.DoEvents()
        On Error Resume Next
        Me.WindowState = FormWindowState.Normal
        On Error Resume Next
		Dim WF As Object
        For Each WF In mdi2020.Instance.MdiChildren
            If "frmRoomS" = WF.Name Then
                WF.Close()
                System.Windows.Forms.Application.DoEvents()
            End If
        Next

        System.Windows.Forms.Application.DoEvents()
		
        ViewXFR = 15 * Me.Width
        ViewYFR = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewXpR", CStr(ViewXpR))
        SaveSetting("belneDexT", "SIZE", "ViewYpR", CStr(ViewYpR))
        SaveSetting("belneDexT", "SIZE", "ViewXFR", CStr(ViewXFR))
        SaveSetting("belneDexT", "SIZE", "ViewYFR", CStr(ViewYFR))
		
		gRoomAFLG = 0
        System.Windows.Forms.Application.DoEvents()
	End Sub

    ''' <summary>
    ''' The static po flag blocks re-entry while a detail window is being opened. An existing
    ''' frmRoomS whose lblRoom shows this room number is brought forward; otherwise a new one is
    ''' created after gintRNO is set to the room.
    ''' </summary>
    Public Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static po As Boolean
        Dim Index As Integer
        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Index = eventSender.Tag
        If po = True Then Exit Sub
        po = True
        gintRNO = Index
        Me.WindowState = FormWindowState.Normal
        For Each WF As Object In mdi2020.Instance.MdiChildren
            If "frmRoomS" = WF.Name Then
                If Val(WF.lblRoom.Text) = Index Then
                    WF.Show()
                    WF.WindowState = 0
                    WF.BringToFront()
                    po = False
                    Exit Sub
                End If
            End If
        Next
        Dim CW As frmRoomS = New frmRoomS
        CW.Show()
        CW.BringToFront()
        po = False
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Dividing the Button value by &amp;H100000 maps the right button to 2. A right-click records
    ''' the room and the current page start for the popup menu, then shows it at the click point.
    ''' </summary>
    Public Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        If Button = 2 Then '右クリック
            popupDEF1.popRINDEX = Index
            gintRNO = Index
            popupDEF1.gcurPoint = CurPoint
            mdi2020.Instance.popupRoom.Show(eventSender, X, Y)
        End If
    End Sub

    ''' <summary>
    ''' Draws into the tile's Image. It exits when the Tag is not numeric, the room number exceeds
    ''' gintRoom, the tile is hidden, or fonSZ is still 0.
    ''' </summary>
    Public Sub Picture1_Paint(ByVal eventSender As System.Object)
        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        If Index > gintRoom Then Exit Sub
        Dim I As Integer
        Dim J As Integer
        Dim XP As Single
        Dim YP As Single
        Dim sNum As Integer
        Dim RTN As Integer
        Dim AT As Integer
        Dim sLine As Single = 2
		
        On Error Resume Next
        If Picture1(Index).Visible = False Or fonSZ = 0 Then Exit Sub
        Call ClsP(Picture1(Index))
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1(Index).Image)
        g.TextRenderingHint() = System.Drawing.Text.TextRenderingHint.AntiAlias

        If gintRColorFlg > 0 Then
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(Index).lngColor)
        Else
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        End If
        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)
        Dim ii As Single = 0
        Dim y0 As Single = 0
        ' A name of four or more characters that would be wider than the tile at fonSZ gets a font
        ' small enough for four characters to fit; the size is restored afterwards.
        If Trim(Room(Index).strName).Length >= 4 AndAlso 4 * fonSZ * 1.333 > Picture1(Index).ClientRectangle.Width Then
            Picture1(Index).Font = CFontSize(Picture1(Index).Font, Picture1(Index).ClientRectangle.Width / 4 / 1.333)
        End If
        Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, Trim(Room(Index).strName))
        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)

        If MojFLGR = 0 Then
            For I = 1 To gintDay
                XP = pXX * (I - 1) + pXX * 0.1
                For J = 1 To gintHour
                    YP = pYY * (J - 1) + fonSZW
                    sNum = Room(Index).iOPT.iNM(I, J)
                    Select Case InRoom2020(Index).DDHH(I)(J).intHOPT(1)
                        Case 0, 1, 2, 3
                        Case 4, 5, 6, 7, 8, 9
                        Case 10
                            sNum = 2
                        Case 11, 12, 13
                            sNum = 58
                        Case 20
                            sNum = 6
                        Case 21, 22, 23
                            sNum = 62
                        Case 30
                            sNum = 3
                        Case 31, 32, 33
                            sNum = 59
                        Case 40
                            sNum = 4
                        Case 41, 42, 43
                            sNum = 60
                        Case 90, 91
                            sNum = 41
                        Case 99
                            sNum = 49
                        Case Else
                    End Select
                    Call PRcaMaker(ClsO(sNum), g, XP, YP, pX, pY)
                    ' A red outline marks slots covered by the global mask, which is active only
                    ' when iNM(0,0) is non-zero.
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(I, J) > 0 Then
                        Call POLNMaker(g, XP, YP, XP + pX, YP + pY, RGB(255, 0, 0), sLine)
                    End If
                    ' A teacher-mask hit draws the full outline, while class- and lesson-mask hits
                    ' both draw the same horizontal line through the middle of the cell.
                    If fTeachMASKCheck(InRoom2020(Index).DDHH(I)(J).intNum(1), InRoom2020(Index).DDHH(I)(J).intHOPT(1), InRoom2020(Index).DDHH(I)(J).intKnum(1)) <> 0 Then
                        Call POLNMaker(g, XP, YP, XP + pX - 1, YP + pY, RGB(255, 0, 0), sLine)
                    End If
                    If fClassMASKCheck(InRoom2020(Index).DDHH(I)(J).intNum(1), InRoom2020(Index).DDHH(I)(J).intHOPT(1), InRoom2020(Index).DDHH(I)(J).intKnum(1)) <> 0 Then
                        Call POLNMaker(g, XP, YP + pY / 2, XP + pX - 1, YP + pY / 2, RGB(255, 0, 0), sLine)
                    End If
                    If fLessonMASKCheck(InRoom2020(Index).DDHH(I)(J).intNum(1), InRoom2020(Index).DDHH(I)(J).intHOPT(1), InRoom2020(Index).DDHH(I)(J).intKnum(1)) <> 0 Then
                        Call POLNMaker(g, XP, YP + pY / 2, XP + pX - 1, YP + pY / 2, RGB(255, 0, 0), sLine)
                    End If
                    ' When abbreviations are on and a lesson is found for the slot, the first
                    ' character of its strName2 is drawn at the cell's top-left, in the lesson
                    ' colour if lesson colours are enabled.
                    If RyakFLGR = 1 Then
                        RTN = intLLgetin(InRoom2020(Index).DDHH(I)(J).intNum(1), InRoom2020(Index).DDHH(I)(J).intHOPT(1), _
                                         InRoom2020(Index).DDHH(I)(J).intJnum(1), InRoom2020(Index).DDHH(I)(J).intKnum(1), 2, _
                                          Index)
                        If RTN Then
                            If gintLColorFlg > 0 Then
                                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(RTN).lngColor)
                            Else
                                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            End If
                            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.8)
                            ii = XP - pXX * 0.12
                            y0 = (YP - pYY * 0.01)
                            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, Microsoft.VisualBasic.Left(Trim(Lesson(RTN).strName2), 1))
                        End If
                    End If
                Next
            Next
        Else
            ' Summary mode stacks the two names, capacity, attribute and lesson hours at fixed
            ' multiples of fonSZ down the tile.
            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.7)
            ii = 1
            y0 = fonSZ * 1.333
            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, Trim(Room(Index).strName1))
            y0 = fonSZ * 1.333
            ii = fonSZ * 3.333
            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, Trim(Room(Index).strName2))
            ii = 0
            y0 = fonSZ * 2.333
            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, "同時収容数：" & Room(Index).intLEN)
            ii = 1
            y0 = fonSZ * 6.333
            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, Trim(Room(Index).strZoku2))
            
            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ / 2)
            ii = 1
            y0 = fonSZ * 7.666
            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, "授業時数：")
            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)
            ii = fonSZ * 3
            y0 = fonSZ * 7.166
            Dim T1 As Integer
            Dim T2 As Integer
            Dim T3 As Integer
            Dim T4 As Integer
            ' The hours figure T3 turns red when fRJcheck returns a positive value and blue when
            ' it returns a negative value.
            AT = fRJcheck(Index, T1, T2, T3, T4)
            If AT > 0 Then
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf AT < 0 Then 
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
            Call PSTRMaker(ii, y0, Picture1(Index).Font, Picture1(Index).ForeColor, g, T3 & " H")

            ' ForeColor is reset after the coloured hours text, so later drawing in this tile does
            ' not keep the warning colour.
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
        End If
        g.Dispose()

	End Sub

    ''' <summary>
    ''' sFin is set only after the first full paint, so events that arrive earlier never run
    ''' frmRoomA_Paint.
    ''' </summary>
    Private Sub frmRoomA_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        frmRoomA_Paint(Me)
        sFin = True
    End Sub
End Class

' Shows a paged grid of tiles, one for each entry 1..TenatblVCnt of TenatblV. Each tile is a
' PictureBox that draws a day-by-hour timetable for a class, room, teacher or lesson, overlaid
' with red marks and lines for the moves listed in TenaLV. Load restores sizes with GetSetting,
' works out how many tiles fit across (XX) and down (yy), and calls frmTeianV_Paint. Paint refits
' the form to the entry count, rebuilds the boxes for the current page, hands each one to the
' matching PictureN_Paint, and saves the sizes back. Sizes are kept at fifteen times pixel values
' and converted with 3/45.
Option Strict Off
Option Explicit On
Partial Public Class frmTeianV
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tiles per row. Load and Paint recompute it from the form width. FormClosing sets it to 0,
    ''' and Paint then returns at once.
    ''' </summary>
    Dim XX As Integer 'グラフ数横
    ''' <summary>
    ''' Tiles per page (XX * yy). Comm3Click moves CurPoint by this amount, and Paint uses it to
    ''' place each tile's row.
    ''' </summary>
    Dim Pcount As Integer
    ''' <summary>
    ''' Tile rows on a page. Paint may change it to fit TenatblVCnt and then resizes the form to
    ''' match.
    ''' </summary>
    Dim yy As Integer  'グラフ最大数（表示数指定分）
    ''' <summary>
    ''' 1-based index into TenatblV of the first tile on the current page. Load starts it at 1.
    ''' </summary>
    Dim CurPoint As Integer '現在のポインタ－
    Dim modeFLG, updateFLG As Integer '変更モードフラグ、再表示フラグ
    Dim popupMODE As Integer 'フォーカスフラグ
    ''' <summary>
    ''' fonSZ is the text size, set in Paint from the tile size; while it is 0, every tile painter
    ''' returns without drawing. fonSZW is 1.333 times fonSZ and is the vertical offset that puts
    ''' the timetable grid below the name line.
    ''' </summary>
    Dim fonSZ, fonSZW As Single '文字サイズ
    ''' <summary>
    ''' Drawn width and height of one timetable cell: 80% and 75% of the cell pitch held in pXX and
    ''' pYY.
    ''' </summary>
    Dim pX, pY As Single
    ''' <summary>
    ''' Horizontal and vertical pitch between timetable cells inside a tile, in pixels.
    ''' </summary>
    Dim pXX, pYY As Single '仮想画面座標
    Dim busy As Integer
    ''' <summary>
    ''' Load sets this to True only at its end, so Resize events raised while Load sets Width and
    ''' Height do not start a repaint.
    ''' </summary>
    Dim sFin As Boolean = False
    ''' <summary>
    ''' Class tiles, indexed by class number (crltNumV) and sized to gintClass. Paint disposes and
    ''' rebuilds them on each pass.
    ''' </summary>
    Public Picture1() As PictureBox
    Public Picture2() As PictureBox
    ''' <summary>
    ''' Teacher tiles. Paint fills this array for entries of kind 4, while kind 3 goes to Picture4.
    ''' </summary>
    Public Picture3() As PictureBox
    Public Picture4() As PictureBox
    ''' <summary>
    ''' Pen for the lines joining a move's source and destination. Paint disposes it and recreates
    ''' it with PenWid on every call.
    ''' </summary>
    Dim RedPen As Pen
    Dim PenWid As Single = 1
    ''' <summary>
    ''' Diameters of the move marks. cSize is used for the destination and hSize, half of it, for
    ''' the source.
    ''' </summary>
    Dim cSize, hSize As Single
    ''' <summary>
    ''' Form-level mark and line coordinates, shared by all four tile painters and overwritten on
    ''' each use.
    ''' </summary>
    Dim dX, sX, SY, dY As Single
	''' <summary>
	''' Single-instance accessor. It returns the stored form while that form is not disposed, and
	''' otherwise creates and stores a new one.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmTeianV
		Get
			If Not _instance Is Nothing Then
				If _instance.IsDisposed = False Then
					Return _instance
				End If
			End If
			' Reached on first use or after the previous form was disposed by closing. The new
			' instance replaces the stale reference.
			_instance = New frmTeianV
			Return _instance
		End Get
	End Property
	Private Shared _instance As frmTeianV
    ''' <summary>
    ''' Closing raises FormClosing, which saves the size settings.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The command index comes from the sender's Tag, not from the control's name, so a button's
    ''' Tag must hold the Comm3Click case it triggers.
    ''' </summary>
    Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command3_2.Click, _Command3_3.Click
        Dim Index As Integer = eventSender.Tag
        Comm3Click(Index)
    End Sub
    ''' <summary>
    ''' Paging, zoom and window-size commands. Every branch that changes something calls
    ''' frmTeianV_Paint, which recomputes the layout from the new values.
    ''' </summary>
    Sub Comm3Click(ByVal Index As Integer)
        With Me
            Select Case Index
                Case 0
                    ' Paging stops once the next page start would pass TenatblVCnt.
                    If CurPoint + Pcount <= TenatblVCnt Then
                        CurPoint = CurPoint + Pcount
                        Call frmTeianV_Paint(Me)
                    End If
                Case 1
                    ' Previous page. Stepping back from a start that is not a page boundary can go
                    ' below 1, e.g. CurPoint 3 with Pcount 4 gives -1, and the clamp makes it 1.
                    If CurPoint > 1 Then
                        CurPoint = CurPoint - Pcount
                        If CurPoint < 1 Then CurPoint = 1
                        Call frmTeianV_Paint(Me)
                    End If
                ' Smaller tiles: fonSZ goes down by one but not below 5. The tile size is rebuilt
                ' as 20 units per day per font step, with one extra row for the name. This matches
                ' the ratio Paint uses to derive fonSZ, so the step survives the repaint. E.g.
                ' gintDay 5 and fonSZ 8 give ViewXpT3V 800.
                Case 3
                    If fonSZ > 5 Then
                        fonSZ = fonSZ - 1
                        ViewXpT3V = gintDay * 20 * fonSZ
                        ViewYpT3V = gintHour * 20 * fonSZ + 20 * fonSZ
                        Call frmTeianV_Paint(Me)
                    End If
                Case 2
                    ' Larger tiles, allowed only while the current tile width plus one step
                    ' (gintDay * 20) stays under the parent window width in the same units.
                    If ViewXpT3V + gintDay * 20 < 15 * mdi2020.Instance.Width Then
                        fonSZ = fonSZ + 1
                        ViewXpT3V = gintDay * 20 * fonSZ
                        ViewYpT3V = gintHour * 20 * fonSZ + 20 * fonSZ
                        Call frmTeianV_Paint(Me)
                    End If
                Case 4
                    ' Narrows the form by 53 pixels while it stays wider than one tile with its 5%
                    ' gap plus an 800-unit margin.
                    If 15 * Me.Width > ViewXpT3V * 1.05 + 800 Then
                        Me.Width = Me.Width - 53
                        Call frmTeianV_Paint(Me)
                    End If
                Case 5
                    ' Widens the form by 53 pixels until it comes within 800 units of the parent
                    ' window's width.
                    If 15 * Me.Width < 15 * mdi2020.Instance.Width - 800 Then
                        Me.Width = Me.Width + 53
                        Call frmTeianV_Paint(Me)
                    End If
                Case 6
                    ' Height steps are 40 pixels scaled by GSngSysFntHRatio. The form may shrink
                    ' only while it stays taller than one tile plus a scaled 600-unit margin.
                    If 15 * Me.Height > ViewYpT3V * 1.05 + 600 / GSngSysFntHRatio Then
                        Me.Height = Me.Height - 40 / GSngSysFntHRatio
                        Call frmTeianV_Paint(Me)
                    End If
                Case 7
                    If 15 * Me.Height < 15 * mdi2020.Instance.Height - 600 / GSngSysFntHRatio Then
                        Me.Height = Me.Height + 40 / GSngSysFntHRatio
                        Call frmTeianV_Paint(Me)
                    End If
                Case Else
            End Select
        End With

        Exit Sub
    End Sub
    Private Sub frmTeianV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The arrays are created before the first Paint because Paint passes them to
        ' Array.ForEach, which needs a non-Nothing array.
        ReDim Picture1(gintClass)
        ReDim Picture2(gintRoom)
        ReDim Picture3(gintTeach)
        ReDim Picture4(gintLesson)
        ' From here on, errors in Load are skipped and execution continues with the next
        ' statement.
        On Error Resume Next
        ' The caption drawn into PictureBox1 says the display size follows the teacher tile
        ' display, and that small circles mark a move's source and large circles its destination.
        Call ClsP(PictureBox1)
        Dim FF As Graphics = Graphics.FromImage(PictureBox1.Image)
        FF.DrawString("表示サイズは先生のタイル表示に連動します" & vbCrLf & "小丸が異動元、大丸が移動先を示します", PictureBox1.Font, Brushes.Black, 0, 0)
        FF.Dispose()

        Dim i As Integer '表示ファイルNO
        i = 0 '初期化
        modeFLG = 0
        CurPoint = 1

        ' Settings under "belneDexT"/"SIZE", with the given defaults when a key is absent.
        ' ViewXpT3V is read from the key "ViewXpTV", the same key that Paint and FormClosing
        ' write.
        ViewXFT3V = GetSetting("belneDexT", "SIZE", "ViewXFT3V", (0))
        ViewXFT3 = GetSetting("belneDexT", "SIZE", "ViewXFT3", (ViewXFT))
        ViewXpT3V = GetSetting("belneDexT", "SIZE", "ViewXpTV", (gintDay * 200))
        ViewYpT3 = GetSetting("belneDexT", "SIZE", "ViewYpT3", (ViewYpT))
        ViewYFT3 = GetSetting("belneDexT", "SIZE", "ViewYFT3", (ViewYFT))
        ViewYpT3V = GetSetting("belneDexT", "SIZE", "ViewYpT3V", (ViewYpTV))
        ViewYFT3V = GetSetting("belneDexT", "SIZE", "ViewYFT3V", (ViewYFTV))

        ' A stored form size of 0 means none was saved, so a default scaled by GSngSysFntHRatio is
        ' used. Otherwise the stored value is divided by 15 to give pixels.
        If ViewXFT3 = 0 Then
            Me.Width = 640 / 1.5 / GSngSysFntHRatio
        Else
            Me.Width = 3 / 45 * ViewXFT3
        End If
        If ViewYFT3 = 0 Then
            Me.Height = 520 / 1.5 / GSngSysFntHRatio
        Else
            Me.Height = 3 / 45 * ViewYFT3
        End If
        Me.Top = 0
        Me.Left = 0
        ' A zero tile size falls back to 200 units per day across and 200 per hour down, plus 200
        ' for the name row.
        If ViewXpT3V = 0 OrElse ViewYpT3V = 0 Then
            ViewXpT3V = gintDay * 200
            ViewYpT3V = gintHour * 200 + 200
        Else

        End If
        ' Whole tiles that fit across after a 60-unit margin, each tile taking 105% of its width.
        ' E.g. a width of 800 px gives 12000 units, and with ViewXpT3V 1000 that is
        ' (12000-60)/1050 = 11.37, so XX is 11.
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpT3V * 1.05)) 'Picbox数横
        ' Rows down, the same way, after reserving 820 scaled units for the area above the tiles.
        yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpT3V * 1.05))
        ' If not even one tile fits, the form is widened to hold exactly one and the count is
        ' forced to 1. Rows are handled the same way below.
        If XX = 0 Then
            Me.Width = 3 / 45 * (ViewXpT3V * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 3 / 45 * (ViewYpT3V * 1.05 + 822 / GSngSysFntHRatio)
            yy = 1
        End If
        Pcount = XX * yy

        ' Only after this point does Resize repaint.
        sFin = True

        Call frmTeianV_Paint(Me)

    End Sub
    ''' <summary>
    ''' Called directly by Load, Resize and Comm3Click. It is not wired to the Paint event, and
    ''' eventSender is not read.
    ''' </summary>
    Public Sub frmTeianV_Paint(ByVal eventSender As System.Object)
        ' Re-entry guard. Setting Me.Width or Me.Height inside this method raises Resize, which
        ' would call back in here.
        Static tv As Boolean
        If RedPen IsNot Nothing Then RedPen.Dispose()
        RedPen = New Pen(Color.Red, PenWid)
        ' XX is 0 after FormClosing, and a minimized form has no usable size, so nothing is laid
        ' out in either case.
        If XX = 0 Or Me.WindowState = FormWindowState.Minimized Then Exit Sub

        If tv = True Then Exit Sub
        tv = True
        Err.Clear()
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpT3V * 1.05))   'Picbox数横
        yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpT3V * 1.05)) 'Picbox数横纵
        If Err.Number > 0 Then
            tv = False
            Me.Close()
            Exit Sub
        End If
        ' Layout is suspended while boxes are moved and sized, and resumed at the end.
        Me.SuspendLayout()
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpT3V * 1.05))   'Picbox数横
        ' This pass reserves 920 scaled units above the tiles, where Load reserves 820.
        yy = Int((15 * Me.Height - 920 / GSngSysFntHRatio) / (ViewYpT3V * 1.05)) 'Picbox数横纵
        If XX = 0 Then
            Me.Width = 3 / 45.0# * (ViewXpT3V * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 3 / 45.0# * (ViewYpT3V * 1.05 + 960 / GSngSysFntHRatio)
            yy = 1
        End If
        ' More entries than fit. yy is recomputed from the parent window's height with CInt, which
        ' rounds. If those rows still cannot hold every entry, the form is made that tall and
        ' paging covers the rest. Otherwise the rows are the rounded-up TenatblVCnt / XX, e.g. 10
        ' entries with XX 3 give 4 rows.
        If TenatblVCnt > XX * yy Then
            yy = CInt((15 * mdi2020.Instance.Height - 922 / GSngSysFntHRatio) / (ViewYpT3V * 1.05)) 'Picbox数横
            If yy < TenatblVCnt / XX Then
                Me.Height = 3 / 45 * (yy * ViewYpT3V * 1.05 + 1080 / GSngSysFntHRatio)
            Else
                If TenatblVCnt / XX = Int(TenatblVCnt / XX) Then
                    yy = Int(TenatblVCnt / XX)
                    Me.Height = 3 / 45 * (yy * ViewYpT3V * 1.05 + 1080 / GSngSysFntHRatio)
                Else
                    yy = Int(TenatblVCnt / XX) + 1
                    Me.Height = 3 / 45 * (yy * ViewYpT3V * 1.05 + 1080 / GSngSysFntHRatio)
                End If
            End If
        ElseIf TenatblVCnt < XX * yy Then
            If yy > 2 Then
                If TenatblVCnt / XX = Int(TenatblVCnt / XX) Then
                    yy = Int(TenatblVCnt / XX)
                    Me.Height = 3 / 45.0# * (yy * ViewYpT3V * 1.05 + 1080 / GSngSysFntHRatio)
                Else
                    yy = Int(TenatblVCnt / XX) + 1
                    Me.Height = 3 / 45.0# * (yy * ViewYpT3V * 1.05 + 1080 / GSngSysFntHRatio)
                End If
            End If
        End If

        Pcount = XX * yy
        ' Text size is the smaller of the per-day and per-hour ratios. E.g. ViewXpT3V 1000 with
        ' gintDay 5 gives 10, and ViewYpT3V 1400 with gintHour 6 gives 11.67, so fonSZ is 10.
        fonSZ = ViewXpT3V / 20 / gintDay
        If fonSZ > ViewYpT3V / 20 / gintHour Then fonSZ = ViewYpT3V / 20 / gintHour
        fonSZW = fonSZ * 1.333!
        ' Cell geometry in pixels. After a 40-unit inset, the pitch is the tile share per day, and
        ' per hour below the name line; drawn cells are 80% of the width pitch and 75% of the
        ' height pitch. E.g. 1000 and 5 days give pXX 12.8 and pX 10.24.
        pX = CSng(((ViewXpT3V - 40) / 15 / gintDay) * 0.8!)
        pXX = CSng((ViewXpT3V - 40) / 15 / gintDay)
        pY = CSng((ViewYpT3V - fonSZW - 40) / 15 / gintHour * 0.75!)
        pYY = CSng((ViewYpT3V - fonSZW - 40) / 15 / gintHour * 0.9!)
        ' The mark diameter comes from the smaller pitch divided by 1.3. E.g. pXX 12.8 against pYY
        ' 13.47 gives cSize 9.85 and hSize 4.92.
        If pXX > pYY Then
            cSize = CSng(pYY / 1.3!)
            hSize = cSize / 2
        Else
            cSize = CSng(pXX / 1.3!)
            hSize = cSize / 2
        End If
        ' Floors keep marks visible on very small tiles.
        If hSize < 1 Then hSize = 1
        If cSize < 2 Then cSize = 2
        If Pcount > 1 Then
            ' Snaps CurPoint to the first slot of its page, so values of the form k*Pcount+1 stay
            ' as they are. After a resize changes Pcount, e.g. CurPoint 7 with Pcount 4,
            ' Int(6/4)*4+1 gives 5. With Pcount 1 it is left alone.
            CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1
        End If
        ' Wraps back to the first page when the page start lies beyond TenatblVCnt.
        If CurPoint > TenatblVCnt Then CurPoint = 1

        ' Each existing tile is disposed, which also removes it from the form, and then the arrays
        ' are recreated empty. As a result, each repaint builds every visible box anew.
        Array.ForEach(Of PictureBox)(Picture1, Sub(pic) If pic IsNot Nothing Then pic.Dispose())
        Array.ForEach(Of PictureBox)(Picture2, Sub(pic) If pic IsNot Nothing Then pic.Dispose())
        Array.ForEach(Of PictureBox)(Picture3, Sub(pic) If pic IsNot Nothing Then pic.Dispose())
        Array.ForEach(Of PictureBox)(Picture4, Sub(pic) If pic IsNot Nothing Then pic.Dispose())
        ReDim Picture1(gintClass)
        ReDim Picture2(gintRoom)
        ReDim Picture3(gintTeach)
        ReDim Picture4(gintLesson)

        Dim n1, j As Integer
        ' Each entry's crltNumV selects the box within its kind, and entries with 0 or less are
        ' skipped. Kind 1 goes to classes and 2 to rooms, 3 to Picture4 (lessons) and 4 to
        ' Picture3 (teachers). Other kinds are not shown.
        If TenatblVCnt > 0 Then
            For j = 1 To TenatblVCnt
                n1 = TenatblV(j).crltNumV
                If n1 > 0 Then
                    Select Case TenatblV(j).crltV
                        Case 1
                            ' Only entries on the current page get a box. If two entries of one
                            ' kind with the same number share a page, the second reuses the first
                            ' box and moves it to its own slot.
                            If j >= CurPoint AndAlso j < CurPoint + Pcount Then
                                If Picture1(n1) Is Nothing Then
                                    Picture1(n1) = New PictureBox
                                End If
                                Picture1(n1).BorderStyle = BorderStyle.Fixed3D
                                Picture1(n1).Tag = n1
                                Picture1(n1).Width = 3 / 45.0# * ViewXpT3V
                                Picture1(n1).Height = 3 / 45.0# * ViewYpT3V
                                ' Column is (j-1) Mod XX and row is ((j-1) Mod Pcount) \ XX, below
                                ' a scaled 480-unit top band. E.g. with XX 3, Pcount 6 and j 8,
                                ' the column is 1 and the row 0. This works because CurPoint-1 is
                                ' kept at a multiple of Pcount.
                                Picture1(n1).Left = 3 / 45.0# * (((j - 1) Mod XX) * ViewXpT3V * 1.05 + 10)
                                Picture1(n1).Top = 3 / 45.0# * (Int(((j - 1) Mod Pcount) / XX) * ViewYpT3V * 1.05 + 480 / GSngSysFntHRatio)
                                ' Visible is set before painting because each tile painter returns
                                ' without drawing when Visible is False.
                                Picture1(n1).Visible = True
                                Call Picture1_Paint(Picture1(n1))
                            End If
                        Case 2
                            If j >= CurPoint AndAlso j < CurPoint + Pcount Then
                                If Picture2(n1) Is Nothing Then
                                    Picture2(n1) = New PictureBox
                                End If
                                Picture2(n1).BorderStyle = BorderStyle.Fixed3D
                                Picture2(n1).Tag = n1
                                Picture2(n1).Width = 3 / 45.0# * ViewXpT3V
                                Picture2(n1).Height = 3 / 45.0# * ViewYpT3V
                                Picture2(n1).Left = 3 / 45.0# * (((j - 1) Mod XX) * ViewXpT3V * 1.05 + 10)
                                Picture2(n1).Top = 3 / 45.0# * (Int(((j - 1) Mod Pcount) / XX) * ViewYpT3V * 1.05 + 480 / GSngSysFntHRatio)
                                Picture2(n1).Visible = True
                                Call Picture2_Paint(Picture2(n1))
                            End If
                        Case 3
                            If j >= CurPoint AndAlso j < CurPoint + Pcount Then
                                If Picture4(n1) Is Nothing Then
                                    Picture4(n1) = New PictureBox
                                End If
                                Picture4(n1).BorderStyle = BorderStyle.Fixed3D
                                Picture4(n1).Tag = n1
                                Picture4(n1).Width = 3 / 45.0# * ViewXpT3V
                                Picture4(n1).Height = 3 / 45.0# * ViewYpT3V
                                Picture4(n1).Left = 3 / 45.0# * (((j - 1) Mod XX) * ViewXpT3V * 1.05 + 10)
                                Picture4(n1).Top = 3 / 45.0# * (Int(((j - 1) Mod Pcount) / XX) * ViewYpT3V * 1.05 + 480 / GSngSysFntHRatio)
                                Picture4(n1).Visible = True
                                Call Picture4_Paint(Picture4(n1))
                            End If
                        Case 4
                            If j >= CurPoint AndAlso j < CurPoint + Pcount Then
                                If Picture3(n1) Is Nothing Then
                                    Picture3(n1) = New PictureBox
                                End If
                                Picture3(n1).BorderStyle = BorderStyle.Fixed3D
                                Picture3(n1).Tag = n1
                                Picture3(n1).Width = 3 / 45.0# * ViewXpT3V
                                Picture3(n1).Height = 3 / 45.0# * ViewYpT3V
                                Picture3(n1).Left = 3 / 45.0# * (((j - 1) Mod XX) * ViewXpT3V * 1.05 + 10)
                                Picture3(n1).Top = 3 / 45.0# * (Int(((j - 1) Mod Pcount) / XX) * ViewYpT3V * 1.05 + 480 / GSngSysFntHRatio)
                                Picture3(n1).Visible = True
                                Call Picture3_Paint(Picture3(n1))
                            End If
                        Case Else

                    End Select
                End If
            Next
        End If

        ' Boxes are attached to the form only after they are drawn, and the Contains check stops a
        ' box from being added twice.
        Array.ForEach(Of PictureBox)(Picture1, Sub(pic) If pic IsNot Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        Array.ForEach(Of PictureBox)(Picture2, Sub(pic) If pic IsNot Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        Array.ForEach(Of PictureBox)(Picture3, Sub(pic) If pic IsNot Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))
        Array.ForEach(Of PictureBox)(Picture4, Sub(pic) If pic IsNot Nothing And Not Me.Contains(pic) Then Me.Controls.Add(pic))

        ' The current form and tile sizes are saved on every repaint, so they persist even if the
        ' program ends without FormClosing.
        ViewXFT3 = 15 * Me.Width
        ViewYFT3 = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewYpT3", (ViewYpT3))

        SaveSetting("belneDexT", "SIZE", "ViewXFT3", (ViewXFT3))
        SaveSetting("belneDexT", "SIZE", "ViewYFT3", (ViewYFT3))
        SaveSetting("belneDexT", "SIZE", "ViewXpTV", (ViewXpT3V))
        SaveSetting("belneDexT", "SIZE", "ViewYpT3V", (ViewYpT3V))
        SaveSetting("belneDexT", "SIZE", "ViewXFT3V", (ViewXFT3V))
        SaveSetting("belneDexT", "SIZE", "ViewYFT3V", (ViewYFT3V))

        ' The guard is released before layout resumes, so a later Resize can repaint again.
        tv = False
        Me.ResumeLayout(True)
        Me.Enabled = True
    End Sub
    Private Sub frmTeianV_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        ' Resize events that arrive before Load finishes are ignored.
        If sFin = False Then Exit Sub
        Call frmTeianV_Paint(Me)

    End Sub

    ''' <summary>
    ''' Errors while saving are skipped. Two global values are reset to 0 when the form closes, and
    ''' the sizes are saved as in Paint.
    ''' </summary>
    Private Sub frmTeianV_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        gTeachAFLG = 0 : TeBlue.sJJ = 0

        ViewXFT3 = 15 * Me.Width
        ViewYFT3 = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewYpT3", (ViewYpT3))

        SaveSetting("belneDexT", "SIZE", "ViewXFT3", (ViewXFT3))
        SaveSetting("belneDexT", "SIZE", "ViewYFT3", (ViewYFT3))

        SaveSetting("belneDexT", "SIZE", "ViewXpTV", (ViewXpT3V))
        SaveSetting("belneDexT", "SIZE", "ViewYpT3V", (ViewYpT3V))
        SaveSetting("belneDexT", "SIZE", "ViewXFT3V", (ViewXFT3V))
        SaveSetting("belneDexT", "SIZE", "ViewYFT3V", (ViewYFT3V))
        ' A zero XX makes any later frmTeianV_Paint call return immediately.
        XX = 0
    End Sub
    ''' <summary>
    ''' Draws one class tile. Tag holds the class index, and the steps are: the name in fonSZ, then
    ''' a gintDay x gintHour cell grid, then red marks for every move that involves this class.
    ''' </summary>
    Sub Picture1_Paint(ByVal eventSender As System.Object)
        Static tw As Boolean
        Dim i As Integer
        i = eventSender.Tag
        ' Indexes above gintClass are rejected before Class_Renamed and InClass2020 are read.
        If i > gintClass Then Exit Sub
        Dim D, HH, K7, k1 As Integer
        Dim kk As Integer
        Dim FF As System.Drawing.Graphics
        Dim K9 As Integer
        Dim PH, PE, K16 As Integer
        Dim sD, SYY, D2, HH2 As Integer

        Dim ob As Single = 1.0
        On Error Resume Next
        If eventSender.Visible = False Or fonSZ = 0 Then Exit Sub
        ' Static guard against drawing the same kind of tile re-entrantly. It is released after FF
        ' is disposed.
        If tw = True Then Exit Sub
        tw = True
        Call ClsP(eventSender)
        FF = Graphics.FromImage(eventSender.Image)

        ' With gintCColorFlg set, text uses the class's stored OLE colour; otherwise black.
        If gintCColorFlg > 0 Then
            '授業コマカラー出力
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(i).lngColor)
        Else
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
        End If
        eventSender.Font = CFontSize(eventSender.Font, fonSZ + 0)
        PSTRMaker(1, 0, eventSender.Font, eventSender.ForeColor, FF, Trim(Class_Renamed(i).strName))
        ' Each cell starts at pXX * (D-1) across and pYY * (HH-1) + fonSZW down, so the grid
        ' begins below the name line.
        For D = 1 To gintDay
            sX = pXX * (D - 1)
            For HH = 1 To gintHour
                SY = pYY * (HH - 1) + fonSZW
                kk = Class_Renamed(i).iOPT.iNM(D, HH)
                ' The cell's index starts as the class value in iNM and is replaced when
                ' intHOPT(1) has one of the listed codes. Codes 0 to 3 and any code not listed
                ' keep the iNM value, e.g. code 12 replaces it with 58.
                Select Case InClass2020(i).DDHH(D)(HH).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10 '遅刻
                        kk = 2
                    Case 11 '遅刻
                        kk = 58
                    Case 12 '遅刻
                        kk = 58
                    Case 13 '遅刻
                        kk = 58
                    Case 20 '早退
                        kk = 6
                    Case 21 '遅刻
                        kk = 62
                    Case 22 '遅刻
                        kk = 62
                    Case 23 '遅刻
                        kk = 62
                    Case 30 '休暇
                        kk = 3
                    Case 31 '休暇
                        kk = 59
                    Case 32 '休暇
                        kk = 59
                    Case 33 '休暇
                        kk = 59
                    Case 40 '出張transition
                        kk = 4
                    Case 41 '出張transition
                        kk = 60
                    Case 42 '出張transition
                        kk = 60
                    Case 43 '出張transition
                        kk = 60
                    Case 90, 91
                        kk = 41
                    Case 99
                        kk = 49
                End Select
                Call PRcaMaker(ClsO(kk), FF, sX, SY, pX, pY)
            Next
        Next D
        'ｾﾝﾀｸ表示

        For PH = 1 To TenaLV(0).intNum
            ' Entries 1..TenaLV(0).intNum each describe a move spanning intLEN consecutive hours,
            ' PE stepping through them. Entries with intSJ 1 refer to JUGYO(intNum), and the
            ' others to Sentaku(intNum).
            If TenaLV(PH).intSJ = 1 Then
                K9 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    ' A source day and hour of both 0 mean the move has no source, so sD is 0 and
                    ' neither the small mark nor the line is drawn. The destination uses the same
                    ' rule.
                    If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                        sD = 0 : SYY = 0
                    Else
                        sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                    End If
                    If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                        D2 = 0 : HH2 = 0
                    Else
                        D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                    End If
                    ' Only moves whose first CRLT entry belongs to this class are drawn on this
                    ' tile.
                    If JUGYO(K9).CRLT(0).intC = i Then
                        ' Marks are centred in the cell, e.g. pXX 12.8, pX 10.24 and day 2 give x
                        ' = 12.8 + 5.12 = 17.92.
                        sX = pXX * (sD - 1) + pX * 0.5
                        dX = pXX * (D2 - 1) + pX * 0.5
                        SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                        dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                        ' The destination gets the larger cSize mark and the source the smaller
                        ' hSize mark. The joining line needs both.
                        If D2 > 0 Then
                            Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                        End If
                        If sD > 0 Then
                            Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                        End If
                        If D2 > 0 And sD > 0 Then
                            FF.DrawLine(RedPen, sX, SY, dX, dY)
                        End If
                    End If
                Next PE
            Else
                ' For these entries, hour PE uses character intKnum+PE-1 of each member's jFlg,
                ' e.g. intKnum 3 and PE 2 read character 4. Only members marked "○" there and
                ' belonging to this class are drawn. Mid returns an empty string past the end, so
                ' short flags never match.
                K7 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    K16 = TenaLV(PH).intKnum + PE - 1
                    For k1 = 1 To Sentaku(K7).intCRLTMAX
                        If Mid(Sentaku(K7).CRLT(k1).jFlg, K16, 1) = "○" Then
                            If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                                sD = 0 : SYY = 0
                            Else
                                sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                            End If
                            If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                                D2 = 0 : HH2 = 0
                            Else
                                D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                            End If
                            If Sentaku(K7).CRLT(k1).intC = i Then
                                sX = pXX * (sD - 1) + pX * 0.5
                                dX = pXX * (D2 - 1) + pX * 0.5
                                SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                                dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                                If D2 > 0 Then
                                    Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                                End If
                                If sD > 0 Then
                                    Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                                End If
                                If D2 > 0 And sD > 0 Then
                                    FF.DrawLine(RedPen, sX, SY, dX, dY)
                                End If
                            End If
                        End If
                    Next k1
                Next
            End If
        Next PH
        ' The Graphics is disposed before the guard is released.
        FF.Dispose()
        tw = False

    End Sub
    ''' <summary>
    ''' Room tile painter. It follows Picture1_Paint, using Room, InRoom2020, gintRColorFlg and the
    ''' intR member of each move.
    ''' </summary>
    Private Sub Picture2_Paint(ByVal eventSender As System.Object)
        Static tx As Boolean
        Dim D, HH, K7, k1 As Integer
        Dim kk As Integer
        Dim FF As System.Drawing.Graphics
        Dim K9 As Integer
        Dim i As Integer
        Dim PH, PE, K16 As Integer
        Dim sD, SYY, D2, HH2 As Integer
        Dim ob As Single = 1.0
        i = eventSender.Tag
        ' Indexes above gintRoom are rejected before Room and InRoom2020 are read.
        If i > gintRoom Then Exit Sub
        On Error Resume Next
        If eventSender.Visible = False Or fonSZ = 0 Then Exit Sub
        Call ClsP(eventSender)
        FF = Graphics.FromImage(eventSender.Image)
        If gintRColorFlg > 0 Then
            '教室コマカラー出力
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(Room(i).lngColor)
        Else
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
        End If
        eventSender.Font = CFontSize(eventSender.Font, fonSZ + 0)
        PSTRMaker(1, 0, eventSender.Font, eventSender.ForeColor, FF, Trim(Room(i).strName))

        ' Only the room's iNM value and the same intHOPT(1) remapping decide each cell's index.
        For D = 1 To gintDay
            For HH = 1 To gintHour
                kk = Room(i).iOPT.iNM(D, HH)

                Select Case InRoom2020(i).DDHH(D)(HH).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10 '遅刻
                        kk = 2
                    Case 11 '遅刻
                        kk = 58
                    Case 12 '遅刻
                        kk = 58
                    Case 13 '遅刻
                        kk = 58
                    Case 20 '早退
                        kk = 6
                    Case 21 '遅刻
                        kk = 62
                    Case 22 '遅刻
                        kk = 62
                    Case 23 '遅刻
                        kk = 62
                    Case 30 '休暇
                        kk = 3
                    Case 31 '休暇
                        kk = 59
                    Case 32 '休暇
                        kk = 59
                    Case 33 '休暇
                        kk = 59
                    Case 40 '出張transition
                        kk = 4
                    Case 41 '出張transition
                        kk = 60
                    Case 42 '出張transition
                        kk = 60
                    Case 43 '出張transition
                        kk = 60
                    Case 90, 91
                        kk = 41
                    Case 99
                        kk = 49
                End Select

                ' Cell origin as in the class tile: pXX * (D-1) across and pYY * (HH-1) + fonSZW
                ' down.
                Call PRcaMaker(ClsO(kk), FF, pXX * (D - 1), pYY * (HH - 1) + fonSZW, pX, pY)
            Next
        Next D
        'ｾﾝﾀｸ表示

        For PH = 1 To TenaLV(0).intNum
            If TenaLV(PH).intSJ = 1 Then
                K9 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                        sD = 0 : SYY = 0
                    Else
                        sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                    End If
                    If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                        D2 = 0 : HH2 = 0
                    Else
                        D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                    End If
                    ' Only moves whose first CRLT entry uses this room are marked.
                    If JUGYO(K9).CRLT(0).intR = i Then
                        sX = pXX * (sD - 1) + pX * 0.5
                        dX = pXX * (D2 - 1) + pX * 0.5
                        SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                        dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                        If D2 > 0 Then
                            Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                        End If
                        If sD > 0 Then
                            Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                        End If
                        If D2 > 0 And sD > 0 Then
                            FF.DrawLine(RedPen, sX, SY, dX, dY)
                        End If
                    End If
                Next PE
            Else
                K7 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    K16 = TenaLV(PH).intKnum + PE - 1
                    For k1 = 1 To Sentaku(K7).intCRLTMAX
                        ' Members marked "○" at position intKnum+PE-1 of jFlg and assigned to this
                        ' room get marks.
                        If Mid(Sentaku(K7).CRLT(k1).jFlg, K16, 1) = "○" Then
                            If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                                sD = 0 : SYY = 0
                            Else
                                sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                            End If
                            If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                                D2 = 0 : HH2 = 0
                            Else
                                D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                            End If
                            If Sentaku(K7).CRLT(k1).intR = i Then
                                sX = pXX * (sD - 1) + pX * 0.5
                                dX = pXX * (D2 - 1) + pX * 0.5
                                SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                                dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                                If D2 > 0 Then
                                    Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                                End If
                                If sD > 0 Then
                                    Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                                End If
                                If D2 > 0 And sD > 0 Then
                                    FF.DrawLine(RedPen, sX, SY, dX, dY)
                                End If
                            End If
                        End If
                    Next
                Next

            End If
        Next PH
        ' tx is cleared here and not otherwise read in this method.
        FF.Dispose()
        tx = False
    End Sub
    ''' <summary>
    ''' Teacher tile painter, used for kind 4 entries. It follows Picture1_Paint with Teach,
    ''' InTeach2020, gintTColorFlg and the intT member of each move.
    ''' </summary>
    Private Sub Picture3_Paint(ByVal eventSender As System.Object)
        Static ty As Boolean
        Dim D, HH, K7, k1 As Integer
        Dim kk As Integer
        Dim FF As System.Drawing.Graphics
        Dim K9 As Integer
        Dim i As Integer
        Dim PH, PE, K16 As Integer
        Dim sD, SYY, D2, HH2 As Integer
        Dim ob As Single = 1.0

        i = eventSender.Tag

        ' Index 0 and indexes above gintTeach are rejected, so a teacher tile needs a positive
        ' number.
        If i > gintTeach Or i = 0 Then Exit Sub

        On Error Resume Next
        If eventSender.Visible = False Or fonSZ = 0 Then Exit Sub
        If ty = True Then Exit Sub
        ty = True
        Call ClsP(eventSender)
        FF = Graphics.FromImage(eventSender.Image)
        If gintTColorFlg > 0 Then
            '先生コマカラー出力
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(i).lngColor)
        Else
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
        End If
        eventSender.Font = CFontSize(eventSender.Font, fonSZ + 0)
        PSTRMaker(1, 0, eventSender.Font, eventSender.ForeColor, FF, Trim(Teach(i).strName))

        For D = 1 To gintDay
            For HH = 1 To gintHour
                kk = Teach(i).iOPT.iNM(D, HH)

                ' The teacher's own iNM codes 90, 91 and 99 are remapped the same way as the
                ' intHOPT codes. A listed intHOPT(1) code still replaces the result below.
                If kk = 90 Or kk = 91 Then kk = 41
                If kk = 99 Then kk = 49

                Select Case InTeach2020(i).DDHH(D)(HH).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10 '遅刻
                        kk = 2
                    Case 11 '遅刻
                        kk = 58
                    Case 12 '遅刻
                        kk = 58
                    Case 13 '遅刻
                        kk = 58
                    Case 20 '早退
                        kk = 6
                    Case 21 '遅刻
                        kk = 62
                    Case 22 '遅刻
                        kk = 62
                    Case 23 '遅刻
                        kk = 62
                    Case 30 '休暇
                        kk = 3
                    Case 31 '休暇
                        kk = 59
                    Case 32 '休暇
                        kk = 59
                    Case 33 '休暇
                        kk = 59
                    Case 40 '出張transition
                        kk = 4
                    Case 41 '出張transition
                        kk = 60
                    Case 42 '出張transition
                        kk = 60
                    Case 43 '出張transition
                        kk = 60
                    Case 90, 91
                        kk = 41
                    Case 99
                        kk = 49
                End Select
                Call PRcaMaker(ClsO(kk), FF, pXX * (D - 1), pYY * (HH - 1) + fonSZW, pX, pY)
            Next
        Next D
        'ｾﾝﾀｸ表示

        For PH = 1 To TenaLV(0).intNum
            If TenaLV(PH).intSJ = 1 Then
                K9 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                        sD = 0 : SYY = 0
                    Else
                        sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                    End If
                    If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                        D2 = 0 : HH2 = 0
                    Else
                        D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                    End If
                    ' Only moves whose first CRLT entry has this teacher are marked.
                    If JUGYO(K9).CRLT(0).intT = i Then
                        sX = pXX * (sD - 1) + pX * 0.5
                        dX = pXX * (D2 - 1) + pX * 0.5
                        SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                        dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                        If D2 > 0 Then
                            Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                        End If
                        If sD > 0 Then
                            Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                        End If
                        If D2 > 0 And sD > 0 Then
                            FF.DrawLine(RedPen, sX, SY, dX, dY)
                        End If
                    End If
                Next PE
            Else
                K7 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    K16 = TenaLV(PH).intKnum + PE - 1
                    For k1 = 1 To Sentaku(K7).intCRLTMAX
                        ' Members marked "○" at position intKnum+PE-1 and taught by this teacher
                        ' get marks.
                        If Mid(Sentaku(K7).CRLT(k1).jFlg, K16, 1) = "○" Then
                            If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                                sD = 0 : SYY = 0
                            Else
                                sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                            End If
                            If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                                D2 = 0 : HH2 = 0
                            Else
                                D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                            End If
                            If Sentaku(K7).CRLT(k1).intT = i Then
                                sX = pXX * (sD - 1) + pX * 0.5
                                dX = pXX * (D2 - 1) + pX * 0.5
                                SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                                dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                                If D2 > 0 Then
                                    Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                                End If
                                If sD > 0 Then
                                    Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                                End If
                                If D2 > 0 And sD > 0 Then
                                    FF.DrawLine(RedPen, sX, SY, dX, dY)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next PH
        ' The Graphics is disposed before ty is released, so a later repaint can draw this kind
        ' again.
        FF.Dispose()
        ty = False
    End Sub
    ''' <summary>
    ''' Lesson tile painter, used for kind 3 entries. It follows Picture3_Paint with Lesson,
    ''' InLesson2020, gintLColorFlg and the intL member of each move.
    ''' </summary>
    Private Sub Picture4_Paint(ByVal eventSender As System.Object)
        Static tz As Boolean
        Dim D, HH, K7, k1 As Integer
        Dim kk As Integer
        Dim FF As System.Drawing.Graphics
        Dim K9 As Integer
        Dim i As Integer
        Dim PH, PE, K16 As Integer
        Dim sD, SYY, D2, HH2 As Integer
        Dim ob As Single = 1.0

        i = eventSender.Tag

        ' Index 0 and indexes above gintLesson are rejected before Lesson and InLesson2020 are
        ' read.
        If i > gintLesson Or i = 0 Then Exit Sub
        On Error Resume Next
        If eventSender.Visible = False Or fonSZ = 0 Then Exit Sub

        If tz = True Then Exit Sub
        tz = True

        Call ClsP(eventSender)

        FF = Graphics.FromImage(eventSender.Image)
        If gintLColorFlg > 0 Then
            '科目コマカラー出力
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(i).lngColor)
        Else
            eventSender.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
        End If
        eventSender.Font = CFontSize(eventSender.Font, fonSZ + 0)
        PSTRMaker(1, 0, eventSender.Font, eventSender.ForeColor, FF, Trim(Lesson(i).strName))

        For D = 1 To gintDay
            For HH = 1 To gintHour
                kk = Lesson(i).iOPT.iNM(D, HH)

                ' As for teachers, the lesson's own codes 90, 91 and 99 are remapped before the
                ' intHOPT(1) override.
                If kk = 90 Or kk = 91 Then kk = 41
                If kk = 99 Then kk = 49

                Select Case InLesson2020(i).DDHH(D)(HH).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10 '遅刻
                        kk = 2
                    Case 11 '遅刻
                        kk = 58
                    Case 12 '遅刻
                        kk = 58
                    Case 13 '遅刻
                        kk = 58
                    Case 20 '早退
                        kk = 6
                    Case 21 '遅刻
                        kk = 62
                    Case 22 '遅刻
                        kk = 62
                    Case 23 '遅刻
                        kk = 62
                    Case 30 '休暇
                        kk = 3
                    Case 31 '休暇
                        kk = 59
                    Case 32 '休暇
                        kk = 59
                    Case 33 '休暇
                        kk = 59
                    Case 40 '出張transition
                        kk = 4
                    Case 41 '出張transition
                        kk = 60
                    Case 42 '出張transition
                        kk = 60
                    Case 43 '出張transition
                        kk = 60
                    Case 90, 91
                        kk = 41
                    Case 99
                        kk = 49
                End Select
                Call PRcaMaker(ClsO(kk), FF, pXX * (D - 1), pYY * (HH - 1) + fonSZW, pX, pY)
            Next
        Next D
        'ｾﾝﾀｸ表示

        For PH = 1 To TenaLV(0).intNum
            If TenaLV(PH).intSJ = 1 Then
                K9 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                        sD = 0 : SYY = 0
                    Else
                        sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                    End If
                    If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                        D2 = 0 : HH2 = 0
                    Else
                        D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                    End If
                    ' Only moves whose first CRLT entry is this lesson are marked.
                    If JUGYO(K9).CRLT(0).intL = i Then
                        sX = pXX * (sD - 1) + pX * 0.5
                        dX = pXX * (D2 - 1) + pX * 0.5
                        SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                        dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                        If D2 > 0 Then
                            Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                        End If
                        If sD > 0 Then
                            Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                        End If
                        If D2 > 0 And sD > 0 Then
                            FF.DrawLine(RedPen, sX, SY, dX, dY)
                        End If
                    End If
                Next PE
            Else
                K7 = TenaLV(PH).intNum
                For PE = 1 To TenaLV(PH).intLEN
                    K16 = TenaLV(PH).intKnum + PE - 1
                    For k1 = 1 To Sentaku(K7).intCRLTMAX
                        If Mid(Sentaku(K7).CRLT(k1).jFlg, K16, 1) = "○" Then
                            If TenaLV(PH).intSDD = 0 And TenaLV(PH).intSHH = 0 Then
                                sD = 0 : SYY = 0
                            Else
                                sD = TenaLV(PH).intSDD : SYY = TenaLV(PH).intSHH + PE - 1
                            End If
                            If TenaLV(PH).intDDD = 0 And TenaLV(PH).intDHH = 0 Then
                                D2 = 0 : HH2 = 0
                            Else
                                D2 = TenaLV(PH).intDDD : HH2 = TenaLV(PH).intDHH + PE - 1
                            End If
                            ' Members marked "○" at position intKnum+PE-1 and holding this lesson
                            ' get marks.
                            If Sentaku(K7).CRLT(k1).intL = i Then
                                sX = pXX * (sD - 1) + pX * 0.5
                                dX = pXX * (D2 - 1) + pX * 0.5
                                SY = pYY * (SYY - 1) + pY * 0.5 + fonSZW
                                dY = pYY * (HH2 - 1) + pY * 0.5 + fonSZW
                                If D2 > 0 Then
                                    Call PELLMaker(FF, dX - cSize / 2, dY - cSize / 2, cSize, cSize, RGB(255, 0, 0), ob)
                                End If
                                If sD > 0 Then
                                    Call PELLMaker(FF, sX - hSize / 2, SY - hSize / 2, hSize, hSize, RGB(255, 0, 0), ob)
                                End If
                                If D2 > 0 And sD > 0 Then
                                    FF.DrawLine(RedPen, sX, SY, dX, dY)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next PH
        ' The Graphics is disposed before tz is released.
        FF.Dispose()
        tz = False
    End Sub

End Class

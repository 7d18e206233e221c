' Shows every teacher as a tile in an MDI child window and lets the user page, zoom, add, sort,
' search and recolor the tiles. frmTeachA_Paint works out how many tiles fit (XX columns by yy
' rows, Pcount per page), places the Picture1 boxes for teachers CurPoint through
' CurPoint+Pcount-1 and calls Picture1_Paint on each. Picture1_Paint draws one of three views,
' chosen by MojFLGT and _Option1_0. Teacher data, view sizes and display flags live in shared
' globals such as Teach, InTeach2020, gintTeach, ViewXpT and RyakFLGT. The sFin flag is False
' during Load and during each layout, so the check, option and resize handlers return at once
' until the form is settled. Sizes are saved with SaveSetting on closing, and Load sizes the form
' from ViewXFT and ViewXpT when they are non-zero.
Option Strict Off
Option Explicit On
Partial Public Class frmTeachA
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Number of tile columns that fit across the form, computed in Load and in each layout. Paint
	''' returns early while it is still 0, that is, before Load has run.
	''' </summary>
	Dim XX As Integer
	''' <summary>
	''' Tiles per page, XX * yy. Paging moves CurPoint by this amount.
	''' </summary>
	Dim Pcount As Integer
	Dim yy As Integer
	''' <summary>
	''' 1-based index into Teach of the first teacher on the current page. Paint keeps it at 1 plus
	''' a multiple of Pcount.
	''' </summary>
	Dim CurPoint As Integer
	Dim modeFLG As Integer
	Dim updateFLG As Integer
	Dim popupMODE As Integer
    ''' <summary>
    ''' Font size for tile text. Each layout recomputes it from ViewXpT and ViewYpT, so the zoom
    ''' buttons change it only to derive new tile sizes.
    ''' </summary>
    Dim fonSZ As Single
    ''' <summary>
    ''' Height kept free for the name line at the top of a tile, fonSZ * 1.333. The timetable grid
    ''' starts below it.
    ''' </summary>
    Dim fonSZW As Single
    ''' <summary>
    ''' pX and pY are the drawn width and height of one timetable cell, and pXX and pYY are the
    ''' steps between cell origins. pX is 80% of pXX, so neighbouring cells leave a gap.
    ''' </summary>
    Dim pX As Single
    Dim pY As Single
    Dim pXX As Single
    Dim pYY As Single
    Dim busy As Integer
	Dim TZoptFlg As Integer
	''' <summary>
	''' True only after Load has finished and while no layout is running. Handlers that could start
	''' a repaint return while it is False, which stops the CheckState assignments in Load and Paint
	''' from re-entering.
	''' </summary>
	Private sFin As Boolean = False


    ''' <summary>
    ''' One tile per teacher, indexed like Teach from 1 to gintTeach. Each box's Tag holds that
    ''' index, and the mouse and paint handlers read it back.
    ''' </summary>
    Public Picture1() As PictureBox

    ' ----- shared になっている (--vb7.3.8)
    ''' <summary>
    ''' frmTeach/This(フォーム)へのアクセス手段を提供します
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmTeachA
        Get
            ' A new form is built whenever the previous one was closed and disposed, so per-form
            ' state such as CurPoint starts over each time.
            If (_instance Is Nothing) OrElse (_instance.IsDisposed) Then
                _instance = New frmTeachA()
            End If
            Return _instance
        End Get
    End Property
    Private Shared _instance As frmTeachA

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        ' The form becomes a child of the main MDI window, which is shown so the child has a
        ' visible parent.
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub
    '------------------ ﾌｫｰﾑ表示用--------------------

    Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
        If sFin = False Then Exit Sub
        ' Turning Check1 on switches the tiles to a text view. CheckR matters only in the grid
        ' view, so it is disabled, and the two option buttons that pick the text view are enabled.
        If Check1.CheckState = 1 Then
            MojFLGT = 1
            CheckR.Enabled = False
            _Option1_0.Enabled = True
            _Option1_1.Enabled = True
        Else
            MojFLGT = 0
            CheckR.Enabled = True
            _Option1_0.Enabled = False
            _Option1_1.Enabled = False
        End If
        Call frmTeachA_Paint(Me)
    End Sub


    Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
        If sFin = False Then Exit Sub
		Dim DLG As Integer
        Dim I As Integer
        Dim bflg As Integer
        Dim JLOOP As Integer
		Dim ZKflg As Integer

        Dim strSS1 As String

        ' Colors are auto-assigned only when color display is turned on, at least one teacher
        ' exists and no teacher has a color yet. Otherwise existing colors are kept.
        If Check2.CheckState = 1 Then
			gintTColorFlg = 1
			If gintTeach > 0 Then
				ZKflg = 0
				For I = 1 To gintTeach
					If Teach(I).lngColor <> 0 Then
						ZKflg = 1
						Exit For
					End If
                Next I
                If ZKflg = 0 Then
                    DLG = MsgBox("先生のカラーを自動設定しますか", MsgBoxStyle.YesNo, "カラーの使用")
                    If DLG = MsgBoxResult.Yes Then
                        bflg = 0
                        ' Clears the group table. Slot n of gstrColor holds the strZoku2 value
                        ' whose teachers get glngColorTBL(n).
                        For JLOOP = 0 To 32
                            gstrColor(JLOOP) = ""
                        Next
                        ' Teachers with the same trimmed strZoku2 share a color. Each value is
                        ' looked up in the slots used so far, and a miss takes the next slot from
                        ' 1 upward; for example values A, B, A give slots 1, 2, 1. Once bflg
                        ' reaches 32 it stays there, so each further value is written into slot 32
                        ' and takes that color.
                        For I = 1 To gintTeach
                            Teach(I).lngColor = 0
                            If Trim(Teach(I).strZoku2) <> "" Then
                                For JLOOP = 0 To bflg
                                    If Trim(Teach(I).strZoku2) = gstrColor(JLOOP) Then
                                        Teach(I).lngColor = glngColorTBL(JLOOP)
                                        Exit For
                                    End If
                                Next
                                If Teach(I).lngColor = 0 Then
                                    If bflg < 32 Then
                                        bflg = bflg + 1
                                    End If
                                    gstrColor(bflg) = Trim(Teach(I).strZoku2)
                                    Teach(I).lngColor = glngColorTBL(bflg)
                                End If
                            End If
                        Next

                        ' Teachers still without a color continue after the last group slot. They
                        ' move to the next color whenever the first character of the name changes
                        ' and wrap from 32 back to 1; for example with bflg 2, names X1, X2, Y1
                        ' get colors 3, 3, 4.
                        strSS1 = ""
                        JLOOP = bflg

                        For I = 1 To gintTeach
                            If Teach(I).lngColor = 0 Then
                                If Microsoft.VisualBasic.Left(Teach(I).strName, 1) <> strSS1 Then
                                    strSS1 = Microsoft.VisualBasic.Left(Teach(I).strName, 1)
                                    JLOOP = JLOOP + 1
                                    If JLOOP > 32 Then
                                        JLOOP = 1
                                    End If
                                End If
                                Teach(I).lngColor = glngColorTBL(JLOOP)
                            End If
                        Next
                    End If
                End If
            End If
		Else
            gintTColorFlg = 0
        End If
        ' Both branches end here, so the new gintTColorFlg takes effect through sfrmPaintALL.
        sfrmPaintALL()
		Application.DoEvents()

	End Sub
	
	Private Sub CheckR_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckR.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckR.CheckState = 1 Then
            RyakFLGT = 1
        Else
            RyakFLGT = 0
        End If
        ' The abbreviation setting is stored under belneDexT/SIZE right away, while the size
        ' values are stored only when the form closes.
        SaveSetting("belneDexT", "SIZE", "RyakFLGT", RyakFLGT)
        If Me.Visible Then Call frmTeachA_Paint(Me)
    End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        ' Closing raises frmTeachA_FormClosing, which saves sizes and closes open detail windows.
        ' Errors during the close are ignored.
        Me.Close()
	End Sub

	Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' Adds one teacher at the end. sItteT receives the index the new teacher will take, before
        ' gintTeach grows.
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteT(gintTeach + 1)

        ' Teach and InTeach2020 grow by one with ReDim Preserve, which keeps existing entries. The
        ' new slot gets a fresh record numbered gintTeach and built from gintKihon.
        gintTeach = gintTeach + 1
        ReDim Preserve Teach(gintTeach)
        ReDim Preserve InTeach2020(gintTeach)
        ReDim Preserve InTeach2020(gintTeach)
        On Error Resume Next
        Teach(gintTeach) = New tblTeach(gintKihon)
        Teach(gintTeach).intNum = gintTeach
        InTeach2020(gintTeach) = New TblIN2020(True)

        ' Moves to the page holding the new teacher when that teacher falls past the current page.
        ' For example with Pcount 6, CurPoint 1 and gintTeach now 13, the test is 13+1-6 = 8 > 1,
        ' so CurPoint becomes Int(12/6)*6+1 = 13, the third page.
        If (gintTeach + 1 - Pcount) > CurPoint Then CurPoint = Int((gintTeach - 1) / Pcount) * Pcount + 1
        ' If the form has been disposed meanwhile, both painting and UpdateTJAJS are skipped.
        If Me.IsDisposed Then
            Exit Sub
        End If
        Call frmTeachA_Paint(Me)

        Call UpdateTJAJS()
    End Sub
	
	''' <summary>
	''' Shared handler for the five _Command3_n buttons, wired in Load. The button's Tag picks the
	''' action: 0 next page, 1 previous page, 2 zoom in, 3 zoom out, 4 open frmTeachKA.
	''' </summary>
	Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim CMDINDEX As Integer = eventSender.Tag
        On Error Resume Next
        Dim bf As Object
		Select Case CMDINDEX
			Case 0
				' Pages forward only when another page exists. With CurPoint 1, Pcount 6 and 10
				' teachers, 7 <= 10, so CurPoint becomes 7; with 6 teachers nothing happens.
				If CurPoint + Pcount <= gintTeach Then
					If gintTeach > 0 And gintTeach > Pcount Then
                        For Each bf In Picture1
                        Next
                    End If
					CurPoint = CurPoint + Pcount
					Call frmTeachA_Paint(Me)
					Application.DoEvents()
				End If
			Case 1
				If CurPoint > 1 Then
					If gintTeach > 0 And gintTeach > Pcount Then
                        For Each bf In Picture1
                        Next
                    End If
					' Steps back one page and clamps at 1, so a CurPoint that was not aligned
					' still lands on the first page.
					CurPoint = CurPoint - Pcount
					If CurPoint < 1 Then
						CurPoint = 1
					End If
					Call frmTeachA_Paint(Me)
					Application.DoEvents()
				End If
			Case 3
                ' Zoom out lowers fonSZ by 1, but only while fonSZ is above 2. Tile sizes are
                ' rebuilt as 26 units per day column and per hour row, plus one extra row for the
                ' name. Paint then recomputes fonSZ as ViewXpT/28.5/gintDay, which is 26/28.5 of
                ' the value set here.
                If fonSZ > 2 Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each bf In Picture1
                        Next
                    End If
                    fonSZ = fonSZ - 1
                    ViewXpT = gintDay * 26 * fonSZ
                    ViewYpT = gintHour * 26 * fonSZ + 26 * fonSZ
                    Call frmTeachA_Paint(Me)
                    Application.DoEvents()
                End If
			Case 2
				' Zoom in adds 2 to fonSZ, but only while the tile width plus 20 per day stays
				' below 15 times the MDI window width. For example fonSZ 4.56 with 5 days gives
				' ViewXpT = 5*26*6.56 = 852.8, and the next layout sets fonSZ to 852.8/28.5/5 =
				' 5.98.
				If ViewXpT + gintDay * 20 < 15 * mdi2020.Instance.Width Then
					If gintTeach > 0 And gintTeach > Pcount Then
                        For Each bf In Picture1
                        Next
                    End If
                    fonSZ = fonSZ + 2
                    ViewXpT = gintDay * 26 * fonSZ
                    ViewYpT = gintHour * 26 * fonSZ + 26 * fonSZ
                    Call frmTeachA_Paint(Me)
                    Application.DoEvents()
                End If
            Case 4
                frmTeachKA.Instance.Show()
                frmTeachKA.Instance.BringToFront()
		End Select
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' The sort dialog is modal, so ReNumTeach, sJSSETALL and sfrmPaintALL run only after it
        ' closes.
        frmTSort.Instance.ShowDialog(mdi2020.Instance)
		ReNumTeach()
        Call sJSSETALL(False)
		Call sfrmPaintALL()
	End Sub
	
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' The name field of frmMeisyoAdd is preset to the teacher category before the modal dialog
        ' opens.
        frmMeisyoAdd.Instance.Meisyou.Text = "先生"
        frmMeisyoAdd.Instance.ShowDialog(mdi2020.Instance)
    End Sub
	
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Static sp As Boolean '検索動作中は２回呼ばれるので注意
        ' The Static flag keeps its value across calls, so a second entry while a search is
        ' running returns at once. Every exit path resets it.
        If sp = True Then Return
        sp = True
        On Error GoTo ROUTINE_ERR
        Dim Target As String
        Dim fflg As Integer
        Dim ITEM As Integer
        Dim Frm As frmTeachS
        If gintTeach > 0 Then
            fflg = 0
            ' Matching is a substring test on trimmed names. Each matching teacher gets a detail
            ' window, and its index is stored in gintTNO before frmTeachS is created.
            Target = InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる先生の詳細設定ウインドウを開きます", "先生名称の検索", "", -1, -1)
            '抽出処理部-----------------------------------------------
            If Target <> "" Then
                For ITEM = 1 To gintTeach
                    If InStr(Trim(Teach(ITEM).strName), Trim(Target)) <> 0 Then
                        fflg = 1
                        gintTNO = ITEM
                        Me.WindowState = FormWindowState.Normal
                        Dim frm2 As Object
                        ' A detail window whose LblTeach number equals this teacher is brought
                        ' forward instead. The whole search then ends, so later matches are not
                        ' opened.
                        For Each frm2 In mdi2020.Instance.MdiChildren
                            If "frmTeachS" = frm2.Name Then
                                If Val(frm2.LblTeach.Text) = ITEM Then
                                    frm2.Show()
                                    frm2.WindowState = 0
                                    frm2.BringToFront()
                                    sp = False
                                    Exit Sub
                                End If
                            End If
                        Next
                        Frm = New frmTeachS
                        Frm.Show()
                        Frm.BringToFront()
                    End If
                Next
                ' fflg records whether any name matched. If none did, the user is told the text
                ' was not found.
                If fflg = 0 Then
                    MsgBox("[" & Target & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
                End If
            End If
        End If
        sp = False
        Application.DoEvents()
        On Error Resume Next
        Exit Sub
' Any runtime error in the search lands here. The guard is reset and a low memory or disk space
' message is shown.
ROUTINE_ERR:
        Application.DoEvents()
        Resume ROUTINE_EXIT
ROUTINE_EXIT:
        sp = False
        MsgBox("メモリまたはディスク容量が不足してきました", MsgBoxStyle.OkOnly, "システムリソース不足")
        Application.DoEvents()
    End Sub
	
	Private Sub frmTeachA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        ' The form stays disabled while handlers and sizes are set up. gTeachAFLG marks the form
        ' as open and is cleared in FormClosing.
        Me.Enabled = False
        gTeachAFLG = 1
        Dim DLG As Integer
        Dim ErrCount As Integer
        ErrCount = 0
        modeFLG = 0
        updateFLG = 0
        popupMODE = 0
        CurPoint = 1
        ' Each handler is removed before it is added, so it stays attached once even if Load runs
        ' again. RemoveHandler on a handler that is not attached does nothing.
        RemoveHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        RemoveHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        RemoveHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        RemoveHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click
        RemoveHandler _Command3_4.Click, AddressOf Command3_Click
        AddHandler _Command3_4.Click, AddressOf Command3_Click

        RemoveHandler _Option1_0.CheckedChanged, AddressOf Option1_CheckedChanged
        AddHandler _Option1_0.CheckedChanged, AddressOf Option1_CheckedChanged
        RemoveHandler _Option1_1.CheckedChanged, AddressOf Option1_CheckedChanged
        AddHandler _Option1_1.CheckedChanged, AddressOf Option1_CheckedChanged

        'CheckBoxの再設定
        Check1.CheckState = MojFLGT	'// 授業名の種別表示
        ' These assignments raise the CheckStateChanged handlers, which return because sFin is
        ' still False. That is why the enabled states below are set directly.
        Check2.CheckState = gintTColorFlg
        CheckR.CheckState = RyakFLGT
        If Check1.CheckState = 1 Then
            CheckR.Enabled = False
            _Option1_0.Enabled = True
            _Option1_1.Enabled = True
        Else
            CheckR.Enabled = True
            _Option1_0.Enabled = False
            _Option1_1.Enabled = False
        End If

        On Error GoTo FORM_LOAD_ERR
        ' With no saved size, the form gets default dimensions divided by GSngSysFntHRatio.
        ' Otherwise the saved ViewXFT and ViewYFT, kept at 15 times the pixel size, are divided by
        ' 15. The width never falls below 669/GSngSysFntHRatio.
        If ViewXFT = 0 Then
            Me.Width = 591 / GSngSysFntHRatio
            Me.Height = 271.2 / GSngSysFntHRatio
        Else
            Me.Width = 0.0666666666666667 * ViewXFT
            Me.Height = 0.0666666666666667 * ViewYFT
        End If
        If Me.Width < 669 / GSngSysFntHRatio Then Me.Width = 669 / GSngSysFntHRatio

        ' The default tile uses 130 units per day and per hour, plus one hour row for the name
        ' line; for example 5 days and 6 hours give 650 by 910.
        If ViewXpT = 0 Then
            ViewXpT = gintDay * 130
            ViewYpT = gintHour * 130 + 130
        End If
        ' Columns and rows count how many tiles fit in the form's scaled size after margins, with
        ' each tile counted 5% larger for spacing. For example a 600-pixel-wide form with ratio 1
        ' and ViewXpT 650 gives Int((9000-60)/682.5) = 13 columns.
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpT * 1.05))
        yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpT * 1.05))
        If XX = 0 Then XX = 1
        If yy = 0 Then yy = 1
        Pcount = XX * yy

        Call PictureBoxARM(Picture1, gintTeach, False)
        Me.Enabled = True
        ' The guide is shown through frmAutoReport only while MESfrmTeachA is 0. The flag is set
        ' to 1 only when teachers exist, so the empty-list guide reappears on each load until the
        ' first teacher is added.
        If MESfrmTeachA = 0 Then
            If gintTeach = 0 Then
                gstrGuideMES(1) = "先生の登録や編集を行います。[追加]や[ファイルから追加取込]ボタンで先生を登録します。" & vbCr & vbCr & "[追加]ボタンを一度クリックすると末尾に「新規」の名称の先生が登録されます。" & vbCr & vbCr & "名称をダブルクリックして詳細ウインドウを開き名称の編集や詳細設定を行います。" & vbCr & vbCr & "名称の簡単設定を行うとまとめて初期入力が可能です"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
            Else
                gstrGuideMES(1) = "先生の編集や追加登録をおこないます。拡大や縮小のボタンで表示サイズを変更出来ます。" & vbCr & vbCr & "タイルのように表示されている先生をダブルクリックすると詳細設定のウインドウがひらきます。" & vbCr & vbCr & "名称や略称の編集や先生毎のオプションは詳細設定ウインドウで行います"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmTeachA = 1
            End If
        End If
        ' sFin becomes True last, so the handlers act only after setup is complete.
        sFin = True
        Exit Sub
FORM_LOAD_ERR:
        ' Error 7 resumes at the next statement up to 6 times, letting events run between tries;
        ' after that the form closes. Any other error is shown with its number and then skipped.
        Select Case Err.Number
            Case 7 '// メモリ不足
                If ErrCount > 5 Then
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical, "memory error")
                    Me.Close()
                    Exit Sub
                End If
                ErrCount = ErrCount + 1
                Application.DoEvents()
                Resume Next
        End Select
        DLG = MsgBox("Load Error " & Err.Number, MsgBoxStyle.Critical, "Load Error")
        Resume Next
    End Sub
	
	Sub frmTeachA_Paint(ByVal eventSender As Object)

        Dim ITEM As Integer

        If Me.Disposing Then Exit Sub
        Me.SuspendLayout()
        If Me.IsDisposed Then
            Exit Sub
        End If

        Me.Text = "先生：　" & CStr(gintTeach) & "人"

        ' Nothing is laid out before Load has set XX, or while the form is minimized, since a
        ' minimized size would leave room for no tiles.
        If XX = 0 Or Me.WindowState = FormWindowState.Minimized Then
            Me.ResumeLayout(False)
            Exit Sub
        End If
        ' sFin stays False for the rest of the layout. The Resize and CheckStateChanged events
        ' raised by the size and Check2 changes below therefore do not re-enter.
        sFin = False

        Check2.CheckState = gintTColorFlg
        If gintDAME = 0 Then gintDAME = 2
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpT * 1.05))
        ' Rows allow 1120 scaled units of header here against 820 in Load, so the page can lose a
        ' row after the first layout. When not even one tile fits, the form is enlarged to hold
        ' one and the count is set to 1.
        yy = Int((15 * Me.Height - 1120 / GSngSysFntHRatio) / (ViewYpT * 1.05))
        If XX = 0 Then
            Me.Width = 0.0666666666666667 * (ViewXpT * 1.05)
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = 0.0666666666666667 * (ViewYpT * 1.05 + 1120)
            yy = 1
        End If
        Pcount = XX * yy
        '-----------------------------------------------------------------------

        fonSZ = ViewXpT / 28.5 / gintDay
        If fonSZ > ViewYpT / 28.5 / gintHour Then fonSZ = ViewYpT / 28.5 / gintHour
        fonSZW = fonSZ * 1.333F
        ' Cell spacing divides the tile, less an 80-unit margin (and less the name line
        ' vertically), by days and hours, then scales to pixels. For example (650-80)/5/15 = 7.6
        ' pixels per column, with cells 6.08 pixels wide.
        pX = (ViewXpT - 80) / gintDay * 0.8 / 15
        pXX = (ViewXpT - 80) / gintDay / 15
        pY = ((ViewYpT - fonSZW - 80) / gintHour * 0.8) / 18
        pYY = (ViewYpT - fonSZW - 80) / gintHour / 17
        ' Snap CurPoint to the first tile of its page, because Pcount changes when the window is
        ' resized or zoomed. For example, CurPoint 7 with Pcount now 4 gives Int(6/4)*4+1 = 5, the
        ' page holding teacher 7.
        If Pcount > 1 Then CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1

        ' When deletions leave CurPoint past the last teacher, paging restarts at the first page.
        If CurPoint > gintTeach Then CurPoint = 1
        If gintTeach >= 0 Then
            ' PrePictureBox rebuilds the box array when its length no longer matches gintTeach + 1
            ' (tiles use slots from 1), for instance after a teacher was added or removed.
            If Picture1.Length - 1 <> gintTeach Then
                PrePictureBox(Me, Picture1, gintTeach)
            End If
        End If
        On Error GoTo SUB_ENTRY_ERR
        If gintTeach > 0 Then
            For ITEM = 1 To gintTeach
                ' Only tiles on the current page are sized and placed. The column is (ITEM-1) Mod
                ' XX and the row is Int(((ITEM-1) Mod Pcount)/XX); with XX 3 and Pcount 6, teacher
                ' 8 goes to column 1, row 0 of the second page.
                If ITEM >= CurPoint And ITEM < CurPoint + Pcount Then
                    Picture1(ITEM).Width = 0.0666666666666667 * ViewXpT
                    Picture1(ITEM).Height = 0.0666666666666667 * ViewYpT
                    Picture1(ITEM).Left = 0.0666666666666667 * (((ITEM - 1) Mod XX) * ViewXpT * 1.05 + 10)
                    Picture1(ITEM).Top = 0.0666666666666667 * (Int(((ITEM - 1) Mod Pcount) / XX) * ViewYpT * 1.05 + 780 / GSngSysFntHRatio)
                    Picture1(ITEM).Visible = True
                    Call Me.Picture1_Paint(Picture1(ITEM))
                    ' Handlers are removed before being added, so repeated layouts do not stack
                    ' duplicate DoubleClick and MouseUp subscriptions.
                    RemoveHandler Picture1(ITEM).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(ITEM).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(ITEM).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(ITEM).MouseUp, AddressOf Picture1_MouseUp
                Else
                    ' Tiles off the current page are hidden and taken out of Controls.
                    Picture1(ITEM).Visible = False
                    Me.Controls.Remove(Picture1(ITEM))
                End If
            Next
        End If
        Me.Controls.AddRange(Picture1)
        Me.ResumeLayout(True)

        On Error Resume Next
        If gintDAME = 2 Then gintDAME = 0

        sFin = True
        Exit Sub
SUB_ENTRY_ERR:
        ' Error 340 lets pending events run and then retries the same statement. Other errors skip
        ' the statement, or end the layout if the form is already disposed.
        If Err.Number = 340 Then ' フォームハンドル解放できず＋NOT DISPossed
            Application.DoEvents()
            Resume
        End If
        If Me.IsDisposed Then Exit Sub
        Resume Next
        sFin = True
    End Sub

	Private Sub frmTeachA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Resizes during Load or during a layout are ignored. Any other resize lays out the page
        ' again.
        If sFin = False Then Exit Sub

        Call frmTeachA_Paint(Me)
        Application.DoEvents()
    End Sub
	
	Private Sub frmTeachA_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Frm As Object
        On Error Resume Next
        ' The form is set to the normal state before its size is read, so the saved values are the
        ' normal-state size.
        Me.WindowState = FormWindowState.Normal
        gTeachAFLG = 0
        On Error Resume Next
        ' Open frmTeachS detail windows close together with this form.
        For Each Frm In mdi2020.Instance.MdiChildren
            If "frmTeachS" = Frm.Name Then
                Frm.Close()
            End If
        Next
        ' Sizes are saved at 15 times the pixel size, which matches the division by 15 in Load.
        ViewXFT = 15 * Me.Width
        ViewYFT = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewXpT", ViewXpT)
        SaveSetting("belneDexT", "SIZE", "ViewYpT", ViewYpT)
        SaveSetting("belneDexT", "SIZE", "ViewXFT", ViewXFT)
        SaveSetting("belneDexT", "SIZE", "ViewYFT", ViewYFT)
        Application.DoEvents()
    End Sub
	
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If sFin = False Then Exit Sub
        ' Both option buttons raise CheckedChanged when the choice moves. Only the newly checked
        ' button repaints, so one switch causes one repaint.
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            Call frmTeachA_Paint(Me)
        End If
    End Sub
	
	Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' A second double-click that arrives while the first is still being handled is dropped.
        ' The handler either brings forward the detail window already open for this teacher or
        ' opens a new one after setting gintTNO.
        Static busy As Boolean
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        Dim INDEX As Integer = eventSender.Tag
        On Error GoTo PIC1DB_EDIT_ERR
        If busy Then
            Exit Sub
        Else
            busy = True
            gintTNO = INDEX
            Me.WindowState = FormWindowState.Normal
            Dim frm2 As Object
            For Each frm2 In mdi2020.Instance.MdiChildren
                If "frmTeachS" = frm2.Name Then
                    If Val(frm2.LblTeach.Text) = INDEX Then
                        frm2.Show()
                        frm2.WindowState = 0
                        frm2.BringToFront()
                        busy = False
                        Exit Sub
                    End If
                End If
            Next
            Dim frmtmp As New frmTeachS
            frmtmp.Show()
            frmtmp.BringToFront()
        End If
        busy = False
        Application.DoEvents()
        Exit Sub
PIC1DB_EDIT_ERR:
        Application.DoEvents()
        Resume PIC1DB_RESUME
PIC1DB_RESUME:
        busy = False
        MsgBox("メモリまたはディスク容量が不足してきました", MsgBoxStyle.OkOnly, "システムリソース不足")
        Application.DoEvents()
    End Sub
	
	Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' MouseButtons.Left is &H100000 and MouseButtons.Right is &H200000, so the division gives
        ' 2 for a right click.
        Dim BtnIndex As Integer = eventArgs.Button \ &H100000
        Dim isCTL As Integer = System.Math.Abs(CInt((Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim sX As Single = eventArgs.X
        Dim sY As Single = eventArgs.Y
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        Dim INDEX As Integer = eventSender.Tag
        If BtnIndex = 2 Then	'// 右クリック
            ' The teacher index and the current page are stored in popupDEF1 before the shared
            ' popupTeach menu opens at the click position.
            popupDEF1.popTINDEX = INDEX
            popupDEF1.gcurPoint = CurPoint
            mdi2020.Instance.popupTeach.Show(eventSender, sX, sY)
        End If
    End Sub

    Public Sub Picture1_Paint(ByVal eventSender As Object)
        ' Shared by all tiles. A call that arrives while another tile is being drawn returns
        ' without drawing; this can happen through the DoEvents at the end.
        Static busy As Boolean
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        Dim ITEM As Integer
        Dim idd As Integer
        Dim ihh As Integer
        Dim Sx As Single
        Dim Sy As Single
        Dim iNum As Integer
        Dim ZSZ As Single
        Dim KNUM As Integer
        Dim rtn As Integer
        Dim TJsuCHK As Integer
        Dim tItemTeachTcount As Integer
        Dim tItemGTcnt As Integer
        Dim tItemJTLP2 As Integer
        Dim tItemJTLP3 As Integer
        Dim rsx As Single
        Dim rsy As Single

        ZSZ = 2
        ITEM = Index
        If ITEM > gintTeach Or Not Me.Visible Then Exit Sub
        On Error Resume Next
        ' Hidden tiles are skipped, and so is every tile while fonSZ is 0, that is, before the
        ' first layout.
        If Picture1(ITEM).Visible = False Or fonSZ = 0 Then Exit Sub
        If busy Then Exit Sub
        busy = True

        ClsP(Picture1(ITEM))
        Dim g As Graphics = Graphics.FromImage(Picture1(ITEM).Image)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        '名称にカラーを使用の時の情報表示
        If gintTColorFlg > 0 Then
            ' With color display on, the name uses the teacher's OLE color; otherwise it uses OLE
            ' 0.
            Picture1(ITEM).ForeColor = ColorTranslator.FromOle(Teach(ITEM).lngColor)
        Else
            Picture1(ITEM).ForeColor = ColorTranslator.FromOle(0)
        End If

        Picture1(ITEM).Font = CFontSize(Picture1(ITEM).Font, fonSZ)
        rsx = 1
        rsy = 0
        ' The name is always drawn at the top of the tile. The view below it depends on MojFLGT
        ' and _Option1_0.
        Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strName))
        If MojFLGT = 0 Then
            ' Grid view: one cell per day column and hour row, each cell shifted 10% of a column
            ' and 20% of a row inside its step, starting below the name line.
            For idd = 1 To gintDay
                Sx = pXX * (idd - 1) + pXX * 0.1
                For ihh = 1 To gintHour
                    Sy = pYY * (ihh - 1) + fonSZW + pYY * 0.2
                    iNum = Teach(ITEM).iOPT.iNM(idd, ihh)
                    Select Case iNum
                        Case 90, 91
                            iNum = 41 '級会
                        Case 99
                            iNum = 49 '// 総合相談
                    End Select
                    ' The first HOPT code of the slot's InTeach2020 entry can replace the
                    ' teacher's own iNum. Codes 0 to 9 leave iNum unchanged, and each listed
                    ' higher code sets its own value.
                    Select Case InTeach2020(ITEM).DDHH(idd)(ihh).intHOPT(1)
                        Case 0, 1, 2, 3 '指示なし 優先  回避 通常
                        Case 4, 5, 6, 7, 8, 9 '  TT 担任 クラブ, 複数クラス合同
                        Case 10 ' T自動
                            iNum = 2
                        Case 11, 12, 13 ' T 非常勤
                            iNum = 58
                        Case 20 ' - ﾀｲﾑ
                            iNum = 6
                        Case 21, 22, 23
                            iNum = 62 ' 空きコマ
                        Case 30
                            iNum = 3 ' a まとめ取り
                        Case 31, 32, 33 ' c 講座
                            iNum = 59
                        Case 40 ' z 補習指導C  
                            iNum = 4
                        Case 41, 42, 43 ' b 部活動, 分掌
                            iNum = 60
                        Case 90, 91 '  D 職員指導
                            iNum = 41
                        Case 99 '  Ｙ 総合相談
                            iNum = 49
                    End Select

                    PRcaMaker(ClsO(iNum), g, Sx, Sy, pX, pY)
                    ' A red outline marks the cell when the global mask is on (entry 0,0 non-zero)
                    ' and the slot's mask is positive. It is also drawn when the teacher mask
                    ' applies or fTeachMASKCheck accepts the slot's first lesson entry.
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(idd, ihh) > 0 Then
                        POLNMaker(g, Sx, Sy, Sx + pX, Sy + pY, RGB(255, 0, 0), ZSZ)
                    End If
                    If (gintTeachMASK > 0 And Teach(ITEM).optMASK > 0) Or _
                         fTeachMASKCheck(InTeach2020(ITEM).DDHH(idd)(ihh).intNum(1), _
                                            InTeach2020(ITEM).DDHH(idd)(ihh).intHOPT(1), _
                                            InTeach2020(ITEM).DDHH(idd)(ihh).intKnum(1)) Then
                        POLNMaker(g, Sx, Sy, Sx + pX - 1, Sy + pY, RGB(255, 0, 0), ZSZ)
                    End If

                    'A合併クラスのハイライト
                    If fClassMASKCheck(InTeach2020(ITEM).DDHH(idd)(ihh).intNum(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intHOPT(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intKnum(1)) Then

                        POLNMaker(g, Sx, Sy + pY / 2, Sx + pX - 1, Sy + pY / 2, RGB(255, 0, 0), ZSZ)
                    End If

                    'A授業種のハイライト
                    If fLessonMASKCheck(InTeach2020(ITEM).DDHH(idd)(ihh).intNum(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intHOPT(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intKnum(1)) Then
                        POLNMaker(g, Sx, Sy + pY / 2, Sx + pX - 1, Sy + pY / 2, RGB(255, 0, 0), ZSZ)
                    End If

                    If RyakFLGT = 1 Then
                        ' intCCgetin returns a class index for the slot's first lesson entry, and
                        ' 0 draws nothing. For any other index, the class short name is written
                        ' over the cell in the class color or OLE 0.
                        rtn = intCCgetin(InTeach2020(ITEM).DDHH(idd)(ihh).intNum(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intHOPT(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intJnum(1), _
                                        InTeach2020(ITEM).DDHH(idd)(ihh).intKnum(1), 4, ITEM)

                        KNUM = rtn
                        If KNUM <> 0 Then
                            If gintCColorFlg > 0 Then
                                Picture1(ITEM).ForeColor = ColorTranslator.FromOle(Class_Renamed(KNUM).lngColor)
                            Else
                                Picture1(ITEM).ForeColor = ColorTranslator.FromOle(0)
                            End If
                            ' The 80% font and the class color remain on the box for the later
                            ' cells of this tile. The next call resets the font at the top of the
                            ' method.
                            Picture1(ITEM).Font = CFontSize(Picture1(ITEM).Font, fonSZ * 0.8)
                            rsx = CSng(Sx - pXX * 0.12F)
                            rsy = CSng(Sy - pYY * 0.01)
                            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Class_Renamed(KNUM).strName2))

                        End If
                    End If
                Next ihh
            Next idd
        ElseIf _Option1_0.Checked Then
            ' Attribute view: the names and strZoku fields go on fixed lines, about one fonSZ
            ' apart, in a font 70% of fonSZ. A blank strZoku3 is shown with the no-homeroom text.
            Picture1(ITEM).Font = CFontSize(Picture1(ITEM).Font, fonSZ * 0.7)
            rsx = fonSZ * 0.166
            rsy = fonSZ * 1.333
			Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strName1))

            rsx = fonSZ * 0.166
            rsy = fonSZ * 2.333
            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strName2))

            rsy = fonSZ * 3.333
            rsx = fonSZ * 0.166
            If Trim(Teach(ITEM).strZoku5) = "非常勤" Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "非常勤")
            End If

            rsx = 0
            rsy = fonSZ * 4.333
            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strZoku1))

            rsx = fonSZ * 2.666
            rsy = fonSZ * 4.333
            If Trim(Teach(ITEM).strZoku3) = "" Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "担任なし")
            Else
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strZoku3))
            End If

            rsx = 0
            rsy = fonSZ * 5.733
            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strZoku2))

            rsx = 0
            rsy = fonSZ * 6.866
            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Trim(Teach(ITEM).strZoku4))

            rsx = 0
            rsy = fonSZ * 8
            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, Teach(ITEM).strZoku6)
        Else
            ' Option view: each teacher option prints its line only when it is set, at a fixed
            ' row. Unset options therefore leave gaps rather than shifting the later lines up.
            Picture1(ITEM).Font = CFontSize(Picture1(ITEM).Font, fonSZ * 0.7F)
            rsx = fonSZ * 0.166
            rsy = fonSZ * 1.333
            If Trim(Teach(ITEM).strZoku5) = "非常勤" Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "非常勤")
            End If

            rsy = fonSZ * 1.333
            rsx = fonSZ * 3.666
            If Teach(ITEM).optRENZOK = 1 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "連続可")
            End If

            rsx = fonSZ * 0.166
            rsy = fonSZ * 2.333
            If Teach(ITEM).optMAX > 0 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "１日 " & CStr(Teach(ITEM).optMAX) & " ｈまで")
            End If

            rsx = fonSZ * 0.166
            rsy = fonSZ * 3.333
            If Teach(ITEM).optRENs > 0 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "連続 " & CStr(CInt(Teach(ITEM).optRENs)) & " ｈまで")
            End If

            rsx = fonSZ * 0.666
            rsy = fonSZ * 4.333
            If Teach(ITEM).optRENBRK = 0 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "昼休みで区切る")
            End If
            '授業終了後の時間空け
            rsx = fonSZ * 0.166
            rsy = fonSZ * 5.333
            If Teach(ITEM).opt1JKN = 1 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "休憩不要")
            ElseIf Teach(ITEM).optNJKN > 0 Then
                rsx = fonSZ * 0.166
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "１日に " & CStr(Teach(ITEM).optNJKN) & "ｈは空ける")
            End If
            '授業開始後に空ける禁制時間
            rsx = fonSZ * 0.666
            rsy = fonSZ * 6.333
            If Teach(ITEM).opt1JKin > 0 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "禁制＝空き時間")
            End If
            '確保枠
            rsx = fonSZ * 0.666
            rsy = fonSZ * 7.333
            If Teach(ITEM).optGOZEN > 0 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "午前に確保")
            End If
            ' 同クラス2度なし
            rsx = fonSZ * 0.166
            rsy = fonSZ * 8.333
            If Teach(ITEM).optONAJ = 1 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "同ｸﾗｽ2度なし")
            End If
            ' 同クラス連続なし
            rsx = fonSZ * 0.166
            rsy = fonSZ * 9.333
            If Teach(ITEM).optTCLSRen = 1 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "同ｸﾗｽ連続なし")
            End If
            ' 違う学年が連続しない
            rsx = fonSZ * 0.166
            rsy = fonSZ * 10.333
            If Teach(ITEM).optGakunen = 1 Then
                Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "違う学年連続なし")
            End If
            '授業数の表示
            rsx = fonSZ * 0.166
            rsy = fonSZ * 11.333
            Picture1(ITEM).Font = CFontSize(Picture1(ITEM).Font, fonSZ / 2)
            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, "授業時数")
            Picture1(ITEM).Font = CFontSize(Picture1(ITEM).Font, fonSZ * 0.7F)
            rsx = fonSZ * 0.166
            rsy = fonSZ * 11.867
            ' The count line shows tItemJTLP2, followed by tItemTeachTcount and tItemGTcnt in
            ' brackets, as they stand after fTJcheck. A positive result from fTJcheck turns the
            ' line OLE 255.
            TJsuCHK = fTJcheck(ITEM, tItemTeachTcount, tItemGTcnt, tItemJTLP2, tItemJTLP3)
            If TJsuCHK > 0 Then Picture1(ITEM).ForeColor = ColorTranslator.FromOle(255)

            Call PSTRMaker(rsx, rsy, Picture1(ITEM).Font, Picture1(ITEM).ForeColor, g, CStr(tItemJTLP2) & "h (" & tItemTeachTcount & "+" & tItemGTcnt & ")")

            ' ForeColor is reset after the count line is drawn.
            Picture1(ITEM).ForeColor = ColorTranslator.FromOle(&H80000012)
        End If
        ' The Graphics is released before busy clears. DoEvents then lets queued messages run,
        ' which may call this method again for another tile.
        g.Dispose()
        busy = False
        Application.DoEvents()

    End Sub

    Private Sub frmTeachA_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Once the form is shown, OnResize raises the Resize handler, which lays out the tiles
        ' because sFin is True by then.
        Me.OnResize(e)
    End Sub

    Private Sub Command7_Click(sender As Object, e As EventArgs) Handles Command7.Click
        frmTeachOPTSel.Instance.Show()
        ' BringToFront is called only when the options window actually became visible.
        If frmTeachOPTSel.Instance.Visible Then frmTeachOPTSel.Instance.BringToFront()
    End Sub

    Private Sub frmTeachA_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Each tile box is disposed explicitly on close, because layouts may have taken it out of
        ' Controls, and the form disposes only the controls it still holds.
        Array.ForEach(Me.Picture1, Sub(pBx As PictureBox)
                                       If Not pBx.IsDisposed Then
                                           pBx.Dispose()
                                       End If
                                   End Sub)
    End Sub
End Class

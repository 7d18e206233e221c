' Shows each entry of the global Sentaku array as a tile on this MDI child form and handles
' paging, zoom and display options for those tiles. Check box and button handlers update shared
' globals such as SAViewFLG, gintSColorFlg, gintSWide, ViewXpS and ViewYpS, then repaint.
' frmSentakuA_Paint works out how many tiles fit per page and places the PictureBoxes for the
' current page. It then calls Picture1_Paint, which draws either a day-by-hour grid or a per-row
' text list into each tile's image. Double-click and right-click hand the tile's index to
' frmSJyugyo or to the popup menu, and closing the form saves sizes with SaveSetting.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
''' <summary>
''' One instance is reused through Instance; each tile's PictureBox Tag holds the Sentaku index it
''' shows, and the handlers read that Tag to know which entry was acted on.
''' </summary>
Public Class frmSentakuA
#Region "Singleton Form Pattern"
	'シングルトン版用
	Private Shared _instance As frmSentakuA
	''' <summary>
	''' Creates a new form whenever the cached one is missing or has been disposed, so reopening
	''' after Close gives a fresh form rather than a disposed object.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmSentakuA
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmSentakuA
			End If
			Return _instance
		End Get
	End Property
#End Region
	
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
		' The form is parented to the main MDI window and that window is shown here, so any first
		' use of Instance also brings up the main window.
		Me.MdiParent = BelneDex.mdi2020.Instance
		BelneDex.mdi2020.Instance.Show()
	End Sub
	
	''' <summary>
	''' Number of tile columns per page, derived from form width and ViewXpS; zero makes
	''' frmSentakuA_Paint return at once, which is how the form is kept from drawing before Load and
	''' after closing.
	''' </summary>
	Dim XX As Integer
	''' <summary>
	''' Tiles per page, always XX times yy.
	''' </summary>
	Dim Pcount As Integer
	Dim yy As Integer
	''' <summary>
	''' One-based index in Sentaku of the first tile on the current page.
	''' </summary>
	Dim CurPoint As Integer
	
	
	Dim modeFLG As Integer
	Dim updateFLG As Integer
	Dim popupMODE As Integer

	''' <summary>
	''' Base font size for tile text, recomputed on every paint from ViewXpS and ViewYpS; zero
	''' blocks Picture1_Paint.
	''' </summary>
	Dim fonSZ As Single '---2/15---
	Dim fonSZW As Single
	''' <summary>
	''' pX and pY are the drawn size of one grid cell; pXX and pYY are the slightly larger step
	''' between cells, which leaves a gap between them.
	''' </summary>
	Dim pX As Single
	Dim pY As Single
	Dim pXX As Single
	Dim pYY As Single
	''' <summary>
	''' Indexed by Sentaku entry number; layout only uses slots 1 to gintSJyugyo.
	''' </summary>
	Public Picture1() As PictureBox
	Dim busy As Integer
	''' <summary>
	''' While False, the check box and resize handlers return without acting.
	''' </summary>
	Dim sFin As Boolean = True

    Public Check3() As CheckBox
    Public PBOX() As PictureBox
	
	
	'2009/04/25
	'追加
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
		' Skips changes made while the form is not ready, so setting the box in code does not act
		' twice.
		If sFin = False Then Exit Sub
		' SAViewFLG(6) chooses between the grid drawing (0) and the text list drawing (non-zero)
		' in Picture1_Paint.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			'2009/07/08追加
			SAViewFLG(6) = 1
			Frame1.Visible = True
		Else
			SAViewFLG(6) = 0
			Frame1.Visible = False
		End If
		frmSentakuA_Paint(Me)
	End Sub
	
	Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
		Dim ix, jx, kc As Integer
		Dim buff As String
			If sFin = False Then Exit Sub
		If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Automatic colouring is offered only when no entry has a colour yet; kc becomes 1 as
			' soon as one non-zero lngColor is found.
			gintSColorFlg = 1
			If gintSJyugyo > 0 Then
				kc = 0
				For ix = 1 To gintSJyugyo
					If Sentaku(ix).lngColor <> 0 Then
						kc = 1
						Exit For
					End If
				Next 
				If kc = 0 Then
					If MsgBox("カラーを自動設定しますか", MsgBoxStyle.YesNo, "カラーの使用") = MsgBoxResult.Yes Then
						For ix = 1 To gintSJyugyo
							Sentaku(ix).lngColor = 0
						Next 
						buff = ""
						jx = 0
						' Entries are grouped by the first three characters of the name, padded
						' with spaces. For the names MatA, MatB, EngA, MatC: MatA gets table
						' colour 1, MatB copies the colour of the entry before it, EngA gets
						' colour 2, and MatC first takes colour 3 but the backward search then
						' finds MatA and reuses colour 1.
						For ix = 1 To gintSJyugyo
							If Sentaku(ix).lngColor = 0 Then
								If VB.Left(Sentaku(ix).strName & "   ", 3) <> buff Then
									buff = VB.Left(Sentaku(ix).strName & "   ", 3)
									jx = jx + 1
									' The colour table is used in a cycle of 32, so the 33rd new
									' prefix gets colour 1 again.
									If jx > 32 Then jx = 1
									Sentaku(ix).lngColor = glngColorTBL(jx)
									If ix > 1 Then
										For kc = ix - 1 To 1 Step -1
											If VB.Left(Sentaku(kc).strName & "   ", 3) = buff Then
												Sentaku(ix).lngColor = Sentaku(kc).lngColor
												kc = 0
												Exit For
											End If
										Next 
									End If
								Else
									Sentaku(ix).lngColor = Sentaku(ix - 1).lngColor
								End If
							End If
						Next 
					End If
				End If
			End If
		Else 
			gintSColorFlg = 0
		End If
		
		sfrmPaintALL()
	End Sub
	
	Private Sub Check3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim i As Integer
		If sFin = False Then Exit Sub
		' The CheckBox Tag must equal its slot in Check3, since that number indexes SAViewFLG
		' directly.
		Dim Index As Integer = eventSender.Tag
		If Check3(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
			SAViewFLG(Index) = 1
		Else 
			SAViewFLG(Index) = 0
		End If
		
		' SAViewFLG(0) keeps the count of shown columns 1 to 5; Picture1_Paint divides the tile
		' width by it.
		SAViewFLG(0) = 0
		For i = 1 To 5
			If SAViewFLG(i) = 1 Then
				SAViewFLG(0) = SAViewFLG(0) + 1
			End If
		Next 
		' At least one column must stay visible. Re-checking the box raises this handler again,
		' which then takes the checked path before this call goes on.
		If SAViewFLG(0) = 0 Then
			MsgBox("表示する項目を少なくとも１つ選んでください", MsgBoxStyle.Exclamation, "表示選択エラー")
			SAViewFLG(0) = 1
			SAViewFLG(Index) = 1
			Check3(Index).CheckState = System.Windows.Forms.CheckState.Checked
		End If
		frmSentakuA_Paint(Me)
	End Sub
	
	Private Sub Check4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.CheckStateChanged
		If sFin = False Then Exit Sub
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			gintSWide = 1
		Else 
			gintSWide = 0
		End If
		' The wide setting is stored in the application settings so it carries over to the next
		' session.
		SaveSetting("belneDexT", "OPTION", "SWIDE", CStr(gintSWide))
		' Each day takes 60 units per unit of fonSZ, plus 35 more when wide. With fonSZ 5 and 5
		' days, ViewXpS goes from 1500 to 2375. This is skipped while fonSZ is still zero, before
		' any paint.
		If fonSZ <> 0 Then
			ViewXpS = CInt(gintDay * 60 * fonSZ + gintSWide * gintDay * 35 * fonSZ)
		End If
		frmSentakuA_Paint(Me)
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		On Error Resume Next
		Me.Close()
	End Sub
	
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
		giJIDJS = 1
		giJIDSS = 0
		frmJID.Instance.ShowDialog(mdi2020.Instance)
	End Sub
	
	Public Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		gintUpdateFlg = 1
		' Called with the index the new entry is about to take, before gintSJyugyo is increased.
		sItteS(gintSJyugyo + 1)
		
		gintSJyugyo = gintSJyugyo + 1
		' The array is kept one slot longer than the last used index.
		ReDim Preserve Sentaku(gintSJyugyo + 1)
		
		Sentaku(0).strName = ""
		Sentaku(0).strName1 = ""
		Sentaku(0).strName2 = ""
		
		Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
		Sentaku(gintSJyugyo).intNum = gintSJyugyo
		' The new entry gets its own copy of the base layout array, so editing iOPT does not
		' change gintKihon.iNM.
		Sentaku(gintSJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
		
		Sentaku(gintSJyugyo).strName = "選択" & CStr(gintSJyugyo)
		Sentaku(gintSJyugyo).strName1 = ""
		Sentaku(gintSJyugyo).strName2 = ""
		
		Sentaku(gintSJyugyo).JName(0) = ""
		Sentaku(gintSJyugyo).JName1(0) = ""
		Sentaku(gintSJyugyo).JName2(0) = ""
		
		Sentaku(gintSJyugyo).numMAX = 1
		
		Sentaku(gintSJyugyo).JName(1) = ""
		Sentaku(gintSJyugyo).JName1(1) = ""
		Sentaku(gintSJyugyo).JName2(1) = ""
		' An entry starts with one row whose intHOPT is 30; in the grid drawing this value maps to
		' cell style 3.
		Sentaku(gintSJyugyo).intHOPT(1) = 30
		
		Sentaku(gintSJyugyo).intJnum(1) = 1
		Sentaku(gintSJyugyo).intKnum(1) = 1
		
		gstrSNAME = Trim(Sentaku(gintSJyugyo).strName)
		gstrSNAME1 = Trim(Sentaku(gintSJyugyo).strName1)
		gstrSNAME2 = Trim(Sentaku(gintSJyugyo).strName2)
		' Out-of-range values for gintSTANI, outside 1 to 32, are reset to 4.
		If gintSTANI <= 0 Or gintSTANI > 32 Then gintSTANI = 4
		
		gintSNameSS = gintSJyugyo
		gintSNameSFlg = 0
		frmSJyugyo.Instance.SentakuCHG()
		
		If frmSJyugyo.Instance.Visible = False Then frmSJyugyo.Instance.Show()
		If frmSJyugyo.Instance.ComboS.Items.Count >= 1 Then
			
			
			' Selects the last combo item, which is expected to be the entry just added.
			frmSJyugyo.Instance.ComboS.SelectedIndex = frmSJyugyo.Instance.ComboS.Items.Count - 1
		End If
		Dim Res As DialogResult
		Res = frmSName.Instance.ShowDialog(mdi2020.Instance)
		'「キャンセル」で閉じればキャンセル。
		If Res <> DialogResult.Cancel Then
			'「キャンセル」で閉じたのでなければ、初期設定では授業設定□を開いておく☆
		Else
			'  「キャンセル」で閉じたなら  ☆
			If frmSJyugyo.Instance.Visible Then frmSJyugyo.Instance.Close()
		End If
		
		SentakuPrepareAI()

        sfrmPaintALL()
	End Sub
	
	Public Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Tag 0 pages forward, 1 pages back, 2 zooms in and 3 zooms out.
		Dim Index As Integer = eventSender.Tag
		On Error Resume Next
		' This static flag, not the busy field, keeps a click from being handled while another is
		' still running.
		Static busy As Boolean = False
		
		If busy = True Then Exit Sub
		busy = True
		'2009/04/25
		Select Case Index
			Case 0
				' Moves forward only if the next page has at least one entry. With 10 entries,
				' Pcount 4 and CurPoint 9, the sum 13 is over 10, so the page does not move.
				If CurPoint + Pcount <= gintSJyugyo Then
					CurPoint = CurPoint + Pcount
					frmSentakuA_Paint(Me)
				End If
			Case 1
				If CurPoint > 1 Then
					CurPoint = CurPoint - Pcount
					If CurPoint < 1 Then CurPoint = 1
					frmSentakuA_Paint(Me)
				End If
			Case 3
				' CShort(True) is -1, so the step is 1 below fonSZ 10 and 2 from there on. 6
				' becomes 5, and 12 becomes 10. The result is kept in ViewXpS and ViewYpS because
				' frmSentakuA_Paint derives fonSZ again from them.
				If fonSZ > 2 Then
					fonSZ = fonSZ - 2 - CShort(fonSZ < 10)
					ViewXpS = CInt(gintDay * 60 * fonSZ + gintSWide * gintDay * 35 * fonSZ)
					ViewYpS = CInt(gintHour * 40 * fonSZ + 40 * fonSZ)
					frmSentakuA_Paint(Me)
				End If
			Case 2
				' Zooming in stops once the tile width would pass the MDI window width scaled by
				' 15, the same scale used for ViewXpS.
				If ViewXpS + (gintDay * 40) < 15 * mdi2020.Instance.Width Then
					fonSZ = fonSZ + 2 + CShort(fonSZ < 10) '--2/15--
					ViewXpS = CInt(gintDay * 60 * fonSZ + gintSWide * gintDay * 35 * fonSZ)
					ViewYpS = CInt(gintHour * 40 * fonSZ + 40 * fonSZ)
					frmSentakuA_Paint(Me)
				End If
		End Select
		
		
		busy = False
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		frmSSort.Instance.ShowDialog(mdi2020.Instance)
		' frmSJyugyo.SNo is remapped to the sorted position of the entry it pointed at. This is
		' done before ReNumSJyugyo, which renumbers intNum and would make the match impossible
		' afterwards.
		If frmSJyugyo.Instance.Visible = True Then
			For kw As Integer = 1 To gintSJyugyo
				If Sentaku(kw).intNum = frmSJyugyo.Instance.SNo Then frmSJyugyo.Instance.SNo = kw : Exit For
			Next 
		End If
		ReNumSJyugyo(gintSJyugyo)
		sJSSETALL(False)
		sfrmPaintALL()
	End Sub
	
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		Dim wno As Integer
		
		SelSentaku = 0
		' Keeps the count from before the delete dialog so that ReNumSJyugyo is given the old
		' size.
		wno = gintSJyugyo
		FrmSDelNew.Instance.ShowDialog(mdi2020.Instance)
		ReNumSJyugyo(wno)
		sfrmPaintALL()
	End Sub
	
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Static fInK As Boolean
		Dim Imsg As Integer
		' Static flag that blocks a second search while the input box is open.
		If fInK = True Then Exit Sub
		fInK = True
		On Error Resume Next
		If gintSJyugyo > 0 Then
			Dim ixB As Integer
			Dim strNULL As String
			
			Imsg = 0
			'２．６　検索キーワードの都度指定を可能に□☆（＾～＾）
			strNULL = InhInputBox("検索する選択授業名を入力してください" & vbCr & vbCr & "選択授業名に検索文字列が含まれている最初に見つけた選択合同展開TT授業を選択し選択授業設定ウインドウを開きます", "選択授業名の検索", "", -1, -1)
			
			If strNULL <> "" Then
				For ixB = 1 To gintSJyugyo
					' The first entry whose trimmed name contains the trimmed search text wins.
					' The combo index is set to the entry number, so combo positions must line up
					' with Sentaku indices.
					If InStr(Trim(Sentaku(ixB).strName), Trim(strNULL)) <> 0 Then
						Imsg = 1
						frmSJyugyo.Instance.Show()
						frmSJyugyo.Instance.BringToFront()
						frmSJyugyo.Instance.ComboS.SelectedIndex = ixB '---2/20---
						Exit For
					End If
				Next ixB
				If Imsg = 0 Then MsgBox("[" & strNULL & "]を含む選択合同展開TT授業が見つかりませんでした", MsgBoxStyle.Critical, "選択授業名の検索")
			End If
		End If
		
		fInK = False
	End Sub
	
	Private Sub frmSentakuA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Handlers are removed before being added, so loading the form again does not attach them
		' twice.
		RemoveHandler _Command3_0.Click, AddressOf Command3_Click
		AddHandler _Command3_0.Click, AddressOf Command3_Click
		RemoveHandler _Command3_1.Click, AddressOf Command3_Click
		AddHandler _Command3_1.Click, AddressOf Command3_Click
		RemoveHandler _Command3_2.Click, AddressOf Command3_Click
		AddHandler _Command3_2.Click, AddressOf Command3_Click
		RemoveHandler _Command3_3.Click, AddressOf Command3_Click
		AddHandler _Command3_3.Click, AddressOf Command3_Click
		' Slot 0 is a placeholder that is never shown, so check boxes 1 to 5 line up with
		' SAViewFLG(1) to SAViewFLG(5).
		Check3 = New System.Windows.Forms.CheckBox() {New System.Windows.Forms.CheckBox, New System.Windows.Forms.CheckBox, New System.Windows.Forms.CheckBox, New System.Windows.Forms.CheckBox, New System.Windows.Forms.CheckBox, New System.Windows.Forms.CheckBox}
		Check3(1) = _Check3_1
		Check3(2) = _Check3_2
		Check3(3) = _Check3_3
		Check3(4) = _Check3_4
		Check3(5) = _Check3_5
		RemoveHandler _Check3_1.CheckStateChanged, AddressOf Check3_CheckStateChanged
		RemoveHandler _Check3_2.CheckStateChanged, AddressOf Check3_CheckStateChanged
		RemoveHandler _Check3_3.CheckStateChanged, AddressOf Check3_CheckStateChanged
		RemoveHandler _Check3_4.CheckStateChanged, AddressOf Check3_CheckStateChanged
		RemoveHandler _Check3_5.CheckStateChanged, AddressOf Check3_CheckStateChanged
		AddHandler _Check3_1.CheckStateChanged, AddressOf Check3_CheckStateChanged
		AddHandler _Check3_2.CheckStateChanged, AddressOf Check3_CheckStateChanged
		AddHandler _Check3_3.CheckStateChanged, AddressOf Check3_CheckStateChanged
		AddHandler _Check3_4.CheckStateChanged, AddressOf Check3_CheckStateChanged
		AddHandler _Check3_5.CheckStateChanged, AddressOf Check3_CheckStateChanged
		Dim i As Integer
		Dim Imsg As Integer
		On Error Resume Next
		Me.Enabled = False
		
		Imsg = 0
		modeFLG = 0
		updateFLG = 0
		popupMODE = 0
		CurPoint = 1
		
		sJSSETALL(False)
		
		'2009/04/25追加
		On Error GoTo BBB
		sFin = True
		'授業属性情報にcheck2を使用する
		Check1.CheckState = CType(SAViewFLG(6), CheckState)
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			Frame1.Visible = True
		Else
			Frame1.Visible = False
		End If
		'授業情報のＣＯカラーフラグをonにする
		Check2.CheckState = CType(gintSColorFlg, CheckState)
		'表示項目の表示非表示設定
		For i = 1 To 5
			Check3(i).CheckState = CType(SAViewFLG(i), CheckState)
		Next 
		'フォームの大きさ設定　4800 x 8400
		If ViewXFS = 0 Then
			' ViewXFS and ViewYFS are saved as 15 times the pixel size when the form closes, and
			' are divided back by 15 here.
			Me.Width = 601
			Me.Height = 311
		Else
			Me.Width = CInt(0.06666666666666667 * ViewXFS)
			Me.Height = CInt(0.06666666666666667 * ViewYFS)
		End If
		If ViewXpS = 0 Then
			' Default tile size is 300 units per day (475 when wide) across, and 130 per hour plus
			' one header row down.
			ViewXpS = gintDay * 300 + 175 * gintSWide * gintDay
			ViewYpS = gintHour * 130 + 130
		End If
		'１ページに表示できる個数を求める
		XX = CInt(Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpS * 1.05)))
		yy = CInt(Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpS * 1.05)))
		If XX = 0 Then XX = 1
		If yy = 0 Then yy = 1
		Pcount = XX * yy
		' Resizes the tile array and then makes sure there is one PictureBox for each entry.
		PictureBoxARM(Picture1, gintSJyugyo, False)
		'オブジェクト数が最大データ数より少ないとき追加する
		PrePictureBox(Me, Picture1, gintSJyugyo)
		sFin = True
		Call frmSentakuA_Paint(Me) '2011/09/23
		
		' These are set again after painting, in case painting or the handlers changed them.
		If gintSColorFlg = 1 Then
			Check2.CheckState = System.Windows.Forms.CheckState.Checked
		Else 
			Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		If gintSWide = 1 Then
			Check4.CheckState = System.Windows.Forms.CheckState.Checked
		Else 
			Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		
		Me.Enabled = True
		Exit Sub
		
BBB:
		' Error 7 is the runtime's out-of-memory error. The failing statement is retried up to 6
		' times before the form closes; any other error is reported and loading goes on with the
		' next statement.
		Select Case Err.Number
			Case 7
				If Imsg > 5 Then
					MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical, "memory error")
					Me.Close()
					Exit Sub
				End If
				Imsg = Imsg + 1
				Resume
		End Select
		MsgBox("Load Error " & CStr(Err.Number), MsgBoxStyle.Critical, "Load Error")
		Resume Next
	End Sub
	
	Public Sub frmSentakuA_Paint(ByVal eventSender As System.Object)
		Dim i As Integer
		Dim ix, jx, jxx, ixs, ixw, ix1, ix2, ix3, idl As Integer
		Dim iox As Single
		Dim htt As Single
		
		Dim wnum1, wnum2, wnum3, wnum4 As Integer
		
		On Error Resume Next
		' Does nothing before Load has set XX, after closing has cleared it, or while the form is
		' minimized.
		If XX = 0 Or Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
		Check2.CheckState = CType(gintSColorFlg, CheckState)
		
		' A zero gintDAME is raised to 2 for the length of the paint and set back to 0 at the end
		' only if it is still 2.
		If gintDAME = 0 Then gintDAME = 2
		XX = CInt(Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpS * 1.05)))
		' This uses a larger top margin than Load (1120 against 820), so fewer rows can fit. With
		' height 311 and 6 hours, (4665 - 1120) / 955.5 gives 3 rows.
		yy = CInt(Int((15 * Me.Height - 1120 / GSngSysFntHRatio) / (ViewYpS * 1.05)))
		' If not even one tile fits, the form is resized to hold exactly one column or row.
		If XX = 0 Then
			Me.Width = CInt(0.06666666666666667 * (ViewXpS * 1.05))
			XX = 1
		End If
		If yy = 0 Then
			Me.Height = CInt(0.06666666666666667 * (ViewYpS * 1.05 + 1120))
			yy = 1
		End If
		Pcount = XX * yy
		' This reverses the ViewXpS formula, then caps the result by the height limit. With
		' ViewXpS 1500, 5 days and not wide, the width gives 5. With ViewYpS 910 and 6 hours, the
		' height gives about 3.79, so fonSZ is 3.79.
		fonSZ = ViewXpS / (60 + 35 * gintSWide) / gintDay
		If fonSZ > ViewYpS / 40 / gintHour Then fonSZ = ViewYpS / 40 / gintHour
		fonSZW = fonSZ * 1.3F
		pX = 0.06666667F * (ViewXpS - 80) / gintDay * 0.95F
		pXX = 0.06666667F * (ViewXpS - 80) / gintDay * 0.98F
		pY = 0.06666667F * (ViewYpS - (fonSZW * 2) - (80 / GSngSysFntHRatio)) / gintHour * 0.8F
		pYY = 0.06666667F * (ViewYpS - (fonSZW * 2) - (80 / GSngSysFntHRatio)) / gintHour * 0.88F
		If Pcount > 1 Then
			' Snaps CurPoint to the start of its page for the current Pcount. Example: CurPoint 7
			' with Pcount 4 gives Int(1.5)*4+1 = 5.
			CurPoint = CInt(Int((CurPoint - 1) / Pcount) * Pcount + 1)
		End If
		' Returns to the first page when entries were deleted past the current page.
		If CurPoint > gintSJyugyo Then
			CurPoint = 1
		End If
		
		
		Me.SuspendLayout()
		
		If gintSJyugyo >= 0 Then
			' Slot 0 is not a tile, so the array length must be gintSJyugyo plus one.
			If Picture1.Length - 1 <> gintSJyugyo Then
				PrePictureBox(Me, Picture1, gintSJyugyo)
			End If
		End If
		
		If gintSJyugyo > 0 Then
			
			
			For i = 1 To gintSJyugyo
				If i >= CurPoint And i < CurPoint + Pcount Then
					Picture1(i).Width = CInt(0.06666666666666667 * ViewXpS)
					Picture1(i).Height = CInt(0.06666666666666667 * ViewYpS)
					' Tiles fill a page row by row. With XX 5 and Pcount 15, entry 8 goes to
					' column 2, row 1, and entry 18 goes to column 2, row 0 of its page (counting
					' from 0).
					Picture1(i).Left = CInt(0.06666666666666667 * (((i - 1) Mod XX) * ViewXpS * 1.05 + 10))
					Picture1(i).Top = CInt(0.06666666666666667 * (Int(((i - 1) Mod Pcount) / XX) * ViewYpS * 1.05 + 780 / GSngSysFntHRatio))
					Picture1(i).Visible = True
					Picture1_Paint(Picture1(i))
					' Handlers are detached before being attached, so repeated paints leave
					' exactly one of each.
					RemoveHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
					AddHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
					RemoveHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp
					AddHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp
				Else 
					Picture1(i).Visible = False
					' Tiles off the current page are hidden and taken out of the form's controls.
					If Me.Controls.Contains(Picture1(i)) Then Me.Controls.Remove(Picture1(i))
				End If
			Next 
		End If
		
		sFin = True
		' Adds every PictureBox in the array to the form; those hidden above stay invisible.
		Me.Controls.AddRange(Me.Picture1)
		Me.ResumeLayout()
		
		If gintDAME = 2 Then gintDAME = 0
		Exit Sub
		
		
	End Sub
	
	'UPGRADE_WARNING: フォーム frmSentakuA のアクティブ化または非アクティブ化のイベント ハンドラの一部の動作を変更するには、ハンドラに 2 つの新しいパラメータ eventSender および eventArgs が追加されている必要があります。その他のイベント ハンドラは、必要に応じて手動で変更します。
	Private Sub frmSentakuA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		If sFin = False Then Exit Sub
		frmSentakuA_Paint(Me)
	End Sub
	
	'--2/15---
	'UPGRADE_WARNING: フォーム イベント frmSentakuA.Unload には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
	Private Sub frmSentakuA_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		'２．４　最小化の解除を強制して“DCコ”を表示中
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		
		
		On Error Resume Next
		ViewXFS = 15 * Me.Width
		ViewYFS = 15 * Me.Height
		SaveSetting("belneDexT", "SIZE", "ViewXpS", CStr(ViewXpS))
		SaveSetting("belneDexT", "SIZE", "ViewYpS", CStr(ViewYpS))
		SaveSetting("belneDexT", "SIZE", "ViewXFS", CStr(ViewXFS))
		SaveSetting("belneDexT", "SIZE", "ViewYFS", CStr(ViewYFS))
		
		' Zeroing XX stops any later paint call from drawing on the closing form.
		XX = 0
	End Sub
	
	Public Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag
		On Error GoTo ERR1
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		If Index <= gintSJyugyo Then
			frmSJyugyo.Instance.Show()
			' Lets frmSJyugyo finish showing before it is brought forward and its selection is
			' changed.
			System.Windows.Forms.Application.DoEvents()
			frmSJyugyo.Instance.BringToFront()
			frmSJyugyo.Instance.ComboS.SelectedIndex = Index '2009/05/08
		End If
		Exit Sub
ERR1: 
		Resume NEXT200
NEXT200: 
		MsgBox("メモリまたはディスク容量が不足してきました", MsgBoxStyle.OkOnly, "システムリソースが不足")
	End Sub
	
	Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
		' MouseButtons.Left is &H100000 and Right is &H200000, so integer division gives 2 for a
		' right click.
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		Dim Index As Integer = eventSender.Tag
		If Button = 2 Then '右クリック
			'2009/06/10
			'座標x, yを保存
			popupDEF1.popSAINDEX = Index
			popupDEF1.gcurPoint = CurPoint
			mdi2020.Instance.popupSentakuA.Show(CType(eventSender, System.Windows.Forms.Control), CInt(X), CInt(Y))
		End If
	End Sub
	
	Public Sub Picture1_Paint(ByVal eventSender As System.Object)
		Dim Index As Integer = eventSender.Tag
		Dim i1c, i1t, i1l As Integer
		Dim ixs, ixw, i, ix1, ix2, ix3, j, kw, idl, iox, wnum1, wnum2, wnum3, wnum4 As Integer
		Dim x1, x2, y1, y1a, y2 As Single
		Dim pfonSZ, pfonSZW As Single
		Dim nflg As Boolean
		Dim rch As Integer
		Dim buffs As String
		'2009/06/12
		Dim YJmaxC, YJmaxCx, kyNGflg As Integer
		Dim ArrS() As String
		'2011/09/22
		Dim jr As Integer
		Dim pxp, xpin As Single
		Dim pMAXcolm As Integer
		Dim kj1 As Integer
		
		If Index > gintSJyugyo Then Exit Sub
		On Error Resume Next
		
		' Hidden tiles, and paints before fonSZ is known, are skipped.
		If Picture1(Index).Visible = False Or fonSZ = 0 Then Exit Sub
		ClsP(Picture1(Index))
		Dim g As Graphics = Graphics.FromImage(Picture1(Index).Image)
		g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
		Picture1(Index).BackColor = System.Drawing.SystemColors.Control
		'２．２　選択授業設定にて追加した合同展開の相手クラスが消した後に残っている問題☆
		For ix1 = 1 To Sentaku(Index).intCRLTMAX
			If Sentaku(Index).CRLT(ix1).intC = 0 Or Sentaku(Index).CRLT(ix1).intC > gintClass Then
				Picture1(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
				Exit For
			End If
			If Sentaku(Index).CRLT(ix1).intR = 0 Or Sentaku(Index).CRLT(ix1).intR > gintRoom Then
				Picture1(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
				Exit For
			End If
			If Sentaku(Index).CRLT(ix1).intL = 0 Or Sentaku(Index).CRLT(ix1).intL > gintLesson Then
				Picture1(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
				Exit For
			End If
			If Sentaku(Index).CRLT(ix1).intT = 0 Or Sentaku(Index).CRLT(ix1).intT > gintTeach Then
				Picture1(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
				Exit For
			End If
		Next 
		'２．８　選択授業設定デフォルト値変更☆　地点６
		If Sentaku(Index).DisabledJnums IsNot Nothing AndAlso Sentaku(Index).DisabledJnums.Count > 0 Then
			Picture1(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
		End If
		
		If gintSColorFlg > 0 Then
			' The tile colour is used only while entry colouring is on; otherwise black.
			Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Sentaku(Index).lngColor)
		Else 
			Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
		End If
		Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 2)
		x1 = 1
		y1 = 0
		PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, Trim(Sentaku(Index).strName))
		
		If SAViewFLG(6) = 0 Then
			' Each cell starts from gintKihon.iNM for that day and hour. A row j whose intDnum and
			' intHnum match that cell replaces the style according to its intHOPT. When several
			' rows match, the last one wins, and intHOPT 0 to 3 leaves the base style.
			For ix1 = 1 To gintDay
				x1 = pXX * (ix1 - 1) + pXX * 0.1
				For ix2 = 1 To gintHour
					y1a = pYY * (ix2 - 1) + fonSZW * 2
					ix3 = gintKihon.iNM(ix1, ix2)
					If Sentaku(Index).intCRLTMAX > 0 Then
						For j = 1 To Sentaku(Index).numMAX
							If ix1 = Sentaku(Index).intDnum(j) And ix2 = Sentaku(Index).intHnum(j) Then
								Select Case Sentaku(Index).intHOPT(j)
									'無 通常授業のみ
									Case 0, 1, 2, 3
									Case 10 ''選択授業出現
										ix3 = 2
									Case 11, 12, 13 ''選択授業出現逆規制
										ix3 = 58
									Case 20 ''選択授業消去
										ix3 = 6
									Case 21, 22, 23 ''選択授業消去逆規制
										ix3 = 62
									Case 30 ''合同授業出現
										ix3 = 3
									Case 31, 32, 33 ''合同授業出現逆規制
										ix3 = 59
									Case 40 ''合同授業消去
										ix3 = 4
									Case 41, 42, 43 ''合同授業消去逆規制
										ix3 = 60
									Case 90, 91
										ix3 = 41
									Case 99
										ix3 = 49
								End Select
							End If
						Next 
					End If
					PRcaMaker(ClsO(ix3), g, x1, y1a, pX, pY)
				Next 
			Next 
		Else 
			Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)
			x1 = 1
			y1 = fonSZ * 3
			PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, "単位数：")
			Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 1.7)
			x1 = fonSZ * 4.666F
			y1 = fonSZ * 2.333F
			PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, String.Format("{0}", Sentaku(Index).numMAX))
			Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 1.3)
			x1 = fonSZ * 8
			y1 = fonSZ * 2.666F
			PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, Trim(Sentaku(Index).JName(0)))
			Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ / 1.15F)
			' Columns share the tile width equally among the SAViewFLG(0) shown fields, and
			' pMAXcolm is the length budget passed to fstrMoji. With 3 fields shown and wide on,
			' each name gets a budget of 7.
			ixs = SAViewFLG(0) '2012/03/02　３．０テスト２０＠リリースに向けてＣ＃　のバグ修正
			xpin = CSng(Picture1(Index).Width - fonSZ * 0.666F) / ixs
            If ixs = 5 Then pMAXcolm = 3 + gintSWide * 2
            If ixs = 4 Then pMAXcolm = 4 + gintSWide * 2
            If ixs = 3 Then pMAXcolm = 5 + gintSWide * 2
            If ixs = 2 Then pMAXcolm = 8 + gintSWide * 2
            If ixs = 1 Then pMAXcolm = 15
			
			For j = 1 To Sentaku(Index).intCRLTMAX
				' jr is the next free column. A field that is turned off or has an out-of-range
				' index does not use a column, so the later fields move left.
				jr = 0
				x1 = fonSZ * 0.666F + xpin * jr
				' Each CRLT row is drawn 1.3 font heights below the previous one, under the title
				' and the header line.
				y1 = fonSZ * (j + 1) * 1.3F + (fonSZ * 2)
				Dim bol As Integer
				If SAViewFLG(1) = 1 Then
					' gintJColorFlg picks which related table supplies the colour of this column:
					' 0 black, 1 class, 2 room, 3 lesson, 4 teacher, and any other value the
					' entry's own colour.
					Select Case gintJColorFlg '2009/05/08
						Case 0
							Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
						Case 1
							Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Sentaku(Index).CRLT(j).intC).lngColor)
						Case 2
							Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(Sentaku(Index).CRLT(j).intR).lngColor)
						Case 3
							Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Sentaku(Index).CRLT(j).intL).lngColor)
						Case 4
							Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(Index).CRLT(j).intT).lngColor)
						Case Else
							Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Sentaku(Index).lngColor)
					End Select
					bol = 1 '2012/09/02
					PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, fstrMoji(Sentaku(Index).JName(j), pMAXcolm, bol))
					jr = jr + 1
				End If
				x1 = fonSZ * 0.666F + xpin * jr
				y1 = fonSZ * (j + 1) * 1.3F + (fonSZ * 2)
				If SAViewFLG(2) = 1 And Sentaku(Index).CRLT(j).intT > 0 And Sentaku(Index).CRLT(j).intT <= gintTeach Then
					If gintTColorFlg > 0 Then
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(Index).CRLT(j).intT).lngColor)
					Else 
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
					End If
					bol = 1 '2012/09/02
					PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, fstrMoji(Teach(Sentaku(Index).CRLT(j).intT).strName, pMAXcolm, bol))
					jr = jr + 1
				End If
				x1 = fonSZ * 0.666F + xpin * jr
				y1 = fonSZ * (j + 1) * 1.3F + (fonSZ * 2)
				If SAViewFLG(3) = 1 And Sentaku(Index).CRLT(j).intL > 0 And Sentaku(Index).CRLT(j).intL <= gintLesson Then
					If gintLColorFlg > 0 Then
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Sentaku(Index).CRLT(j).intL).lngColor)
					Else 
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
					End If
					bol = 1 '2012/09/02
					PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, fstrMoji(Lesson(Sentaku(Index).CRLT(j).intL).strName, pMAXcolm, bol))
					jr = jr + 1
				End If
				x1 = fonSZ * 0.666F + xpin * jr
				y1 = fonSZ * (j + 1) * 1.3F + (fonSZ * 2)
				If SAViewFLG(4) = 1 And Sentaku(Index).CRLT(j).intC > 0 And Sentaku(Index).CRLT(j).intC <= gintClass Then
					If gintCColorFlg > 0 Then
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Sentaku(Index).CRLT(j).intC).lngColor)
					Else 
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
					End If
					bol = 1
					PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, fstrMoji(Class_Renamed(Sentaku(Index).CRLT(j).intC).strName, pMAXcolm, bol))
					jr = jr + 1
				End If
				x1 = fonSZ * 0.666F + xpin * jr
				y1 = fonSZ * (j + 1) * 1.3F + (fonSZ * 2)
				If SAViewFLG(5) = 1 And Sentaku(Index).CRLT(j).intR > 0 And Sentaku(Index).CRLT(j).intR <= gintRoom Then
					If gintRColorFlg > 0 Then
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(Sentaku(Index).CRLT(j).intR).lngColor)
					Else 
						Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
					End If
					bol = 1
					PSTRMaker(x1, y1, Picture1(Index).Font, Picture1(Index).ForeColor, g, fstrMoji(Room(Sentaku(Index).CRLT(j).intR).strName, pMAXcolm, bol))
					jr = jr + 1
				End If
			Next 
		End If
		' The Graphics object is created from the tile's image on every paint, so it is released
		' here.
		g.Dispose()
	End Sub
End Class

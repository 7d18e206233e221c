' Sets up and redraws a grid view whose rows are teachers, classes or room slots and whose columns
' run up to Narabi. Load restores the layout profile chosen by iSizeSEL from registry settings
' under "belneDexT". It then sizes the cells, scrollbars and the Pic1/Pic2/Pic3 pictures, and
' enables the command buttons from the ItteModosi counters. Paint and ReDesigner each rebuild the
' flat room index vRoomNo, clear Pic1 and call Disp1 for every cell through one Graphics on
' Pic1.Image. Load sets sFin to True only at its very end, and ReDesigner returns while sFin is
' False, so resizes before then redraw nothing.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmTenall2
	Inherits System.Windows.Forms.Form
	
	Private Sub frmTenall2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' ReDim Preserve creates the indexed control arrays so the designer controls can be
		' reached by number; Option2 slot 0 is left empty, so profile numbers 1 to 4 index it
		' directly.
		ReDim Preserve Option1(2)
		Option1(0) = _Option1_0
		Option1(1) = _Option1_1
		Option1(2) = _Option1_2
		
		ReDim Preserve Option2(4)
		Option2(1) = _Option2_1
		Option2(2) = _Option2_2
		Option2(3) = _Option2_3
		Option2(4) = _Option2_4
		
		ReDim Preserve Option3(3)
		Option3(0) = _Option3_0
		Option3(1) = _Option3_1
		Option3(2) = _Option3_2
		Option3(3) = _Option3_3
		
		ReDim Preserve Option4(12)
		Option4(7) = _Option4_7
		Option4(10) = _Option4_10
		Option4(12) = _Option4_12
		
		Pic1.ContextMenuStrip = mdi2020.Instance.popITIRAN
		mdi2020.Instance.menuITIRAN.Checked = True
		
		sNarabiSET()
		
		' From here on a failing step, such as CShort on a non-numeric saved string, is skipped
		' and the variable keeps its previous value.
		On Error Resume Next
		
		Array.Clear(gintobiNum, 0, gintobiNum.Length)
		Array.Clear(iCTN, 0, iCTN.Length)
		
		' Numbers each occupied day/hour slot in row-major order; if only (1,2) and (2,1) have iNM
		' > 0, they get 1 and 2 and gintObiMax ends at 2, while empty slots stay 0 from
		' Array.Clear.
		gintObiMax = 0
		Dim l1, l2, sngc, iFlg, iR, iL, ioption As Integer
		For l1 = 1 To gintDay
			For l2 = 1 To gintHour
				If gintKihon.iNM(l1, l2) > 0 Then
					gintObiMax = gintObiMax + 1
					gintobiNum(l1, l2) = gintObiMax
				End If
			Next 
		Next 
		
		' Each of the four profiles lives under key "SIZE1" to "SIZE4", and a saved name replaces
		' the radio caption; the length terms are multiplied by 0, so the font size is 8 for any
		' name length.
		For sngc = 1 To 4
			sAA = CStr(sngc)
			gstrItiranSettei(sngc) = GetSetting("belneDexT", "SIZE" & sAA, "SetteiName", "")
			If gstrItiranSettei(sngc) <> "" Then
				Option2(sngc).Text = gstrItiranSettei(sngc)
				Option2(sngc).Font = NFontSize(Option2(sngc).Font, 8 + ((Len(Trim(gstrItiranSettei(sngc))) > 4) + (Len(Trim(gstrItiranSettei(sngc))) > 6) + (Len(Trim(gstrItiranSettei(sngc))) > 7)) * 0)
			End If
		Next 
		' sAA becomes the active profile's suffix, so every later "SIZE" & sAA read comes from
		' that profile; window position (ATOP/ALEFT) is shared under plain "SIZE".
		iSizeSEL = CShort(GetSetting("belneDexT", "SIZE", "iSizeSEL", 1))
		Option2(iSizeSEL).Enabled = False
		Option2(iSizeSEL).Checked = True
		Option2(iSizeSEL).Enabled = True
		sAA = CStr(iSizeSEL)
		iYOKOFLG = CShort(GetSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", 0))
		BSFLG = GetSetting("belneDexT", "SIZE" & sAA, "BSFLG", True)
		
		ChkDisp2.Visible = True
		gintDisp2 = CShort(GetSetting("belneDexT", "SIZE" & sAA, "DISP2", 1))
		ChkDisp2.CheckState = gintDisp2
		
		If gintUsers >= 5 Then
			Command11.Visible = True
		Else
			Command11.Visible = False
		End If
		
		' Out-of-range values fall back to defaults; note that a Hiritu of 0 or less becomes 8,
		' not its default of 4.
		YMAX = CShort(GetSetting("belneDexT", "SIZE" & sAA, "YMAX", 8))
		If YMAX <= 3 Then YMAX = 8
		
		XMAX = CShort(GetSetting("belneDexT", "SIZE" & sAA, "XMAX", 12))
		If XMAX <= 0 Then XMAX = 12
		
		Hiritu = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Hiritu", 4))
		If Hiritu <= 0 Then Hiritu = 8
		
		gintFontRatio = CShort(GetSetting("belneDexT", "SIZE" & sAA, "FontRatio", 10))
		If gintFontRatio = 12 Or gintFontRatio = 10 Or gintFontRatio = 7 Then Option4(gintFontRatio).Checked = True
		
		' Saved sizes are divided by 15 and any sign is dropped; the default 7830 gives a height
		' of 522 and 14820 gives a width of 988.
		Me.Height = 1 / 15 * Math.Abs(CDbl(GetSetting("belneDexT", "SIZE" & sAA, "TenaHei", 7830)))
		Me.Width = 1 / 15 * Math.Abs(CDbl(GetSetting("belneDexT", "SIZE" & sAA, "Tenawid", 14820)))
		Me.Top = 1 / 15 * Math.Abs(CDbl(GetSetting("belneDexT", "SIZE", "ATOP", 240)))
		Me.Left = 1 / 15 * Math.Abs(CDbl(GetSetting("belneDexT", "SIZE", "ALEFT", 240)))
		
		
		_Check1_0.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk10", 1))
		_Check1_1.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk11", 1))
		_Check1_2.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk12", 0))
		_Check1_3.CheckState = CShort(GetSetting("belneDexT", "SIZE" & sAA, "Chk13", 0))
		
		' Enforces a minimum size: a height of 163 or less becomes 521, and a width of 341 or less
		' becomes 988.
		If 15 * Me.Height <= 2450 Then Me.Height = 521
		If 15 * Me.Width <= 5120 Then Me.Width = 988
		
		Pic1.Height = 1 / 15 * (15 * Me.Height - 2380 - Ydiff - Ydiff * 3 * gintDisp2)
		Pic1.Width = (Me.ClientRectangle.Width - Vbar.Width / GSngSysFntHRatio - 3 / GSngSysFntHRatio)
		
		Nstart = 1
		
		' Flattens rooms into columns of (running number, room, slot within room), with the total
		' kept in (0,0); Room(1).intLEN = 2 and Room(2).intLEN = 1 give (1,1,1), (2,1,2), (3,2,1)
		' and a total of 3.
		ReDim vRoomNo(2, 1)
		iFlg = 0
		For iR = 1 To gintRoom
			ReDim Preserve vRoomNo(2, iFlg + Room(iR).intLEN + 1)
			For iL = 1 To Room(iR).intLEN
				iFlg = iFlg + 1
				vRoomNo(0, iFlg) = iFlg
				vRoomNo(1, iFlg) = iR
				vRoomNo(2, iFlg) = iL
				vRoomNo(0, 0) = iFlg
			Next 
		Next 
		
		iLcnt = _Check1_0.CheckState + _Check1_1.CheckState + _Check1_2.CheckState + _Check1_3.CheckState
		Ydiff = CInt(GetSetting("belneDexT", "SIZE" & sAA, "Ydiff", Pic1.ClientSize.Height / (YMAX + 1.0F)))
		Xdiff = CInt(GetSetting("belneDexT", "SIZE" & sAA, "Xdiff", Ydiff * Hiritu / 5))
		
		' Row height shares the client height minus 122 among YMAX + 5 rows when ChkDisp2 is
		' checked, leaving room for Pic2's three extra rows, otherwise among YMAX + 2; a height of
		' 600 with YMAX 8 gives 478 / 13 ≈ 36.8.
		If ChkDisp2.Checked = True Then
			Ydiff = CSng((Me.ClientRectangle.Height - 122) / (YMAX + 5))
		Else
			Ydiff = CSng((Me.ClientRectangle.Height - 122) / (YMAX + 2))
		End If
		
		If XMAX <= 0 Then XMAX = 1
		If XMAX > Narabi Then XMAX = Narabi
		
		' Falls back to a simpler split when the row height is non-positive, 2 or less, or more
		' than a quarter of the form height.
		If 15 * Me.Height - 2380 - Ydiff <= 0 Or Ydiff <= 2 Or Ydiff * 4 > Me.Height Then Ydiff = (Me.ClientRectangle.Height - 159) / (YMAX + 1.0F)
		
		aida = Ydiff * (1 / 25)
		' Column width, e.g. width 988 and XMAX 12: (14820 − 650) / 13 / 15 ≈ 72.7; Hiritu is then
		' rederived as 5 × Xdiff / Ydiff.
		Xdiff = CSng((15 * Me.Width - 650) / (XMAX + 1) / 15)
		Hiritu = Xdiff / Ydiff * 5
		Xstart = 1
		Ystart = 1
		
		' Font height splits a row among iLcnt text lines plus half a line, scaled by
		' FontRatio/12; Ydiff 36, iLcnt 2 and ratio 10 give 36 / 2.5 × 10 / 12 = 12.
		Pic1.Font = CFontSize(Pic1.Font, Ydiff / (1 / 2 + iLcnt) * gintFontRatio / 12)

		Vbar.Enabled = False
		Hbar.Enabled = False
		Hbar2.Enabled = False
		Slider1.Enabled = False
		
		Vbar.Left = Pic1.Left + Pic1.Width + 1
		Vbar.Top = Pic1.Top
		Vbar.Width = Vbar.Width / GSngSysFntHRatio
		Vbar.Height = Pic1.Height
		Vbar.Minimum = 1
		Vbar.Value = Vbar.Minimum
		
		' Maximum is raised first so the new LargeChange fits the range; the highest reachable
		' value is Maximum − LargeChange + 1, so 30 teachers with YMAX 8 and gintDisp2 1 allow a
		' top row of 26.
		NewLargeChange = (YMAX - gintDisp2 * 3)
		Vbar.Maximum = Vbar.Maximum + NewLargeChange - Vbar.LargeChange
		Vbar.LargeChange = NewLargeChange
		
		If _Option1_0.Checked = True Then
			Vbar.Maximum = gintTeach - YMAX + 3 * gintDisp2 + Vbar.LargeChange
		ElseIf _Option1_1.Checked = True Then 
			Vbar.Maximum = gintClass - YMAX + 3 * gintDisp2 + Vbar.LargeChange
		Else
			Vbar.Maximum = vRoomNo(0, 0) - YMAX + 3 * gintDisp2 + Vbar.LargeChange
		End If
		
		Hbar.Left = Pic1.Left
		Hbar.Top = Pic1.Bottom + 1
		Hbar.Width = Pic1.Width
		Hbar.Height = Hbar.Height / GSngSysFntHRatio
		Hbar.Minimum = 1
		Hbar.Value = 1
		
		NewLargeChange = XMAX
		Hbar.Maximum = Hbar.Maximum + NewLargeChange - Hbar.LargeChange
		Hbar.LargeChange = NewLargeChange
		' Lets the first visible column run from 1 to Narabi − XMAX + 1.
		Hbar.Maximum = Narabi - XMAX + 1 + Hbar.LargeChange - 1
		
		Pic2.Top = Hbar.Bottom + 1
		Pic2.Left = Pic1.Left
		
		Pic2.Height = Ydiff + Ydiff * 3 * gintDisp2
		Pic2.Width = Pic1.Width
		
		Slider1.Minimum = 1
		' Only 20, 30 and 40 select their own radio; any other saved value checks the first one.
		iNokoriDisp = CShort(GetSetting("belneDexT", "SIZE" & sAA, "iNokoriDisp", 10))
		If iNokoriDisp = 20 Then
			_Option3_1.Checked = True
		ElseIf iNokoriDisp = 30 Then 
			_Option3_2.Checked = True
		ElseIf iNokoriDisp = 40 Then 
			_Option3_3.Checked = True
		Else
			_Option3_0.Checked = True
		End If
		Select Case iNokoriDisp
			Case 20, 30, 40
				' Pic3's height is 0.10817 × its width, divided by iNokoriDisp/10 and then
				' increased by iNokoriDisp/15, capped by the space left in TableLayoutPanel1;
				' width 900 with 20 gives 97 / 2 + 1.33 ≈ 49.8.
				If CInt(Pic3.Width * 0.10817) / (iNokoriDisp / 10) + iNokoriDisp / 15 < Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3 Then
					Pic3.Height = CInt(Pic3.Width * 0.10817) / (iNokoriDisp / 10) + iNokoriDisp / 15
				Else
					Pic3.Height = Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3
				End If
			Case Else
				If CInt(Pic3.Width * 0.10817) < Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3 Then
					Pic3.Height = CInt(Pic3.Width * 0.10817)
				Else
					Pic3.Height = Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3
				End If
		End Select
		
		Hbar2.Top = 1 / 15 * (15 * Pic3.Top + 15 * Pic3.Height + 2)
		Hbar2.Left = Pic3.Left
		Hbar2.Width = Pic3.Width
		Hbar2.Height = Hbar2.Height / GSngSysFntHRatio
		Hbar2.Minimum = 1
		Hbar2.Value = 1
		NewLargeChange = iNokoriDisp
		Hbar2.Maximum = Hbar2.Maximum + NewLargeChange - Hbar2.LargeChange
		Hbar2.LargeChange = NewLargeChange
		' The remaining-items scrollbar scrolls only when NOKORI holds more items than iNokoriDisp
		' shows.
		If NOKORI(0).intNum > iNokoriDisp Then
			Hbar2.Maximum = NOKORI(0).intNum - iNokoriDisp + 1 + Hbar2.LargeChange - 1
			Hbar2.Enabled = True
		Else
			Hbar2.Maximum = 1 + Hbar2.LargeChange - 1
			Hbar2.Enabled = False
		End If
		
		
		
		Pic3.Visible = False
		Disp0(1)
		Pic3.Visible = True
		Pic2.Visible = False
		Pic2.Visible = True
		
		
		
		' Command6 needs ItteCount > 0, Command10 also needs remaining items, and Command8 is off
		' when ItteCountMAX is 0 or the count is at the maximum; Paint and ReDesigner repeat these
		' rules.
		If ItteModosi.ItteCount > 0 Then
			Command6.Enabled = True
		Else
			Command6.Enabled = False
		End If
		
		If ItteModosi.ItteCount > 0 And NOKORI(0).intNum > 0 Then
			Command10.Enabled = True
		Else
			Command10.Enabled = False
		End If
		
		If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
			Command8.Enabled = False
		Else
			Command8.Enabled = True
		End If
		
		Vbar.Enabled = True
		Hbar.Enabled = True
		Hbar2.Enabled = True
		Slider1.Enabled = True
		Me.Enabled = True
		
		' AOption picks the row kind 0 to 2, and YMAX is capped at that kind's row count.
		ioption = CShort(GetSetting("belneDexT", "SIZE" & sAA, "AOption", 1))
		Option1(ioption).Checked = True
		If _Option1_0.Checked = True Then
			Slider1.Maximum = gintTeach
			If YMAX > gintTeach Then YMAX = gintTeach
		ElseIf _Option1_1.Checked = True Then 
			Slider1.Maximum = gintClass
			If YMAX > gintClass Then YMAX = gintClass
		Else
			Slider1.Maximum = vRoomNo(0, 0)
			If YMAX > vRoomNo(0, 0) Then YMAX = vRoomNo(0, 0)
		End If
		If Slider1.Maximum < 1 Then Slider1.Maximum = 1
		Slider1.Enabled = False
		' The slider runs inverted: Maximum 30 with YMAX 8 gives 30 − 8 + 1 = 23.
		Slider1.Value = Slider1.Maximum - YMAX + Slider1.Minimum
		Slider1.Enabled = True
		' When every row already fits (YMAX equals the count), the full view is set: BSFLG is
		' True, all Narabi columns are shown and Command7's caption is switched.
		If gintSINTYOK > 0 And gintDAME > 0 Then
			If _Option1_0.Checked = True Then
				If YMAX = gintTeach Then
					BSFLG = True
					XMAX = Narabi
					Hiritu = CSng(Xdiff / Ydiff * 5)
					Command7.Text = "部分表示"
				Else
					Command7.Text = "全体表示"
					BSFLG = False
				End If
			ElseIf _Option1_1.Checked = True Then 
				If YMAX = gintClass Then
					BSFLG = True
					XMAX = Narabi
					Hiritu = CSng(Xdiff / Ydiff * 5)
					Command7.Text = "部分表示"
				Else
					Command7.Text = "全体表示"
					BSFLG = False
				End If
			Else
				If YMAX = vRoomNo(0, 0) Then
					BSFLG = True
					XMAX = Narabi
					Hiritu = CSng(Xdiff / Ydiff * 5)
					Command7.Text = "部分表示"
				Else
					Command7.Text = "全体表示"
					BSFLG = False
				End If
			End If
		End If
		
		' The guide text is shown once, because MESfrmTenall is set to 1 afterwards.
		If MESfrmTenall = 0 And gintGuideMSG <> 0 Then
			gstrGuideMES(1) = "配置された授業を先生・クラス・教室で一覧出来ます。" & vbCr & vbCr & "配置された駒や残り駒を右クリックして振替提案などの調整を行えます。" & vbCr & vbCr & "駒をドラッグ＆ドロップすることで直接駒を動かせます。" & vbCr & vbCr & "現在のオプションを守って動きますので、必要に応じてオプションを変更してコマを動かします"
			gintGuideFLG = 1
			frmAutoReport.Instance.Visible = True
			gintGuideNum = 0
			MESfrmTenall = 1
		End If
		
		' ReDesigner returns at once unless sFin is already True; sFin is set just after this
		' call.
		ReDesigner()
		sFin = True
		Pic1MSI = System.Windows.Forms.Cursors.Default
		Me.Enabled = True
		
		OnActivated(New System.EventArgs)
	End Sub
	
	
	''' <summary>
	''' Returns without drawing while Timer1Thr exists and has not stopped; PaintBusy blocks
	''' re-entry, and because errors resume, PaintBusy is still reset at the end.
	''' </summary>
	Public Sub frmTenall2_Paint(ByVal eventSender As System.Object)
		
		If Not Timer1Thr Is Nothing Then
			If Timer1Thr.ThreadState = Threading.ThreadState.Stopped Then
			Else
				Exit Sub
			End If
		End If
		
		On Error Resume Next
		
		If PaintBusy = True Then Exit Sub
		PaintBusy = True
		
		Dim iR, iL, iFlg, l1, l2 As Integer
		Dim g As System.Drawing.Graphics
		
		'<rdimer>
		ReDim vRoomNo(2, 1)
		iFlg = 0
		For iR = 1 To gintRoom
			If Room(iR).intLEN <= 0 Then
				
				' Lets queued window messages run whenever a room has no slots.
				System.Windows.Forms.Application.DoEvents()
			End If
			ReDim Preserve vRoomNo(2, iFlg + Room(iR).intLEN + 1)
			For iL = 1 To Room(iR).intLEN
				iFlg = iFlg + 1
				vRoomNo(0, iFlg) = iFlg
				vRoomNo(1, iFlg) = iR
				vRoomNo(2, iFlg) = iL
				vRoomNo(0, 0) = iFlg
			Next 
		Next 
		'</rdimer>
		
		
		ClsP(Pic1)
		
		' Disp1 is called for (XMAX + 1) × (YMAX + 1) cells, including index 0 on both axes, all
		' on one Graphics that is disposed after the loop.
		g = System.Drawing.Graphics.FromImage(Pic1.Image)
		
		For l1 = 0 To XMAX
			For l2 = 0 To YMAX
				Disp1(l1, l2, 0, g)
			Next 
		Next 
		g.Dispose()
		Disp0(0)
		subSDisp(0)
		
		If NOKORI(0).intNum > iNokoriDisp Then
			Hbar2.Maximum = NOKORI(0).intNum - iNokoriDisp + 1 + Hbar2.LargeChange - 1
			Hbar2.Enabled = True
		Else
			Hbar2.Maximum = 1 + Hbar2.LargeChange - 1
		End If
		
		If ItteModosi.ItteCount > 0 Then
			Command6.Enabled = True
		Else
			Command6.Enabled = False
		End If
		
		If ItteModosi.ItteCount > 0 And NOKORI(0).intNum > 0 Then
			Command10.Enabled = True
		Else
			Command10.Enabled = False
		End If
		
		If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
			Command8.Enabled = False
		Else
			Command8.Enabled = True
		End If
		
		PaintBusy = False
		
		' Forces a garbage collection after every paint.
		GC.Collect()
	End Sub

	Private Sub frmTenall2_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize


		ReDesigner()
		
	End Sub
	
	
	''' <summary>
	''' Exits when nothing is enabled for display (iLcnt = 0), when the form is hidden or disabled,
	''' or when it is minimized.
	''' </summary>
	Public Sub ReDesigner()
		If sFin = False Then Exit Sub
		If (Pic1.Visible = False Or Me.Enabled = False) Or Me.Visible = False Then Exit Sub
		
		iLcnt = _Check1_0.CheckState + _Check1_1.CheckState + _Check1_2.CheckState + _Check1_3.CheckState
		If iLcnt = 0 Then Exit Sub
		sFin = True
		
		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
		On Error Resume Next
		
		Dim iR, iL, iFlg, l1, l2 As Integer
		Dim g As System.Drawing.Graphics
		
		'<rdime>
		ReDim vRoomNo(2, 1)
		iFlg = 0
		For iR = 1 To gintRoom
			If Room(iR).intLEN <= 0 Then
				
				System.Windows.Forms.Application.DoEvents()
			End If
			ReDim Preserve vRoomNo(2, iFlg + Room(iR).intLEN + 1)
			For iL = 1 To Room(iR).intLEN
				iFlg = iFlg + 1
				vRoomNo(0, iFlg) = iFlg
				vRoomNo(1, iFlg) = iR
				vRoomNo(2, iFlg) = iL
				vRoomNo(0, 0) = iFlg
			Next 
		Next 
		'</rdime>
		
		XYDiffReSize(iYOKOFLG, BSFLG)
		
		ClsP(Pic1)
		g = System.Drawing.Graphics.FromImage(Pic1.Image)
		
		g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Bilinear
		For l1 = 0 To XMAX
			For l2 = 0 To YMAX
				Disp1(l1, l2, 0, g)
			Next 
		Next 
		
		g.Dispose()
		' Pulls Hbar2 back when items were removed; 25 items with iNokoriDisp 10 and Value 30 give
		' 16.
		If NOKORI(0).intNum < Hbar2.Value Then
			If NOKORI(0).intNum > iNokoriDisp Then
				Hbar2.Value = NOKORI(0).intNum - iNokoriDisp + 1
			Else
				Hbar2.Value = 1
			End If
		End If
		' Unlike Paint, both branches enable Hbar2 here.
		If NOKORI(0).intNum > iNokoriDisp Then
			Hbar2.Maximum = NOKORI(0).intNum - iNokoriDisp + 1 + Hbar2.LargeChange - 1
			Hbar2.Enabled = True
		Else
			Hbar2.Maximum = 1 + Hbar2.LargeChange - 1
			Hbar2.Enabled = True
		End If
		
		ClsP(Pic2)
		' Zeroes iCTN(0) to iCTN(8) before subSDisp redraws Pic2.
		l1 = 0
		Do 
			iCTN(l1) = 0
			l1 = l1 + 1
		Loop Until l1 > 8
		
		subSDisp(0)
		
		
		If iNokoriDisp = 20 Then
			_Option3_1.Checked = True
		ElseIf iNokoriDisp = 30 Then 
			_Option3_2.Checked = True
		ElseIf iNokoriDisp = 40 Then 
			_Option3_3.Checked = True
		Else
			_Option3_0.Checked = True
		End If
		If ItteModosi.ItteCount > 0 Then
			Command6.Enabled = True
		Else
			Command6.Enabled = False
		End If
		
		If ItteModosi.ItteCount > 0 And NOKORI(0).intNum > 0 Then
			Command10.Enabled = True
		Else
			Command10.Enabled = False
		End If
		
		If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
			Command8.Enabled = False
		Else
			Command8.Enabled = True
		End If
				
		' Pic3 and Hbar2 are 490 narrower than the form, and Pic3's height uses the same rule as
		' Load.
		Hbar2.Width = Me.Width - 490
		Pic3.Width = Me.Width - 490
		Select Case iNokoriDisp
			Case 20, 30, 40
				If CInt(Pic3.Width * 0.10817) / (iNokoriDisp / 10) + iNokoriDisp / 15 < Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3 Then
					Pic3.Height = CInt(Pic3.Width * 0.10817) / (iNokoriDisp / 10) + iNokoriDisp / 15
				Else
					Pic3.Height = Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3
				End If
			Case Else
				If CInt(Pic3.Width * 0.10817) < Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3 Then
					Pic3.Height = CInt(Pic3.Width * 0.10817)
				Else
					Pic3.Height = Me.TableLayoutPanel1.Height - Hbar2.Height - Me.Command4.Height - Me.Command4.Margin.Top * 2 - Me.Pic3.Margin.Top * 3
				End If
		End Select

		Vbar.Enabled = True
		Hbar.Enabled = True
		Hbar2.Enabled = True
		Slider1.Enabled = True
		
		Me.Enabled = True
		
		
		Disp0(0)
	End Sub
End Class

' Sets up and drives a scrollable grid of day/hour slots drawn into the bitmap behind Pic1.
' frmTenav3_Load copies the table rows, lists the used slots through sNarabiSET, and restores
' sizes and check states from saved settings. It then builds the vRoomNo map, sizes Pic1 and the
' scrollbars, and calls frmTenav3_Resize. The zoom and mode buttons change XMAX, YMAX, Hiritu,
' Xdiff and Ydiff, save iYOKOFLG, and call frmTenav3_Resize again. A Static flag in each handler
' drops a click that arrives while the previous one is still running. The sFin flag stays False
' until Load finishes, and the check-box and Deactivate handlers do nothing before then.
Option Strict Off
Option Explicit On
Partial Public Class frmTenav3
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Walks the entries of inTCR.intNum from the last down to index 1 and returns C, R, L, T, J
	''' and S values through the ByRef arguments, so the caller sees whatever the last processed
	''' entry left. If inTCR2.intHOPT(i) is below 29, the values come from JUGYO(JJ).CRLT(0).
	''' Otherwise the entry indexes Sentaku, and only its rows flagged at position intKnum(i) are
	''' used. iCRLTFlg picks which value goes to subiCTNINC: 1 passes CC, 3 passes TT, and 4 passes
	''' the caller's original TT; 2 does nothing.
	''' </summary>
	Private Sub subiCTNSet(ByRef inTCR As Define2.tblINDH2020, ByRef inTCR2 As Define2.tblINDH2020, ByRef iCRLTFlg As Integer, ByRef CC As Integer, ByRef RR As Integer, ByRef LL As Integer, ByRef TT As Integer, ByRef JJ As Integer, ByRef SS As Integer)
		
		
		Dim i As Integer
		Dim j As Integer
		Dim K As Integer
		Dim s As Integer
		Dim iCNT As Integer
		
		iCNT = 1
		' Keeps the incoming TT, because the loop overwrites TT and case 4 must count against the
		' caller's value.
		s = TT
		
		For i = inTCR.intNum(0) To 1 Step -1
			'授業
			If inTCR2.intHOPT(i) < 29 Then
				JJ = inTCR.intNum(i)
				CC = JUGYO(JJ).CRLT(0).intC
				RR = JUGYO(JJ).CRLT(0).intR
				LL = JUGYO(JJ).CRLT(0).intL
				TT = JUGYO(JJ).CRLT(0).intT
				SS = 0
				
				Select Case iCRLTFlg
					Case 1
						'表示：先生で順位決定
						subiCTNINC(CC)
						j = CC
						
					Case 2
						'処理：教室で順位決定
						
					Case 3
						subiCTNINC(TT)
						j = TT
					Case 4
						'処理：科目で順位決定
						subiCTNINC(s)
						j = s + vRoomNo(2, s) - 1
						iCNT = vRoomNo(2, s)
				End Select
				
			Else
				'選択
				SS = inTCR.intNum(i)
				' Rows are scanned from intCRLTMAX down to 1, so on several matches the ByRef
				' outputs end up holding the lowest-numbered matching row.
				For K = Sentaku(SS).intCRLTMAX To 1 Step -1
					' New String turns the jFlg character array into a string, and Mid takes the
					' single 1-based character at intKnum(i); only a "○" there selects the row.
					If Mid(New String(Sentaku(SS).CRLT(K).jFlg), inTCR.intKnum(i), 1) = "○" Then
						JJ = 0
						
						Select Case iCRLTFlg
							Case 1
								'表示：先生で順位決定
								CC = Sentaku(SS).CRLT(K).intC
								RR = Sentaku(SS).CRLT(K).intR
								LL = Sentaku(SS).CRLT(K).intL
								JJ = 0
								subiCTNINC(CC)
								' TT is not reloaded in this case, so the comparison uses the
								' value left by the caller or by an earlier lesson entry.
								If TT = Sentaku(SS).CRLT(K).intT Then
									j = CC
								End If
								
							Case 2
								'処理：教室で順位決定
								
							Case 3, 4
								'処理：科目で順位決定
								RR = Sentaku(SS).CRLT(K).intR
								LL = Sentaku(SS).CRLT(K).intL
								TT = Sentaku(SS).CRLT(K).intT
								JJ = 0
								subiCTNINC(TT)
								' CC is not reloaded for cases 3 and 4, so it still holds the
								' caller's value or one set earlier in the loop.
								If CC = Sentaku(SS).CRLT(K).intC Then
									j = TT
								End If
						End Select
					End If
				Next K
			End If
			
		Next i
		
	End Sub
	''' <summary>
	''' Lists the used slots in day-major order, with 1-based positions, and stores the count in
	''' Narabi. Example: with 2 days of 3 hours where only day 1 hour 2 and day 2 hour 1 are used,
	''' Narabi = 2, intNarabiD/H(1) = 1/2 and intNarabiD/H(2) = 2/1.
	''' </summary>
	Sub sNarabiSET()
		
		Dim i As Integer
		Dim j As Integer
		Dim h As Integer
		
		' Indexes run 0..225 and position 0 stays unused, so at most 225 used slots fit before an
		' assignment goes out of range.
		ReDim intNarabiD(225) 'マス順なら225マス必要
		ReDim intNarabiH(225)
		
		'並びを調べる ----------------------------------------------------------------------------
		j = 0
		For i = 1 To gintDay
			For h = 1 To gintHour
				If gintKihon.iNM(i, h) > 0 Then
					j = j + 1
					intNarabiD(j) = i
					intNarabiH(j) = h
				End If
			Next 
		Next i
		Narabi = j
		
	End Sub
	''' <summary>
	''' Repaints after a horizontal scroll, taking the first visible slot from Hbar. Only columns
	''' 1..XMAX are redrawn, and column 0 keeps what it had.
	''' </summary>
	Private Sub subXDisp()
		
		Dim i As Integer
		Dim j As Integer
		Dim newGraph As Graphics
		
		Xstart = Hbar.Value
		If Pic1.Image Is Nothing Then
			Call ClsP(Pic1)
		End If
		'新しく加えられたGraphicsオブジェクトを作成
		newGraph = Graphics.FromImage(Pic1.Image)
		' Disabling the form blocks input to its controls while the whole grid is redrawn cell by
		' cell.
		Me.Enabled = False
		
		For i = 1 To XMAX
			For j = 0 To YMAX
				'必要な資源以外は、ブランク色を表示
				Call Disp1(i, j, fRGuide(i, j, TENAOSI.TeDDS.sSJ, TENAOSI.TeDDS.sJJ), newGraph)
			Next 
		Next 
		' The Graphics object draws into Pic1.Image itself, so it must be disposed here once
		' drawing ends.
		newGraph.Dispose()
		Pic1.Visible = True
		Me.Enabled = True
		
	End Sub
	''' <summary>
	''' Same repaint as subXDisp, but for a vertical scroll: Ystart comes from the argument, and
	''' every column from 0 is redrawn.
	''' </summary>
	Private Sub subYDisp(ByVal ivalue As Integer)
		
		Dim i As Integer
		Dim j As Integer
		Dim newGraph As Graphics
		
		Ystart = ivalue
		If Pic1.Image Is Nothing Then
			Call ClsP(Pic1)
		End If
		'新しく加えられたGraphicsオブジェクトを作成
		newGraph = Graphics.FromImage(Pic1.Image)
		Me.Enabled = False
		
		For i = 0 To XMAX
			For j = 0 To YMAX
				Call Disp1(i, j, fRGuide(i, j, TENAOSI.TeDDS.sSJ, TENAOSI.TeDDS.sJJ), newGraph)
			Next 
		Next 
		newGraph.Dispose()
		Me.Enabled = True
		Pic1.Visible = True
		
	End Sub
	Public Sub frmTenav3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		
		Dim i As Integer
		Dim j As Integer
		
		Dim s As Integer
		' Control arrays rebuilt in code; Option4 is indexed by the font ratio value itself, so
		' only slots 7, 10 and 12 hold buttons.
		Check1 = New System.Windows.Forms.CheckBox(){_Check1_0, _Check1_1, _Check1_2, _Check1_3}
		Com1 = New System.Windows.Forms.Button(){_Com1_0}
		Command2 = New System.Windows.Forms.Button(){_Command2_0, _Command2_1}
		Option4 = New System.Windows.Forms.RadioButton(){Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, _Option4_12}
		If Visible = False Then
			Visible = True
		End If
		
		' Works on copies made with Clones, entries 0..TenatblVCnt, in an array with one spare
		' slot at the end.
		TenatblVICnt = TenatblVCnt
		ReDim TenatblVI(TenatblVICnt + 1)
		For i = 0 To TenatblVICnt
			TenatblVI(i) = TenatblV(i).Clones
		Next 
		'タイル
		mdi2020.Instance.menuITIRAN.Checked = True
		
		' Narabi must be set here before XMAX is clamped and the Hbar range is computed below.
		Call sNarabiSET()
		
		' From here on, any failing step, such as a stored setting that CShort cannot parse, is
		' skipped and Load carries on.
		On Error Resume Next
		Array.Clear(gintobiNum, 0, gintobiNum.Length)
		Array.Clear(iCTN, 0, iCTN.Length)
		
		'上部の表示エリアを制作する
		gintObiMax = 0
		' Uses the same test and order as sNarabiSET, so gintobiNum(i, j) equals that slot's
		' position in intNarabiD/intNarabiH.
		For i = 1 To gintDay
			For j = 1 To gintHour
				If gintKihon.iNM(i, j) > 0 Then
					gintObiMax = gintObiMax + 1
					gintobiNum(i, j) = gintObiMax
				End If
			Next 
		Next i
		
		'全て表示の際の状況
		iYOKOFLG = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "iYokoFLG", "0"))
		
		YMAX = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "YMAX", "8"))
		' Non-positive stored sizes fall back to YMAX 1, XMAX 12 and Hiritu 8; note that Hiritu's
		' fallback differs from its stored default of 4.
		If YMAX <= 0 Then
			YMAX = 1
		End If
		XMAX = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "XMAX", "12"))
		If XMAX <= 0 Then
			XMAX = 12
		End If
		Hiritu = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "Hiritu", "4"))
		If Hiritu <= 0 Then
			Hiritu = 8
		End If
		
		'フォントの大きさの割合を取得する
		gintFontRatiov2 = CShort(GetSetting("belneDexT", "SIZE" & sAA, "FontRatiov2", "10"))
		' Any other ratio leaves every Option4 button unchecked, since only these three indexes
		' hold controls.
		If gintFontRatiov2 = 12 Or gintFontRatiov2 = 10 Or gintFontRatiov2 = 7 Then
			Option4(gintFontRatiov2).Checked = True
		End If
		
		'前回のフォームサイズを復元する
		Check1(0).CheckState = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "Chk10", CStr(CheckState.Checked)))
		Check1(1).CheckState = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "Chk11", CStr(CheckState.Checked)))
		Check1(2).CheckState = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "Chk12", CStr(CheckState.Unchecked)))
		Check1(3).CheckState = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "Chk13", CStr(CheckState.Unchecked)))
		
		' Stored sizes are 15 times the pixel value, so multiplying by 1/15 restores pixels: 7830
		' gives a height of 522 and 14820 a width of 988. Top and Left use the section without
		' sAA, matching what Deactivate writes.
		Me.Height = 0.06666666666666667 * (System.Math.Abs(CInt(GetSetting("belneDexT", "v3SIZE" & sAA, "TenaHei", "7830"))))
		Me.Width = 0.06666666666666667 * (System.Math.Abs(CInt(GetSetting("belneDexT", "v3SIZE" & sAA, "Tenawid", "14820"))))
		Me.Top = 0.06666666666666667 * (System.Math.Abs(CInt(GetSetting("belneDexT", "v3SIZE", "ATOP", "240"))))
		Me.Left = 0.06666666666666667 * (System.Math.Abs(CInt(GetSetting("belneDexT", "v3SIZE", "ALEFT", "240"))))
		Nstart = 1
		
		' Row 0 holds a running number, row 1 the room index and row 2 the position within that
		' room, with vRoomNo(0, 0) ending as the total. Example: rooms of length 2 and 1 give
		' columns (1,1,1), (2,1,2), (3,2,1) and a total of 3. subiCTNSet case 4 reads row 2.
		ReDim vRoomNo(2, 1)
		j = 0
		
		For i = 1 To gintRoom
			'正しいに戻す（変更されている場合があるため）
			ReDim Preserve vRoomNo(2, j + Room(i).intLEN + 1)
			For s = 1 To Room(i).intLEN
				j = j + 1
				vRoomNo(0, j) = j
				vRoomNo(1, j) = i
				vRoomNo(2, j) = s
				vRoomNo(0, 0) = j
			Next 
		Next 
		
		' Checked counts 1 and Unchecked 0, so for two-state boxes this is the number of items
		' ticked.
		iLcnt = CInt(Check1(0).CheckState) + CInt(Check1(1).CheckState) + CInt(Check1(2).CheckState) + CInt(Check1(3).CheckState)
		
		' The default Ydiff shares the height, less 1620 in the ×15 scale, among YMAX + 2 rows:
		' height 522 and YMAX 8 give (7830 − 1620) / 10 = 621.
		Ydiff = GetSetting("belneDexT", "v3SIZE" & sAA, "Ydiff", CStr((15 * Me.Height - 1620) / (YMAX + 2)))
		Xdiff = GetSetting("belneDexT", "v3SIZE" & sAA, "Xdiff", CStr(Ydiff * Hiritu / 5))
		
		If XMAX <= 0 Then
			XMAX = 1
		End If
		' No more columns can show than there are used slots.
		If XMAX > Narabi Then
			XMAX = Narabi
		End If
		
		'利用可能領域を計算し実際に日・時限を表示してみる
		If (15 * Me.Height - 1620) - Ydiff <= 0 Or (Ydiff <= 2) Then Ydiff = (Me.Height - 108) / (YMAX + 2.0F)
		
		' Only the 1620 is divided by GSngSysFntHRatio; with a ratio of 1 and height 522, Pic1
		' gets (7830 − 1620) / 15 = 414.
		Pic1.Height = 0.06666666666666667 * (15 * Me.Height - 1620 / GSngSysFntHRatio)
		
		' The font shrinks as more items are ticked, because each row must hold iLcnt lines, and
		' it scales with gintFontRatiov2 / 10.
		Pic1.Font = CFontSize(Pic1.Font, Ydiff / (0.5 + iLcnt) / 21 * gintFontRatiov2 / 10 / 1.3F)
		aida = Ydiff * 0.04
		Pic1.Width = Me.ClientRectangle.Width - Vbar.Width / GSngSysFntHRatio - 18 / GSngSysFntHRatio '画面幅以外の固定サイズはバーと上部とかの分？
		' Column width in pixels from the form width: width 988 and XMAX 12 give (14820 − 650) /
		' 13 / 15 ≈ 72.7. Then Hiritu = CInt(72.7 / 41.4 × 5) = 9, the column-to-row ratio in
		' fifths.
		Xdiff = (15 * Me.Width - 650) / (XMAX + 1) / 15
		Hiritu = CInt(Xdiff / Ydiff * 5)
		
		Xstart = 1
		Ystart = 1
		
		Vbar.Enabled = False
		Hbar.Enabled = False
		Vbar.Width = Vbar.Width / GSngSysFntHRatio
		Vbar.Height = Pic1.Height
		Vbar.Minimum = 1
		Vbar.Value = 1
		
		'ビュー範囲の設定
		
		'縦基準
		i = YMAX
		Vbar.Maximum = Vbar.Maximum + i - Vbar.LargeChange
		' LargeChange equals the visible row count. A scrollbar's highest Value is Maximum −
		' LargeChange + 1, so the next line lets Vbar reach TenatblVICnt + 1.
		Vbar.LargeChange = i
		'テナ最大数に応じてMAXを設定する
		Vbar.Maximum = TenatblVICnt + 1 + Vbar.LargeChange - 1
		
		'横スクロールの設定
		Hbar.Width = Pic1.Width
		Hbar.Height = Hbar.Height / GSngSysFntHRatio
		Hbar.Minimum = 1
		Hbar.Value = 1
		'横基準
		i = XMAX
		Hbar.Maximum = Hbar.Maximum + i - Hbar.LargeChange
		Hbar.LargeChange = i
		'生徒最大数に応じてMAXを設定する
		Hbar.Maximum = Narabi - XMAX + 1 + Hbar.LargeChange - 1
		
		iNokoriDisp = CShort(GetSetting("belneDexT", "v3SIZE" & sAA, "iNokoriDisp", "10"))
		
		Vbar.Enabled = True
		Hbar.Enabled = True
		
		' Command6 is enabled while ItteCount is above 0; Command8 only while ItteCountMAX is
		' nonzero and ItteCount differs from it. frmTenav3_Paint repeats the same rule.
		If ItteModosi.ItteCount > 0 Then
			Command6.Enabled = True
		Else
			Command6.Enabled = False
		End If
		If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
			Command8.Enabled = False
		Else
			Command8.Enabled = True
		End If
		
		Call Me.BringToFront()
		
		'表示されている場合はコマが多いため情報だけに
		If gintSINTYOK > 0 And gintDAME > 0 Then
			If YMAX = TenatblVICnt Then
				BSFLG = True
				XMAX = Narabi
				Hiritu = CInt(Xdiff / Ydiff * 5)
				Command7.Text = "部分表示"
			Else
				Command7.Text = "全体表示"
				BSFLG = False
			End If
		End If
		
		Call frmTenav3_Resize(Me, New System.EventArgs())
		
		' Only now do the check-box and Deactivate handlers start acting.
		sFin = True
		
		' The guide text is shown only while MESfrmTenav3 is 0; setting it to 1 stops later loads
		' from showing it again.
		If MESfrmTenav3 = 0 Then
			gstrGuideMES(1) = "ＡＩ一覧表示の関連情報表示です。配置された授業を先生・クラス・教室・科目をまとめて一覧出来ます。オプションの指定でタイル形式のグラフィック表示と切り替えられます。" & vbCr & vbCr & "この表示を見ながら、ＡＩ一覧表示でコマの配置調整を行います"
			gintGuideFLG = 1
			frmAutoReport.Instance.Visible = True
			gintGuideNum = 0
			MESfrmTenav3 = 1
		End If
		
	End Sub
	
	Private Sub Com1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		
		' A drop on this control clears TeDDS.sCC and TeDDS.sTT; the Form, Check1, Command1 and
		' Command2 drop handlers do the same.
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Application.DoEvents()
	End Sub
	
	Private Sub Com1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Com1_0.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		' Escape while gintDAME is 1 sets gintCHUDAN; the key itself passes on unchanged unless
		' its code is 0. Every KeyPress handler below works the same way.
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Com1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Com1_0.Click
		Dim Index As Integer = eventSender.Tag
		On Error Resume Next
		
		Me.Close()
		
	End Sub
	
	Private Sub Form_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
		' Dragging over the form sets Pic1DGI to PictIcnMou, and Check1_DragOver does the same.
		Pic1DGI = PictIcnMou
	End Sub
	
	Private Sub Form_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Application.DoEvents()
	End Sub
	
	Private Sub Check1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Application.DoEvents()
	End Sub
	
	Private Sub Check1_DragOver(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
		Pic1DGI = PictIcnMou
	End Sub
	
	Private Sub Check1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Check1_0.KeyPress, _Check1_1.KeyPress, _Check1_2.KeyPress, _Check1_3.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Check1_0.CheckStateChanged, _Check1_1.CheckStateChanged, _Check1_2.CheckStateChanged, _Check1_3.CheckStateChanged
		' Until Load finishes, check changes are neither counted nor saved.
		If Not sFin Then Exit Sub
		Dim Index As Integer = eventSender.Tag
		Dim wIndex As String
		wIndex = CStr(Index)
		iLcnt = CInt(Check1(0).CheckState) + CInt(Check1(1).CheckState) + CInt(Check1(2).CheckState) + CInt(Check1(3).CheckState)
		' Re-checking the box that was just cleared raises this event again, and that nested call
		' saves and resizes before this one continues.
		If iLcnt = 0 Then
			MsgBox("どれかひとつにチェックをつける必要があります", MsgBoxStyle.Information, "表示項目の選択")
			Check1(Index).CheckState = CheckState.Checked
		End If
		
		'すべて非表示ならどれか表示する
		Call SaveSetting("belneDexT", "v3SIZE" & sAA, "Chk1" & wIndex, CStr(CInt(Check1(Index).CheckState)))
		Call frmTenav3_Resize(Me, New System.EventArgs())
		Application.DoEvents()
	End Sub
	Private Sub Command1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Command1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Application.DoEvents()
	End Sub
	
	Private Sub Command2_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Application.DoEvents()
	End Sub
	
	Private Sub Command2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Command2_1.KeyPress, _Command2_0.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_1.Click, _Command2_0.Click
		Dim Index As Integer = eventSender.Tag
		Dim i As Integer
		
		Dim iPO As Integer
		Dim iXCnt As Integer
		' vr drops clicks that arrive during the redraw; it is reset only at the end of the
		' handler.
		Static vr As Boolean
		If vr = True Then
			Exit Sub
		Else
			vr = True
		End If
		' Saves iYOKOFLG as it was before this click; case 1 then sets it to 0.
		Call SaveSetting("belneDexT", "v3SIZE" & sAA, "iYokoFLG", iYOKOFLG)
		i = Ydiff
		iXCnt = XMAX
		Select Case Index
			Case 1
				iYOKOFLG = 0
				Hiritu = Hiritu + 1
				iPO = i * Hiritu / 5
				
				' Hiritu keeps stepping while the column count for width iPO still equals XMAX, so
				' each click changes the visible count. Example: width 988, Ydiff 41, Hiritu 10
				' gives iPO 82 and Int(14170 / 82 / 15 − 1) = 10.
				Do While iXCnt = Int((15 * Me.Width - 650) / iPO / 15 - 1)
					Hiritu = Hiritu + 1
					iPO = i * Hiritu / 5
				Loop 
				' Hiritu is capped at 20, and the widen button is disabled there.
				If Hiritu >= 20 Then
					Command2(1).Enabled = False
					Hiritu = 20
				End If
				Command2(0).Enabled = True
			Case 0
				Hiritu = Hiritu - 1
				iPO = i * Hiritu / 5
				
				Do While iXCnt = Int((15 * Me.Width - 650) / iPO / 15 - 1)
					Hiritu = Hiritu - 1
					iPO = i * Hiritu / 5
				Loop 
				If Hiritu <= 1 Or XMAX = 0 Then
					Command2(0).Enabled = False
					Hiritu = 1
				End If
				' Narrowing stops once more than gintDay × 8 columns would fit.
				If Int((15 * Me.Width - 650) / iPO / 15 - 1) > gintDay * 8 Then
					Command2(0).Enabled = False
				End If
				Command2(1).Enabled = True
				' If the view would run past the last slot, Xstart moves back so the last XMAX
				' slots fill it.
				If (Xstart + XMAX > Narabi) AndAlso (XMAX <= Narabi) Then
					Call frmTenav3_Resize(Me, New System.EventArgs())
					Xstart = Narabi - XMAX + 1
					Hbar.Value = Xstart
				End If
		End Select
		
		Call frmTenav3_Resize(Me, New System.EventArgs())
		vr = False
		Application.DoEvents()
	End Sub
	
	Private Sub Command7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command7.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Static vs As Boolean
		If vs = True Then Exit Sub
		' Ignored while gintDAME is above 0 or while an earlier click is still running;
		' Command8_Click works the same way.
		If gintDAME > 0 Then Exit Sub
		vs = True
		Call sItteModosi()
		vs = False
	End Sub
	
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		'横一列の表示に切り替える
		Static vt As Boolean
		If vt = True Then Exit Sub
		vt = True
		' Toggles between a fixed 10 × 18 window and all slots in one row. In the one-row mode,
		' Hiritu = CInt(XMAX / YMAX / 5): 30 slots and YMAX 8 give CInt(0.75) = 1.
		If BSFLG = True Then
			iYOKOFLG = 0
			YMAX = 10
			XMAX = 18
			Hiritu = 8
			Command7.Text = "全体表示"
			BSFLG = False
		Else
			Xstart = 1
			iYOKOFLG = 1
			XMAX = Narabi
			Hiritu = CInt(XMAX / YMAX / 5)
			Command7.Text = "部分表示"
			BSFLG = True
		End If
		Call SaveSetting("belneDexT", "v3SIZE" & sAA, "iYokoFLG", iYOKOFLG)
		Call frmTenav3_Resize(Me, New System.EventArgs())
		vt = False
		Application.DoEvents()
	End Sub
	
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		Static vu As Boolean
		If vu = True Then Exit Sub
		If gintDAME > 0 Then Exit Sub
		vu = True
		Call sItteModosiUndo()
		vu = False
	End Sub
	
	''' <summary>
	''' Fits every slot across the picture width: width 960 with 29 slots gives Xdiff = 960 / 30 =
	''' 32, and Hiritu 5 makes Ydiff equal to Xdiff.
	''' </summary>
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		Static vv As Boolean
		If vv = True Then
			Exit Sub
		Else
			vv = True
		End If
		Xstart = 1
		iYOKOFLG = 1
		Call SaveSetting("belneDexT", "v3SIZE" & sAA, "iYokoFLG", iYOKOFLG)
		Command7.Text = "全体表示"
		BSFLG = False
		XMAX = Narabi
		Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1.0F)
		Hiritu = 5
		Ydiff = Xdiff * 5 / Hiritu
		Call frmTenav3_Resize(Me, New System.EventArgs())
		vv = False
		' vv is already cleared here, so the scrollbar resets run after the guarded section.
		Vbar.Value = 1
		Hbar.Value = 1
		
		Application.DoEvents()
	End Sub
	
	Private Sub Command9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command9.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' タイル表示へ: the mirror of frmJohoV.Command2_Click, which switches from the tiles to this list.
	''' </summary>
	Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
		gintSPv3 = 0
		frmJohoV.Instance.Show()
		' frmJohoV is painted directly so its tiles are drawn before it comes to the front and
		' this form closes.
		frmJohoV.Instance.frmJohoV_Paint(frmJohoV.Instance)
		frmJohoV.Instance.BringToFront()
	
		' The choice of tile view is saved so it is used again next time.
		Call SaveSetting(gconstRegName, "OPTION", "SPv3", gintSPv3)
	
		Me.Close()
	End Sub
	
	Private Sub frmTenav3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Called directly rather than through Handles. It resizes first and then draws every cell with
	''' 0 as the third Disp1 argument. vw blocks re-entry, and On Error Resume Next lets it reach
	''' the reset of vw even after a failure.
	''' </summary>
	Public Sub frmTenav3_Paint(ByVal eventSender As System.Object)
		If Me.Visible = False Then Exit Sub
		Static vw As Boolean
		On Error Resume Next
		If vw = True Then Exit Sub
		vw = True
		
		Call frmTenav3_Resize(Me, New System.EventArgs())
		Dim i As Integer
		Dim j As Integer
		Dim Graph As Graphics
		If Pic1.Image Is Nothing Then
			Call ClsP(Pic1)
		End If
		'新しく加えられたGraphicsオブジェクトを作成
		Graph = Graphics.FromImage(Pic1.Image)
		For i = 0 To XMAX
			For j = 0 To YMAX '四行目を追加
				Call Disp1(i, j, 0, Graph)
			Next 
		Next 
		If ItteModosi.ItteCount > 0 Then
			Command6.Enabled = True
		Else
			Command6.Enabled = False
		End If
		If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
			Command8.Enabled = False
		Else
			Command8.Enabled = True
		End If
		
		Graph.Dispose()
		vw = False
		
	End Sub
	
	Public Sub ReDesigner()
		'フォームのリサイズの手動処理
		Me.OnResize(New EventArgs())
	End Sub
	
	Private Sub frmTenav3_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
		
		If sFin = False Then Exit Sub
		On Error Resume Next
		' Stored at 15 times the pixel value, the scale Load divides back out: a Top of 16 is
		' saved as "240".
		Call SaveSetting("belneDexT", "v3SIZE", "ATOP", CStr(15 * Me.Top))
		Call SaveSetting("belneDexT", "v3SIZE", "ALEFT", CStr(15 * Me.Left))
	End Sub
End Class

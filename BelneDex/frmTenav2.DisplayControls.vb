' Holds the display-control handlers of frmTenav2, which change the grid's visible columns (XMAX),
' rows (YMAX), zoom ratio (Hiritu) and scroll origin (Xstart, Ystart). Each handler then redraws
' by calling frmTenav2_Resize, and the handlers persist iYOKOFLG and checkbox state through
' SaveSetting. sNarabiSET builds the ordered day/hour list that column numbers index into.
' subXDisp and subYDisp paint every visible cell through Disp1, passing a guide code from fRGuide.
' The Busy flags stop a handler from re-entering while its own resize is still running.
Partial Public Class frmTenav2
	Inherits System.Windows.Forms.Form

	Private ZoomBusy As Boolean
	Private FullViewBusy As Boolean
	Private FitWidthBusy As Boolean
	Private PaintBusy As Boolean
	Private ResizeBusy As Boolean

	''' <summary>
	''' Builds a new form whenever none exists or the last one was disposed, so callers still get a
	''' usable form after it has been closed.
	''' </summary>
	Public Shared ReadOnly Property Instance As frmTenav2
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmTenav2()
			End If
			Return _instance
		End Get
	End Property

	''' <summary>
	''' Returns 0 unless gSPFlgDG is 5, _Option1_2 is checked and Js is nonzero. Because CInt(True)
	''' is -1, (1-i-Xstart)*CInt(i&lt;&gt;0) gives i+Xstart-1 for data columns and 0 for column 0.
	''' For example, i=3 with Xstart=5 gives (1-3-5)*-1 = 7, the seventh entry of the narabi list.
	''' </summary>
	Private Function fRGuide(ByRef i As Integer, ByRef j As Integer, ByRef intSJ As Integer, ByRef Js As Integer) As Integer

		Dim intRoom As Integer
		Dim intXD As Integer
		Dim intXN As Integer
		Dim intYH As Integer
		Dim ii As Integer
		Dim intYC As Integer
		Dim intMaru As Integer

		Dim intJHOPT As Integer

		' Slot 0 of intDnumS holds the count of collected pairs, and slots 1 to count hold the
		' pairs, so these arrays fit at most 40 entries.
		Dim intDnumS(40) As Integer
		Dim intHnumS(40) As Integer
		fRGuide = 0
		If gSPFlgDG <> 5 Or _Option1_2.Checked = False Or Js = 0 Then Exit Function
		intXN = (1 - i - Xstart) * CInt(i <> 0)
		intXD = intNarabiD((1 - i - Xstart) * CInt(i <> 0))
		intYC = intNarabiH((1 - i - Xstart) * CInt(i <> 0))
		intMaru = 0
		Array.Clear(intDnumS, 0, intDnumS.Length)
		Array.Clear(intHnumS, 0, intHnumS.Length)
		' When intSJ is 1 the entry's slots are read from JUGYO, otherwise from Sentaku. intMaru
		' becomes 1 if any of the entry's day/hour pairs equals this cell's pair.
		If intSJ = 1 Then
			For ii = 1 To JUGYO(Js).numMAX Step 1
				If intXD = JUGYO(Js).intDnum(ii) And intYC = JUGYO(Js).intHnum(ii) Then intMaru = 1
				If JUGYO(Js).intDnum(ii) > 0 And JUGYO(Js).intHnum(ii) > 0 Then
					intDnumS(0) += 1
					intDnumS(intDnumS(0)) = JUGYO(Js).intDnum(ii)
					intHnumS(intDnumS(0)) = JUGYO(Js).intHnum(ii)
				End If
			Next
		Else
			For ii = 1 To Sentaku(Js).numMAX Step 1
				If intXD = Sentaku(Js).intDnum(ii) And intYC = Sentaku(Js).intHnum(ii) Then intMaru = 1
				If Sentaku(Js).intDnum(ii) > 0 And Sentaku(Js).intHnum(ii) > 0 Then
					intDnumS(0) += 1
					intDnumS(intDnumS(0)) = Sentaku(Js).intDnum(ii)
					intHnumS(intDnumS(0)) = Sentaku(Js).intHnum(ii)
				End If
			Next
		End If

		' A cell other than the selected TeDDS day/hour gets a guide only when the entry itself
		' occupies that slot.
		If intXD <> TeDDS.sDD Or intYC <> TeDDS.sHH Then
			If intMaru = 0 Then Exit Function '　対象DDHH以外で選択されてなければ却下
		End If

		' Rows use the same transform as columns, so j maps to j+Ystart-1 and row 0 stays 0. A row
		' past vRoomNo(0,0) or a column index past 224 returns 0.
		intYH = (1 - j - Ystart) * CInt(j <> 0)
		If intYH > vRoomNo(0, 0) Or intXN > 224 Then Exit Function
		intRoom = vRoomNo(1, intYH)
		intJHOPT = TenaARI.iNM(intXD, intYC)

		' TenaARI.iNM codes not listed here keep their raw value, which was copied into intJHOPT
		' just above. Case 24 outside modes 2 and 5 also writes 21 back into TenaARI, so drawing
		' changes that state.
		Select Case TenaARI.iNM(intXD, intYC)
			Case 0 : intJHOPT = 10
			Case 10, 11 : intJHOPT = 33
			Case 20, 22
				If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then intJHOPT = 18 Else intJHOPT = 26
			Case 21, 62, 63
				' Gives 10 only when the room's occupant count at this slot is below Room().intLEN
				' and the room's option at this slot is 1, and gives 25 otherwise.
				If InRoom2020(intRoom).DDHH(intXD)(intYC).intNum(0) < Room(intRoom).intLEN And Room(intRoom).iOPT.iNM(intXD, intYC) = 1 Then
					intJHOPT = 10
				Else
					intJHOPT = 25
				End If
			Case 24
				If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then intJHOPT = 22 Else TenaARI.iNM(intXD, intYC) = 21 : intJHOPT = 25
			Case 25 : intJHOPT = 6
			Case 27
				If (TeachTeNaMode = 2 Or TeachTeNaMode = 5) And gintOSIDASI = 0 Then intJHOPT = 18 Else intJHOPT = 3
			Case 30
				If InRoom2020(intRoom).DDHH(intXD)(intYC).intNum(0) < Room(intRoom).intLEN And Room(intRoom).iOPT.iNM(intXD, intYC) = 1 Then
					intJHOPT = 10
				Else
					intJHOPT = 25
				End If
			Case 31, 32, 33 : intJHOPT = 34
			Case 35 : intJHOPT = 35
			Case 36, 37, 38, 39, 40, 42, 43 : intJHOPT = 34
			Case 51, 52, 53, 54 : intJHOPT = 24
			Case 99 : intJHOPT = 0
		End Select

		fRGuide = intJHOPT

	End Function

	''' <summary>
	''' Walks inTCR's entries from last to first and returns values through the ByRef CC, RR, LL,
	''' TT, JJ and SS. An entry whose inTCR2.intHOPT is below 29 is read as a JUGYO id, and any
	''' other entry as a Sentaku id. iCRLTFlg picks which value subiCTNINC counts and which index iC
	''' is later passed to subSDisp. iSTOCK keeps the incoming TT because the loop overwrites TT. iC
	''' starts at 0, so subSDisp runs only if some branch set it to a positive value.
	''' </summary>
	Private Sub subiCTNSet(ByRef inTCR As tblINDH2020, ByRef inTCR2 As tblINDH2020, ByRef iCRLTFlg As Integer, ByRef CC As Integer, ByRef RR As Integer, ByRef LL As Integer, ByRef TT As Integer, ByRef JJ As Integer, ByRef SS As Integer)

		Dim iC As Integer
		Dim iCR As Integer
		Dim iSTOCK As Integer
		Dim sFN1 As Integer
		Dim iTMP As Integer
		iSTOCK = TT
		sFN1 = 1
		For iTMP = inTCR.intNum(0) To 1 Step -1
			If inTCR2.intHOPT(iTMP) < 29 Then
				JJ = inTCR.intNum(iTMP)
				CC = JUGYO(JJ).CRLT(0).intC
				RR = JUGYO(JJ).CRLT(0).intR
				LL = JUGYO(JJ).CRLT(0).intL
				TT = JUGYO(JJ).CRLT(0).intT
				SS = 0
				Select Case iCRLTFlg
					Case 1
						subiCTNINC(CC)
						iC = CC
					Case 2
					Case 3
						subiCTNINC(TT)
						iC = TT
					Case 4
						subiCTNINC(iSTOCK)
						' For example, iSTOCK 3 with vRoomNo(2,3)=2 gives iC = 3+2-1 = 4.
						iC = iSTOCK + vRoomNo(2, iSTOCK) - 1

						sFN1 = vRoomNo(2, iSTOCK)
				End Select
			Else
				SS = inTCR.intNum(iTMP)
				For iCR = Sentaku(SS).intCRLTMAX To 1 Step -1
					' A Sentaku row applies only when the character of jFlg at position intKnum is
					' "○". Case 1 sets iC only when the row's T equals the current TT, and cases 3
					' and 4 set iC only when the row's C equals CC.
					If Mid(Sentaku(SS).CRLT(iCR).jFlg, inTCR.intKnum(iTMP), 1) = "○" Then
						JJ = 0
						Select Case iCRLTFlg
							Case 1
								CC = Sentaku(SS).CRLT(iCR).intC
								RR = Sentaku(SS).CRLT(iCR).intR
								LL = Sentaku(SS).CRLT(iCR).intL
								JJ = 0
								subiCTNINC(CC)
								If TT = Sentaku(SS).CRLT(iCR).intT Then iC = CC
							Case 2
							Case 3, 4
								RR = Sentaku(SS).CRLT(iCR).intR
								LL = Sentaku(SS).CRLT(iCR).intL
								TT = Sentaku(SS).CRLT(iCR).intT
								JJ = 0
								subiCTNINC(TT)
								If CC = Sentaku(SS).CRLT(iCR).intC Then iC = TT
						End Select
					End If
				Next
			End If

		Next
		If iC > 0 Then
			subSDisp(iC)
		End If

	End Sub
	''' <summary>
	''' Lists every day/hour with a positive gintKihon value in day-major order, 1-based, and stores
	''' the count in Narabi. With two days, three hours and active slots (1,2), (2,1) and (2,3),
	''' indices 1, 2 and 3 get those pairs and Narabi is 3. ReDim clears earlier contents, and
	''' indices run up to 225.
	''' </summary>
	Public Sub sNarabiSET()
		Dim id As Integer
		Dim ih As Integer
		Dim iINC As Integer
		ReDim intNarabiD(225)
		ReDim intNarabiH(225)
		iINC = 0
		For id = 1 To gintDay Step 1
			For ih = 1 To gintHour Step 1
				If gintKihon.iNM(id, ih) > 0 Then
					iINC += 1
					intNarabiD(iINC) = id
					intNarabiH(iINC) = ih
				End If
			Next ih
		Next id
		Narabi = iINC
	End Sub

''' <summary>
''' Lays the form out again with the current XMAX, YMAX and Hiritu by running the resize handler
''' directly.
''' </summary>
Public Sub ReDesigner()
	frmTenav2_Resize(Me, New System.EventArgs())
End Sub


	Private Sub subSDisp(ByRef j As Integer)
	End Sub
	''' <summary>
	''' Takes Xstart from the scrollbar, then paints data columns 1 to XMAX and rows 0 to YMAX into
	''' Pic1's backing image. ClsP supplies an image first when none exists, so that
	''' Graphics.FromImage has a bitmap to draw on.
	''' </summary>
	Private Sub subXDisp()
		Dim i As Integer
		Dim j As Integer
		Xstart = Hbar.Value
		If Pic1.Image Is Nothing Then ClsP(Pic1)
		Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Pic1.Image)


		For i = 1 To XMAX Step 1
			For j = 0 To YMAX Step 1
				Call Disp1(i, j, fRGuide(i, j, TeDDS.sSJ, TeDDS.sJJ), myGraphics)
			Next
		Next
		myGraphics.Dispose()
		Pic1.Visible = True
	End Sub
	''' <summary>
	''' Unlike subXDisp, this starts at column 0, takes Ystart from the argument and leaves
	''' Pic1.Visible unchanged.
	''' </summary>
	Private Sub subYDisp(ByVal istart As Integer)
		Dim i As Integer
		Dim j As Integer
		Ystart = istart
		If Pic1.Image Is Nothing Then ClsP(Pic1)
		Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Pic1.Image)

		For i = 0 To XMAX Step 1
			For j = 0 To YMAX Step 1
				Call Disp1(i, j, fRGuide(i, j, TeDDS.sSJ, TeDDS.sJJ), myGraphics)
			Next
		Next
		myGraphics.Dispose()

	End Sub
	''' <summary>
	''' While SFin is False, changes are ignored. CheckState values are summed (Unchecked 0, Checked
	''' 1), so a total of 0 means the user cleared the last box. Re-checking the sender raises this
	''' handler again, which saves and resizes, and the outer call then saves and resizes once more.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Check1_0.CheckStateChanged, _Check1_1.CheckStateChanged, _Check1_2.CheckStateChanged, _Check1_3.CheckStateChanged
		If SFin = False Then Exit Sub

		Dim Index As Integer = CInt(eventSender.Tag)
		Dim sIDX As String = CStr(Index)

		iLcnt = _Check1_0.CheckState + _Check1_1.CheckState + _Check1_2.CheckState + _Check1_3.CheckState

		If iLcnt = 0 Then
			MsgBox("どれかひとつにチェックをつける必要があります", MsgBoxStyle.Information, "表示項目の選択")
			eventSender.CheckState = System.Windows.Forms.CheckState.Checked
		End If


		' Each box is stored under its own key, "Chk1" followed by its Tag, in the "v2SIZE" & sAA
		' section.
		SaveSetting("belneDexT", "v2SIZE" & sAA, "Chk1" & sIDX, CStr(eventSender.CheckState))

		frmTenav2_Resize(Me, New System.EventArgs())
	End Sub
	''' <summary>
	''' Esc (27) pressed while gintDAME is 1 raises gintCHUDAN. Every other key passes through
	''' unchanged, and the other KeyPress handlers below follow the same rule.
	''' </summary>
	Private Sub Check1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Check1_0.KeyPress, _Check1_1.KeyPress, _Check1_2.KeyPress, _Check1_3.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub Com1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Com1_0.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		' Any error raised while closing is ignored.
		On Error Resume Next
		Me.Close()
	End Sub
	Private Sub Com1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		'固定チェック
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub
	Private Sub Com1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Com1_0.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Tag 0 removes a visible row, down to a floor of 1, and Tag 1 adds one, up to
	''' Slider1.Maximum. Setting iYOKOFLG to 0 and saving it marks the layout as manually sized.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		' 1 or up
		' 0 dwon
		Slider1.Enabled = False
		iYOKOFLG = 0
		SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG))

		Select Case Index
			Case 0
				If YMAX > 1 Then
					YMAX = YMAX - 1
				End If
			Case 1
				If YMAX < Slider1.Maximum Then
					YMAX = YMAX + 1
				End If
			Case Else
		End Select
		If gintJyugyo <> 0 Or gintSJyugyo <> 0 Then

			' The slider runs inverted: with Minimum 1, Maximum 20 and YMAX 8, Value is 20-8+1 =
			' 13. With no lessons at all, the slider stays at Minimum.
			Slider1.Value = Slider1.Maximum - YMAX + Slider1.Minimum
		Else
			Slider1.Value = Slider1.Minimum
		End If

		Slider1.Enabled = True
		' If the window runs past the last column, Xstart is pulled back so that the final XMAX
		' columns show. For example, Narabi 30, XMAX 10 and Xstart 25 give Xstart 21.
		If Xstart + XMAX > Narabi Then
			If Narabi >= XMAX Then
				frmTenav2_Resize(Me, New System.EventArgs())
				Xstart = Narabi - XMAX + 1
				Hbar.Value = Xstart
			Else
			End If
		Else
		End If
		frmTenav2_Resize(Me, New System.EventArgs())

	End Sub
	Private Sub Command1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		'固定チェック
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub
	Private Sub Command1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Command1_0.KeyPress, _Command1_1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_1.Click, _Command2_0.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		' ZoomBusy stops a second zoom from starting until this one, including the resize at the end,
		' has finished.
		If ZoomBusy = True Then Exit Sub
		ZoomBusy = True
		Dim XX As Integer
		Dim sY1 As Integer
		Dim iBEFO2 As Integer
		iBEFO2 = XMAX

		iYOKOFLG = 0
		SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG))

		' sY1 is the cell size at the new ratio, Ydiff*Hiritu/5. The loop keeps stepping Hiritu
		' while the column count Int((15*Width-650)/sY1/15-1) still equals the old XMAX, so every
		' click changes how many columns fit. For example, Width 1000 with sY1 50 gives
		' 14350/50/15-1 = 18.1, so 18 columns.
		XX = CInt(Ydiff)
		Select Case Index
			Case 1
				Hiritu = Hiritu + 1
				sY1 = CInt(XX * Hiritu / 5)

				Do While iBEFO2 = Int((15 * Me.Width - 650) / sY1 / 15 - 1)
					Hiritu = Hiritu + 1
					sY1 = CInt(XX * Hiritu / 5)
				Loop
				If Hiritu >= 20 Then
					_Command2_1.Enabled = False
					Hiritu = 20
				End If


				_Command2_0.Enabled = True
			Case 0
				Hiritu = Hiritu - 1
				sY1 = CInt(XX * Hiritu / 5)
				Do While iBEFO2 = Int((15 * Me.Width - 650) / sY1 / 15 - 1)
					Hiritu = Hiritu - 1
					sY1 = CInt(XX * Hiritu / 5)
				Loop
				If Hiritu <= 1 Or XMAX = 0 Then
					_Command2_0.Enabled = False
					Hiritu = 1
				End If
				' Zoom-out is also disabled once this width estimate exceeds gintDay*8.
				If Int((15 * Me.Width - 650) / sY1 - 1) / 15 > gintDay * 8 Then

					_Command2_0.Enabled = False
				End If

				_Command2_1.Enabled = True
				If Xstart + XMAX > Narabi Then
					If Narabi >= XMAX Then
						frmTenav2_Resize(Me, New System.EventArgs())
						Xstart = Narabi - XMAX + 1
						Hbar.Value = Xstart
					Else
					End If
				Else

				End If


		End Select
		frmTenav2_Resize(Me, New System.EventArgs())
		ZoomBusy = False

	End Sub
	Private Sub Command2_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		'固定チェック
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub

	Private Sub Command2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Command2_1.KeyPress, _Command2_0.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' BSFLG True means the full view is showing. Pressing the button then returns to a fixed 18 by
	''' 10 grid with Hiritu 8. Otherwise it shows every narabi column and one row per teacher, class
	''' or room, depending on the checked option. The button caption toggles along with BSFLG.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		' 全体表示ボタン
		If FullViewBusy = True Then Exit Sub
		FullViewBusy = True
		YMAX = Slider1.Maximum

		If BSFLG = True Then
			iYOKOFLG = 0
			YMAX = 10
			XMAX = 18
			Hiritu = 8
			Command7.Text = "全体表示"
			BSFLG = False
			Slider1.Value = Slider1.Maximum - YMAX + Slider1.Minimum
		Else
			iYOKOFLG = 1
			Xstart = 1
			Ystart = 1
			If _Option1_0.Checked Then
				YMAX = gintTeach
			ElseIf _Option1_1.Checked Then
				YMAX = gintClass
			ElseIf _Option1_2.Checked Then
				YMAX = vRoomNo(0, 0)
			End If
			XMAX = Narabi
			If gintJyugyo <> 0 Or gintSJyugyo <> 0 Then
				If XMAX > 0 And YMAX > 0 Then
					' For example, 100 columns and 10 rows give a ratio of 100/10/5 = 2.
					Hiritu = XMAX / YMAX / 5
				End If
			End If
			Slider1.Value = Slider1.Minimum
			Command7.Text = "部分表示"
			BSFLG = True
		End If
		SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG))
		frmTenav2_Resize(Me, New System.EventArgs())
		FullViewBusy = False
	End Sub
	Private Sub Command7_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		'固定チェック
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub
	Private Sub Command7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command7.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Fits every narabi column to Pic1's width, with one extra slot for column 0, and leaves
	''' full-view mode. Take Pic1 950 wide with 18 columns: Xdiff is 950/19 = 50, and Hiritu 5 keeps
	''' Ydiff at 50. A form height of 600 then gives Int(6680/50/15)-1 = 7 rows. Ydiff is finally
	''' stretched so those rows fill Pic1's height, for example 420/7 = 60.
	''' </summary>
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		If FitWidthBusy = True Then Exit Sub
		FitWidthBusy = True
		YMAX = Slider1.Maximum

		iYOKOFLG = 1
		Xstart = 1
		Ystart = 1

		SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG))
		Command7.Text = "全体表示"
		BSFLG = False
		XMAX = Narabi

		Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)
		Hiritu = 5
		Ydiff = Xdiff * 5 / Hiritu
		YMAX = Int((15 * Me.Height - 2320) / Ydiff / 15) - 1
		Ydiff = Pic1.ClientRectangle.Height / YMAX

		Slider1.Enabled = False
		If gintJyugyo <> 0 Or gintSJyugyo <> 0 Then
			Slider1.Value = Slider1.Maximum - YMAX + Slider1.Minimum
		Else
			Slider1.Value = Slider1.Minimum
		End If
		Slider1.Enabled = True
		frmTenav2_Resize(Me, New System.EventArgs())
		FitWidthBusy = False
	End Sub
	Private Sub Command9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command9.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub Form_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub
	''' <summary>
	''' While something is dragged over the form, the cursor shows PictIcnMou.
	''' </summary>
	Private Sub Form_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
		System.Windows.Forms.Cursor.Current = PictIcnMou
	End Sub
	Private Sub frmTenav2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub


End Class

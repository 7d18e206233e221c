' Draws and drives a scrolling grid on this form. Its columns are the active day/hour slots that
' sNarabiSET lists in intNarabiD/intNarabiH, and its rows are looked up through vRoomNo, offset by
' Xstart and Ystart from the scroll bars. subXDisp and subYDisp repaint every Pic1 cell through
' Disp1, passing a display code from fRGuide, and subSDisp repaints one row on Pic2, chosen by
' subiCTNSet. The event handlers save view options with SaveSetting under "belneDexT" and re-run
' frmTenall2_Resize so the layout matches the new options.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTenall2
	Inherits System.Windows.Forms.Form
	
	Public WithEvents _Option4_7 As System.Windows.Forms.RadioButton
	Public WithEvents _Option4_10 As System.Windows.Forms.RadioButton
	Public WithEvents _Option4_12 As System.Windows.Forms.RadioButton
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents Hbar2 As System.Windows.Forms.HScrollBar
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel

	''' <summary>
	''' Hands out one shared form, and builds a new one when none exists yet or the last one was
	''' disposed, so a closed form is never reused.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmTenall2
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTenall2()
			Return _instance
		End Get
	End Property

	''' <summary>
	''' Setting the flag also switches the Command7 caption between its two labels, so the flag and
	''' the button text stay in step.
	''' </summary>
	Private Property BSFLG() As Boolean
		Get
			Return BSFG
		End Get
		Set(ByVal Value As Boolean)
			BSFG = Value
			If BSFLG = True Then
				Command7.Text = "部分表示"
			Else
				Command7.Text = "全体表示"
			End If
		End Set
	End Property
	
	
	''' <summary>
	''' Returns 0, meaning no guide, unless gSPFlgDG is 5, _Option1_2 is checked and Js is nonzero.
	''' intSJ = 1 checks JUGYO(Js) and any other value checks Sentaku(Js). Slot codes that no Case
	''' lists are returned unchanged.
	''' </summary>
	Private Function fRGuide(ByRef i As Integer, ByRef j As Integer, ByRef intSJ As Integer, ByRef Js As Integer) As Integer
		Dim RtNO, YBASE As Integer
		Dim sd, sh, XSTT, XTT, jCC, jDD, jHH As Integer
		Dim XD(40), XH(40) As Integer
		
		RtNO = 0
		If gSPFlgDG <> 5 Or _Option1_2.Checked = False Or Js = 0 Then Return RtNO
		
		' CInt(True) is -1, so a nonzero column i maps to slot i + Xstart - 1 and column 0 maps to
		' slot 0. For example, i = 3 with Xstart = 5 gives slot 7. sNarabiSET must already have
		' filled the slot arrays.
		XSTT = (1 - i - Xstart) * CInt(i <> 0)
		sd = intNarabiD(XSTT)
		sh = intNarabiH(XSTT)
		
		XTT = 0
		If intSJ = 1 Then
			For jDD = 1 To JUGYO(Js).numMAX
				If sd = JUGYO(Js).intDnum(jDD) And sh = JUGYO(Js).intHnum(jDD) Then XTT = 1
				If JUGYO(Js).intDnum(jDD) > 0 And JUGYO(Js).intHnum(jDD) > 0 Then XD(0) = XD(0) + 1 : XD(XD(0)) = JUGYO(Js).intDnum(jDD) : XH(XD(0)) = JUGYO(Js).intHnum(jDD)
			Next 
		Else
			For jDD = 1 To Sentaku(Js).numMAX
				If sd = Sentaku(Js).intDnum(jDD) And sh = Sentaku(Js).intHnum(jDD) Then XTT = 1
				If Sentaku(Js).intDnum(jDD) > 0 And Sentaku(Js).intHnum(jDD) > 0 Then XD(0) = XD(0) + 1 : XD(XD(0)) = Sentaku(Js).intDnum(jDD) : XH(XD(0)) = Sentaku(Js).intHnum(jDD)
			Next 
		End If
		' The nested If returns 0 only when both tests hold: the slot is not the TeDDS day/hour,
		' and no JUGYO or Sentaku entry sits on that slot.
		If sd <> TeDDS.sDD Or sh <> TeDDS.sHH Then If XTT = 0 Then Return RtNO
		' Maps the row the same way, to j + Ystart - 1. Rows past vRoomNo(0, 0) and slots past 224
		' get no guide.
		YBASE = (1 - j - Ystart) * CInt(j <> 0)
		If YBASE > vRoomNo(0, 0) Or XSTT > 224 Then Return RtNO
		jCC = vRoomNo(1, YBASE)
		jHH = TenaARI.iNM(sd, sh)
		'------ 部屋名称
		Select Case TenaARI.iNM(sd, sh)
			Case 0
				jHH = 10
			Case 10, 11
				jHH = 33
			Case 20, 22
				If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
					jHH = 18
				Else
					jHH = 26
				End If
			' When the room still has space (intNum(0) below intLEN) and its option flag for the
			' slot is 1, the code is 10, otherwise 25. The room held in TeDDS.sRR is forced to 0.
			Case 21, 62, 63
				If InRoom2020(jCC).DDHH(sd)(sh).intNum(0) < Room(jCC).intLEN And Room(jCC).iOPT.iNM(sd, sh) = 1 Then
					jHH = 10
				Else
					jHH = 25
				End If
				If jCC = TeDDS.sRR Then jHH = 0
			Case 24
				If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
					jHH = 22
				Else
					' Outside modes 2 and 5 this rewrites the shared slot value from 24 to 21, so
					' later calls treat the slot as case 21.
					TenaARI.iNM(sd, sh) = 21
					jHH = 25
				End If
			Case 25
				jHH = 6
			Case 27
				If (TeachTeNaMode = 2 Or TeachTeNaMode = 5) And gintOSIDASI = 0 Then
					jHH = 18
				Else
					jHH = 3
				End If
			Case 30
				If InRoom2020(jCC).DDHH(sd)(sh).intNum(0) < Room(jCC).intLEN And Room(jCC).iOPT.iNM(sd, sh) = 1 Then
					jHH = 10
				Else
					jHH = 25
				End If
			Case 31, 32, 33
				jHH = 34
			Case 35
				jHH = 35
			Case 36
				jHH = 34
			Case 37
				jHH = 34
			Case 38
				jHH = 34
			Case 39
				jHH = 34
			Case 40
				jHH = 34
			Case 42
				jHH = 34
			Case 43
				jHH = 34
			Case 51
				jHH = 24
			Case 52
				jHH = 24
			Case 53
				jHH = 24
			Case 99
				jHH = 0
		End Select
		'----- 部屋名称
		RtNO = jHH
		Return RtNO
	End Function
	
	''' <summary>
	''' Walks the entries of inTCR from the last one down to 1. Because every ByRef argument is
	''' overwritten, the caller gets back the values of the last entry processed. An entry whose
	''' intHOPT is below 29 reads a JUGYO record, and any other entry reads the Sentaku record rows
	''' whose jFlg character at intKnum is "○". Flag 2 does nothing. When outT ends up positive,
	''' subSDisp draws that row.
	''' </summary>
	Private Sub subiCTNSet(ByRef inTCR As tblINDH2020, ByRef inTCR2 As tblINDH2020, ByRef iCRLTFlg As Integer, ByRef CC As Integer, ByRef RR As Integer, ByRef LL As Integer, ByRef TT As Integer, ByRef JJ As Integer, ByRef SS As Integer, ByRef TTa As Integer)
		Dim I_S, iKMAX, outT As Integer
		Dim iCRLT As Integer
		Dim RR2 As Integer
		
		RR2 = 1
		I_S = inTCR.intNum(0)
		For iKMAX = I_S To 1 Step -1
			If inTCR2.intHOPT(iKMAX) < 29 Then '授業関連
				JJ = inTCR.intNum(iKMAX)
				CC = JUGYO(JJ).CRLT(0).intC
				RR = JUGYO(JJ).CRLT(0).intR
				LL = JUGYO(JJ).CRLT(0).intL
				TT = JUGYO(JJ).CRLT(0).intT
				SS = 0
				Select Case iCRLTFlg
					Case 1 'cが同じコマを取り出す
						subiCTNINC(CC)
						outT = CC
					Case 2 'dが同じコマを取り出す
					Case 3 '時限が同じコマを取り出す
						subiCTNINC(TT)
						outT = TT
					Case 4  '時限が同じコマを取り出す．指定された教科の部屋数分
						subiCTNINC(TT)
						outT = TT
						RR2 = vRoomNo(2, TTa)
				End Select
			Else    '選択項目
				SS = inTCR.intNum(iKMAX)
				For iCRLT = Sentaku(SS).intCRLTMAX To 1 Step -1
					If Mid(New String(Sentaku(SS).CRLT(iCRLT).jFlg), inTCR.intKnum(iKMAX), 1) = "○" Then
						JJ = 0
						Select Case iCRLTFlg
							Case 1 'cが同じコマを取り出す
								CC = Sentaku(SS).CRLT(iCRLT).intC
								RR = Sentaku(SS).CRLT(iCRLT).intR
								LL = Sentaku(SS).CRLT(iCRLT).intL
								JJ = 0 '選択項目行
								subiCTNINC(CC)
								' For a Sentaku entry with flag 1, the row is chosen only when its
								' time matches the TT already held, which is the value passed in
								' or left by an earlier entry.
								If TT = Sentaku(SS).CRLT(iCRLT).intT Then outT = CC
							Case 2 'dが同じコマを取り出す
							Case 3 '時限が同じコマを取り出す
								RR = Sentaku(SS).CRLT(iCRLT).intR
								LL = Sentaku(SS).CRLT(iCRLT).intL
								TT = Sentaku(SS).CRLT(iCRLT).intT
								JJ = 0 '選択項目行
								subiCTNINC(TT)
								If CC = Sentaku(SS).CRLT(iCRLT).intC Then outT = TT
							Case 4  '時限が同じコマを取り出す．指定された教科の部屋数分
								RR = Sentaku(SS).CRLT(iCRLT).intR
								LL = Sentaku(SS).CRLT(iCRLT).intL
								TT = Sentaku(SS).CRLT(iCRLT).intT
								JJ = 0 '選択項目行
								subiCTNINC(TT)
								If CC = Sentaku(SS).CRLT(iCRLT).intC Then outT = TT
						End Select
					End If
				Next 
			End If
		Next 
		If outT > 0 Then subSDisp(outT)
	End Sub
	
	''' <summary>
	''' Lists every (day, hour) whose gintKihon value is positive, in day-then-hour order, and
	''' leaves the count in Narabi. Index 0 stays unused. With 2 days of 3 active hours, Narabi is 6
	''' and slot 4 is day 2, hour 1. The arrays hold at most 225 slots.
	''' </summary>
	Public Sub sNarabiSET()
		Dim i, j As Integer
		ReDim intNarabiD(225)
		ReDim intNarabiH(225)
		
		Narabi = 0
		For i = 1 To gintDay
			For j = 1 To gintHour
				If gintKihon.iNM(i, j) > 0 Then
					Narabi = Narabi + 1
					intNarabiD(Narabi) = i
					intNarabiH(Narabi) = j
				End If
			Next 
		Next 
	End Sub
	
	''' <summary>
	''' Passing 0 redraws the row drawn last, which is kept in the Static jj. Because j is ByRef,
	''' the caller's 0 is replaced by that row. If nothing has been drawn yet, the call does
	''' nothing.
	''' </summary>
	Private Sub subSDisp(ByRef j As Integer)
		Static jj As Integer
		Dim yy As Integer 'グラフ用に定義
		
		If j = 0 And jj > 0 Then
			j = jj
		ElseIf j = 0 And jj <= 0 Then 
			Exit Sub
		End If
		jj = j
		
		Try
			' Xstart must be read before drawing, because the Disp2 calls depend on the current
			' scroll position.
			Xstart = Hbar.Value
			Pic2.Font = fenteRio.CFontSize(Pic2.Font, Pic1.Font.SizeInPoints)
			
			Using g As Drawing.Graphics = System.Drawing.Graphics.FromImage(Pic2.Image)
				g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
				g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
				' yy walks the visible columns. j is the class (teacher view) or teacher whose row
				' Disp2 shows.
				For yy = 0 To XMAX
					Disp2(yy, j, g)
				Next 
			End Using
			
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Takes the column offset from Hbar, then repaints every visible cell of Pic1. Unlike
	''' subYDisp, it leaves refreshing the screen to the caller.
	''' </summary>
	Private Sub subXDisp()
		Dim yy, xx As Integer 'グラフ用に定義
		Xstart = Hbar.Value
		Dim g As Drawing.Graphics = System.Drawing.Graphics.FromImage(Pic1.Image)
		For yy = 0 To XMAX
			For xx = 0 To YMAX
				Disp1(yy, xx, fRGuide(yy, xx, TeDDS.sSJ, TeDDS.sJJ), g)
			Next 
		Next 
		g.Dispose()
	End Sub

	Private Sub subYDisp()
		Dim yy, xx As Integer 'グラフ用に定義
		' Without an image there is no surface to draw on, so the repaint is skipped. Ystart is
		' taken from Vbar before any cell is drawn.
		If Pic1.Image Is Nothing Then Exit Sub
		Dim g As Drawing.Graphics = System.Drawing.Graphics.FromImage(Pic1.Image)
		Ystart = Vbar.Value
		For yy = 0 To XMAX
			For xx = 0 To YMAX
				Disp1(yy, xx, fRGuide(yy, xx, TeDDS.sSJ, TeDDS.sJJ), g)
			Next 
		Next 
		g.Dispose()

		Pic1.Refresh()
	End Sub
	
	
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Check1_3.CheckStateChanged, _Check1_2.CheckStateChanged, _Check1_1.CheckStateChanged, _Check1_0.CheckStateChanged
		If Not sFin Then Exit Sub
		Dim Index As Integer = eventSender.Tag
		Dim SS As String
		
		SS = CStr(Index)
		' CheckState values add up to 0 only when all four boxes are unchecked. The sender is then
		' re-checked so at least one item stays shown. That change raises this handler again,
		' which saves and re-lays out before the outer call goes on.
		iLcnt = _Check1_0.CheckState + _Check1_1.CheckState + _Check1_2.CheckState + _Check1_3.CheckState
		If iLcnt = 0 Then
			Call MsgBox("どれかひとつにチェックをつける必要があります", MsgBoxStyle.Information, "表示項目の選択")
			eventSender.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		' The state is saved per box under the key "Chk1" plus the box's Tag, in the section for
		' the current sAA.
		SaveSetting("belneDexT", "SIZE" & sAA, "Chk1" & SS, eventSender.CheckState)
		Call frmTenall2_Resize(Me, New System.EventArgs())
	End Sub
	
	Private Sub Check1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		' A drop here cancels the drag state by clearing the held class and time, then lets
		' pending messages run.
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Call System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Check1_DragOver(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
		Pic1DGI = Pic1MSI
		Pic3DGI = Pic1MSI
	End Sub
	Private Sub Check1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		' Esc sets gintCHUDAN only while gintDAME is 1. A key code of 0 is marked handled so it
		' goes no further.
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub ChkDisp2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkDisp2.CheckStateChanged
		If Not sFin Then Exit Sub
		gintDisp2 = ChkDisp2.CheckState
		SaveSetting("belneDexT", "SIZE" & sAA, "DISP2", gintDisp2)
		' The setting is saved even when the box is disabled, but the layout is rebuilt only while
		' it is enabled.
		If ChkDisp2.Enabled = True Then Call frmTenall2_Resize(Me, New System.EventArgs())
	End Sub
	Private Sub Com1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Com1_0.Click
		Dim Index As Integer = eventSender.Tag
        On Error Resume Next
		Call Me.Close()
    End Sub
    Private Sub Com1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        TeDDS.sCC = 0
        TeDDS.sTT = 0
        Call System.Windows.Forms.Application.DoEvents()
    End Sub
	Private Sub Com1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Com1_0.KeyPress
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
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_0.Click
		Dim Index As Integer = eventSender.Tag

        ' Before either button acts, the vertical scroll goes back to the top and the horizontal
        ' flag is cleared. Both are saved along with BSFLG.
        Ystart = 1
		iYOKOFLG = 0
		SaveSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", iYOKOFLG)
		SaveSetting("belneDexT", "SIZE" & sAA, "BSFLG", BSFLG)
		Select Case Index
			Case 0
				If Slider1.Value + 1 <= Slider1.Maximum Then
					Slider1.Value = Slider1.Value + 1
				End If
			Case 1
				If Slider1.Value - 1 >= 1 Then
					Slider1.Value = Slider1.Value - 1
				End If
				' At the lowest slider value, one more column is shown, up to Narabi columns.
				If Slider1.Value = Slider1.Minimum Then
					If XMAX < Narabi Then XMAX += 1
				End If
				' Pulls the window back so the last column shows the last slot. With Narabi = 30,
				' XMAX = 10 and Xstart = 25, Xstart becomes 21, and column 10 shows slot 30.
				If Xstart + XMAX > Narabi Then
					If Not XMAX > Narabi Then
						Xstart = Narabi - XMAX + 1
						Hbar.Value = Xstart
						Call frmTenall2_Resize(Me, New System.EventArgs())
					End If
				End If
				Call ReDesigner()
		End Select
		
	End Sub
	Private Sub Command1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		TeDDS.sCC = 0
		TeDDS.sTT = 0
		Call System.Windows.Forms.Application.DoEvents()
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
	''' <summary>
	''' Scrolls Hbar2 to the position that NokoItte returns. A result of 0 or less leaves the bar
	''' alone.
	''' </summary>
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		Dim i As Integer
		i = NokoItte()
		If i > 0 Then
			' When the position is already inside the visible span, Value is capped at Maximum -
			' LargeChange + 1, the furthest a user can scroll. With Maximum 100, LargeChange 10,
			' Value 85 and i = 95, Value becomes 91.
			If i >= Hbar2.Value AndAlso Not i > Hbar2.Value + Hbar2.LargeChange Then
				If i > Hbar2.Maximum - Hbar2.LargeChange + 1 Then
					Hbar2.Value = Hbar2.Maximum - Hbar2.LargeChange + 1
				Else
					Hbar2.Value = i
				End If
			Else
				' Otherwise Maximum is raised first when needed, so setting Value to i stays
				' within range.
				If Hbar2.Maximum < i Then
					Hbar2.Maximum = i
				End If
				Hbar2.Value = i
			End If
		End If
	End Sub
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
		' Opens the shared frmTenav2 form through its Instance property.
		frmTenav2.Instance.Show()
	End Sub
End Class

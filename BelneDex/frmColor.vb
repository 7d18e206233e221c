' Controls the coloring of the Class_Renamed, Room, Lesson, Teach and Sentaku entries. Each
' checkbox mirrors a shared global flag, and each pair of buttons either computes a lngColor for
' every entry or clears them all. The option buttons store a choice in gintJColorFlg. Colors come
' from glngNENColor when strZoku1 matches gstrNEN, or from glngColorTBL by distinct strZoku2 value
' or by runs of name prefixes, wrapping after 32. Every flag or color change ends with
' sfrmPaintALL. frmColor_Paint copies the flags into the controls with the form disabled, and
' every checkbox handler exits while disabled, so loading never writes flags back.
Option Strict Off
Option Explicit On
Partial Public Class frmColor
	Inherits System.Windows.Forms.Form

	Private Shared _instance As frmColor

	Public Shared ReadOnly Property Instance() As frmColor
		Get
			' A form is disposed once it is closed after Show, so a fresh one is created whenever
			' the cached one is missing or disposed; after Command0 closes the form, the next
			' access builds a new instance.
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmColor()
			Return _instance
		End Get
	End Property
	
	''' <summary>
	''' Mirrors Check1 into gintCColorFlg and repaints. It does nothing while frmColor_Paint loads
	''' the saved flag, and it also runs when the buttons or the option handler set CheckState in
	''' code.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
		If Not Me.Enabled Then Exit Sub
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			gintCColorFlg = 1
		Else
			gintCColorFlg = 0
		End If
		sfrmPaintALL()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
		If Not Me.Enabled Then Exit Sub
		If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
			gintRColorFlg = 1
		Else
			gintRColorFlg = 0
		End If
		sfrmPaintALL()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Check3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.CheckStateChanged
		If Not Me.Enabled Then Exit Sub
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			gintLColorFlg = 1
		Else
			gintLColorFlg = 0
		End If
		sfrmPaintALL()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Check4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.CheckStateChanged
		If Not Me.Enabled Then Exit Sub
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			gintTColorFlg = 1
		Else
			gintTColorFlg = 0
		End If
		sfrmPaintALL()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Check5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check5.CheckStateChanged
		If Not Me.Enabled Then Exit Sub
		If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			gintSColorFlg = 1
		Else
			gintSColorFlg = 0
		End If
		sfrmPaintALL()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Command0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command0.Click
		Close()
	End Sub
	
	''' <summary>
	''' Index comes from the clicked button's Tag: 0 colors every class and 1 clears every color.
	''' When gintClass is 0 or less nothing happens, not even the counter updates.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_0.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim i As Integer
		Dim strBuf As String
		Dim K, J, J1 As Integer
		If gintClass <= 0 Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteC(0)
		Select Case Index
			Case 0
				' Checking Check1 here runs its handler, which sets gintCColorFlg to 1 and
				' repaints before the colors are computed.
				If Check1.CheckState = 0 Then
					Check1.CheckState = 1
				End If
				' First pass: an entry whose trimmed strZoku1 equals one of gstrNEN(1..19) takes
				' the matching glngNENColor; the first match wins, and the others stay 0.
				For k = 1 To gintClass
					Class_Renamed(k).lngColor = 0
					If Trim(Class_Renamed(k).strZoku1) = "" Then
					Else
						For j = 1 To 19
							If Trim(Class_Renamed(k).strZoku1) = gstrNEN(j) Then
								Class_Renamed(k).lngColor = glngNENColor(j)
								Exit For
							End If
						Next 
					End If
				Next 
				strBuf = ""
				j = 0
				' Second pass: uncolored entries share a glngColorTBL slot while consecutive
				' uncolored names start with the same character, and a new first character
				' advances the slot, wrapping 32 back to 1. Example: uncolored names A1, A2, B1,
				' A3 get slots 1, 1, 2, 3, because only the previous uncolored name is compared.
				For k = 1 To gintClass
					If Class_Renamed(k).lngColor = 0 Then
						If VB.Left(Class_Renamed(k).strName, 1) <> strBuf Then
							strBuf = VB.Left(Class_Renamed(k).strName, 1)
							j = j + 1
							If j > 32 Then j = 1
						End If
						Class_Renamed(k).lngColor = glngColorTBL(j)
					End If
				Next 
			Case 1
				For k = 1 To gintClass
					Class_Renamed(k).lngColor = 0
				Next 
				' Unchecking also runs Check1's handler, which clears the flag and repaints.
				Check1.CheckState = 0
				gintCColorFlg = 0
		End Select
		Call sfrmPaintALL()
		' From here on errors are ignored, so a failure while showing frmClassA does not stop the
		' final DoEvents.
		On Error Resume Next
		' Brings the class window up restored, so the new colors are visible.
		frmClassA.Instance.Show()
		frmClassA.Instance.BringToFront()
		frmClassA.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Same two actions as Command1_Click, applied to Room with Check2 and gintRColorFlg, then
	''' raising frmRoomA.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_0.Click, _Command2_1.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim i As Integer
		Dim strBuf As String
		Dim K, J, J1 As Integer
		If gintRoom <= 0 Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteR(0)
		Select Case Index
			Case 0
				If Check2.CheckState = 0 Then
					Check2.CheckState = 1
				End If
				For k = 1 To gintRoom
					Room(k).lngColor = 0
					If Trim(Room(k).strZoku1) = "" Then
					Else
						For j = 1 To 19
							If Trim(Room(k).strZoku1) = gstrNEN(j) Then
								Room(k).lngColor = glngNENColor(j)
								Exit For
							End If
						Next 
					End If
				Next 
				strBuf = ""
				j = 0
				For k = 1 To gintRoom
					If Room(k).lngColor = 0 Then
						If VB.Left(Room(k).strName, 1) <> strBuf Then
							strBuf = VB.Left(Room(k).strName, 1)
							j = j + 1
							If j > 32 Then j = 1
						End If
						Room(k).lngColor = glngColorTBL(j)
					End If
				Next 
			Case 1
				For k = 1 To gintRoom
					Room(k).lngColor = 0
				Next 
				Check2.CheckState = 0
				gintRColorFlg = 0
		End Select
		Call sfrmPaintALL()
		On Error Resume Next
		frmRoomA.Instance.Show()
		frmRoomA.Instance.BringToFront()
		frmRoomA.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Like Command1_Click but for Lesson, except that the first pass groups by strZoku2 instead of
	''' matching gstrNEN.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command3_0.Click, _Command3_1.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim strBuf As String
		Dim J1, K, J As Integer
		If gintLesson <= 0 Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteL(0)
		Select Case Index
			Case 0
				If Check3.CheckState = 0 Then
					Check3.CheckState = 1
				End If
				' gstrColor(1..J1) records each distinct trimmed strZoku2 in order of first
				' appearance; slot 0 stays empty, so a nonblank value never matches it.
				J1 = 0
				For j = 0 To 32
					gstrColor(j) = ""
				Next 
				For k = 1 To gintLesson
					Lesson(k).lngColor = 0
					If Trim(Lesson(k).strZoku2) = "" Then
					Else
						For j = 0 To J1
							If Trim(Lesson(k).strZoku2) = gstrColor(j) Then
								Lesson(k).lngColor = glngColorTBL(j)
								Exit For
							End If
						Next 
						If Lesson(k).lngColor = 0 Then
							' A new value takes the next slot. After 32 distinct values J1 stays
							' at 32, so every later new value overwrites slot 32 and shares its
							' color. Example: strZoku2 values M, E, M give slots 1, 2, 1.
							If J1 < 32 Then J1 = J1 + 1
							gstrColor(J1) = Trim(Lesson(k).strZoku2)
							Lesson(k).lngColor = glngColorTBL(J1)
						End If
					End If
				Next 
				strBuf = ""
				' The name-based pass continues after the slots used by strZoku2, so with J1 = 2
				' the first uncolored name gets slot 3; past 32 it wraps to 1 and can reuse a
				' strZoku2 color.
				j = J1
				For k = 1 To gintLesson
					If Lesson(k).lngColor = 0 Then
						If VB.Left(Lesson(k).strName, 1) <> strBuf Then
							strBuf = VB.Left(Lesson(k).strName, 1)
							j = j + 1
							If j > 32 Then j = 1
						End If
						Lesson(k).lngColor = glngColorTBL(j)
					End If
				Next 
			Case 1
				For k = 1 To gintLesson
					Lesson(k).lngColor = 0
				Next 
				Check3.CheckState = 0
				gintLColorFlg = 0
		End Select
		Call sfrmPaintALL()
		On Error Resume Next
		frmLessonA.Instance.Show()
		frmLessonA.Instance.BringToFront()
		frmLessonA.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Same algorithm as Command3_Click, applied to Teach with Check4, gintTColorFlg and frmTeachA.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command4_0.Click, _Command4_1.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim strBuf As String
		Dim J1, K, J As Integer
		If gintTeach <= 0 Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteT(0)
		Select Case Index
			Case 0
				If Check4.CheckState = 0 Then
					Check4.CheckState = 1
				End If
				J1 = 0
				For j = 0 To 32
					gstrColor(j) = ""
				Next 
				For k = 1 To gintTeach
					Teach(k).lngColor = 0
					If Trim(Teach(k).strZoku2) = "" Then
					Else
						For j = 0 To J1
							If Trim(Teach(k).strZoku2) = gstrColor(j) Then
								Teach(k).lngColor = glngColorTBL(j)
								Exit For
							End If
						Next 
						If Teach(k).lngColor = 0 Then
							If J1 < 32 Then J1 = J1 + 1
							gstrColor(J1) = Trim(Teach(k).strZoku2)
							Teach(k).lngColor = glngColorTBL(J1)
						End If
					End If
				Next 
				strBuf = ""
				j = J1
				For k = 1 To gintTeach
					If Teach(k).lngColor = 0 Then
						If VB.Left(Teach(k).strName, 1) <> strBuf Then
							strBuf = VB.Left(Teach(k).strName, 1)
							j = j + 1
							If j > 32 Then j = 1
						End If
						Teach(k).lngColor = glngColorTBL(j)
					End If
				Next 
			Case 1
				For k = 1 To gintTeach
					Teach(k).lngColor = 0
				Next 
				Check4.CheckState = 0
				gintTColorFlg = 0
		End Select
		Call sfrmPaintALL()
		On Error Resume Next
		frmTeachA.Instance.Show()
		frmTeachA.Instance.BringToFront()
		frmTeachA.Instance.WindowState = System.Windows.Forms.FormWindowState.Normal
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Colors Sentaku entries, reading strZoku2 and lngColor from the class referenced by
	''' CRLT(1).intC; unlike the other buttons, it raises no window afterwards.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command5_0.Click, _Command5_1.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim k, j, i As Integer
		Dim strBuf As String
		Dim J1, K1 As Integer
		If gintSJyugyo <= 0 Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteS(0)
		Select Case Index
			Case 0
				If Check5.CheckState = 0 Then
					Check5.CheckState = 1
				End If
				' Besides clearing gstrColor, the loop sets gintSColorFlg to 1 on each pass, even
				' if Check5 was already checked.
				J1 = 0
				For j = 0 To 32
					gstrColor(j) = ""
					gintSColorFlg = 1
				Next 
				' Every Sentaku color is reset to 0 here before the name-based pass below.
				For k = 1 To gintSJyugyo
					Sentaku(k).lngColor = 0
					If Trim(Class_Renamed(Sentaku(k).CRLT(1).intC).strZoku2) = "" Then
					Else
						For j = 0 To J1
							If Trim(Class_Renamed(Sentaku(k).CRLT(1).intC).strZoku2) = gstrColor(j) Then
								Sentaku(k).lngColor = Class_Renamed(Sentaku(k).CRLT(1).intC).lngColor
								Exit For
							End If
						Next 
						If Sentaku(k).lngColor = 0 Then
						End If
					End If
				Next 
				strBuf = ""
				j = J1
				' Names are keyed by their first three characters, padded with spaces so that
				' short names still give a three-character key. The key is never empty, so the
				' first uncolored entry always takes the first branch.
				For k = 1 To gintSJyugyo
					If Sentaku(k).lngColor = 0 Then
						If VB.Left(Sentaku(k).strName & "   ", 3) <> strBuf Then
							strBuf = VB.Left(Sentaku(k).strName & "   ", 3)
							j = j + 1
							If j > 32 Then j = 1
							' A key that differs from the previous one advances the slot, then a
							' backward search reuses the color of any earlier entry with the same
							' key. Example: ABC1, ABD, ABC2 give slots 1 and 2, then the color of
							' slot 1, although j has moved on to 3.
							Sentaku(k).lngColor = glngColorTBL(j)
							If k > 1 Then
								For K1 = k - 1 To 1 Step -1
									If VB.Left(Sentaku(K1).strName & "   ", 3) = strBuf Then
										Sentaku(k).lngColor = Sentaku(K1).lngColor
										K1 = 0
										Exit For
									End If
								Next 
							End If
						Else
							' Same key as the previous uncolored entry: copy entry k-1's color.
							' strBuf holds a key only after an earlier entry set it, so k is at
							' least 2 here.
							Sentaku(k).lngColor = Sentaku(k - 1).lngColor
						End If
					End If
				Next 
			Case 1
				For k = 1 To gintSJyugyo
					Sentaku(k).lngColor = 0
				Next 
				Check5.CheckState = 0
				gintSColorFlg = 0
		End Select
		Call sfrmPaintALL()
		On Error Resume Next
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub frmColor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The designer controls are gathered into indexed arrays so frmColor_Paint can pick an
        ' option button by number.
        ReDim Command1(1)
        ReDim Command2(1)
        ReDim Command3(1)
        ReDim Command4(1)
        ReDim Command5(1)
        ReDim Option1(4)
		Command1(0) = _Command1_0
		Command1(1) = _Command1_1
		Command2(0) = _Command2_0
		Command2(1) = _Command2_1
		Command3(0) = _Command3_0
		Command3(1) = _Command3_1
		Command4(0) = _Command4_0
		Command4(1) = _Command4_1
		Command5(0) = _Command5_0
		Command5(1) = _Command5_1
		Option1(0) = _Option1_0
		Option1(1) = _Option1_1
		Option1(2) = _Option1_2
		Option1(3) = _Option1_3
		Option1(4) = _Option1_4
		' Both sizes are divided by GSngSysFntHRatio; with a ratio of 1.25 the form becomes 284
		' wide and 299 high.
		Me.Height = CInt(373.3333333333333 / GSngSysFntHRatio)
		Me.Width = CInt(355.0 / GSngSysFntHRatio)
		frmColor_Paint(Me)
	End Sub

    Public Sub frmColor_Paint(ByVal eventSender As System.Object)
		' Disabling the form makes the checkbox handlers exit, so setting CheckState here neither
		' rewrites the flags nor repaints once per box.
		Me.Enabled = False
		
		' CheckState takes each flag's integer directly: 0 is unchecked and 1 is checked.
		Check1.CheckState = gintCColorFlg
		Check2.CheckState = gintRColorFlg
		Check3.CheckState = gintLColorFlg
		Check4.CheckState = gintTColorFlg
		Check5.CheckState = gintSColorFlg
		
		' Values outside 0 to 4 fall back to the first option button. Checking a button raises
		' Option1_CheckedChanged, which stores that button's Tag in gintJColorFlg and calls
		' sfrmPaintALL even while the form is disabled.
		If gintJColorFlg >= 0 And gintJColorFlg <= 4 Then
			Option1(gintJColorFlg).Checked = True
		Else
			Option1(0).Checked = True
		End If
		Me.Enabled = True
	End Sub
	
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_4.CheckedChanged, _Option1_3.CheckedChanged, _Option1_2.CheckedChanged, _Option1_1.CheckedChanged, _Option1_0.CheckedChanged
		Dim buf As Integer
		' Only the newly checked button acts; the button being unchecked also raises this event
		' and is ignored.
		If eventSender.Checked Then
			buf = eventSender.Tag
			gintJColorFlg = buf
			' While the flags are being loaded, the checkboxes keep their saved states.
			If Me.Enabled Then
			' Tags 1 to 4 switch on the matching checkbox when its flag is 0, and that checkbox's
			' handler then sets the flag and repaints; any other Tag changes no checkbox.
			Select Case buf
				Case 1
					If gintCColorFlg = 0 Then Check1.CheckState = 1
				Case 2
					If gintRColorFlg = 0 Then Check2.CheckState = 1
				Case 3
					If gintLColorFlg = 0 Then Check3.CheckState = 1
				Case 4
					If gintTColorFlg = 0 Then Check4.CheckState = 1
			End Select
			End If
			' Repaints even when no checkbox changed, so the new gintJColorFlg takes effect.
			sfrmPaintALL()
		End If
	End Sub
End Class

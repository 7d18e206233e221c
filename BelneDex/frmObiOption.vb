' Lets the user edit a set of global options under the OBI section of the application's saved
' settings. On load it numbers qualifying cells of the gintKihon.iNM grid, which gives the valid
' range for the start number, then fills the text boxes from the globals. Each box's Leave handler
' checks its text, writes the global and saves it. Each KeyPress handler runs that same Leave
' logic on Enter and, only if FlgErr stays 0, moves focus to the next box, so all handlers share
' FlgErr as their result flag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmObiOption
	Inherits System.Windows.Forms.Form
	
	
	Private L2 As Short
	Private L0 As Short
	Private L1 As Short
	Private L3 As Short
	Private JNO As Short
	Private Jnum As Short
	''' <summary>
	''' Result flag shared by every Leave handler and read by the KeyPress handlers: 0 after a
	''' successful check, 1 when a message was shown and focus was sent back to the bad box.
	''' </summary>
	Private FlgErr As Short
	
	''' <summary>
	''' Control arrays filled in Load so the six-row and two-row groups can be filled in loops; slot
	''' 0 is left empty so slot i matches the Tag value i that the Leave handlers read.
	''' </summary>
	Private Text3() As REMOVEcrlfTextBox
	Private Text4() As REMOVEcrlfTextBox
	Private Text5() As REMOVEcrlfTextBox
	Private Text6() As REMOVEcrlfTextBox
	Private Text7() As REMOVEcrlfTextBox
	
	
	''' <summary>
	''' Closes this form and then opens frmObisasikae modally, owned by mdi2020.Instance; errors
	''' from either call are ignored.
	''' </summary>
	Private Sub com2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles com2.Click
		On Error Resume Next
		Me.Close()
		frmObisasikae.ShowDialog(mdi2020.Instance)
	End Sub
	
	''' <summary>
	''' Lets pending messages run before closing, so a Leave handler fired by the focus change can
	''' finish first.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Application.DoEvents()
		On Error Resume Next
		Me.Close()
	End Sub
	
	''' <summary>
	''' Sets the form size, binds the control arrays, recomputes the band numbering, then copies the
	''' global settings into the boxes.
	''' </summary>
	Private Sub frmMOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Short
		Dim j As Short
		Me.Width = 317
		Me.Height = 340
		
		ReDim Text3(6)
		ReDim Text4(6)
		ReDim Text5(6)
		ReDim Text6(2)
		ReDim Text7(2)
		
		Text3(1) = _Text3_1
		Text3(2) = _Text3_2
		Text3(3) = _Text3_3
		Text3(4) = _Text3_4
		Text3(5) = _Text3_5
		Text3(6) = _Text3_6
		
		Text4(1) = _Text4_1
		Text4(2) = _Text4_2
		Text4(3) = _Text4_3
		Text4(4) = _Text4_4
		Text4(5) = _Text4_5
		Text4(6) = _Text4_6
		
		Text5(1) = _Text5_1
		Text5(2) = _Text5_2
		Text5(3) = _Text5_3
		Text5(4) = _Text5_4
		Text5(5) = _Text5_5
		Text5(6) = _Text5_6
		
		Text6(1) = _Text6_1
		Text6(2) = _Text6_2
		
		Text7(1) = _Text7_1
		Text7(2) = _Text7_2
		
		'帯番号の最大数を求める
		Array.Clear(prin.gintobiNum, 0, prin.gintobiNum.Length)
		prin.gintObiMax = 0
		For i = 1 To gintDay
			For j = 1 To gintHour
				If gintKihon.iNM(i, j) = 1 Or gintKihon.iNM(i, j) = 9 Or gintKihon.iNM(i, j) = 17 Or gintKihon.iNM(i, j) = 57 Then
					prin.gintObiMax = prin.gintObiMax + 1
					prin.gintobiNum(i, j) = prin.gintObiMax
				End If
			Next j
		Next i
		
		' A stored start above the new maximum falls back to 1. For example, a saved 40 with only
		' 30 numbered cells shows 1. This reset is not saved here; it is saved only when Text1
		' passes its check.
		If gintObiStart > prin.gintObiMax Then
			gintObiStart = 1
		End If
		Text1.Text = CStr(gintObiStart)
		
		_Text2_0.Text = CStr(gintObiDay)
		_Text2_1.Text = CStr(gintObiHour)
		
		' A day code of 0 means no day and shows an empty box. Otherwise the box shows the first
		' character of the gstrYOUBI entry for that code, which Text3_Leave maps back to 1..7.
		For i = 1 To 6
			If gintObiFD(i) = 0 Then
				Text3(i).Text = ""
			Else
				Text3(i).Text = VB.Left(gstrYOUBI(gintObiFD(i)), 1)
			End If
			If gintObiFH(i) = 0 Then
				Text4(i).Text = ""
			Else
				Text4(i).Text = CStr(gintObiFH(i))
			End If
			Text5(i).Text = gstrObiFL(i)
		Next i
		
		For i = 1 To 2
			If gintObiGD(i) = 0 Then
				Text6(i).Text = ""
			Else
				Text6(i).Text = VB.Left(gstrYOUBI(gintObiGD(i)), 1)
			End If
			Text7(i).Text = gstrObiGL(i)
		Next i
		
		Me.Enabled = True
	End Sub
	''' <summary>
	''' Fixes the size in normal state, scaled by GSngSysFntHRatio. A ratio of 1.25 gives
	''' CInt(261.6)=262 by CInt(284.8)=285. This overrides the size set in Load whenever a resize
	''' occurs.
	''' </summary>
	Private Sub frmMOption_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
			Me.Size = New System.Drawing.Size(CInt(327 / GSngSysFntHRatio), CInt(356 / GSngSysFntHRatio))
		End If
	End Sub
	
	''' <summary>
	''' On Enter, runs the check and then moves to the first day box. KeyAscii is already 0 before
	''' the error jump, so the Enter key is swallowed whether or not the check passes.
	''' </summary>
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			Text1_Leave(Text1, New System.EventArgs())
			KeyAscii = 0
			If FlgErr = 1 Then GoTo EventExitSub
			_Text3_1.Focus()
		End If
EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Converts full-width input to narrow first, so full-width digits pass IsNumeric. The start
	''' must lie in 1..gintObiMax. For example, with a maximum of 3, entering 5 shows the range
	''' message and keeps focus here.
	''' </summary>
	Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Leave
		
		FlgErr = 0
        Text1.Text = StrConv(Text1.Text, VbStrConv.Narrow)
		If IsNumeric(Text1.Text) = True Then
			If Val(Text1.Text) > 0 And Val(Text1.Text) <= prin.gintObiMax Then
				gintObiStart = CShort(Text1.Text)
				SaveSetting("belneDexT", "OBI", "Start", CStr(gintObiStart))
			Else
				MsgBox("開始の番号は、帯の範囲内で指定してください")
				Text1.Focus()
				FlgErr = 1
				Exit Sub
			End If
		Else
			MsgBox("開始番号は数字で入力してください")
			Text1.Focus()
			FlgErr = 1
			Exit Sub
		End If
		System.Windows.Forms.Application.DoEvents()
		
	End Sub
	
	''' <summary>
	''' Tag 0 is the day-count box and Tag 1 is the period box. Enter moves from the day box to the
	''' period box, and from the period box on to Text1.
	''' </summary>
	Private Sub Text2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text2_1.KeyPress, _Text2_0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = eventSender.Tag

        If KeyAscii = 13 Then
            Text2_Leave(eventSender, New System.EventArgs())
            KeyAscii = 0
            If FlgErr = 1 Then GoTo EventExitSub
            If Index = 0 Then
                _Text2_1.Focus()
            Else
                Text1.Focus()
            End If
        Else
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	''' <summary>
	''' Checks one value by Tag: day count must be 1..12 and period count 1..16. Text that passes is
	''' assigned to the Short global through implicit conversion, which Option Strict Off allows.
	''' </summary>
	Private Sub Text2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text2_1.Leave, _Text2_0.Leave

		Dim Index As Short = eventSender.Tag
        FlgErr = 0
        eventSender.Text = StrConv(eventSender.Text, VbStrConv.Narrow)
		If IsNumeric(eventSender.Text) = True Then
			Select Case Index
				Case 0
					If Val(eventSender.Text) > 0 And Val(eventSender.Text) < 13 Then
						gintObiDay = eventSender.Text
						SaveSetting("belneDexT", "OBI", "Day", CStr(gintObiDay))
					Else
						MsgBox("時間割の日数は、１～１２日の範囲内で指定してください")
						eventSender.Focus()
						FlgErr = 1
						Exit Sub
					End If
				Case 1
					If Val(eventSender.Text) > 0 And Val(eventSender.Text) < 17 Then
						gintObiHour = eventSender.Text
						SaveSetting("belneDexT", "OBI", "Hour", CStr(gintObiHour))
					Else
						MsgBox("時間割の時限は、１～１６時限の範囲内で指定してください")
						eventSender.Focus()
						FlgErr = 1
						Exit Sub
					End If
			End Select
		Else
			MsgBox("数字で入力してください")
			eventSender.Focus()
			FlgErr = 1
			Exit Sub
		End If
		System.Windows.Forms.Application.DoEvents()
		
	End Sub
	
	''' <summary>
	''' On success, Enter moves from the day box of row n to the period box of the same row.
	''' </summary>
	Private Sub Text3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text3_1.KeyPress, _Text3_2.KeyPress, _Text3_3.KeyPress, _Text3_4.KeyPress, _Text3_5.KeyPress, _Text3_6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = eventSender.Tag

        If KeyAscii = 13 Then
            Text3_Leave(eventSender, New System.EventArgs())
            KeyAscii = 0
            If FlgErr = 1 Then GoTo EventExitSub
            Select Case Index
                Case 1
                    _Text4_1.Focus()
                Case 2
                    _Text4_2.Focus()
                Case 3
                    _Text4_3.Focus()
                Case 4
                    _Text4_4.Focus()
                Case 5
                    _Text4_5.Focus()
                Case 6
                    _Text4_6.Focus()
            End Select
        End If

EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	''' <summary>
	''' Blank text clears the row's day to 0 and saves 0. Otherwise only the first character is kept
	''' and matched against the kanji weekdays Monday to Sunday as codes 1..7. For example, typing
	''' 火曜 in the box tagged 3 keeps 火 and saves 2 under FD3.
	''' </summary>
	Private Sub Text3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text3_1.Leave, _Text3_2.Leave, _Text3_3.Leave, _Text3_4.Leave, _Text3_5.Leave, _Text3_6.Leave
        Dim Index As Short
        Index = eventSender.Tag
        FlgErr = 0
        If Trim(eventSender.Text) = "" Then
            gintObiFD(Index) = 0
            SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), CStr(gintObiFD(Index)))
        Else
            eventSender.Text = VB.Left(eventSender.Text, 1)
            Select Case eventSender.Text
                Case "月"
                    gintObiFD(Index) = 1
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "1")
                Case "火"
                    gintObiFD(Index) = 2
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "2")
                Case "水"
                    gintObiFD(Index) = 3
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "3")
                Case "木"
                    gintObiFD(Index) = 4
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "4")
                Case "金"
                    gintObiFD(Index) = 5
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "5")
                Case "土"
                    gintObiFD(Index) = 6
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "6")
                Case "日"
                    gintObiFD(Index) = 7
                    SaveSetting("belneDexT", "OBI", "FD" & CStr(Index), "7")
                Case Else
                    MsgBox("曜日を漢字で指定してください（月火水木金土日）。削除するときは空白を入力します")
                    eventSender.Focus()
                    FlgErr = 1
                    Exit Sub
            End Select
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
	
    ''' <summary>
    ''' On success, Enter moves from the period box of row n to the text box of the same row.
    ''' </summary>
    Private Sub Text4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text4_1.KeyPress, _Text4_2.KeyPress, _Text4_3.KeyPress, _Text4_4.KeyPress, _Text4_5.KeyPress, _Text4_6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = eventSender.Tag
        If KeyAscii = 13 Then
            Text4_Leave(eventSender, New System.EventArgs())
            KeyAscii = 0
            If FlgErr = 1 Then GoTo EventExitSub
            Select Case Index
                Case 1
                    _Text5_1.Focus()
                Case 2
                    _Text5_2.Focus()
                Case 3
                    _Text5_3.Focus()
                Case 4
                    _Text5_4.Focus()
                Case 5
                    _Text5_5.Focus()
                Case 6
                    _Text5_6.Focus()
            End Select
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	''' <summary>
	''' Blank text clears the period to 0. Otherwise the narrowed number must lie in 1..gintObiHour,
	''' so the limit follows the current period count. For example, with 6 periods, 7 is rejected
	''' and 6 is saved under FH plus the Tag.
	''' </summary>
	Private Sub Text4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text4_1.Leave, _Text4_2.Leave, _Text4_3.Leave, _Text4_4.Leave, _Text4_5.Leave, _Text4_6.Leave
        Dim Index As Short
        Index = eventSender.Tag
        FlgErr = 0

        If Trim(eventSender.Text) = "" Then
            gintObiFH(Index) = 0
            SaveSetting("belneDexT", "OBI", "FH" & CStr(Index), CStr(gintObiFH(Index)))
        Else
            eventSender.Text = StrConv(eventSender.Text, VbStrConv.Narrow)
            If IsNumeric(eventSender.Text) = True Then
                If Val(eventSender.Text) > 0 And Val(eventSender.Text) <= gintObiHour Then
                    gintObiFH(Index) = eventSender.Text
                    SaveSetting("belneDexT", "OBI", "FH" & CStr(Index), CStr(gintObiFH(Index)))
                Else
                    MsgBox("時間割の時限は、時間割の範囲内で指定してください")
                    eventSender.Focus()
                    FlgErr = 1
                    Exit Sub
                End If
            Else
                MsgBox("数字で入力してください")
                eventSender.Focus()
                FlgErr = 1
                Exit Sub
            End If
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the day box of the next row. Row 6 falls to Case Else and wraps back to row
    ''' 1.
    ''' </summary>
    Private Sub Text5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text5_1.KeyPress, _Text5_2.KeyPress, _Text5_3.KeyPress, _Text5_4.KeyPress, _Text5_5.KeyPress, _Text5_6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = eventSender.Tag
		If KeyAscii = 13 Then
			Text5_Leave(eventSender, New System.EventArgs())
			KeyAscii = 0
            If FlgErr = 1 Then GoTo EventExitSub
            Select Case Index
                Case 1
                    _Text3_2.Focus()
                Case 2
                    _Text3_3.Focus()
                Case 3
                    _Text3_4.Focus()
                Case 4
                    _Text3_5.Focus()
                Case 5
                    _Text3_6.Focus()
                Case Else
                    _Text3_1.Focus()
            End Select
		End If
EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Free text with no check, so FlgErr is always left at 0. The trimmed text is stored in
	''' gstrObiFL but saved under the key FJ plus the Tag.
	''' </summary>
	Private Sub Text5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text5_1.Leave, _Text5_2.Leave, _Text5_3.Leave, _Text5_4.Leave, _Text5_5.Leave, _Text5_6.Leave
        Dim Index As Short
        Index = eventSender.Tag
        FlgErr = 0

        gstrObiFL(Index) = Trim(eventSender.Text)
        SaveSetting("belneDexT", "OBI", "FJ" & CStr(Index), gstrObiFL(Index))
    End Sub
	''' <summary>
	''' On success, Enter moves from the day box of group row n to the text box of the same row.
	''' </summary>
	Private Sub Text6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text6_1.KeyPress, _Text6_2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = eventSender.Tag
		If KeyAscii = 13 Then
			Text6_Leave(eventSender, New System.EventArgs())
			KeyAscii = 0
			If FlgErr = 1 Then GoTo EventExitSub
			Select Case Index
				Case 1
					_Text7_1.Focus()
				Case 2
					_Text7_2.Focus()
			End Select
		End If
EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same blank, first-character and weekday mapping as Text3_Leave, but it writes gintObiGD and
	''' saves under GD plus the Tag.
	''' </summary>
	Private Sub Text6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text6_1.Leave, _Text6_2.Leave
		Dim Index As Short = eventSender.Tag
		FlgErr = 0
		If Trim(eventSender.Text) = "" Then
			gintObiGD(Index) = 0
			SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), CStr(gintObiGD(Index)))
		Else
			eventSender.Text = VB.Left(eventSender.Text, 1)
			Select Case eventSender.Text
				Case "月"
					gintObiGD(Index) = 1
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "1")
				Case "火"
					gintObiGD(Index) = 2
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "2")
				Case "水"
					gintObiGD(Index) = 3
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "3")
				Case "木"
					gintObiGD(Index) = 4
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "4")
				Case "金"
					gintObiGD(Index) = 5
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "5")
				Case "土"
					gintObiGD(Index) = 6
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "6")
				Case "日"
					gintObiGD(Index) = 7
					SaveSetting("belneDexT", "OBI", "GD" & CStr(Index), "7")
				Case Else
					MsgBox("曜日を漢字で指定してください（月火水木金土日）。削除するときは空白を入力します")
					eventSender.Focus()
					FlgErr = 1
					Exit Sub
			End Select
			System.Windows.Forms.Application.DoEvents()
		End If
	End Sub
	''' <summary>
	''' Enter moves from the first text box to the second row's day box, and from the second text
	''' box to com2.
	''' </summary>
	Private Sub Text7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text7_1.KeyPress, _Text7_2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = eventSender.Tag
		If KeyAscii = 13 Then
			Text7_Leave(eventSender, New System.EventArgs())
			KeyAscii = 0
			If FlgErr = 1 Then GoTo EventExitSub
			If Index = 1 Then
				_Text6_2.Focus()
			Else
				com2.Focus()
			End If
		End If
EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Free text with no check; the trimmed value goes to gstrObiGL and is saved under GJ plus the
	''' Tag.
	''' </summary>
	Private Sub Text7_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text7_1.Leave, _Text7_2.Leave
		
		Dim Index As Short = eventSender.Tag
		FlgErr = 0
		
		gstrObiGL(Index) = Trim(eventSender.Text)
		SaveSetting("belneDexT", "OBI", "GJ" & CStr(Index), gstrObiGL(Index))
	End Sub
End Class

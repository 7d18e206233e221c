' Handles the form's scrolling, slider, wheel, timer and Option2 mouse events, plus a few small
' list and code helpers. Scroll and wheel input goes through Vbar_Change or Hbar_Change to move
' the view, then Pic1.Refresh and DoEvents repaint it at once. When gintDAME is 1, Escape on
' Slider1 or Vbar sets gintCHUDAN to 1. Timer1 keeps repainting until gintDAME returns to 0. Every
' Option2 mouse event can end in Option2_DblClick, with the control's Tag as the index.
Option Strict Off
Option Explicit On
Partial Public Class frmTenav2
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns the index J (1 to intNum) of the NOKORI entry with the largest intTesu and leaves
	''' that maximum in NOKORI(0).intTesu. On a tie the first entry wins, so intTesu values 3, 7, 7
	''' give 2 and a maximum of 7. It returns 0 when intNum or ItteCount is 0, or when no intTesu is
	''' above 0; in the first two cases NOKORI(0).intTesu keeps its old value.
	''' </summary>
	Private Function NokoItte() As Integer
		Dim J As Integer
		
		If NOKORI(0).intNum = 0 Then Exit Function
		If ItteCount = 0 Then Exit Function
		NOKORI(0).intTesu = 0
		NokoItte = 0
		For J = 1 To NOKORI(0).intNum
			If NOKORI(0).intTesu < NOKORI(J).intTesu Then
				NOKORI(0).intTesu = NOKORI(J).intTesu
				NokoItte = J
			End If
		Next J
		
	End Function
	
	Public Sub siCRLTJSClear()
		
		iCC = 0
		iRR_Renamed = 0
		iLL = 0
		iTT = 0
		iJJ = 0
		iSS = 0
		iSJ = 0
		
	End Sub
	
	''' <summary>
	''' Moves j to the front of the list iCTN(1..8) and uses iCTN(0) as scratch space. If j is
	''' already in slot 1, k stays 0 and nothing shifts. If j is found at slot i, slots 1 to i-1
	''' move down one place and the old copy is overwritten. If j is not found, k is 8 and the entry
	''' in slot 8 is dropped. For example, 5, 9, 4 with j = 4 becomes 4, 5, 9.
	''' </summary>
	Private Sub subiCTNINC(ByRef j As Integer)
		
		Dim i As Integer
		Dim k As Integer
		
		If j = 0 Then Exit Sub
		iCTN(0) = j
		If iCTN(0) <> iCTN(1) Then
			k = 8
			For i = 8 To 1 Step -1
				If iCTN(0) = iCTN(i) Then
					k = i
					Exit For
				End If
				
			Next i
		End If
		For i = k To 1 Step -1
			iCTN(i) = iCTN(i - 1)
		Next 
		
	End Sub
	Private Sub Slider1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Slider1.ValueChanged
		
		If Me.Enabled = False Then Exit Sub
		
		' The slider runs upside down: with Minimum 1, Maximum 10 and Value 8, YMAX is 3. YMAX is
		' set before the Enabled check, so it is updated even when the slider is disabled.
		YMAX = Slider1.Maximum - Slider1.Value + Slider1.Minimum
		If Slider1.Enabled = False Then Exit Sub
		
		If BSFLG = False Then iYOKOFLG = 0
		' Stores iYOKOFLG in the per-user settings, under a section chosen by sAA.
		SaveSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG))
		
		' If the visible columns would run past Narabi, Xstart is clamped so that the last XMAX
		' columns show, and Hbar is kept in step. For example, Narabi 20, XMAX 5 and Xstart 18
		' give Xstart 16.
		If Xstart + XMAX > Narabi Then
			If XMAX <= Narabi Then
				frmTenav2_Resize(Me, New System.EventArgs())
				Xstart = Narabi - XMAX + 1
				Hbar.Value = Xstart
			End If
		End If
		frmTenav2_Resize(Me, New System.EventArgs())
		
	End Sub
	Private Sub Slider1_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub
	Private Sub Slider1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Slider1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		
		If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		
	End Sub
	''' <summary>
	''' Repaints on each tick. Once gintDAME is 0, the timer makes one last paint and then stops
	''' itself.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		If gintDAME = 0 Then
			Timer1.Enabled = False
			frmTenav2_Paint(Me)
		Else
			frmTenav2_Paint(Me)
		End If
	End Sub
	
	Private Sub Vbar_Change(ByVal newScrollValue As Integer)
        subYDisp(newScrollValue)

    End Sub
	Private Sub Vbar_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
		TeDDS.sCC = 0
		TeDDS.sTT = 0
	End Sub
	Private Sub Vbar_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
    End Sub
    Private Sub Vbar_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Vbar.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        ' A KeyAscii of 0 marks the key as handled, so it is suppressed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub Vbar_Scroll_Renamed(ByVal newScrollValue As Integer)
    End Sub
    Private Sub Hbar_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles Hbar.Scroll

        ' Refresh paints at once, and DoEvents lets queued messages run, so the view follows the
        ' thumb while it is dragged.
        Hbar_Change(eventArgs.NewValue)
        Pic1.Refresh()
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub Vbar_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles Vbar.Scroll

        Vbar_Change(eventArgs.NewValue)
        Pic1.Refresh()
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Rewrites gnum in place by a fixed table, so 22 becomes 62. Values not listed are left
    ''' unchanged.
    ''' </summary>
    Private Sub GnumSort(ByRef gnum As Integer)
		
		Select Case gnum
			Case 0, 1, 2, 3
				gnum = 0
			Case 10
				gnum = 2
			Case 11, 12, 13
				gnum = 58
			Case 20
				gnum = 6
			Case 21, 22, 23
				gnum = 62
			Case 30
				gnum = 3
			Case 31, 32, 33
				gnum = 59
			Case 40
				gnum = 4
			Case 41, 42, 43
				gnum = 60
			Case 90, 91
				gnum = 41
			Case 99
				gnum = 49
		End Select
		
	End Sub
    Private Sub Pic1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseWheel
        frmTenav2_MouseWheel(sender, e)
    End Sub


    Private Sub frmTenav2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        ' One wheel notch (a Delta of 120) moves Vbar one step, upward when the wheel is rolled
        ' away from the user. The move is made only if Value stays above 0 and Value plus
        ' LargeChange stays within Maximum. Otherwise a single step is tried, and failing that the
        ' handler exits without repainting.
        If Vbar.Value + (e.Delta / -120) > 0 AndAlso Vbar.Value + Vbar.LargeChange + (e.Delta / -120) <= Vbar.Maximum AndAlso Vbar.Value + (e.Delta / -120) <= Vbar.Maximum Then
            Vbar.Value += (e.Delta / -120)
        ElseIf Vbar.Value + (e.Delta / -120) > 0 AndAlso Vbar.Value + Vbar.LargeChange <= Vbar.Maximum AndAlso Vbar.Value + 1 <= Vbar.Maximum Then
            Vbar.Value += 1
        Else
            Exit Sub
        End If

        ' Setting Value in code does not raise the Scroll event, so the view is updated here
        ' directly.
        Vbar_Change(Vbar.Value)
        Pic1.Refresh()
        System.Windows.Forms.Application.DoEvents()

    End Sub


    Private Sub Option2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_4.MouseClick, _Option2_3.MouseClick, _Option2_2.MouseClick, _Option2_1.MouseClick
        ' The static flag is true only while DoEvents runs, so a second click event handled in
        ' that time counts as a double-click. The flag is kept per method, so all four Option2
        ' controls share it.
        Static Click_gstrDBLFLG As Boolean = False

        If Click_gstrDBLFLG = True Or e.Clicks = 2 Then
            Option2_MouseDoubleClick(sender, e)
            Click_gstrDBLFLG = False
        Else
            Click_gstrDBLFLG = True
            Application.DoEvents()
            Click_gstrDBLFLG = False
        End If

    End Sub

    Private Sub Option2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_4.MouseDown, _Option2_3.MouseDown, _Option2_2.MouseDown, _Option2_1.MouseDown
        Static Down_gstrDBLFLG As Boolean = False

        If Down_gstrDBLFLG = True Or e.Clicks = 2 Then
            Option2_MouseDoubleClick(sender, e)
            Down_gstrDBLFLG = False
        Else
            Down_gstrDBLFLG = True
            System.Windows.Forms.Application.DoEvents()
            Down_gstrDBLFLG = False
        End If


    End Sub

    Private Sub Option2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_4.MouseUp, _Option2_3.MouseUp, _Option2_2.MouseUp, _Option2_1.MouseUp
        Static Up_gstrDBLFLG As Boolean = False

        If Up_gstrDBLFLG = True Or e.Clicks = 2 Then
            Option2_MouseDoubleClick(sender, e)
            Up_gstrDBLFLG = False
        Else
            Up_gstrDBLFLG = True
            System.Windows.Forms.Application.DoEvents()
            Up_gstrDBLFLG = False
        End If


    End Sub

    Private Sub Option2_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_4.MouseDoubleClick, _Option2_3.MouseDoubleClick, _Option2_2.MouseDoubleClick, _Option2_1.MouseDoubleClick

        ' The control's Tag is converted to the Integer index that Option2_DblClick receives.
        Dim Index As Integer = sender.Tag
        Option2_DblClick(Index)

    End Sub
End Class

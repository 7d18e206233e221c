' Opens or refocuses the MDI detail windows for the entry picked in Pic3, and handles this form's
' Escape keys, drops, scrolling and first display. Pic3_DblClick takes entry s = curOptLesxN +
' Nstart from NOKORI and walks mdi2020's children. It reuses the first class, room or teacher
' window it finds, closes later ones already showing the same number, and creates a new window
' when none exists. Escape only sets gintCHUDAN when gintDAME is 1. Vertical scrolling redraws
' through subYDisp when the scroll ends.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps iCTN(1..8) as a most-recent-first list, with slot 0 used as scratch. Zero is ignored.
    ''' Example: with iCTN(1..3) = 5,7,9 and j = 7, the search gives i = 2, then slot 2 gets 5 and
    ''' slot 1 gets 7, giving 7,5,9.
    ''' </summary>
    Private Sub subiCTNINC(ByRef j As Integer)

        Dim i As Integer
        Dim t As Integer

        If j = 0 Then
            Exit Sub
        End If

        iCTN(0) = j

        ' When j is already first, i keeps its default 0, so the shift loop below does not run.
        If iCTN(0) = iCTN(1) Then
        Else
            ' When j is not in the list, i stays 8, so the shift drops the old slot 8 value.
            i = 8
            For t = 8 To 1 Step -1
                If iCTN(0) = iCTN(t) Then
                    i = t
                    Exit For
                End If
            Next t
        End If

        ' Moves slots 1..i-1 down by one and copies j from slot 0 into slot 1, overwriting j's old
        ' position.
        For t = i To 1 Step -1
            iCTN(t) = iCTN(t - 1)
        Next t

    End Sub

    Private Sub Pic3_DblClick()

        Dim i As Integer
        Dim j As Integer
        Dim K As Integer

        ' Static flag that makes a second call return at once until this run resets it at the end.
        Static wc As Boolean
        Dim s As Integer

        ' gintDAME above 0 blocks opening windows; the Escape handlers below also check it.
        If gintDAME > 0 Then
            Exit Sub
        End If


        System.Windows.Forms.Application.DoEvents()

        If gintNOKORI = 0 Then
            Exit Sub
        End If
        ' Slot 0 of NOKORI holds the count, so s must be in 1..intNum. Example: curOptLesxN 3 and
        ' Nstart 10 give s 13, which needs intNum of at least 13.
        If curOptLesxN + Nstart < 1 Or curOptLesxN + Nstart > NOKORI(0).intNum Then
            Exit Sub
        End If

        If wc Then
            Exit Sub
        Else
            wc = True
        End If

        s = curOptLesxN + Nstart
        i = 0
        j = 0
        K = 0

        ' All three forms are built here, but each is shown only if no open child of its type was
        ' found.
        Dim sNCN As New frmTeachS
        Dim sNRN As New frmRoomS
        Dim sNSN As New frmClassS

        Dim sCH As Object

        ' When gintRENDO is 1, class, room and teacher windows are synced to the entry; otherwise
        ' only the teacher window is.
        If gintRENDO = 1 Then

            For Each sCH In mdi2020.Instance.MdiChildren
                If "frmJyugyo" = sCH.Name Then
                ElseIf "frmSJyugyo" = sCH.Name Then
                ElseIf sCH.Name = "frmClassS" Then
                    ' The first class window found is restored, relabelled with the entry's class
                    ' number and repainted. Later class windows whose label already equals that
                    ' number are closed, so no duplicates remain.
                    If i = 0 Then
                        sCH.Show()
                        sCH.WindowState = System.Windows.Forms.FormWindowState.Normal
                        sCH.BringToFront()
                        sCH.lblClass.Text = CStr(NOKORI(s).intC)
                        sCH.frmClassS_Paint(sCH)
                        i = 1
                    ElseIf Val(sCH.lblClass.Text) = NOKORI(s).intC Then
                        sCH.Close()
                    End If
                ElseIf sCH.Name = "frmRoomS" Then
                    If j = 0 Then
                        sCH.Show()
                        sCH.WindowState = System.Windows.Forms.FormWindowState.Normal
                        sCH.BringToFront()
                        sCH.lblRoom.Text = CStr(NOKORI(s).intR)
                        sCH.frmRoomS_Paint(sCH)
                        j = 1
                    ElseIf Val(sCH.lblRoom.Text) = NOKORI(s).intR Then
                        sCH.Close()
                    End If
                ElseIf sCH.Name = "frmLessonS" Then
                ElseIf sCH.Name = "frmTeachS" Then
                    If K = 0 Then
                        sCH.Show()
                        ' Marks the entry's teacher with iLock = 1 before the window is
                        ' relabelled.
                        Teach(NOKORI(s).intT).iLock = 1
                        sCH.WindowState = System.Windows.Forms.FormWindowState.Normal
                        sCH.BringToFront()
                        sCH.LblTeach.Text = CStr(NOKORI(s).intT)
                        sCH.frmTeachS_Paint(sCH)
                        K = 1
                    ElseIf Val(sCH.LblTeach.Text) = NOKORI(s).intT Then
                        sCH.Close()
                    End If
                End If
            Next sCH

            ' The global number is set before Show, so the value is in place when the new form
            ' appears.
            If i = 0 Then
                gintCNO = NOKORI(s).intC
                sNSN.Show()
                sNSN.BringToFront()
            End If

            If j = 0 Then
                gintRNO = NOKORI(s).intR
                sNRN.Show()
                sNRN.BringToFront()
            End If

            If K = 0 Then
                gintTNO = NOKORI(s).intT
                Teach(gintTNO).iLock = 1
                sNCN.Show()
                sNCN.BringToFront()
            End If

        Else

            For Each sCH In mdi2020.Instance.MdiChildren
                If "frmJyugyo" = sCH.Name Then
                ElseIf "frmSJyugyo" = sCH.Name Then
                ElseIf sCH.Name = "frmClassS" Then
                ElseIf sCH.Name = "frmRoomS" Then
                ElseIf sCH.Name = "frmLessonS" Then
                ElseIf sCH.Name = "frmTeachS" Then
                    ' Same reuse-or-close rule as above, applied to teacher windows only.
                    If K = 0 Then
                        sCH.Show()
                        Teach(NOKORI(s).intT).iLock = 1
                        sCH.WindowState = System.Windows.Forms.FormWindowState.Normal
                        sCH.BringToFront()
                        sCH.LblTeach.Text = CStr(NOKORI(s).intT)
                        sCH.frmTeachS_Paint(sCH)
                        K = 1
                    ElseIf Val(sCH.LblTeach.Text) = NOKORI(s).intT Then
                        sCH.Close()
                    End If
                End If
            Next sCH

            If K = 0 Then
                gintTNO = NOKORI(s).intT
                Teach(gintTNO).iLock = 1
                sNCN.Show()
                sNCN.BringToFront()
            End If

        End If

        ' MDIの先頭表示位置
        For Each sCH In mdi2020.Instance.MdiChildren
            ' This runs after every Show call, so the entry's teacher window ends above the class
            ' and room windows.
            If sCH.Name = "frmTeachS" Then
                If Val(sCH.LblTeach.Text) = NOKORI(s).intT Then
                    sCH.BringToFront()
                End If
            End If
        Next sCH

        ' Cleared only on this normal path, so later double-clicks are accepted again.
        wc = False

        System.Windows.Forms.Application.DoEvents()

    End Sub


    Private Sub PictIcon_KeyPress(ByRef KeyAscii As Integer)
        ' Code 27 is Escape; it sets gintCHUDAN only while gintDAME is 1.
        If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
    End Sub


    Private Sub PictIcon2_KeyPress(ByRef KeyAscii As Integer)
        If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
    End Sub

    Private Sub Slider1_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        ' A drop on the slider clears the sCC and sTT fields of TeDDS.
        TeDDS.sCC = 0
        TeDDS.sTT = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub


    Private Sub Slider1_KeyPressEvent(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        If Asc(eventArgs.KeyChar) = 27 And gintDAME = 1 Then gintCHUDAN = 1
    End Sub

    Private Sub Vbar_Change(ByVal newScrollValue As Integer)
        ' Redraws the view for the new vertical position.
        subYDisp(newScrollValue)
    End Sub

    Private Sub Vbar_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        TeDDS.sCC = 0
        TeDDS.sTT = 0
    End Sub


    Private Sub Vbar_DragOver(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef State As Integer)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Vbar_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Vbar.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        ' The code is written back to the event, and 0 marks the key as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Empty, so dragging the vertical thumb does not redraw until the scroll ends.
    ''' </summary>
    Private Sub Vbar_Scroll_Renamed(ByVal newScrollValue As Integer)
    End Sub

    Private Sub Hbar_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles Hbar.Scroll
        ' ThumbTrack calls the live handler and EndScroll calls the final change handler; other
        ' scroll types are ignored.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                Hbar_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                Hbar_Change(eventArgs.NewValue)
        End Select
    End Sub

    Private Sub Vbar_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles Vbar.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                Vbar_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                Vbar_Change(eventArgs.NewValue)
        End Select
    End Sub


    Private Sub frmTenav3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, Pic1.MouseEnter
        ' Activates and repaints only when the pointer enters with the left button held.
        If System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
            Activate()
            frmTenav3_Paint(Me)
        End If
    End Sub

    Private Sub frmTenav3_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Both TeDDS and TeDDD are cleared before the first paint.
        sTeTCRTClear(TeDDS)
        sTeTCRTClear(TeDDD)
        Call frmTenav3_Paint(Me)
    End Sub
End Class

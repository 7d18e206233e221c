' Handles the mouse moving over and leaving Pic1. Leaving clears a recorded header position on the
' picture's image. A move passes a busy flag, TimerP, an image check and a check for a
' still-running worker thread, then starts a short thread that hands the event to Pic1MoveWork on
' the UI thread.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports System.Threading

Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form

    Private Sub LocationPointerDeltete()
        If Pic1.Image Is Nothing Then Exit Sub
        ' Disp1 draws into the bitmap itself, so Pic1 shows nothing new until the Refresh below.
        Using DrawArea As Graphics = Graphics.FromImage(Pic1.Image)
            If HeaderOfGx > 0 OrElse HeaderOFGy > 0 Then

                ' The fields are zeroed before drawing, so copies carry the old values. With
                ' HeaderOfGx = 5 and HeaderOFGy = 0, Disp1 still runs twice: Disp1(5, 0, 0) and
                ' Disp1(0, 0, 0).
                Dim doX As Integer = HeaderOfGx : Dim doY As Integer = HeaderOFGy
                HeaderOfGx = 0 : HeaderOFGy = 0
                Disp1(doX, 0, 0, DrawArea)
                Disp1(0, doY, 0, DrawArea)
                Pic1.Refresh()
            End If

        End Using
    End Sub

    Private Sub Pic1_MouseLeave(sender As Object, e As EventArgs) Handles Pic1.MouseLeave
        ' Leaving the picture removes the position drawn while the pointer was over it.
        LocationPointerDeltete()
    End Sub

    Dim Pic1MouseMoveBusy As Boolean
    Private Sub Pic1_MouseMove(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseMove
        ' While Pic1MouseMoveBusy is set, further moves are ignored.
        If Pic1MouseMoveBusy Then Exit Sub
        If TimerP OrElse Pic1.Image Is Nothing Then
            Pic1MouseMoveBusy = False
            Exit Sub
        Else
            ' A move is dropped while the previous thread is still running, rather than queued.
            If Not MThread Is Nothing AndAlso MThread.ThreadState = Threading.ThreadState.Running Then
                Pic1MouseMoveBusy = False : Exit Sub
            End If
            Try
                Pic1MouseMoveBusy = True
                If Me.IsHandleCreated Then
                    ' The thread only posts the move back to the UI thread, where Pic1MoveWork.HandleMove handles it
                    ' (drag preview, cursor, tooltip) and clears Pic1MouseMoveBusy, as PrnPICS_Shown posts its
                    ' redraw.
                    MThread = New Threading.Thread(Sub()
                                                       Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                            ' The closure keeps this move's eventArgs for the
                                                                                            ' UI-thread handler.
                                                                                            Dim w As New Pic1MoveWork With {.MouseArgs = eventArgs, .OwnerForm = Me}
                                                                                            w.HandleMove()
                                                                                        End Sub))
                                                   End Sub)
                End If
                If Not MThread Is Nothing Then
                    MThread.Priority = ThreadPriority.AboveNormal : MThread.Start()
                End If
            Catch ex As Exception
                ' A move during form disposal clears Pic1MouseMoveBusy and returns.
                If TypeOf ex Is ObjectDisposedException Then
                    Pic1MouseMoveBusy = False : Exit Sub
                End If
            End Try
        End If
    End Sub
End Class

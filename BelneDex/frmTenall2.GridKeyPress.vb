' Pressing Escape (ASCII 27) on Pic1 sets gintCHUDAN to 1, but only while gintDAME equals 1.
Imports System.Media
Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form

    Private Sub Pic1_KeyPress(ByRef Index As Integer, ByRef KeyAscii As Integer)
        If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
    End Sub
End Class

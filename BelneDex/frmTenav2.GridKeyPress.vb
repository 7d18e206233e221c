' Escape key presses set a shared flag, gated by another flag.
Partial Public Class frmTenav2
    Inherits System.Windows.Forms.Form

    Private Sub _Pic1_0_KeyPress(ByRef Index As Integer, ByRef KeyAscii As Integer)
        ' Only Escape with gintDAME at 1 sets gintCHUDAN; nothing here resets it.
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
    End Sub
End Class

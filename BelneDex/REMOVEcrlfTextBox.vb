Option Strict Off
Option Explicit On

''' <summary>
''' A text box whose Text never keeps a line break: CR and LF, whether typed, pasted or set in
''' code, are removed before the TextChanged handlers run.
''' </summary>
Public Class REMOVEcrlfTextBox
    Inherits TextBox

    ''' <summary>Runs the box's Leave handlers now, without moving the focus.</summary>
    Public Sub ForceLeave()
        OnLeave(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Dim s As String = MyBase.Text
        If s.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            ' The caret stays after the same character; setting the clean text raises TextChanged
            ' again, and that pass reaches the handlers.
            Dim caret As Integer = s.Substring(0, Math.Min(SelectionStart, s.Length)).Replace(vbCr, "").Replace(vbLf, "").Length
            MyBase.Text = s.Replace(vbCr, "").Replace(vbLf, "")
            SelectionStart = caret
            Return
        End If
        MyBase.OnTextChanged(e)
    End Sub
End Class

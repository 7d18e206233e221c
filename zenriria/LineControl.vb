Imports System.Drawing.Drawing2D
Imports System.Drawing

Public Class LineSControl : Inherits PictureBox

    Public Property LineColor() As Color = Color.Black

    Public Property LineWidth() As Single = 1

    Sub New()
        ' The new Bitmap starts fully transparent, so with a Transparent BackColor only the drawn
        ' rectangle covers what lies behind the control.
        Me.BorderStyle = BorderStyle.None : Me.BackColor = Color.Transparent
        Me.BackgroundImage = New Bitmap(Me.Width, Me.Height)
        Graphics.FromImage(Me.BackgroundImage).DrawRectangle(New Pen(Me.LineColor, Me.LineWidth), Me.LineWidth, Me.LineWidth, CSng(Me.Width - LineWidth * 2), CSng(Me.Height - LineWidth * 2))
    End Sub
    ''' <summary>
    ''' New LineColor or LineWidth values appear only after the next size change.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' This raises SizeChanged before the bitmap is rebuilt, so handlers of that event still
        ' see the previous background image.
        MyBase.OnSizeChanged(e)
        ' A zero Width or Height makes the Bitmap constructor throw.
        If Me.Width <= 0 OrElse Me.Height <= 0 Then Return
        ' The old image is held until its replacement is assigned, so the control never shows an
        ' image that has already been disposed.
        Dim oldImage As System.Drawing.Image = Me.BackgroundImage
        Me.BackgroundImage = New Bitmap(Me.Width, Me.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        ' Inset by LineWidth keeps the stroke inside the bitmap; for example, Width 100 and
        ' LineWidth 2 draw from x 2 with width 96.
        Using g As Graphics = Graphics.FromImage(Me.BackgroundImage), p As New Pen(Me.LineColor, Me.LineWidth)
            ' The pen is centred on the rectangle's edge, so a stroke of width 2 drawn at x 2
            ' covers x 1 to 3, leaving one pixel of margin.
            g.DrawRectangle(p, Me.LineWidth, Me.LineWidth, CSng(Me.Width - LineWidth * 2), CSng(Me.Height - LineWidth * 2))
        End Using
    End Sub
End Class

Public Class LinePControl : Inherits Panel

    Public Property LineColor() As Color = Color.Black

    Public Property LineWidth() As Single = 1

    Sub New()
        ' This starts transparent in the same way as LineSControl, with Panel as the base type in
        ' place of PictureBox.
        Me.BorderStyle = BorderStyle.None : Me.BackColor = Color.Transparent
        Me.BackgroundImage = New Bitmap(Me.Width, Me.Height)
        Graphics.FromImage(Me.BackgroundImage).DrawRectangle(New Pen(Me.LineColor, Me.LineWidth), Me.LineWidth, Me.LineWidth, CSng(Me.Width - LineWidth * 2), CSng(Me.Height - LineWidth * 2))
    End Sub
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' This is the same zero-size guard as in LineSControl, needed because the Bitmap
        ' constructor fails in the same way.
        If Me.Width <= 0 OrElse Me.Height <= 0 Then Return
        Dim oldImage As System.Drawing.Image = Me.BackgroundImage
        Me.BackgroundImage = New Bitmap(Me.Width, Me.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        ' Same inset as LineSControl.
        Using g As Graphics = Graphics.FromImage(Me.BackgroundImage), p As New Pen(Me.LineColor, Me.LineWidth)
            ' When LineWidth is half of Width or Height or more, the rectangle's size drops to
            ' zero or below; for example, Width 4 and LineWidth 2 give a width of 0.
            g.DrawRectangle(p, Me.LineWidth, Me.LineWidth, CSng(Me.Width - LineWidth * 2), CSng(Me.Height - LineWidth * 2))
        End Using
    End Sub
End Class

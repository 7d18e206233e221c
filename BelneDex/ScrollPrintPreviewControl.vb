Option Strict Off
Option Explicit On

''' <summary>
''' A print preview whose scroll position the forms can move (the arrow buttons of frmPreView and
''' the "top-left" button of PrnSet). PrintPreviewControl keeps its scroll position to itself:
''' .NET Framework holds it in the non-public property Position (it clamps the value and scrolls
''' the view), Mono in its own scroll bar children hbar/vbar (setting Value scrolls the view).
''' Where neither is found the preview does not move.
''' </summary>
Public Class ScrollPrintPreviewControl
    Inherits PrintPreviewControl

    Private Const NonPublicInstance As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.DeclaredOnly

    ''' <summary>Scrolls the preview by dx, dy pixels, stopping at the page edges.</summary>
    Public Sub PosChange(ByVal dx As Integer, ByVal dy As Integer)
        Dim pt As Point = CurrentPosition()
        SetCurrentPosition(New Point(pt.X + dx, pt.Y + dy))
    End Sub

    ''' <summary>Scrolls the preview so that pt (pixels from the top-left of the pages) is at the top-left.</summary>
    Public Sub SetCurrentPosition(ByVal pt As Point)
        pt = New Point(Math.Max(0, pt.X), Math.Max(0, pt.Y))
        ' With AutoZoom the page fits and there is nothing to scroll (Mono keeps its bars as they were).
        If AutoZoom Then pt = Point.Empty
        Dim pos As System.Reflection.PropertyInfo = PositionProperty()
        If pos IsNot Nothing Then
            pos.SetValue(Me, pt, Nothing)
        Else
            SetBar(ScrollBarField("hbar"), pt.X)
            SetBar(ScrollBarField("vbar"), pt.Y)
        End If
    End Sub

    Private Function CurrentPosition() As Point
        Dim pos As System.Reflection.PropertyInfo = PositionProperty()
        If pos IsNot Nothing Then Return CType(pos.GetValue(Me, Nothing), Point)
        Dim h As ScrollBar = ScrollBarField("hbar")
        Dim v As ScrollBar = ScrollBarField("vbar")
        Return New Point(If(h Is Nothing, 0, h.Value), If(v Is Nothing, 0, v.Value))
    End Function

    Private Function PositionProperty() As System.Reflection.PropertyInfo
        Dim pos As System.Reflection.PropertyInfo = GetType(PrintPreviewControl).GetProperty("Position", NonPublicInstance)
        If pos IsNot Nothing AndAlso pos.PropertyType Is GetType(Point) AndAlso pos.CanRead AndAlso pos.CanWrite Then Return pos
        Return Nothing
    End Function

    Private Function ScrollBarField(ByVal name As String) As ScrollBar
        Dim fld As System.Reflection.FieldInfo = GetType(PrintPreviewControl).GetField(name, NonPublicInstance)
        If fld Is Nothing Then Return Nothing
        Return TryCast(fld.GetValue(Me), ScrollBar)
    End Function

    ''' <summary>Sets the bar within the range a user can scroll to; a hidden bar (the page fits) stays put.</summary>
    Private Sub SetBar(ByVal bar As ScrollBar, ByVal value As Integer)
        If bar Is Nothing OrElse Not bar.Visible Then Exit Sub
        bar.Value = Math.Max(bar.Minimum, Math.Min(value, bar.Maximum - bar.LargeChange + 1))
    End Sub
End Class

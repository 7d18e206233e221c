Option Strict Off
Option Explicit On

Module basCommon
    ' Mouse pointer kinds of SetMousePtr (the VB6 MousePointer values vbDefault and vbHourglass).
    Public Const gintMOUSE_DEFAULT As Integer = 0
    Public Const gintMOUSE_HOURGLASS As Integer = 11

    Public Function FileExists(ByVal FileName As String) As Boolean
        Return System.IO.File.Exists(FileName)
    End Function

    ''' <summary>
    ''' gintMOUSE_HOURGLASS shows the wait cursor while the caller works; any other value restores
    ''' the default cursor.
    ''' </summary>
    Public Sub SetMousePtr(ByVal ptr As Integer)
        If ptr = gintMOUSE_HOURGLASS Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
End Module

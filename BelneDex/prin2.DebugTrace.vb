Option Strict Off
Option Explicit On

Partial Module prin2

    ''' <summary>
    ''' Trace of the error label of prnTeaKekaRanFA (con("error")); the message box that follows it
    ''' reports the error to the user. Writes the text to the debug output only.
    ''' </summary>
    Public Sub con(ByVal s As String)
        Debug.WriteLine(s)
    End Sub
End Module

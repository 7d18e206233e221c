Option Strict Off
Option Explicit On

Partial Module prin

    ''' <summary>
    ''' Called by prnClsKekaRanTF right after the file dialog. The class list it then writes,
    ''' WKintPrnOptClass, is already filled by the print settings (PrnFrm2), and the sibling exports
    ''' call nothing at this point, so the tree gives no more than the call: nothing is done here.
    ''' </summary>
    Public Sub ClassFileSet()
    End Sub
End Module

Option Strict Off
Option Explicit On

Partial Module fileinout

    ''' <summary>
    ''' Conversion step of the old .ide loader funGetIdeFile3 for each read JUGYO record. The tree
    ''' gives nothing beyond the call (the names and iOPT are already read and trimmed before it, and
    ''' the sibling loaders have no such step), so the record is returned unchanged.
    ''' </summary>
    Function fstrJUGYONMConvert2(ByVal data As Define2.TblAllJYUGYO) As Define2.TblAllJYUGYO
        Return data
    End Function

    ''' <summary>
    ''' Second conversion step of funGetIdeFile3, run over every JUGYO record before the teacher
    ''' tables are read. As with fstrJUGYONMConvert2 the tree gives nothing beyond the call, and the
    ''' record is passed by value, so it changes nothing.
    ''' </summary>
    Sub fstrJUGYONMConvert0(ByVal data As Define2.TblAllJYUGYO)
    End Sub
End Module

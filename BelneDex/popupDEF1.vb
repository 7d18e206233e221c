''' <summary>
''' Holds shared public state and has no methods. Four groups each combine a Define table record, a
''' Define2.TblIN2020 record and a Define.tbl1416 record, with Integer index and flag fields beside
''' them. Every record here is built with the argument True. Any code in the project can read or
''' replace these values, and they last for the life of the application.
''' </summary>
Module popupDEF1
    Public popClass As New Define.tblClass(True)
    Public popInClass As New Define2.TblIN2020(True)
    Public pC1416 As New Define.tbl1416(True)
    Public gcurPoint As Integer
    Public popCINDEX As Integer
    Public cutCFLG As Integer
    Public pC1416FLG As Integer
    Public popRINDEX As Integer
    Public cutRFLG As Integer
    Public pR1416FLG As Integer
    '
    Public popROOM As New Define.tblClass(True)
    Public popInROOM As New Define2.TblIN2020(True)
    Public pR1416 As New Define.tbl1416(True)
    '
    Public popLesson As New Define.tblLesson(True)
    Public popInLesson As New Define2.TblIN2020(True)
    Public pL1416 As New Define.tbl1416(True)
    Public popLINDEX As Integer
    Public cutLFLG As Integer
    Public pL1416FLG As Integer
    '
    Public popTeach As New Define.tblTeach(True)
    Public popInTeach As New Define2.TblIN2020(True)
    Public pT1416 As New Define.tbl1416(True)
    Public popTINDEX As Integer
    Public cutTFLG As Integer
    Public pT1416FLG As Integer
    '
    Public popJINDEX, popJINDEXEND As Integer
    ''' <summary>
    ''' Both start at 0 explicitly; every other Integer here also starts at 0 by default.
    ''' </summary>
    Public MultiJINDEXf As Integer = 0
    Public MultiJINDEXt As Integer = 0
    '
    Public popSENTAKUA As New Define2.TblAllJYUGYO(True)
    ''' <summary>
    ''' Declared without New, so this array is Nothing until some code assigns it, and indexing it
    ''' before then throws.
    ''' </summary>
    Public PopJUGYOS As Define2.TblAllJYUGYO()
    Public cutJFLG As Integer
    '
    Public popSAINDEX, popSAINDEXEND, popSENNOA As Integer
    Public cutSAFLG As Integer
    Public popSANAME As String
    Public popSENTAKU As New Define2.tblCRLT(True)
    Public popSINDEX, popSINDEXEND, popSENNO As Integer
    Public cutSFLG As Integer
    Public popSJNAME As String
    ''' <summary>
    ''' Visual Basic gives the upper bound here, so this holds nine strings, indices 0 to 8, each
    ''' Nothing until set.
    ''' </summary>
    Public scutKstr(8) As String
    '
    Public popupKMODE As Integer
    Public popKINDEX, popKINDEXEND, popKNO As Integer
    Public cutKFLG As Integer
End Module

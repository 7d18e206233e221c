''' <summary>
''' Shared module-level prin.tprnTBL arrays used as working tables when writing output.
''' </summary>
Module basLogging
#Region "書き出し用 WK構造体"
    Public WKPrnTable As prin.tprnTBL()
    Public WKPrnTableC As prin.tprnTBL()
    Public WKPrnTableT As prin.tprnTBL()
#End Region
End Module

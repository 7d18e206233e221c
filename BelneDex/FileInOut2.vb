Partial Public Module FileInOut2

#Region "FNA shared"

    ''' <summary>
    ''' All four start False; every part of FileInOut2 shares one copy.
    ''' </summary>
    Private xx As Boolean
    Private xy As Boolean
    Private xz As Boolean

    Private ya As Boolean

#End Region
End Module

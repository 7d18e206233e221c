' Declares four private Boolean flags, each False until set, visible only within this module.
Partial Public Module FileInOut2

#Region "FNA shared"

    Private PutIdexFileBusy As Boolean
    Private GetIdexFileBusy As Boolean
    Private GetIdeFileStateBusy As Boolean

    Private GetIdexFileSettingBusy As Boolean

#End Region
End Module

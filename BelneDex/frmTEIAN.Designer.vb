Partial Class frmTEIAN
    Inherits System.Windows.Forms.Form

    Public WithEvents _Label1_2 As Label
    Public WithEvents _Label1_1 As Label
    Public WithEvents _Label1_0 As Label
End Class

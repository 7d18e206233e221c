Partial Class frmOption
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで必要です。"
    Public WithEvents CheckTryLIMIT As CheckBox
    Public WithEvents CheckOSIDASIRoom As CheckBox
    Public WithEvents CheckChoukou As CheckBox
    Public WithEvents CheckTEIAN As CheckBox
    Public WithEvents CheckOSIDASI As CheckBox
    Public WithEvents _Label2_4 As Label
    Public WithEvents _Label2_3 As Label
    Public WithEvents Frame6 As GroupBox
    Public WithEvents _Option2_0 As RadioButton
    Public WithEvents _Option2_3 As RadioButton
    Public WithEvents _Option2_2 As RadioButton
    Public WithEvents _Option2_1 As RadioButton
    Public WithEvents Frame7 As GroupBox
#End Region
End Class

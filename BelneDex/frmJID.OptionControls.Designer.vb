Partial Class frmJID
    Inherits System.Windows.Forms.Form

    Public WithEvents _Optsr_13 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsr_12 As System.Windows.Forms.RadioButton
    Public WithEvents _chkS_1 As System.Windows.Forms.CheckBox
    Public WithEvents _Optsr_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsr_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsr_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsr_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsr_3 As System.Windows.Forms.RadioButton
    Public WithEvents _txtS_1 As System.Windows.Forms.Label
    Public WithEvents Fsr As System.Windows.Forms.GroupBox
    Public WithEvents _Optsc_13 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsc_11 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsc_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsc_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsc_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsc_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Optsc_2 As System.Windows.Forms.RadioButton
    Public WithEvents _chkS_0 As System.Windows.Forms.CheckBox
    Public WithEvents _txtS_0 As System.Windows.Forms.Label
    Public WithEvents Fsc As System.Windows.Forms.GroupBox
    Public WithEvents FrameS As System.Windows.Forms.GroupBox
    Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
    Public WithEvents _comSenPrn3_0 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn3_1 As System.Windows.Forms.Button
    Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option1_8 As System.Windows.Forms.RadioButton
    Public WithEvents _Label6_2 As System.Windows.Forms.Label
    Public WithEvents _Label6_1 As System.Windows.Forms.Label
    Public WithEvents _Label6_0 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class

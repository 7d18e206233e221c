Partial Class PrnSet1
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

	Public WithEvents CommandDate As System.Windows.Forms.Button
	Public WithEvents Frame15 As System.Windows.Forms.GroupBox
	Public WithEvents CheckSuchi As System.Windows.Forms.CheckBox
	Public WithEvents ChkScls As System.Windows.Forms.CheckBox
	Public WithEvents _OptSen_0 As System.Windows.Forms.RadioButton
	Public WithEvents _OptSen_1 As System.Windows.Forms.RadioButton
	Public WithEvents Frame10 As System.Windows.Forms.GroupBox
	Public WithEvents _OptsenM_0 As System.Windows.Forms.RadioButton
	Public WithEvents _OptsenM_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Label8_2 As System.Windows.Forms.Label
    Public WithEvents _Label8_1 As System.Windows.Forms.Label
    Public WithEvents _Label8_0 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents _Option3_37 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_36 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_35 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_34 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_33 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_32 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_12 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_11 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_8 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_7 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_10 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_5 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option3_1 As System.Windows.Forms.RadioButton
    Public WithEvents CheckPrnALL As System.Windows.Forms.CheckBox
	Public WithEvents CheckDATE As System.Windows.Forms.CheckBox
	Public WithEvents setti As System.Windows.Forms.GroupBox
	Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_5 As System.Windows.Forms.RadioButton
	Public WithEvents _comPrnSetOK_4 As System.Windows.Forms.Button
	Public WithEvents ChkNaname As System.Windows.Forms.CheckBox
	Public WithEvents _OptionMoji_2 As System.Windows.Forms.RadioButton

#End Region
End Class

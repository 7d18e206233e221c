Partial Class PrnSet
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
	Public WithEvents setti As System.Windows.Forms.GroupBox
	Public WithEvents CheckKaku As System.Windows.Forms.CheckBox
	Public WithEvents CheckPrnALL As System.Windows.Forms.CheckBox
	Public WithEvents CheckItte As System.Windows.Forms.CheckBox
	Public WithEvents ChkNaname As System.Windows.Forms.CheckBox
	Public WithEvents _comPrnSetOK_1 As System.Windows.Forms.Button
	Public WithEvents TextLetter As BelneDex.REMOVEcrlfTextBox
	Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame7 As System.Windows.Forms.GroupBox
	Public WithEvents ChkTate As System.Windows.Forms.CheckBox
	Public WithEvents cmbPrnSet1 As System.Windows.Forms.ComboBox
	Public WithEvents cmbPrnSet3 As System.Windows.Forms.ComboBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents comPrnSetPrinter As System.Windows.Forms.Button
	Public WithEvents _lblFontSET_2 As System.Windows.Forms.Label
	Public WithEvents _lblFontSET_1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _Option3_8 As System.Windows.Forms.RadioButton
	Public WithEvents _Option3_6 As System.Windows.Forms.RadioButton
	Public WithEvents _Option3_4 As System.Windows.Forms.RadioButton
	Public WithEvents _Option3_1 As System.Windows.Forms.RadioButton
	Public WithEvents chkHaBaSize As System.Windows.Forms.CheckBox
	Public WithEvents CheckSIZE As System.Windows.Forms.CheckBox
	Public WithEvents comPrnSetFont As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _lblFontSET_0 As System.Windows.Forms.Label
	Public WithEvents _lblFontSET_3 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _comPrnSetOK_0 As System.Windows.Forms.Button
	Public WithEvents _chkCls_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chkCls_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chkCls_0 As System.Windows.Forms.CheckBox
	Public WithEvents _chkCls_3 As System.Windows.Forms.CheckBox
	Public WithEvents _txtCls_0 As Label
	Public WithEvents _txtCls_1 As Label
	Public WithEvents _txtCls_2 As Label
	Public WithEvents _txtCls_3 As Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents _chkTea_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTea_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTea_0 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTea_3 As System.Windows.Forms.CheckBox
	Public WithEvents _txtTea_0 As Label
	Public WithEvents _txtTea_1 As Label
#End Region
End Class

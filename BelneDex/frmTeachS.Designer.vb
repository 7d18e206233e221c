Partial Class frmTeachS
    Inherits System.Windows.Forms.Form

    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents _Check1_1 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_0 As System.Windows.Forms.CheckBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents _Command3_2 As System.Windows.Forms.Button
    Public WithEvents _Command3_3 As System.Windows.Forms.Button
    Public WithEvents _Command3_0 As System.Windows.Forms.Button
    Public WithEvents _Command3_1 As System.Windows.Forms.Button
    Public WithEvents _Picture2_1 As System.Windows.Forms.PictureBox
    Public WithEvents _Picture2_41 As System.Windows.Forms.PictureBox
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _Text1_2 As REMOVEcrlfTextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents comMODE As System.Windows.Forms.Button
    Public WithEvents _txtName_2 As REMOVEcrlfTextBox
    Public WithEvents _txtName_1 As REMOVEcrlfTextBox
    Public WithEvents _txtName_0 As REMOVEcrlfTextBox
    Public WithEvents Picture3 As System.Windows.Forms.PictureBox
    Public WithEvents _Text1_0 As REMOVEcrlfTextBox
    Public WithEvents CheckJIKAN As System.Windows.Forms.CheckBox
    Public WithEvents TextDAY As REMOVEcrlfTextBox
    Public WithEvents _Check1_2 As System.Windows.Forms.CheckBox
    Public WithEvents Text1JKN As REMOVEcrlfTextBox
    Public WithEvents CheckNJKN As System.Windows.Forms.CheckBox
    Public WithEvents _Text1_3 As REMOVEcrlfTextBox
    Public WithEvents CheckONAJ As System.Windows.Forms.CheckBox
    Public WithEvents _Label1_7 As System.Windows.Forms.Label
    Public WithEvents lblTeach As System.Windows.Forms.Label
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_6 As System.Windows.Forms.Label
    Public WithEvents _Label2_2 As System.Windows.Forms.Label
End Class

Partial Class frmJyugyo
    Inherits System.Windows.Forms.Form

    Public WithEvents PicY As PictureBox
    Public WithEvents PicJ As PictureBox
    Public WithEvents Command12 As Button
    Public WithEvents Command10 As Button
    Public WithEvents Command9 As Button
    Public WithEvents Command8 As Button
    Public WithEvents Command7 As Button
    Public WithEvents Command6 As Button
    Public WithEvents Command5 As Button
    Public WithEvents Picture3 As PictureBox
    Public WithEvents _Command3_4 As Button
    Public WithEvents _Command3_1 As Button
    Public WithEvents _Command3_3 As Button
    Public WithEvents Frame1 As GroupBox
    Public WithEvents TextName As REMOVEcrlfTextBox
    Public WithEvents ComboN As ComboBox
    Public WithEvents Picture1 As PictureBox
    Public WithEvents comboT As ComboBox
    Public WithEvents comboR As ComboBox
    Public WithEvents comboL As ComboBox
    Public WithEvents comboC As ComboBox
    Public WithEvents Command2 As Button
    Public WithEvents Command1 As Button
    Public WithEvents Label4 As Label
End Class

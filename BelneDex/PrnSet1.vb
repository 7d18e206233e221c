' Designer half of a Windows Forms dialog that keeps its controls in public arrays, so each group
' of radio buttons, check boxes, buttons and labels is reached by index, beside one shared
' instance slot and private state.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PrnSet1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Each control field is an array, so controls are addressed by element index.
    ''' </summary>
    Public OptSen As System.Windows.Forms.RadioButton()
    Public Option1 As System.Windows.Forms.RadioButton()
    Public Option2 As System.Windows.Forms.RadioButton()
    Public Option3 As System.Windows.Forms.RadioButton()
    Public OptionMoji As System.Windows.Forms.RadioButton()
    Public OptsenM As System.Windows.Forms.RadioButton()
    Public chkCls As System.Windows.Forms.CheckBox()
    Public chkLsn As System.Windows.Forms.CheckBox()
    Public chkRom As System.Windows.Forms.CheckBox()
    Public chkTea As System.Windows.Forms.CheckBox()
    Public comPrnSetOK As System.Windows.Forms.Button()
    Public optLetter As System.Windows.Forms.RadioButton()
    Public txtCls As System.Windows.Forms.Label()
    Public txtLsn As System.Windows.Forms.Label()
    Public txtRom As System.Windows.Forms.Label()
    Public txtTea As System.Windows.Forms.Label()

    ''' <summary>
    ''' Shared, so one reference serves the whole class rather than each form.
    ''' </summary>
    Private Shared _instance As PrnSet1

    Private indexCmbSet1 As Integer
    Private indexCmbSet2 As Integer
    Private indexCmbSet3 As Integer
    Private intcomPrinSetOK As Integer
    Private sFin As Boolean

End Class

' Declares state for a Windows Forms form: a component container, a public tooltip, integer
' fields, two Single fields, and a shared field that can hold a form of this class.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip

    Private iJYUCount As Integer
    Private JCNO As Integer
    Private JNO As Integer
    Private DwnFlg As Integer
    ''' <summary>
    ''' Friend, so other code in the same assembly can read and set it, unlike the Private fields
    ''' around it.
    ''' </summary>
    Friend SNo As Integer
    Private pYY As Single
    Private pXX As Single
    Private Jbak As Integer
    Private GrdFlg As Integer
    Private CCHGFlg0 As Integer
    Private RCHGFlg0 As Integer
    Private LCHGFlg0 As Integer
    Private TCHGFlg0 As Integer
    Private MouseFlg As Integer
    Private COLI As Integer
    Private COLSEL As Integer
    Private ROWI As Integer
    Private ROWSEL As Integer
    ''' <summary>
    ''' Shared, so one reference is kept for the whole class rather than one per form object.
    ''' </summary>
    Private Shared _instance As frmSJyugyo

End Class

' Declares fields for part of a designer-generated Windows Forms dialog: arrays of labels and
' radio buttons, integer and single-precision values, and a shared reference to a form of this
' class.
Option Strict Off
Option Explicit On

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declared without bounds, so these control arrays stay Nothing until an array is assigned.
    ''' </summary>
    Public Label1() As System.Windows.Forms.Label
    Public Label2() As System.Windows.Forms.Label
    Public Option1() As System.Windows.Forms.RadioButton
    Public Option2() As System.Windows.Forms.RadioButton

    Private L2 As Integer
    Private L0 As Integer
    Private L1 As Integer
    Private L3 As Integer
    Private JNO As Integer
    Private jnum As Integer

    Private Xsize As Single
    Private Ysize As Single
    Private XOsize As Single
    Private YOsize As Single
    Private XGsize As Single
    Private YGsize As Single

    ''' <summary>
    ''' Shared, so a single reference is held for the whole class, not one per form.
    ''' </summary>
    Private Shared _instance As frmOption

End Class

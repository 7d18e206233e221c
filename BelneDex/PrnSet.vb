' Declares the controls and private state of a Windows form as the designer-generated half of the
' partial class PrnSet, importing System.Drawing.Printing for its printing types.
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PrnSet
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Each control field is an array rather than a single control, so code reaches a control by
    ''' index, and each field stays Nothing until an array is assigned to it.
    ''' </summary>
    Public Command1 As System.Windows.Forms.Button()
    Public Command2 As System.Windows.Forms.Button()
    Public Label8 As System.Windows.Forms.Label()
    Public OptSen As System.Windows.Forms.RadioButton()
    Public Option1 As System.Windows.Forms.RadioButton()
    Public Option2 As System.Windows.Forms.RadioButton()
    Public Option3 As System.Windows.Forms.RadioButton()
    Public OptionKei As System.Windows.Forms.RadioButton()
    Public OptsenM As System.Windows.Forms.RadioButton()
    Public chkCls As System.Windows.Forms.CheckBox()
    Public chkLsn As System.Windows.Forms.CheckBox()
    Public chkRom As System.Windows.Forms.CheckBox()
    Public chkTea As System.Windows.Forms.CheckBox()
    Public comPrnSetOK As System.Windows.Forms.Button()
    Public lblFontSET As System.Windows.Forms.Label()
    Public optSenakuPrn1 As System.Windows.Forms.RadioButton()
    Public txtCls As System.Windows.Forms.Label()
    Public txtLsn As System.Windows.Forms.Label()
    Public txtRom As System.Windows.Forms.Label()
    Public txtTea As System.Windows.Forms.Label()

    ''' <summary>
    ''' Shared, so this one reference belongs to the type and is seen by every PrnSet instance.
    ''' </summary>
    Private Shared _instance As PrnSet

    Private bakgintPrinter As Boolean

    ''' <summary>
    ''' These three indices start at 0 until code assigns them.
    ''' </summary>
    Private indexCmbSet1 As Integer
    Private indexCmbSet2 As Integer
    Private indexCmbSet3 As Integer

    ''' <summary>
    ''' LoadFLG is an Integer, not a Boolean like the next two fields, which start as False.
    ''' </summary>
    Private LoadFLG As Integer
    Private sfin As Boolean
    Private forbidprint As Boolean

End Class

' Declares the shared state for a Windows Forms form whose code is split across partial class
' files, including common dialogs, a tooltip, a timer, a menu item, a background thread handle and
' a shared instance slot.
Imports System.ComponentModel
Imports System.Threading
Imports System.IO.Packaging
Imports System.IO.Path

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで必要です。"

    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As ToolTip

    Public CmnDialogOpen As OpenFileDialog
    Public CmnDialogSave As SaveFileDialog
    Public CmnDialogFont As FontDialog
    Public CmnDialogColor As ColorDialog
    Public CmnDialogPrint As PrintDialog
    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this class wire up this item's and the timer's
    ''' events.
    ''' </summary>
    Friend WithEvents menuTryUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
#End Region

    Dim WStateBAK As Object
    Dim frmNameBAK As Object

    Private BGIndex As Integer
    Public BGThread As Thread
    Public menuClassJM() As Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Shared, so one slot serves the whole class rather than each form object.
    ''' </summary>
    Private Shared _instance As mdi2020

End Class

' Dialog for editing the global name gstrJName, reached through a shared Instance that is rebuilt
' once disposed. Load shows the current name, the two buttons record whether to discard or save,
' and FormClosing writes the text back only on save. FormClosing then re-enables and repaints
' frmAutoReport.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmJName
	Inherits System.Windows.Forms.Form
	
	Public Command1() As System.Windows.Forms.Button
	Public Label1() As System.Windows.Forms.Label
	
	Private iMODE As Integer
	
	Private Shared _instance As frmJName
	
	Public Shared ReadOnly Property Instance() As frmJName
		Get
			' Closing this form disposes it, so a disposed instance is replaced with a new one.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmJName()
			End If
			Return _instance
		End Get
	End Property
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click
		
		' Tag 0 discards the edit (mode 1) and Tag 1 saves it (mode 2).
		Select Case CInt(eventSender.Tag)
			Case 0
				iMODE = 1
				Me.Close()
				
			Case 1
				iMODE = 2
				Me.Close()
				
		End Select
		
		
	End Sub
	
    Private Sub frmJName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Command1 = New System.Windows.Forms.Button(){_Command1_0, _Command1_1}
		Me.Label1 = New System.Windows.Forms.Label(){_Label1_0, _Label1_1, _Label1_2}
		' The size is scaled by the font ratio; for example, a ratio of 1.25 gives a height of 150
		' / 1.25 = 120.
		Me.Height = (150) / GSngSysFntHRatio
        Me.Width = (318.4) / GSngSysFntHRatio
		' Mode 0 means no button was pressed, so closing will prompt the user.
		iMODE = 0
		If gintSEIGEN <= 0 Then
			gintSEIGEN = 180
		End If
		lbloldName.Text = gstrJName
        Text1.Text = gstrJName
		
	End Sub
	
    Private Sub frmJName_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Yes saves, No discards, and Cancel keeps the form open without restoring the report
		' form.
		If iMODE = 0 Then
			Select Case MsgBox("時間割名を変更しますか", MsgBoxStyle.YesNoCancel, "時間割名の変更")
				Case MsgBoxResult.Yes
					iMODE = 2
				Case MsgBoxResult.No
					iMODE = 1
				Case MsgBoxResult.Cancel
					eventArgs.Cancel = True
					iMODE = 0
					Exit Sub
			End Select
		End If
		If iMODE = 2 Then
            gstrJName = Text1.Text
		End If
		' This runs after both save and discard.
		gintDAME = 0
		frmAutoReport.Instance.Show()
        frmAutoReport.Instance.Enabled = True
		frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
	End Sub
	
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		'ダブルコーテーションをクオーテーションに変換
		If KeyAscii = 34 Then
			KeyAscii = 39
		ElseIf KeyAscii = -32408 Then '全角ダブルコーテーションを全角クオーテーションに変換
			KeyAscii = -32410
		End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
	End Sub
End Class

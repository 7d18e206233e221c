' Shows the timetable-creation log in Text1 as a single shared form, fitting the text box to the
' form's size. The button, the form and the text box share one key rule: Escape sets the shared
' gintCHUDAN flag to 1, but only while gintDAME is 1. Command1 closes the form.
Option Strict Off
Option Explicit On
Partial Public Class fmLOG
    Inherits System.Windows.Forms.Form
    Private Shared _instance As fmLOG
    Public Shared ReadOnly Property Instance() As fmLOG
        Get
            ' This returns the single instance of this form, creating
            ' a new instance if necessary.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New fmLOG
            End If
            Return _instance
        End Get
    End Property

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
	
	Private Sub Command1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		
		' Both operands are Boolean comparisons, so And acts as a logical test here, though both
		' sides are always evaluated. The Escape key itself is not consumed.
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		
		' The character is written back unchanged, and a key of 0 is marked handled. The form and
		' text box handlers repeat this same rule.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub fmLOG_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub fmLOG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'************************************************
		'   時間割作成のログを表示する入力枠のテキストを
		'   クリアする
		'************************************************
		
		Text1.Text = ""

        Me.Left = 8
        ' Dividing by the font ratio scales a base size of 377 by 289. For example, a ratio of
        ' 1.25 gives 301.6 and 231.2, which CInt rounds to 302 by 231.
        Me.Width = CInt(377.0! / GSngSysFntHRatio)
        Me.Height = CInt(289.0! / GSngSysFntHRatio)

	End Sub

    Private Sub fmLOG_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Only a Normal window resizes the text box, which stays 63 pixels shorter and 21 pixels
        ' narrower than the form. In the minimized and maximized states the last size is left
        ' alone.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            Text1.Height = Me.Height - 63
            Text1.Width = Me.Width - 21
        End If
    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 27 And gintDAME = 1 Then
			gintCHUDAN = 1
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
    End Sub
End Class

' Gives callers one shared instance of this frmSentakuBase-derived form, creating it on first use
' and again after disposal; its Load handler is empty.
Option Strict Off
Option Explicit On
Public Class frmSenCheck
    Inherits frmSentakuBase

    Private Shared _instance As frmSenCheck
    Public Shared ReadOnly Property Instance() As frmSenCheck
        Get
            ' A disposed form can't be shown again, so it is replaced rather than returned.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSenCheck()
            Return _instance
        End Get
    End Property

    Private Sub frmSenCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class

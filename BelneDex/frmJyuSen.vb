''' <summary>
''' Dialog whose Closes override flags each chkSenPrn3 entry from 1 to gintJyugyo in
''' prin.gintPrnOptJyu and counts checked ones in element 0, rejecting more than 50.
''' </summary>
Public Class frmJyuSen
    Inherits frmJyugyoBase

    Public Overrides Function Closes() As Boolean
        If Me.DialogResult <> DialogResult.Cancel Then
            ' Element 0 holds the checked count, so it is reset before counting.
            prin.gintPrnOptJyu(0).iNum = 0
            For j As Integer = 1 To gintJyugyo
                If chkSenPrn3(j).CheckState = CheckState.Checked Then
                    prin.gintPrnOptJyu(j).FLG = 1
                    prin.gintPrnOptJyu(0).iNum += 1
                Else
                    prin.gintPrnOptJyu(j).FLG = 0
                End If
            Next
            ' For example, 51 checked makes the dialog Cancel and Closes return False, but the
            ' flags set above remain.
            If prin.gintPrnOptJyu(0).iNum > 50 Then
                MsgBox("選択授業へ変換できる項目数は、50項目までです。", MsgBoxStyle.OkOnly, "展開数の上限オーバー")
                Me.DialogResult = DialogResult.Cancel
                Closes = False
            Else
                Me.DialogResult = DialogResult.OK
                Closes = True
            End If
        Else
            If Me.DialogResult = DialogResult.Cancel Then
                Closes = True
            End If
        End If
    End Function

    Public Sub New()
        InitializeComponent()

    End Sub


End Class

Option Strict Off
Option Explicit On

Public Class PrnFrm4
    ''' <summary>
    ''' 1 means print, 2 means cancel, 5 means apply and return.
    ''' </summary>
    Dim closetype As Integer = 2

    Private Sub comSenPrn4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn4_0.Click, _comSenPrn4_1.Click, _comSenPrn4_5.Click
        Select Case CInt(eventSender.Tag)
            Case 0
                '印刷（出力）
                closetype = 1
            Case 1
                'キャンセル
                closetype = 2
            Case 5
                '適用して戻る
                closetype = 5
        End Select
        Me.Close()
    End Sub

    Private Sub PrnFrm4_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim K As Integer
        OptJun = New RadioButton() {_OptJun_0, _OptJun_1, _OptJun_2, _OptJun_3, _OptJun_4}
        closetype = 2
        Me.Text = gstrPrnCapName
        _comSenPrn4_0.Text = gstrComCapName
        ' The order chosen last time, here or in the 残り駒 window, is offered first.
        K = GIntSortTypeOfNokori
        If K < 0 Or K > 4 Then K = 0
        OptJun(K).Checked = True
    End Sub

    ''' <summary>
    ''' Rebuilds NOKORI and puts it in the chosen order, as the sort buttons of the 残り駒 window
    ''' do: 0 keeps the order sJSSETNOKORI builds, 1 to 4 sort by class, room, lesson or teacher.
    ''' The report routines print NOKORI in array order.
    ''' </summary>
    Private Sub sNokoriJun()
        Dim K As Integer
        For K = 0 To 4
            If OptJun(K).Checked Then GIntSortTypeOfNokori = K
        Next K
        Call sJSSETNOKORI()
        If GIntSortTypeOfNokori <> 0 Then
            Call SsortNokori(GIntSortTypeOfNokori)
        End If
        SaveSetting("belneDexT", "OPTION", "NOKORITYPE", GIntSortTypeOfNokori)
    End Sub

    Private Sub PrnFrm4_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Visible = False
        ' Cancel, or closing without a button, leaves the order unchanged.
        If closetype <> 2 Then
            Call sNokoriJun()
            ' closetype 5 keeps the order without printing. Only closetype 1 prints.
            If closetype <> 5 Then
                CDLinsatu()
            End If
        End If
        If gintFileflg = 0 Then
            PrnSet.Instance.Show()
        Else
            PrnSet1.Instance.Show()
            Application.DoEvents()
            Call PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
        End If
    End Sub

    Private Shared _instance As PrnFrm4
    Public Shared ReadOnly Property Instance As PrnFrm4
        Get
            ' A closed form is disposed, so a new instance is made on the next access.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnFrm4
            End If
            Return _instance
        End Get
    End Property
End Class

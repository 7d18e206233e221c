' Holds a set of public form controls, a singleton accessor, a completion flag and a row-adding
' click handler. Instance reuses one form until it is disposed. Setting Complete to True also sets
' gintUpdateFlg to 1. The click handler appends one row to each DBDataGridView sitting directly on
' the selected tab.
Partial Public Class frmTsuika
    Inherits System.Windows.Forms.Form

    Public WithEvents FRoom As System.Windows.Forms.GroupBox
    Public WithEvents BtnRoomReplace As System.Windows.Forms.Button
    Public WithEvents _ComCSVFile_3 As System.Windows.Forms.Button
    Public WithEvents _TextCSVFile_3 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _ComJikanFile_3 As System.Windows.Forms.Button
    Public WithEvents _TextJikanFile_3 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _OptRoom_2 As System.Windows.Forms.RadioButton
    Public WithEvents _OptRoom_1 As System.Windows.Forms.RadioButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents BtnRoomAdd As System.Windows.Forms.Button
    Public WithEvents BtnTeachAdd As System.Windows.Forms.Button
    Public WithEvents _ComTUGI_0_2 As System.Windows.Forms.Button
    Public WithEvents _ComTUGI_1_2 As System.Windows.Forms.Button

    Public Property Complete As Boolean
        Get
            Return BComp
        End Get
        Set(value As Boolean)
            BComp = value
            ' Only True sets gintUpdateFlg, so assigning False leaves that flag unchanged.
            If BComp Then
                gintUpdateFlg = 1
            End If
        End Set
    End Property

    Public Overloads Shared ReadOnly Property Instance As frmTsuika
        Get
            ' OrElse skips the IsDisposed check when _instance is Nothing, and a disposed form is
            ' replaced because it cannot be shown again.
            If IsNothing(_instance) OrElse _instance.IsDisposed Then
                _instance = New frmTsuika()
            End If
            Return _instance
        End Get
    End Property

    Private Sub gyoTsuika_Click(sender As Object, e As EventArgs) Handles gyoTsuika.Click

        ' Only direct children of the selected tab are checked, so a grid nested inside a panel
        ' gets no row, and two grids on the tab each get one row.
        For Each ctr As Object In Me.setTabs.SelectedTab.Controls
            If TypeOf ctr Is DBDataGridView Then
                ' ctr is typed Object, so Rows.Add is bound late at run time.
                ctr.Rows.Add()
            End If
        Next
    End Sub

End Class

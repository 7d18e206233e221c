Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

    Private sFin As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        '親フォームの設定
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()

    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents ComboL As System.Windows.Forms.ComboBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Picture2 As System.Windows.Forms.Panel
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Picture5 As System.Windows.Forms.Panel
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Picture3_1 As System.Windows.Forms.Panel
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Picture3_0 As System.Windows.Forms.Panel
    Public WithEvents CheckNoTndm As System.Windows.Forms.CheckBox
    Public WithEvents CheckNIDOSEN As System.Windows.Forms.CheckBox
    Public WithEvents CheckNIDOJS As System.Windows.Forms.CheckBox
    Public WithEvents CheckABC As System.Windows.Forms.CheckBox
    Public WithEvents CommandABC As System.Windows.Forms.Button
    Public WithEvents CheckNIDO As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents CheckSMASK As System.Windows.Forms.CheckBox
    Public WithEvents CheckMASKT As System.Windows.Forms.CheckBox
    Public WithEvents CommandMASKT As System.Windows.Forms.Button
    Public WithEvents CheckMASK As System.Windows.Forms.CheckBox
    Public WithEvents CommandMASK As System.Windows.Forms.Button
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents CheckCLREN As System.Windows.Forms.CheckBox
    Public WithEvents Text1JKN As REMOVEcrlfTextBox
    Public WithEvents CheckRENBRK As System.Windows.Forms.CheckBox
    Public WithEvents CheckJIKAN As System.Windows.Forms.CheckBox
    Public WithEvents TextDAY As REMOVEcrlfTextBox
    Public WithEvents CheckREN As System.Windows.Forms.CheckBox
    Public WithEvents TextRen As REMOVEcrlfTextBox
    Public WithEvents CheckGOZEN As System.Windows.Forms.CheckBox
    Public WithEvents CheckNARABI As System.Windows.Forms.CheckBox
    Public WithEvents Check1JKin As System.Windows.Forms.CheckBox
    Public WithEvents Check1Jikan As System.Windows.Forms.CheckBox
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents CheckNIDOBI As System.Windows.Forms.CheckBox
    Public WithEvents CheckObi As System.Windows.Forms.CheckBox
    Public WithEvents TextObi As REMOVEcrlfTextBox
    Public WithEvents _Label2_2 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents TextTRY As REMOVEcrlfTextBox
End Class

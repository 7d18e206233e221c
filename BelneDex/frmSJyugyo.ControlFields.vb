' Declares the form's controls as public WithEvents fields, so their events can be handled with
' Handles clauses, plus a few private state fields. The constructor builds the controls with
' InitializeComponent and then makes the form an MDI child of mdi2020.Instance, showing that
' parent. Dispose releases the components container only when called with Disposing set to True.
Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。

    Public WithEvents TextRY2 As REMOVEcrlfTextBox
    Public WithEvents TextRY1 As REMOVEcrlfTextBox
    Public WithEvents ComboS As System.Windows.Forms.ComboBox
    Public WithEvents _lblK_0 As System.Windows.Forms.Label
    Public WithEvents _lblK_1 As System.Windows.Forms.Label
    Public WithEvents _lblT_0 As System.Windows.Forms.Label
    Public WithEvents _lblC_0 As System.Windows.Forms.Label
    Public WithEvents _lblT_1 As System.Windows.Forms.Label
    Public WithEvents _lblC_1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents PicY As System.Windows.Forms.PictureBox
    Public WithEvents PicJ As System.Windows.Forms.PictureBox
    Public WithEvents ComboZ As System.Windows.Forms.ComboBox
    Public WithEvents Command12 As System.Windows.Forms.Button
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents _Command3_5 As System.Windows.Forms.Button
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents _Command3_0 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents TextName As REMOVEcrlfTextBox
    Public WithEvents _Command3_4 As System.Windows.Forms.Button
    Public WithEvents _Command3_3 As System.Windows.Forms.Button
    Public WithEvents _Command4_1 As System.Windows.Forms.Button
    Public WithEvents _Command4_0 As System.Windows.Forms.Button
    Public WithEvents _Command3_2 As System.Windows.Forms.Button
    Public WithEvents _Command3_1 As System.Windows.Forms.Button
    Public WithEvents ComboN As System.Windows.Forms.ComboBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents comboT As System.Windows.Forms.ComboBox
    Public WithEvents comboR As System.Windows.Forms.ComboBox
    Public WithEvents comboL As System.Windows.Forms.ComboBox
    Public WithEvents comboC As System.Windows.Forms.ComboBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _Label5_1 As System.Windows.Forms.Label
    Public WithEvents _Label5_0 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Field initializers run before the constructor body, so this table is created before
    ''' InitializeComponent builds any control.
    ''' </summary>
    Private wkSENTAKU As New Define2.TblAllJYUGYO(True)
    ''' <summary>
    ''' Dim at class level is Private here, and the flag starts False for each new form.
    ''' </summary>
    Dim sFin As Boolean = False
    'ダブルペイント防止 20200826
    Private PreventDoublePainted As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        ' This must follow InitializeComponent, and WinForms throws ArgumentException if
        ' mdi2020.Instance is not an MDI container.
        MdiParent = mdi2020.Instance
        ' This shows the parent so the child has a visible container, but the form itself still
        ' has to be shown by whoever creates it.
        mdi2020.Instance.Show()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is False, the call comes from finalization, and other managed objects are
        ' left alone.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own handle is always released.
        MyBase.Dispose(Disposing)
    End Sub

End Class

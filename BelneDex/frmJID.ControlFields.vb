Partial Public Class frmJID
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The initial value 2 means the form starts in the close-button state until other code changes
    ''' it.
    ''' </summary>
    Dim closetype As Integer = 2  '0:×ボタン、２：閉じるボタン
    ''' <summary>
    ''' In Visual Basic the bound 5 gives indices 0 through 5, which is six elements.
    ''' </summary>
    Dim intJflg(5) As Integer
    '0:tJを含む To転送
    '1:大文字含む To転送
    '2:L含む To転送
    '3:jc（カット）転送
    '4:jr　set設定
    '5:jr　リセット
    '6:jl　set設定 jl(1)
    '7:jl　set設定 jl(6)
    '8:jl　リセット
    Dim intSflg(6) As Integer
    '0:スイッチ文字あり
    '1:カット　ON&Reset転送
    '2:set 1文字スイッチ
    '3:set　停止
    '4:set　入力中スイッチ
    '5: 工程ON
    '6:リセット　全部

    '安全回路処理用
    Dim SFin As Boolean = False

    ''' <summary>
    ''' The constructor only calls InitializeComponent. By the usual Windows Forms pattern, that
    ''' call creates the WithEvents controls below, so they stay Nothing until it returns.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is True, the call came from an explicit Dispose, so owned managed
        ' components may be released. When it is False, the call came from finalization, and other
        ' managed objects must not be touched.
        If Disposing Then
            ' The components container can be Nothing when no component that needs it was ever
            ' added, so it is tested before disposal.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call sits outside both checks, so the Form always releases its own resources
        ' whatever the flag is.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses attach to these controls. Assigning a different
    ''' control to one of these fields moves those handlers to the new object.
    ''' </summary>
    Public WithEvents lblJIGPrV As System.Windows.Forms.Label
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents _Option1_5 As System.Windows.Forms.RadioButton
    Public WithEvents ComPut As System.Windows.Forms.Button
    Public WithEvents ComGet As System.Windows.Forms.Button
    Public WithEvents ComDel As System.Windows.Forms.Button
    Public WithEvents ComTuika As System.Windows.Forms.Button
    ''' <summary>
    ''' Text1, Text2, TextT and TextJ use the project's REMOVEcrlfTextBox type rather than the
    ''' standard TextBox.
    ''' </summary>
    Public WithEvents Text2 As BelneDex.REMOVEcrlfTextBox
    Public WithEvents Text1 As BelneDex.REMOVEcrlfTextBox
    ''' <summary>
    ''' A DataGridView holds tabular rows, unlike the single-value controls around it.
    ''' </summary>
    Public WithEvents grdAtoB As System.Windows.Forms.DataGridView
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents _Label4_2 As System.Windows.Forms.Label
    Public WithEvents _Label4_1 As System.Windows.Forms.Label
    Public WithEvents _Label4_0 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents TextT As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _Option1_4 As System.Windows.Forms.RadioButton
    Public WithEvents comboL As System.Windows.Forms.ComboBox
    Public WithEvents _Option1_3 As System.Windows.Forms.RadioButton
    Public WithEvents _chkJ_4 As System.Windows.Forms.CheckBox
    Public WithEvents TextJ As BelneDex.REMOVEcrlfTextBox
    Public WithEvents _txtJ_4 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents _chkJ_0 As System.Windows.Forms.CheckBox
    Public WithEvents _Optjc_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjc_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjc_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjc_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjc_4 As System.Windows.Forms.RadioButton
    Public WithEvents _txtJ_0 As System.Windows.Forms.Label
    Public WithEvents Fjc As System.Windows.Forms.GroupBox
    Public WithEvents _chkJ_1 As System.Windows.Forms.CheckBox
    Public WithEvents _Optjr_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjr_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjr_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjr_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjr_3 As System.Windows.Forms.RadioButton
    Public WithEvents _txtJ_1 As System.Windows.Forms.Label
    Public WithEvents Fjr As System.Windows.Forms.GroupBox
    Public WithEvents _chkJ_2 As System.Windows.Forms.CheckBox
    Public WithEvents _Optjl_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjl_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjl_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjl_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjl_7 As System.Windows.Forms.RadioButton
    Public WithEvents _txtJ_2 As System.Windows.Forms.Label
    Public WithEvents Fjl As System.Windows.Forms.GroupBox
    Public WithEvents _chkJ_3 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' RadioButtons that share one parent container clear each other automatically. Each group of
    ''' options therefore allows only one checked button per container.
    ''' </summary>
    Public WithEvents _Optjt_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjt_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjt_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjt_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Optjt_7 As System.Windows.Forms.RadioButton
End Class

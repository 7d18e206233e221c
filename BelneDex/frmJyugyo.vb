' Partial form that makes itself a child window of the shared `mdi2020.Instance` container as soon
' as it is constructed, and releases its component container when disposed. It declares public
' labels, a group box and arrays of buttons and labels. It also holds private counters, flags,
' coordinates and row and column positions for its other code to share.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJyugyo
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナによって生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        '  この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The parent is assigned before `InitializeComponent` finishes nothing else, and showing
        ' the shared container here means that creating this form also puts that container on
        ' screen.
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit `Dispose` call, not from finalization, where
        ' other managed objects may already be gone.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on every call, whichever way `Disposing` is set.
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _lblK_0 As System.Windows.Forms.Label
    Public WithEvents _lblK_1 As System.Windows.Forms.Label
    Public WithEvents _lblT_0 As System.Windows.Forms.Label
    Public WithEvents _lblC_0 As System.Windows.Forms.Label
    Public WithEvents _lblT_1 As System.Windows.Forms.Label
    Public WithEvents _lblC_1 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public Command3 As System.Windows.Forms.Button()
    Public Command4 As System.Windows.Forms.Button()
    Public lblC As System.Windows.Forms.Label()
    Public lblK As System.Windows.Forms.Label()
    Public lblT As System.Windows.Forms.Label()
#End Region

    '授業件数カウント
    Private iJYUCount As Integer
    Private JCNO As Integer
    Private JNO As Integer
    Private DwnFlg As Integer
    Private pYY As Single
    Private pXX As Single
    Private GrdFlg As Integer
    Private TxX As Integer
    Private TyY As Integer
    Private TxSize As Single
    Private TySize As Single
    Private iSerch As Integer
    Private CCHGFlg0 As Integer
    Private RCHGFlg0 As Integer
    Private LCHGFlg0 As Integer
    Private TCHGFlg0 As Integer

    Private MouseFlg As Integer

    '授業が編集終了したとき
    Private sFin As Boolean = False ''戻すフラグ

    Private bakR, bakC As Integer      '--- 左クリックした場所を記録

    Private COLI, COLSEL As Integer    '--- 数字
    Private ROWI, ROWSEL As Integer    '--- 数字
End Class

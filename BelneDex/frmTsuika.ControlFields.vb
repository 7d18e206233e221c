' Holds the form's controls as fields that can handle events; after the designer setup runs, the
' constructor makes the form an MDI child of mdi2020.Instance and shows that parent.
Partial Public Class frmTsuika
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。

    Public WithEvents ToolTip1 As ToolTip
    Public WithEvents Timer1 As Timer
    Public WithEvents BtnReplace As Button
    Public WithEvents gyoTsuika As Button
    Public WithEvents setTabs As TabControl
    Public WithEvents TabPage1 As TabPage
    Public WithEvents DGVclass As DBDataGridView
    Public WithEvents TabPage2 As TabPage
    Public WithEvents DGVroom As DBDataGridView
    Public WithEvents TabPage3 As TabPage
    Public WithEvents DGVLesson As DBDataGridView
    Public WithEvents TabPage4 As TabPage
    Public WithEvents DGVteach As DBDataGridView
    Public WithEvents BtnAllClear As Button
    Public WithEvents ChkCurrent As CheckBox
    Public WithEvents BtnReLoad As Button
    Public WithEvents CancelB As Button

    Private SFin As Boolean = False

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナによって要求されます。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MdiParent = mdi2020.Instance
        ' The parent is shown as well, so the child form has a visible container.
        mdi2020.Instance.Show()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit dispose, not during finalization,
            ' and only when a container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is always disposed, even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

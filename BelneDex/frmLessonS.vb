' Declares the designer-side half of a Windows Forms form: its controls, a set of private state
' fields, disposal of the designer component container, and a constructor. The constructor builds
' the controls and then makes the form a child of the shared mdi2020 parent window, which it also
' shows.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLessonS
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Designer components are released only when Disposing is True; on the finalizer path only
        ' the base cleanup below runs.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases, so the form's window handle and child controls are
        ' still released.
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Numbered names such as _OptGaku_0 to _OptGaku_5 and _Command7_3 to _Command7_6 are separate
    ''' fields, not an array, so code that treats them as a set must name each one.
    ''' </summary>
    Public WithEvents _OptGaku_5 As System.Windows.Forms.RadioButton
    Public WithEvents _OptGaku_4 As System.Windows.Forms.RadioButton
    Public WithEvents _OptGaku_3 As System.Windows.Forms.RadioButton
    Public WithEvents _OptGaku_2 As System.Windows.Forms.RadioButton
    Public WithEvents _OptGaku_1 As System.Windows.Forms.RadioButton
    Public WithEvents _OptGaku_0 As System.Windows.Forms.RadioButton
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents _Command7_6 As System.Windows.Forms.Button
    Public WithEvents _Command7_5 As System.Windows.Forms.Button
    Public WithEvents _Command7_4 As System.Windows.Forms.Button
    Public WithEvents _Command7_3 As System.Windows.Forms.Button
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents _Command3_4 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

    Private lNO As Integer '点マーク ０～１５

    Private iMBDown As Integer '0=< マウスボタンチェック
    Private fonSZ As Single 'フォントサイズ
    Private fonSZW As Single 'フォントサイズ
    Private Lockflg As Integer '４枠同時クリック防止フラグ
    Private DwnFlg As Integer
    Private JyuFLG As Integer

    Private pX As Single 'シフトされた移動量X
    Private pY As Single 'シフトされた移動量Y

    Private pXX As Single 'シフトされた移動量X
    Private pYY As Single 'シフトされた移動量Y

    Private optGflg As Integer

    ''' <summary>
    ''' Starts False for every new instance, so each opened form begins without the skip.
    ''' </summary>
    Private sFin As Boolean = False 'finish ok skip

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Setting MdiParent after InitializeComponent makes this form open inside the mdi2020
        ' window rather than as its own top-level window.
        MdiParent = mdi2020.Instance
        ' Showing the parent here means creating this form is enough to bring up its container
        ' window.
        mdi2020.Instance.Show()
    End Sub

End Class

' Declares the designer half of a Windows Forms child window: its controls, a block of
' drawing-range and layout state, and its construction and disposal. The constructor builds the
' controls, attaches the form to the shared MDI parent instance and shows that parent, so the
' parent window is always displayed when this form is constructed. Dispose releases the designer's
' component container before handing off to the base form.
Imports VB = Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTenav2
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _Option4_12 As System.Windows.Forms.RadioButton
    Public WithEvents _Option4_10 As System.Windows.Forms.RadioButton
    Public WithEvents _Option4_7 As System.Windows.Forms.RadioButton
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _Check1_0 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_1 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_2 As System.Windows.Forms.CheckBox
    Public WithEvents _Check1_3 As System.Windows.Forms.CheckBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents _Command2_1 As System.Windows.Forms.Button
    ''' <summary>
    ''' These arrays are not declared WithEvents, so Handles clauses cannot name them; events for
    ''' their buttons must be handled through the individual controls or through AddHandler.
    ''' </summary>
    Public Option1() As System.Windows.Forms.RadioButton
    Public Option2() As System.Windows.Forms.RadioButton
    Public Option4() As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Public Mshift As Integer

    '*** 画面への描画漏れ対応 応急処置用 2013/03/31 ***************************************************
    Public jYdiff As Single, iXdiff As Single, Xdiff As Single, Ydiff As Single, P1FS As Single
    Public Yend As Integer, Xstart As Integer, Xend As Integer
    Public Ystart As Integer                '取得した範囲　Top
    Public Yon As Integer               '座標内　Y回数
    Public Xon As Integer               '座標内　X回数
    Public aida As Integer
    Public iLcnt As Integer
    Public XMAX As Integer              'ピクチャー描画範囲X
    Public YMAX As Integer              'ピクチャー描画範囲Y
    Public Nstart As Integer                'フラッシュ　デフォルト0　1：テンプレデータ訪問者数と重複時
    '**************************************************************************************
    Public Hiritu As Integer        'テンションバー数値
    '**************************************************************************************

    Public iNokoriDisp As Integer   '入力データ設定ーー件数表示

    ''' <summary>
    ''' A VB bound of 8 gives nine elements, indexed 0 through 8.
    ''' </summary>
    Dim iCTN(8) As Integer
    Dim iYOKOFLG As Integer
    Dim SFin As Boolean = False
    Dim iSizeSEL As Integer
    Dim sAA As String
    Dim IntDRAGMOVE As Short = 0
    Dim curOptLesx As Integer       'カレントの開き開始
    Dim curOptLesy As Integer       'カレントの開き開始
    Dim curOptLesxM As Integer  'カレントの開き開始
    Dim curOptLesyM As Integer  'カレントの開き開始


    Dim curOptLesxMS As Integer  'カレントの開き開始
    Dim curOptLesyMS As Integer  'カレントの開き開始
    ''' <summary>
    ''' As New Boolean starts at False, the same as a plain Boolean declaration.
    ''' </summary>
    Dim SplitFlg As New Boolean

    Dim curOptLesxN As Integer  'カレントの人数開始

    Dim curNokMX As Single      'カレントのマウス位置 数量　X
    Dim curNokMY As Single      'カレントのマウス位置 数量　Y
    Dim DispIcn As Bitmap
    Dim NewIcn As Icon
    Dim GRPICN As Graphics
    Dim AnnNo As Integer   'アニメ番号
    Dim AnnNo2 As Integer   'アニメ番号
    Dim iTT As Integer, iRR_Renamed As Integer, iCC As Integer, iLL As Integer, iSJ As Integer
    Dim SCCount As Integer
    Dim iJJ As Integer, iSS As Integer, SCflg As Integer
    Dim BSFLG As Boolean  '履歴検索から店割区画表示
    ''' <summary>
    ''' Two-dimensional and Nothing until it is sized with ReDim, so indexing it before then raises
    ''' an exception.
    ''' </summary>
    Dim vRoomNo(,) As Integer
    Dim IntDateOfGstrDay As Integer = 0
    Dim HeaderOfGx As Integer      '店割　ヘッダーエリア　X
    Dim HeaderOFGy As Integer       '店割　ヘッダーエリア　Y

    ''' <summary>
    ''' Shared, so one slot exists for the class as a whole rather than one per open form.
    ''' </summary>
    Private Shared _instance As frmTenav2

    Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MdiParent = mdi2020.Instance
        ' Windows Forms throws when MdiParent is set to a form that is not an MDI container, so
        ' this line depends on that instance being one.
        mdi2020.Instance.Show()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False when the call comes from the finalizer, where managed objects such as
        ' the component container must not be touched, so they are released only on an explicit
        ' dispose.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form still runs in both cases, so the window's own resources are freed even
        ' when components was never created.
        MyBase.Dispose(Disposing)
    End Sub

End Class

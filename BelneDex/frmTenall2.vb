' Holds the state and lifecycle of an MDI child form. The constructor builds the designer
' controls, then attaches the form to the mdi2020 instance and shows that parent. Dispose releases
' the designer component container before the base form cleans up. Fields given no initial value
' start at their type defaults, so the arrays stay Nothing until assigned.
Imports System.Runtime.InteropServices
Imports System.Media
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in the class bind to the timer and scroll bars with Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Vbar As System.Windows.Forms.VScrollBar
    Public WithEvents Hbar As System.Windows.Forms.HScrollBar

    Private Shared _instance As frmTenall2
    Public NokoricountForPaintPic3 As Integer = 0 'Pic3の印刷中に次々送られてくる印刷要求は無視するか残しておいて処理するか。たぶん無視でよさそう。それには処理中フラグが必要。
    Public Xend, Xstart, Xon, Yend, Ystart, Yon As Integer
    Public iXdiff As Single
    Public Xdiff, jYdiff, Ydiff As Single
    Public aida As Single
    Private StrY As Single
    Private MThread As System.Threading.Thread
    Public iLcnt As Int32
    Public XMAX, YMAX As Integer
    Public Nstart As Integer
    Public Hiritu As Integer 'Pic1表示中は0,Pic2表示中は１
    Public iNokoriDisp As Integer 'Pic1で表示してない時に0、表示中は１
    Public NewLargeChange As Integer '大きさ変更後は１、それ以外は０
    Private Pic1DGI As Cursor = Cursors.Default
    Private Pic1MSI As Cursor = Cursors.Default
    Public Pic3DGI As Cursor = Cursors.Default
    ''' <summary>
    ''' VB gives the upper bound, so this array has nine slots, indices 0 through 8.
    ''' </summary>
    Private iCTN(8) As Integer '追加時の色、フォント、線、四角、丸の選択チェック数値
    Private iYOKOFLG As Integer
    Private sFin As Boolean = False
    Private iSizeSEL As Integer
    Private sAA As String
    Public Timer1Thr As System.Threading.Thread

    Dim curOptLesx As Integer '選択状態の変更
    Dim curOptLesy As Integer
    Dim curOptLesxM As Integer
    Dim curOptLesyM As Integer
    Dim curOptLesxMS As Integer
    Dim curOptLesyMS As Integer
    Dim IntDRAGMOVE As Int16 = 0 ' 1で動き中
    '======================(小中)
    Dim DispIcn As Bitmap
    Dim NewIcn As Icon
    Dim GRPICN As Graphics
    Dim Painted As Boolean = True

    Dim curOptLesxN As Integer
    Dim curNokMX, curNokMY As Single
    Public TimerP As Boolean
    Public BolAccept As Boolean = False
    Dim SplitFlg As Boolean = False

    Dim iTT, iRR_Renamed, iCC, iLL, iSJ, SCCount, iJJ, iSS, SCflg As Int32
    Dim BSFG As Boolean
    Dim IntDateOfGstrDay As Integer = 0
    Dim HeaderOfGx, HeaderOFGy As Int32
    Dim P1FS As Single = 0.1 '縮小
    '--------------------Option1,2,3,4 choice process
    Dim vRoomNo(,) As Integer
    Public Option1() As RadioButton
    Public Option2() As RadioButton
    Public Option3() As RadioButton
    Public Option4() As RadioButton

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' Setting MdiParent throws unless the assigned form is an MDI container, and
        ' InitializeComponent must already have run.
        MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False on the finalizer path, where managed objects must not be touched.
        If Disposing Then
            ' The container is Nothing when the designer created no components.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class

' Declares the designer half of a Windows Forms form and the state fields its other methods share.
' The constructor builds the controls through InitializeComponent, and Dispose releases the
' component container before handing off to the base form. Controls are held as single WithEvents
' fields, alongside the plain arrays Command5, Command6, Command7, Frame1 and Label1 typed for the
' same kinds of control. The other fields hold the form's annotation selection, font size, pointer
' position and busy state.
Imports VB = Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base Form constructor runs before InitializeComponent, so the controls are created
        ' on a fully constructed form.
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Overloads Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The container is released only when Disposing is True, meaning an explicit Dispose call
        ' rather than finalization.
        If Disposing Then
            ' The container can be Nothing, so it is checked before disposing.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether Disposing is True or False, so the form releases its own
        ' resources after the container.
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _Command7_4 As System.Windows.Forms.Button
    Public WithEvents _Command7_5 As System.Windows.Forms.Button
    Public WithEvents _Command7_3 As System.Windows.Forms.Button
    Public WithEvents _Command7_2 As System.Windows.Forms.Button
    Public WithEvents PicJ As System.Windows.Forms.PictureBox
    Public WithEvents PicY As System.Windows.Forms.PictureBox
    Public WithEvents _Command5_2 As System.Windows.Forms.Button
    Public WithEvents _Command6_2 As System.Windows.Forms.Button
    Public WithEvents _Frame1_2 As System.Windows.Forms.GroupBox
    Public WithEvents _Command5_1 As System.Windows.Forms.Button
    Public WithEvents _Command6_1 As System.Windows.Forms.Button
    Public WithEvents _Frame1_1 As System.Windows.Forms.GroupBox
    Public WithEvents _Command6_0 As System.Windows.Forms.Button
    Public WithEvents _Command5_0 As System.Windows.Forms.Button
    Public WithEvents _Frame1_0 As System.Windows.Forms.GroupBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Picture2 As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _Label1_8 As System.Windows.Forms.Label
    Public WithEvents _Label1_14 As System.Windows.Forms.Label
    Public WithEvents _Label1_13 As System.Windows.Forms.Label
    Public WithEvents lblTEIAN As System.Windows.Forms.Label
    Public WithEvents _Label1_12 As System.Windows.Forms.Label
    Public WithEvents _Label1_11 As System.Windows.Forms.Label
    Public WithEvents _Label1_10 As System.Windows.Forms.Label
    Public WithEvents _Label1_9 As System.Windows.Forms.Label
    Public WithEvents _Label1_7 As System.Windows.Forms.Label
    Public WithEvents _Label1_6 As System.Windows.Forms.Label
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    ''' <summary>
    ''' These arrays are declared with no size and stay Nothing until assigned, so indexing one
    ''' earlier throws.
    ''' </summary>
    Public Command5() As System.Windows.Forms.Button
    Public Command6() As System.Windows.Forms.Button
    Public Command7() As System.Windows.Forms.Button
    Public Frame1() As System.Windows.Forms.GroupBox
    Public Label1() As System.Windows.Forms.Label
#End Region

    Dim AnnNo As Integer ' 選択アノテーション対応
    Dim AnnNo2 As Integer ' 選択アノテーション終
    Dim fonSZ As Single  ' フォントサイズ
    Dim fonSZW As Single  ' フォントサイズ文字
    Dim DwnFlg As Integer
    ''' <summary>
    ''' All four variables are Single, because As Single applies to every name in the list.
    ''' </summary>
    Dim pX, pY, pXX, pYY As Single

    Dim selNO As Integer ' 節対応
    Dim selDD As Integer ' 段対応
    Dim selHH As Integer
    Dim selMO As Integer
    Dim selANN As Integer ' アノテーション対応
    Dim selAnnE As Integer ' アノテーション終
    Dim selMAX As Integer

    ''' <summary>
    ''' Each of the four is an Integer array with indices 0 to 3, which is four elements.
    ''' </summary>
    Dim M1selDD(3), M1selHH(3), M1selNO(3), M1selMO(3) As Integer
    Dim busy As Boolean = False
    Dim sFin As Boolean = False
    Dim MESSTR As String = ""
    Dim CallFromP2 As Boolean = False
    Dim bringfrontform As Form

    ''' <summary>
    ''' Because the field is Shared, all instances of the form see one value, and it stays Nothing
    ''' until it is assigned.
    ''' </summary>
    Private Shared _instance As frmTEIAN

End Class

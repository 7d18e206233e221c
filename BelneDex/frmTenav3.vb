' Declares the designer half of a form: the controls it holds, a constructor that builds them and
' places the form inside the shared mdi2020 parent window, and a Dispose override that frees the
' designer's component container. The remaining fields hold scroll, drag, size and drawing state,
' all starting at their default values.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTenav3
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
		' Setting MdiParent needs a parent that is an MDI container, otherwise WinForms throws
		' ArgumentException. Showing the parent afterwards means creating any frmTenav3 also makes
		' the parent window visible.
		Me.MdiParent = mdi2020.Instance
		mdi2020.Instance.Show()
	End Sub

	'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The component container is released only on an explicit Dispose, not during
		' finalization, but the base Dispose runs in both cases.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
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
	Public WithEvents PictIcon2 As System.Windows.Forms.PictureBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents _Command2_1 As System.Windows.Forms.Button
	Public WithEvents _Command2_0 As System.Windows.Forms.Button
	Public WithEvents _Com1_0 As System.Windows.Forms.Button
	Public WithEvents Pic1 As System.Windows.Forms.PictureBox
	Public WithEvents Vbar As System.Windows.Forms.VScrollBar
	Public WithEvents Hbar As System.Windows.Forms.HScrollBar
	''' <summary>
	''' These arrays have no WithEvents and no size, so they stay Nothing until assigned, and no
	''' Handles clause can bind to them.
	''' </summary>
	Public Check1() As System.Windows.Forms.CheckBox
	Public Com1() As System.Windows.Forms.Button
	Public Command1() As System.Windows.Forms.Button
	Public Command2() As System.Windows.Forms.Button
	Public Option4() As System.Windows.Forms.RadioButton
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Public WithEvents Panel1 As System.Windows.Forms.Panel
#End Region
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Shared, so one reference is held for the whole class rather than one per form.
	''' </summary>
	Private Shared _instance As frmTenav3
	''' <summary>
	''' A single As clause types every name in the list, so all seven are Integer and start at 0.
	''' </summary>
	Public Mshift, Xend, Xstart, Xon, Yend, Ystart, Yon As Integer
	Public iXdiff, jYdiff, Xdiff, Ydiff As Single
	Public aida As Integer
	Public iLcnt As Integer
	Public XMAX As Integer
	Public YMAX As Integer
	Public Nstart As Integer
	Public Hiritu As Integer
	Public iNokoriDisp As Integer
	Dim Pic1DGI As Cursor = Cursors.Default
	''' <summary>
	''' The bound in VB is an upper index, so this array has nine elements, 0 through 8.
	''' </summary>
	Dim iCTN(8) As Integer
	Dim iYOKOFLG As Integer
	Dim DispIcn As Bitmap
	Dim NewIcn As Icon
	Dim SplitFlg As Boolean = False
	Dim P1FS As Single
	Dim IntDRAGMOVE As Short = 0
	Dim iSizeSEL As Integer
	Dim sAA As String 'テナントNo
	Dim curOptLesx As Integer
	Dim curOptLesy As Integer
	Dim curOptLesxM As Integer
	Dim curOptLesyM As Integer
	Dim curOptLesxMS As Integer
	Dim curOptLesyMS As Integer
	Dim curOptLesxN As Integer
	Dim curNokMX As Single
	Dim curNokMY As Single
	Dim AnnNo As Integer
	Dim AnnNo2 As Integer
	Dim iTT As Integer '局数
	Dim iRR_Renamed As Integer
	Dim iCC As Integer
	Dim iLL As Integer
	Dim iSJ As Integer
	Dim SCCount As Integer
	Dim iJJ As Integer
	Dim iSS As Integer
	Dim SCflg As Integer
	Dim BSFLG As Boolean
	Dim sFin As Boolean = False
	''' <summary>
	''' A two-dimensional array that is unallocated, and so Nothing, until it is given dimensions
	''' with ReDim.
	''' </summary>
	Dim vRoomNo(,) As Integer
	Dim IntDateOfGstrDay As Integer = 0
	Dim HeaderOfGx As Integer
	Dim HeaderOFGy As Integer
#End Region

End Class

Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTeachS
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

	''' <summary>
	''' DebuggerNonUserCode makes the debugger step over this constructor unless Just My Code is
	''' turned off.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナーで必要です。
		InitializeComponent()
		' The parent must be an MDI container; if mdi2020.Instance is not, WinForms throws an
		' ArgumentException on this assignment. It runs after InitializeComponent, so every
		' control already exists when the form is attached.
		Me.MdiParent = mdi2020.Instance
		' A child form only appears inside its parent, so the parent is shown here even if the
		' caller has not shown it yet.
		mdi2020.Instance.Show()
	End Sub

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call, not from the finalizer, and only
		' then may other managed objects such as the components container be touched.
		If Disposing Then
			' components stays Nothing when the designer created no container, so the check avoids
			' a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' This runs on both paths so the base form always releases its window handle and child
		' controls.
		MyBase.Dispose(Disposing)
	End Sub

	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' ToolTip1 and the two picture boxes below are Public, not Friend, so code outside this
	''' assembly can also reach them.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents PicJ As System.Windows.Forms.PictureBox
	Public WithEvents PicY As System.Windows.Forms.PictureBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	'UPGRADE_NOTE: _Check1_1 は _Check1_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Check1_0 は _Check1_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Command3_2 は _Command3_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Command3_3 は _Command3_3 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Command3_0 は _Command3_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Command3_1 は _Command3_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Picture2_1 は _Picture2_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Picture2_41 は _Picture2_41 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label2_0 は _Label2_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label2_1 は _Label2_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Text1_2 は _Text1_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _txtName_2 は _txtName_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _txtName_1 は _txtName_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _txtName_0 は _txtName_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Text1_0 は _Text1_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Check1_2 は _Check1_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Text1_3 は _Text1_3 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_7 は _Label1_7 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_5 は _Label1_5 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_4 は _Label1_4 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_3 は _Label1_3 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_2 は _Label1_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_1 は _Label1_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_0 は _Label1_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label1_6 は _Label1_6 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Label2_2 は _Label2_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Command9_1 は _Command9_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Command9_0 は _Command9_0 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Option2_6 は _Option2_6 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Option2_5 は _Option2_5 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Option2_3 は _Option2_3 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Option2_2 は _Option2_2 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Option2_1 は _Option2_1 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: _Option2_4 は _Option2_4 にアップグレードされました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
#End Region

	Dim tNO As Integer

	''' <summary>
	''' If a Boolean True is stored here it becomes -1, not 1, so test this flag for non-zero rather
	''' than comparing with 1.
	''' </summary>
	Dim iMBDown As Integer 'PIC     'マウスの左ボタンが押されているかどうかを示す(押されているときTRUE)
	''' <summary>
	''' In VB.NET both names take the trailing type, so fonSZ and fonSZW are both Single.
	''' </summary>
	Dim fonSZ, fonSZW As Single
	''' <summary>
	''' These flags are Integer and start at 0 until code in the form sets them.
	''' </summary>
	Dim Lockflg As Integer
	Dim DwnFlg As Integer
	Dim JyuFLG As Integer

	Dim pX As Single
	Dim pY As Single
	Dim pXX As Single
	Dim pYY As Single

	'--ノコリ処理
	Private tNOKORI(32) As AIgogo.tblNOKORI
	''' <summary>
	''' The tNOKORI array above is declared with upper bound 32, so it holds 33 entries, indices 0
	''' through 32.
	''' </summary>
	Dim intSSJJ As Integer
	Dim sjFlg As Integer
	''' <summary>
	''' Explicitly initialised to False, which is also the default for a Boolean field.
	''' </summary>
	Dim sFin As Boolean = False
	''' <summary>
	''' This is declared with no size and stays Nothing until an array is assigned, so indexing it
	''' before then throws a NullReferenceException.
	''' </summary>
	Public Option2() As RadioButton    'AB機能のラジオボックス

End Class

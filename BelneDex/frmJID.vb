' Declares the designer-side fields of a partial Windows Forms class: a component container, a
' tooltip, public arrays of radio buttons, check boxes, text boxes, buttons and labels, a private
' integer, and one instance reference shared across the type.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmJID
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip

	''' <summary>
	''' Each control array from here on stays Nothing until assigned, so indexing one earlier throws
	''' a NullReferenceException.
	''' </summary>
	Public Option1 As System.Windows.Forms.RadioButton()
	Public Optjc As System.Windows.Forms.RadioButton()
	Public Optjl As System.Windows.Forms.RadioButton()
	Public Optjr As System.Windows.Forms.RadioButton()
	Public Optjt As System.Windows.Forms.RadioButton()
	Public Optsc As System.Windows.Forms.RadioButton()
	Public Optsl As System.Windows.Forms.RadioButton()
	Public Optsr As System.Windows.Forms.RadioButton()
	Public Optss As System.Windows.Forms.RadioButton()
	Public Optst As System.Windows.Forms.RadioButton()
	Public TextLetter As REMOVEcrlfTextBox()
	Public chkJ As System.Windows.Forms.CheckBox()
	Public chkS As System.Windows.Forms.CheckBox()

	'コマンドボタン (3回、無効を切り替える場合)
	Public comSenPrn3 As System.Windows.Forms.Button()
	''' <summary>
	''' These are Labels, so the user cannot edit the text they show.
	''' </summary>
	Public txtJ As System.Windows.Forms.Label()
	Public txtS As System.Windows.Forms.Label()

	'クローズタイプではKeys.Escが判定できないため、
	' Keyデータを保持する変数を定義

	'各線の送りデータ１回目と無効を切り替えるデータ
	''' <summary>
	''' An Integer field starts at 0 until assigned.
	''' </summary>
	Private senLetters As Integer
	'＊＊＊半自動印字を検出した後に、正常な印字信号から送りデータが出力されたかどうか

	Private Shared _instance As frmJID

End Class

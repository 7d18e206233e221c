' Lets the user choose one of seven lesson-option change modes, then hands off to frmLessonOPTSet.
' On load it builds the button and radio arrays, selects option 0 and shows a guide message the
' first time only. Each radio button copies its Tag into selectOption. OK stores that value in
' gintLesOptsel before opening the next dialog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmLessonOPTSel
	Inherits System.Windows.Forms.Form
	
	'きっかけメニュー：frmKyokanInfo  科目個別セットより
	
	Public comKekaNokori() As Button
	'変更オプション選択に使用
	Public selOpt() As RadioButton
	
	
	Private closetype As Short
	'   0:OKでクローズ
	'   1:キャンセルでクローズ
	
	Private sortButton As Short
	'変更オプション
	Private selectOption As Short
	
	Private Shared _instance As frmLessonOPTSel
	Public Shared ReadOnly Property Instance As frmLessonOPTSel
		Get
			' A disposed form cannot be shown again, so a new one is built.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmLessonOPTSel()
			End If
			Return _instance
		End Get
	End Property
	
	
	Private Sub comKekaNokori_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comKekaNokori_1.Click, _comKekaNokori_0.Click
		' The button's Tag picks the action: 0 is OK and 1 is Cancel.
		Select Case CShort(eventSender.Tag)
			Case 0
				'   0:OKでクローズ
				Me.Visible = False
				' The global is set before the next dialog opens, and this form is hidden first so
				' only that dialog is on screen.
				gintLesOptsel = selectOption
				Call frmLessonOPTSet.Instance.ShowDialog(mdi2020.Instance)
				Me.Close()
			Case 1
				'   1:キャンセルでクローズ
				Me.Close()
		End Select
	End Sub
	
	Private Sub frmLessonOPTSel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		'**** ラジオボタン変数を作成 ****
		comKekaNokori = New Button() {_comKekaNokori_0, _comKekaNokori_1}
		
		
		selOpt = New RadioButton() {_selOpt_0, _selOpt_1, _selOpt_2, _selOpt_3, _selOpt_4, _selOpt_5, _selOpt_6}
		
		'**** コントロール表示設定 ****
		Me.Height = CInt(220 / GSngSysFntHRatio)
		' With a ratio of 1, 23200/60 is about 386.67, which CInt rounds to 387.
		Me.Width = CInt(23200 / 60 / GSngSysFntHRatio)
		
		'**** 個別設定初期値 ****
		
		selectOption = 0
		' Checking this button also raises CheckedChanged, which sets selectOption from its Tag.
		selOpt(0).Checked = True
		
		'説明メッセージ
		If MESfrmLessonOPTSel = 0 Then
			gstrGuideMES(1) = "科目個別のオプションを一括して設定・変更します。" & vbCr & vbCr & "変更するオプションをクリックして指定し[ＯＫ]をクリックします。" & vbCr & vbCr & "[キャンセル]で変更を中止します"
			gintGuideFLG = 1
			frmAutoReport.Instance.Visible = True
			gintGuideNum = 0
			MESfrmLessonOPTSel = 1
		End If
	End Sub
	
	Private Sub selOpt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _selOpt_5.CheckedChanged, _selOpt_0.CheckedChanged, _selOpt_1.CheckedChanged, _selOpt_3.CheckedChanged, _selOpt_2.CheckedChanged, _selOpt_4.CheckedChanged, _selOpt_6.CheckedChanged
		If eventSender.Checked Then
			' Option Strict Off lets the late-bound Checked and Tag values work here without
			' casts.
			selectOption = eventSender.Tag
		End If
	End Sub
End Class

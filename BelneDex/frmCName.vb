Option Strict Off
Option Explicit On

''' <summary>
''' Asks for the time limit of a timetable run in seconds and whether the lesson counts are checked.
''' OK stores them in gintSEIGEN (also saved to the registry), gintLIMIT and gintCheckCHK; Cancel
''' sets gintLIMIT to 0, by which the callers (fSakusei, fTuduki, MenuLearnClick) stop. frmLearnGo
''' inherits this dialog and its controls.
''' </summary>
Partial Public Class frmCName
	Inherits System.Windows.Forms.Form

	Private Shared _instance As frmCName

	Public Shared ReadOnly Property Instance() As frmCName
		Get
			' A closed form is disposed, so a new one is built.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmCName()
			End If
			Return _instance
		End Get
	End Property

	Private Sub frmCName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If gintSEIGEN <= 0 Then
			gintSEIGEN = 180
		End If
		Text1.Text = CStr(gintSEIGEN)
		If gintCheckCHK > 0 Then
			CheckCHK.CheckState = System.Windows.Forms.CheckState.Checked
		Else
			CheckCHK.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click
		' Tag 0 is Cancel and Tag 1 is Start, as set in the designer.
		Select Case CInt(eventSender.Tag)
			Case 0
				gintLIMIT = 0
				Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Case 1
				' Full-width digits are narrowed so that Val can read them. A limit that is empty,
				' not a number or below 1 is refused and the box stays open.
				Text1.Text = StrConv(Text1.Text, VbStrConv.Narrow)
				If IsNumeric(Text1.Text) = False OrElse Val(Text1.Text) < 1 Then
					MsgBox("作成にかける時間は１秒以上で、数字で指定してください", 0, "入力エラー")
					Text_Sel(Text1)
					Exit Sub
				End If
				gintSEIGEN = CInt(Val(Text1.Text))
				SaveSetting(gconstRegName, "OPTION", "SEIGEN", CStr(gintSEIGEN))
				gintLIMIT = gintSEIGEN
				gintCheckCHK = CInt(CheckCHK.CheckState)
				Me.DialogResult = System.Windows.Forms.DialogResult.OK
		End Select
	End Sub
End Class

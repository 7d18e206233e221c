' Event handlers for an output-settings form: each radio option carries its value in its Tag,
' which is copied into shared settings on prin, and whenever sFin is true TextBox1 is refreshed
' from fileinout.FunTempWrite() so it reflects the new settings. A button handler picks captions
' and opens one of several output forms based on prin.gintPrnBANGO.
Option Strict Off
Option Explicit On
Partial Public Class PrnSet1
	Inherits System.Windows.Forms.Form
	
	Private Sub OptionMoji_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _OptionMoji_2.MouseUp, _OptionMoji_1.MouseUp, _OptionMoji_0.MouseUp
		Dim Index As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		
		Dim intTag As Integer
		intTag = CInt(eventSender.Tag)
		
		' A disabled option is ignored, so the leading-character setting stays unchanged.
		If Not OptionMoji(intTag).Enabled Then Exit Sub
		
		Select Case intTag
			Case 0
				prin.gstrFileMoji = " "
			Case 1
				' Tag 1 stores a full-width space, while tag 0 stores a half-width one.
				prin.gstrFileMoji = "　"
			Case 2
				Dim strMoji As String
				Dim intMoji As Integer
				strMoji = FenteRio.InhInputBox("先頭に付加する文字を入力してください。カンマやダブルコーテーションなどの記号は使えません", "指定文字の入力", prin.gstrFileMoji, -1, -1)
				' Empty input, such as a cancelled prompt, leaves the previous character and label
				' as they were.
				If strMoji <> "" Then
					' InStr returns 0 when nothing is found, so the sum stays 0 only if the text
					' contains neither a double quote nor a comma. For example, "A,B" gives 0 + 2
					' = 2 and is rejected without changing anything.
					intMoji = InStr(strMoji, """")
					intMoji = intMoji + InStr(strMoji, ",")
					
					If intMoji = 0 Then
						prin.gstrFileMoji = strMoji
						OptionMoji(2).Text = "他(指定文字：" & prin.gstrFileMoji & " )"
					End If
				End If
		End Select
		
		If sFin Then TextBox1.Text = fileinout.FunTempWrite()
	End Sub
	
	Private Sub optLetter_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optLetter_6.CheckedChanged, _optLetter_5.CheckedChanged, _optLetter_4.CheckedChanged, _optLetter_3.CheckedChanged, _optLetter_2.CheckedChanged, _optLetter_1.CheckedChanged
		' CheckedChanged fires both for the option being cleared and the one being set, so only
		' the newly checked option does any work.
		If eventSender.Checked Then
			Dim intTag As Integer
			intTag = CInt(eventSender.Tag)
			
			' The same tag value is written to both letter settings so they stay equal.
			prin.intCLetters = intTag
			prin.gintCLetters = intTag
			
			If sFin Then TextBox1.Text = fileinout.FunTempWrite()
		End If
	End Sub
	
	Private Sub OptSen_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptSen_1.CheckedChanged, _OptSen_0.CheckedChanged
		If eventSender.Checked Then
			Dim intTag As Integer
			intTag = CInt(eventSender.Tag)
			
			' While the form is hidden, such as during setup, the setting is not stored and
			' control enabling is skipped.
			If Me.Visible = False Then Exit Sub
			
			prin.gintCSVSenflg = intTag
			' A tag of 1 enables ChkScls and disables CheckSuchi, and any other tag does the
			' reverse. Both OptsenM options are enabled either way.
			If prin.gintCSVSenflg = 1 Then
				ChkScls.Enabled = True
				OptsenM(0).Enabled = True
				OptsenM(1).Enabled = True
				CheckSuchi.Enabled = False
			Else
				ChkScls.Enabled = False
				OptsenM(0).Enabled = True
				OptsenM(1).Enabled = True
				CheckSuchi.Enabled = True
			End If
			
			If sFin Then TextBox1.Text = fileinout.FunTempWrite()
		End If
	End Sub
	
	Private Sub OptsenM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptsenM_1.CheckedChanged, _OptsenM_0.CheckedChanged
		If eventSender.Checked Then
			prin.gintCSVSenMeiflg = CInt(eventSender.Tag)
			
			If sFin Then TextBox1.Text = fileinout.FunTempWrite()
		End If
	End Sub
	
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' The case values are not in order, and several values open the same form and differ only
		' in caption. A value of 9, or any unlisted value, does nothing.
		Select Case prin.gintPrnBANGO
			Case 1
				prin.gstrPrnCapName = "先生授業設定出力"
				prin.gstrComCapName = "出力"
				PrnFrm1.Instance.Show()
			Case 2
				prin.gstrPrnCapName = "クラス授業設定出力"
				prin.gstrComCapName = "出力"
				PrnFrm2.Instance.Show()
			Case 3
				prin.gstrPrnCapName = "選択授業設定出力"
				prin.gstrComCapName = "出力"
				PrnFrm3.Instance.Show()
			Case 4
				prin.gstrPrnCapName = "先生時間割出力"
				prin.gstrComCapName = "出力"
				PrnFrm1.Instance.Show()
			Case 5
				prin.gstrPrnCapName = "クラス時間割出力"
				prin.gstrComCapName = "出力"
				PrnFrm2.Instance.Show()
			Case 10
				prin.gstrPrnCapName = "教室時間割出力"
				prin.gstrComCapName = "出力"
				PrnFrm5.Instance.Show()
			Case 6
				prin.gstrPrnCapName = "残り駒　出力順指定"
				prin.gstrComCapName = "出力"
				PrnFrm4.Instance.Show()
			Case 7
				prin.gstrPrnCapName = "先生一覧出力"
				prin.gstrComCapName = "出力"
				PrnFrm1.Instance.Show()
			Case 8
				prin.gstrPrnCapName = "クラス一覧出力"
				prin.gstrComCapName = "出力"
				PrnFrm2.Instance.Show()
			Case 11
				prin.gstrPrnCapName = "教室一覧出力"
				prin.gstrComCapName = "出力"
				PrnFrm5.Instance.Show()
			Case 12
				prin.gstrPrnCapName = "科目一覧出力"
				prin.gstrComCapName = "出力"
				PrnFrm6.Instance.Show()
			Case 32
				prin.gstrPrnCapName = "クラス名出力"
				prin.gstrComCapName = "出力"
				PrnFrm2.Instance.Show()
			Case 33
				prin.gstrPrnCapName = "教室名出力"
				prin.gstrComCapName = "出力"
				PrnFrm5.Instance.Show()
			Case 34
				prin.gstrPrnCapName = "科目名出力"
				prin.gstrComCapName = "出力"
				PrnFrm6.Instance.Show()
			Case 35
				prin.gstrPrnCapName = "先生名出力"
				prin.gstrComCapName = "出力"
				PrnFrm1.Instance.Show()
			Case 36
				prin.gstrPrnCapName = " 授業設定出力"
				prin.gstrComCapName = "出力"
				PrnFrm2.Instance.Show()
			Case 37
				prin.gstrPrnCapName = "学事システム用出力"
				prin.gstrComCapName = "出力"
				PrnFrm2.Instance.Show()
			Case 9
				
		End Select
		
	End Sub
	
	Public Sub fmdcPrnSettei1_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' Refreshing on each activation keeps TextBox1 in line with settings that may have changed
		' while another form had focus.
		If sFin Then TextBox1.Text = fileinout.FunTempWrite()
	End Sub
End Class

' Partial form class holding the event handlers for a dialog that sets up a lesson-ID field in one
' of two layouts, chosen by giJIDJS: frame FrameJ for the 0 case and FrameS otherwise. frmJID_Load
' builds the control arrays and restores each control's state from the JID registry section. Each
' option and check handler writes its new state back only while the form is visible, then rebuilds
' the preview with PreViewmake. Option 5 of Option1 swaps in Frame5, a two-column lookup table
' kept in gstrAtoB with its count in gintAtoBMAX, which is saved with sJIDSave. On closing,
' closetype decides whether sJIDJset or sJIDSset applies the result.
Partial Class frmJID
	Inherits System.Windows.Forms.Form

	Private Sub chkS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkS_5.CheckStateChanged, _chkS_4.CheckStateChanged, _chkS_3.CheckStateChanged, _chkS_2.CheckStateChanged, _chkS_1.CheckStateChanged, _chkS_0.CheckStateChanged
		' SFin becomes True in frmJID_Load before the saved check states are restored, so
		' restoring them runs this handler too; Me.Visible is still False then, so nothing is
		' written back to the registry.
		If SFin = False Then Exit Sub
		Dim index As Integer = CInt(eventSender.Tag)
		' Boxes disabled by Option1 choices 8 and 9 ignore state changes, so their order numbers
		' stay as they were.
		If chkS(index).Enabled = False Then Exit Sub
		Dim i, ii As Integer
		ii = 0
		i = 0
		Do 
			If chkS(i).CheckState = System.Windows.Forms.CheckState.Checked Then ii = ii + 1
			i = i + 1
		Loop While i <= 5
		' The CheckState is stored as its numeric value, which frmJID_Load reads back with CShort.
		If Me.Visible Then SaveSetting("belneDexT", "JID", "chkS" & Trim(index), chkS(index).CheckState)
		Dim myopt As Object
		' Each box enables or disables its own group of option buttons, and box 5 controls TextS;
		' the Nothing checks are needed because the arrays built in frmJID_Load have empty slots.
		Select Case index
			Case 0
				For Each myopt In Optsc
					If chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not myopt Is Nothing Then myopt.Enabled = True
					Else 
						If Not myopt Is Nothing Then myopt.Enabled = False
					End If
				Next myopt
			Case 1
				For Each myopt In Optsr
					If chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not myopt Is Nothing Then myopt.Enabled = True
					Else 
						If Not myopt Is Nothing Then myopt.Enabled = False
					End If
				Next myopt
			Case 2
				For Each myopt In Optsl
					If chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not myopt Is Nothing Then myopt.Enabled = True
					Else 
						If Not myopt Is Nothing Then myopt.Enabled = False
					End If
				Next myopt
			Case 3
				For Each myopt In Optst
					If chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not myopt Is Nothing Then myopt.Enabled = True
					Else 
						If Not myopt Is Nothing Then myopt.Enabled = False
					End If
				Next myopt
			Case 4
				For Each myopt In Optss
					If chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
						If Not myopt Is Nothing Then myopt.Enabled = True
					Else 
						If Not myopt Is Nothing Then myopt.Enabled = False
					End If
				Next myopt
			Case 5
				If chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
					TextS.Enabled = True
				Else 
					TextS.Enabled = False
				End If
		End Select
		' intSflg(0) counts the numbered boxes, and intSflg(index + 1) holds the order number of
		' box index, also shown in txtS(index). A newly checked box with no number gets the next
		' one, so checking boxes 0, 2 and 4 in that order numbers them 1, 2 and 3.
		If Trim(txtS(index).Text) = "" And chkS(index).CheckState = System.Windows.Forms.CheckState.Checked Then
			intSflg(index + 1) = intSflg(0) + 1
			intSflg(0) = intSflg(0) + 1
			txtS(index).Text = intSflg(0)
		Else 
			' Prefixing "0" makes an empty label read as 0 instead of failing in CShort.
			ii = CShort("0" & txtS(index).Text)
			txtS(index).Text = ""
			intSflg(index + 1) = 0
			intSflg(0) = intSflg(0) - 1
			' Numbers above the removed one close the gap: unchecking box 2 (number 2) from the
			' example clears intSflg(3), drops the count to 2, and box 4 moves from 3 to 2.
			For i = 1 To 6
				If intSflg(i) > ii Then
					intSflg(i) = intSflg(i) - 1
					If intSflg(i) > 0 Then
						txtS(i - 1).Text = intSflg(i)
					Else 
						txtS(i - 1).Text = ""
					End If
				End If
			Next 
		End If
		PreViewmake()
		Application.DoEvents()
	End Sub

	Private Sub comboL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboL.TextChanged
		If SFin = False Then Exit Sub
		' Index 0 or no selection (-1) is not accepted, so the selection is forced to 1; that
		' assignment raises this event again, and the second pass goes through to PreViewmake.
		If comboL.SelectedIndex <= 0 Then comboL.SelectedIndex = 1
		PreViewmake()
	End Sub

	Private Sub ComDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComDel.Click
		If MsgBoxResult.Yes = MsgBox("対応表の内容をすべて削除しますか？", MsgBoxStyle.YesNo, "削除確認") Then
			' Resets the count and empties every cell of the table, then saves the empty table and
			' redraws the grid.
			gintAtoBMAX = 0
			Array.Clear(gstrAtoB, 0, gstrAtoB.Length)
			sJIDSave()
			subgrdAtoB_Paint()
		End If
	End Sub

	Private Sub ComGet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComGet.Click
		If MsgBoxResult.Yes = MsgBox("対応表にテキストファイルから読み込みますか？", MsgBoxStyle.YesNo, "読み込み確認") Then
			'表示の初期化
			gintAtoBMAX = 0
			' The table is cleared before subJIDGet fills it, so the file contents replace the
			' current rows rather than being added to them.
			Array.Clear(gstrAtoB, 0, gstrAtoB.Length)
			subJIDGet()
			sJIDSave()
			subgrdAtoB_Paint()
		End If
	End Sub

	Private Sub ComPut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComPut.Click
		If MsgBoxResult.Yes = MsgBox("対応表をテキストファイルに書き出します？", MsgBoxStyle.YesNo, "書き出し確認") Then subJIDPut()
	End Sub

	Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click
		' The button's Tag gives its position in comSenPrn3.
		Dim Index As Integer = CInt(eventSender.Tag)
		Select Case Index
			Case 0
				' closetype 1 lets frmJID_FormClosing apply the settings, while 2 closes without
				' applying them.
				closetype = 1
				Me.Close()
			Case 1
				closetype = 2
				Me.Close()
		End Select
	End Sub

	Private Sub ComTuika_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComTuika.Click
		' The limit is checked before the duplicate search, so a full grid also refuses
		' overwriting an existing key.
		If grdAtoB.RowCount > 31 Then
			MsgBox("登録出来る数を超過しました。不要な行を削除してから追加して下さい", MsgBoxStyle.Exclamation, "登録可能数を超過")
			Exit Sub
		End If
		Dim ii As Integer
		Dim i As Integer
		Dim jj As Integer
		'ここで同一データの有無をサーチする
		ii = 0
		jj = gintAtoBMAX
		' gstrAtoB rows are 1-based: row i holds the key in column 1 and the value in column 2,
		' and row 0 is not used.
		For i = 1 To jj
			If gstrAtoB(i, 1) = Trim(Text1.Text) Then
				ii = i
				Exit For
			End If
		Next 
		' A new key is appended as row gintAtoBMAX; the grid is grown to gintAtoBMAX + 1 rows so
		' grid row numbers match table row numbers.
		If ii = 0 Then
			'同一データがなければ追加する
			gintAtoBMAX = gintAtoBMAX + 1
			ii = gintAtoBMAX
			'gridが動的ではない対応２２０１１１
			grdAtoB.RowCount = gintAtoBMAX + 1
			grdAtoB.Item(1, gintAtoBMAX).Value = Trim(Text1.Text)
			grdAtoB.Item(2, gintAtoBMAX).Value = Trim(Text2.Text)
		Else
			'同一データが有れば上書きする
			grdAtoB.Item(1, ii).Value = Trim(Text1.Text)
			grdAtoB.Item(2, ii).Value = Trim(Text2.Text)
		End If
		' The table itself is updated in both cases, then the inputs are cleared and the table is
		' saved at once.
		gstrAtoB(ii, 1) = Trim(Text1.Text)
		gstrAtoB(ii, 2) = Trim(Text2.Text)
		Text1.Text = ""
		Text2.Text = ""
		sJIDSave()
	End Sub

	Private Sub frmJID_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim NowPBN As Integer
		' Control arrays are filled with Nothing in unused slots so each control's position
		' matches the Tag number its handler converts into an index, for example Option1(8) and
		' Option1(9).
		Option1 = New System.Windows.Forms.RadioButton(){Me._Option1_0, Me._Option1_1, Me._Option1_2, Me._Option1_3, Me._Option1_4, Me._Option1_5, Nothing, Nothing, Me._Option1_8, Me._Option1_9}
		Optjc = New System.Windows.Forms.RadioButton(){Me._Optjc_0, Me._Optjc_1, Me._Optjc_2, Me._Optjc_3, Me._Optjc_4}
		Optjl = New System.Windows.Forms.RadioButton(){Me._Optjl_0, Me._Optjl_1, Me._Optjl_2, Nothing, Nothing, Nothing, Me._Optjl_6, Me._Optjl_7}
		Optjr = New System.Windows.Forms.RadioButton(){Me._Optjr_0, Me._Optjr_1, Me._Optjr_2, Me._Optjr_3, Nothing, Nothing, Me._Optjr_6}
		Optjt = New System.Windows.Forms.RadioButton(){Me._Optjt_0, Me._Optjt_1, Me._Optjt_2, Nothing, Nothing, Nothing, Me._Optjt_6, Me._Optjt_7}
		Optsc = New System.Windows.Forms.RadioButton(){Me._Optsc_0, Me._Optsc_1, Me._Optsc_2, Me._Optsc_3, Me._Optsc_4, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Me._Optsc_11, Nothing, Me._Optsc_13}
		Optsl = New System.Windows.Forms.RadioButton(){Me._Optsl_0, Me._Optsl_1, Me._Optsl_2, Nothing, Nothing, Nothing, Me._Optsl_6, Me._Optsl_7, Nothing, Nothing, Nothing, Nothing, Me._Optsl_12, Me._Optsl_13}
		Optsr = New System.Windows.Forms.RadioButton(){Me._Optsr_0, Me._Optsr_1, Me._Optsr_2, Me._Optsr_3, Nothing, Nothing, Me._Optsr_6, Nothing, Nothing, Nothing, Nothing, Nothing, Me._Optsr_12, Me._Optsr_13}
		Optss = New System.Windows.Forms.RadioButton(){Me._Optss_0, Me._Optss_1, Me._Optss_2, Me._Optss_3, Me._Optss_4, Me._Optss_5}
		Optst = New System.Windows.Forms.RadioButton(){Me._Optst_0, Me._Optst_1, Me._Optst_2, Nothing, Nothing, Nothing, Me._Optst_6, Me._Optst_7, Nothing, Nothing, Nothing, Nothing, Me._Optst_12, Me._Optst_13}
		TextLetter = New REMOVEcrlfTextBox(){Me._TextLetter_0, Me._TextLetter_1, Me._TextLetter_2, Me._TextLetter_3, Me._TextLetter_4, Me._TextLetter_5}
		chkJ = New System.Windows.Forms.CheckBox(){Me._chkJ_0, Me._chkJ_1, Me._chkJ_2, Me._chkJ_3, Me._chkJ_4}
		chkS = New System.Windows.Forms.CheckBox(){Me._chkS_0, Me._chkS_1, Me._chkS_2, Me._chkS_3, Me._chkS_4, Me._chkS_5}
		comSenPrn3 = New System.Windows.Forms.Button(){Me._comSenPrn3_0, Me._comSenPrn3_1}
		txtJ = New System.Windows.Forms.Label(){Me._txtJ_0, Me._txtJ_1, Me._txtJ_2, Me._txtJ_3, Me._txtJ_4}
		txtS = New System.Windows.Forms.Label(){Me._txtS_0, Me._txtS_1, Me._txtS_2, Me._txtS_3, Me._txtS_4, Me._txtS_5}
		ReDim Preserve PwkSENTAKU(gintSJyugyo + 1)
		' From here on, any failing statement in Load is skipped, such as a stored index that
		' points to a Nothing slot.
		On Error Resume Next
		SFin = True
		' Twips are converted to pixels at 15 twips per pixel and then scaled by the font ratio;
		' at a ratio of 1 the width is 10300 / 15, about 687 pixels.
		Me.Width = 10300 / 15 / GSngSysFntHRatio
		Me.Height = 6650 / 15 / GSngSysFntHRatio
		Dim i As Integer
		Dim j As Integer
		LessonCHG(comboL, -1)
		comboL.Visible = True
		comboL.Enabled = False
		comboL.SelectedIndex = 1
		senLetters = 3
		If giJIDJS = 0 Then
			Me.Text = "授業ＩＤ（基本授業）の一括設定"
			FrameJ.Visible = True
			FrameS.Visible = False
			FrameJ.Top = 220 / GSngSysFntHRatio
			FrameJ.Left = 15
		Else
			Me.Text = "授業ＩＤ（選択授業）の一括設定"
			Me.Width = 10300 / 15 / GSngSysFntHRatio
			FrameS.Visible = True
			FrameJ.Visible = False
			FrameS.Top = 220 / GSngSysFntHRatio
			FrameS.Left = 15
			' When giJIDSS is 0, choices 2 and 8 of Option1 are disabled in the FrameS layout.
			If giJIDSS = 0 Then
				Option1(2).Enabled = False
				Option1(8).Enabled = False
			End If
		End If
		' Each missing registry value defaults to 0, which means unchecked or the first option.
		Me.chkJ(0).CheckState = CShort(GetSetting("belneDexT", "JID", "chkJ0", 0))
		Me.chkJ(1).CheckState = CShort(GetSetting("belneDexT", "JID", "chkJ1", 0))
		Me.chkJ(2).CheckState = CShort(GetSetting("belneDexT", "JID", "chkJ2", 0))
		Me.chkJ(3).CheckState = CShort(GetSetting("belneDexT", "JID", "chkJ3", 0))
		Me.chkJ(4).CheckState = CShort(GetSetting("belneDexT", "JID", "chkJ4", 0))
		Me.chkS(0).CheckState = CShort(GetSetting("belneDexT", "JID", "chkS0", 0))
		Me.chkS(1).CheckState = CShort(GetSetting("belneDexT", "JID", "chkS1", 0))
		Me.chkS(2).CheckState = CShort(GetSetting("belneDexT", "JID", "chkS2", 0))
		Me.chkS(3).CheckState = CShort(GetSetting("belneDexT", "JID", "chkS3", 0))
		Me.chkS(4).CheckState = CShort(GetSetting("belneDexT", "JID", "chkS4", 0))
		Me.chkS(5).CheckState = CShort(GetSetting("belneDexT", "JID", "chkS5", 0))
		Option1(CInt(GetSetting("belneDexT", "JID", "Opt1", 0))).Checked = True
		Optjc(CInt(GetSetting("belneDexT", "JID", "OptJC", 0))).Checked = True
		Optjl(CInt(GetSetting("belneDexT", "JID", "OptJL", 0))).Checked = True
		Optjr(CInt(GetSetting("belneDexT", "JID", "OptJR", 0))).Checked = True
		Optjt(CInt(GetSetting("belneDexT", "JID", "OptJT", 0))).Checked = True
		Optsc(CInt(GetSetting("belneDexT", "JID", "OptSC", 0))).Checked = True
		Optsl(CInt(GetSetting("belneDexT", "JID", "OptSL", 0))).Checked = True
		Optsr(CInt(GetSetting("belneDexT", "JID", "OptSR", 0))).Checked = True
		Optst(CInt(GetSetting("belneDexT", "JID", "OptST", 0))).Checked = True
		Optss(CInt(GetSetting("belneDexT", "JID", "OptSS", 0))).Checked = True
		' Called directly because setting Checked on a button that is already checked raises no
		' event, and the frame layout still has to be applied.
		Option1_CheckedChanged(Option1(CInt(GetSetting("belneDexT", "JID", "Opt1", 0))), New System.EventArgs())
		For i = 0 To 5
			' Each TextLetter box defaults to 3, and j records which Optss button is checked so
			' that box can be given ForceLeave.
			TextLetter(i).Text = GetSetting("belneDexT", "JID", "txtSS" & i.ToString, 3)
			If Optss(i).Checked Then j = i
		Next 
		TextLetter(j).ForceLeave()
		' MESfrmJID makes the guide message appear only while it is still 0; it is set to 1 after
		' showing.
		If MESfrmJID = 0 Then
			gstrGuideMES(1) = "授業ＩＤ欄の内容を編集します。" & vbCr & vbCr & "上段の設定対象などを指定して、下段の設定項目と設定順を指定したあと、「設定」ボタンで設定します。" & vbCr & vbCr & "下段の設定項目と設定順が実際に授業ＩＤ欄に入る内容です"
			gintGuideFLG = 1
			frmAutoReport.Instance.Visible = True
			gintGuideNum = 0
			MESfrmJID = 1
		End If
	End Sub

	Private Sub frmJID_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim i As Integer
		i = 0
		' Closing with closetype 2 skips applying the settings and repainting.
		If closetype = 2 Then Exit Sub
		If giJIDJS = 0 Then
			sJIDJset()
		Else
			sJIDSset()
		End If
		sfrmPaintALL()
	End Sub

	Private Sub grdAtoB_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdAtoB.CellMouseDoubleClick
		Dim i As Integer
		Dim ii As Integer
		ii = eventArgs.RowIndex
		' Row 0 and rows past the last entry are ignored.
		If ii < 1 Then Exit Sub
		If ii > gintAtoBMAX Then Exit Sub
		' Rows below the clicked one move up by one, the last row is cleared, and the count drops:
		' with 3 entries, double-clicking row 2 moves row 3 to row 2 and leaves 2 entries.
		If ii < gintAtoBMAX Then
			'中途削除の場合
			For i = ii To gintAtoBMAX - 1
				gstrAtoB(i, 1) = gstrAtoB(i + 1, 1)
				gstrAtoB(i, 2) = gstrAtoB(i + 1, 2)
			Next 
		End If
		gstrAtoB(gintAtoBMAX, 1) = ""
		gstrAtoB(gintAtoBMAX, 2) = ""
		' In Visual Basic True converts to -1, so this subtracts 1 only when the count is above 0.
		gintAtoBMAX = gintAtoBMAX + (gintAtoBMAX > 0)
		sJIDSave()
		subgrdAtoB_Paint()
	End Sub

	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_5.CheckedChanged, _Option1_4.CheckedChanged, _Option1_3.CheckedChanged, _Option1_9.CheckedChanged, _Option1_1.CheckedChanged, _Option1_0.CheckedChanged, _Option1_2.CheckedChanged, _Option1_8.CheckedChanged
		' CheckedChanged fires both for the button being cleared and for the one being set; only
		' the newly checked button is acted on.
		If eventSender.Checked Then
			Dim index As Integer = CInt(eventSender.Tag)
			If Me.Visible Then SaveSetting("belneDexT", "JID", "Opt1", index)
			Frame5.Visible = False
			If giJIDJS = 0 Then
				FrameJ.Visible = True
			Else
				FrameS.Visible = True
			End If
			' Choice 3 enables the lesson combo box, and choice 4 enables TextT.
			If index = 3 Then
				comboL.Enabled = True
			Else
				comboL.Enabled = False
			End If
			If index = 4 Then
				TextT.Enabled = True
			Else
				TextT.Enabled = False
			End If
			Dim myopt As Object
			Select Case index
				' Choices 0 to 4 re-enable both frames and all the check boxes that choices 8 and
				' 9 disable; disabled chkS boxes are also ignored by chkS_CheckStateChanged.
				Case 0, 1, 2, 3, 4
					FrameJ.Enabled = True
					FrameS.Enabled = True
					For Each myopt In chkJ
						myopt.Enabled = True
					Next myopt
					For Each myopt In chkS
						myopt.Enabled = True
					Next myopt
				' Choice 5 hides both settings frames and shows Frame5, with the table reloaded
				' from storage and redrawn.
				Case 5
					FrameJ.Visible = False
					FrameS.Visible = False
					sJIDLoad()
					subgrdAtoB_Paint()
					Frame5.Top = 220 / GSngSysFntHRatio
					Frame5.Left = 15
					Frame5.Width = Frame4.Width
					Frame5.Visible = True
				Case 8, 9
					FrameJ.Enabled = False
					FrameS.Enabled = False
					For Each myopt In chkJ
						myopt.Enabled = False
					Next myopt
					For Each myopt In chkS
						myopt.Enabled = False
					Next myopt
			End Select
			PreViewmake()
		End If
	End Sub

	Private Sub Optjc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optjc_2.CheckedChanged, _Optjc_1.CheckedChanged, _Optjc_0.CheckedChanged, _Optjc_3.CheckedChanged, _Optjc_4.CheckedChanged
		' Like the other group handlers, this does nothing until Load sets SFin, and it stores the
		' Tag index only while the form is visible.
		If SFin = False Then Exit Sub
		If eventSender.Checked Then
			Dim index As Integer = CInt(eventSender.Tag)
			If Me.Visible Then SaveSetting("belneDexT", "JID", "OptJC", index)
			PreViewmake()
		End If
	End Sub

	Private Sub Optjl_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optjl_2.CheckedChanged, _Optjl_1.CheckedChanged, _Optjl_0.CheckedChanged, _Optjl_6.CheckedChanged, _Optjl_7.CheckedChanged
		If SFin = False Then Exit Sub
		If eventSender.Checked Then
			Dim index As Integer = CInt(eventSender.Tag)
			If Me.Visible Then SaveSetting("belneDexT", "JID", "OptJL", index)
			PreViewmake()
		End If
	End Sub

	Private Sub Optjr_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optjr_2.CheckedChanged, _Optjr_1.CheckedChanged, _Optjr_0.CheckedChanged, _Optjr_6.CheckedChanged, _Optjr_3.CheckedChanged
		If SFin = False Then Exit Sub
		If eventSender.Checked Then
			Dim index As Integer = CInt(eventSender.Tag)
			If Me.Visible Then SaveSetting("belneDexT", "JID", "OptJR", index)
			PreViewmake()
		End If
	End Sub

	Private Sub Optjt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optjt_2.CheckedChanged, _Optjt_1.CheckedChanged, _Optjt_0.CheckedChanged, _Optjt_6.CheckedChanged, _Optjt_7.CheckedChanged
		If SFin = False Then Exit Sub
		If eventSender.Checked Then
			Dim index As Integer = CInt(eventSender.Tag)
			If Me.Visible Then SaveSetting("belneDexT", "JID", "OptJT", index)
			PreViewmake()
		End If
	End Sub

End Class

' Drives the form's view-option radio groups and keeps each choice in the registry through
' SaveSetting and GetSetting under "belneDexT". Option2 picks one of several display profiles and
' loads that profile's grid size, window size, checkbox states, layout mode and font setting.
' Option1 picks a layout mode and relabels _Check1_0 and _Check1_3. Option4 sets
' Define.gintFontRatiov2. Settings are stored per profile in the section "v2SIZE" & sAA, so sAA
' must already hold the chosen profile index before anything is saved. The CheckedChanged handlers
' do nothing until SFin is true, then redraw through frmTenav2_Resize.
Partial Public Class frmTenav2
	Inherits System.Windows.Forms.Form

	'UPGRADE_NOTE: Option1 は Option1 (配列)に更新されました。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: Option2 は Option2 (配列)に更新されました。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	'UPGRADE_NOTE: Option4 は Option4 (配列)に更新されました。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。

	Private Sub Hbar_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Hbar.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

		' Escape (27) sets Define.gintCHUDAN only while Define.gintDAME is 1; the same check is
		' repeated in the Option1 and Option2 KeyPress handlers.
		If KeyAscii = 27 And Define.gintDAME = 1 Then
			Define.gintCHUDAN = 1
		End If

		' KeyAscii is never changed, so the key goes through as typed; only a null character is
		' marked handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Hbar_Scroll_Renamed(ByVal newScrollValue As Integer)

	End Sub

	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_2.CheckedChanged, _Option1_0.CheckedChanged, _Option1_1.CheckedChanged
		'UPGRADE_WARNING: Option1 を差し替える Option1 にイベントを移動すると、Load イベント中に発生するエラーを解決できます。' をクリックしてください。
		If Not SFin Then Exit Sub

		' CheckedChanged also fires on the button being unchecked, so only the newly checked
		' button acts.
		If eventSender.Checked Then

			Dim Index As Integer = eventSender.Tag

			' Xstart, Ystart and Vbar are reset to their starting values so a mode switch starts
			' from the first position.
			Xstart = 1
			Ystart = 1

			If _Option1_0.Checked Then
				Vbar.Value = Vbar.Minimum
				_Check1_0.Text = "クラス名"
				_Check1_3.Text = "教室名"
			End If

			If _Option1_1.Checked Then
				Vbar.Value = Vbar.Minimum
				_Check1_0.Text = "先生名"
				_Check1_3.Text = "教室名"
			End If

			If _Option1_2.Checked Then
				Vbar.Value = Vbar.Minimum
				_Check1_0.Text = "先生名"
				_Check1_3.Text = "クラス名"
			End If

			' Saved under the current profile section, so each profile keeps its own mode and
			' checkbox states; with sAA "2" the section is "v2SIZE2".
			SaveSetting("belneDexT", "v2SIZE" & sAA, "AOption", CStr(Index))
			SaveSetting("belneDexT", "v2SIZE" & sAA, "Chk10", CStr(_Check1_0.CheckState))
			SaveSetting("belneDexT", "v2SIZE" & sAA, "Chk11", CStr(_Check1_1.CheckState))
			SaveSetting("belneDexT", "v2SIZE" & sAA, "Chk12", CStr(_Check1_2.CheckState))
			SaveSetting("belneDexT", "v2SIZE" & sAA, "Chk13", CStr(_Check1_3.CheckState))

			'UPGRADE_WARNING: Enabled プロパティの動作が変更されました。 詳細については、 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
			If Me.Enabled Then Call frmTenav2_Resize(Me, New System.EventArgs())
		End If

	End Sub

	Private Sub Option1_DragDrop(ByRef Index As Integer, ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

		' Both values are cleared whatever arguments are passed.
		TENAOSI.TeDDS.sCC = 0
		TENAOSI.TeDDS.sTT = 0

	End Sub

	Private Sub Option1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Option1_2.KeyPress, _Option1_0.KeyPress, _Option1_1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag

		If KeyAscii = 27 And Define.gintDAME = 1 Then
			Define.gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option2_4.CheckedChanged, _Option2_3.CheckedChanged, _Option2_2.CheckedChanged, _Option2_1.CheckedChanged
		'UPGRADE_WARNING: Option2 を差し替える Option2 にイベントを移動すると、Load イベント中に発生するエラーを解決できます。' をクリックしてください。

		If Not SFin Then Exit Sub

		If eventSender.Checked Then

			Dim Index As Integer = eventSender.Tag
			'UPGRADE_NOTE: オブジェクト Option1.CheckedChanged の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
			On Error Resume Next '前がＣｈｅｃｋだったものだがＣｈｅｃｋにすると何もしないのでこれで通す

			' With On Error Resume Next active, a failing statement below is skipped rather than
			' raised; if the current profile's button is disabled, nothing changes.
			If Not Option2(iSizeSEL).Enabled Then Exit Sub

			Hbar.Value = Hbar.Minimum
			Vbar.Value = Vbar.Minimum

			' sAA must change before any of the reads below, or they would load the previous
			' profile's values.
			sAA = CStr(Index)

			' The naming prompt appears only for an unnamed profile while the form is visible, so
			' loading settings at startup shows no dialog.
			If gstrItiranSetteiv2(Index) = "" And Me.Visible Then
				Dim RtStr As String
				RtStr = FenteRio.InhInputBox("四文字以下で「ｸﾗｽ用」や「教師用」など分かり易い表示設定名を入力してください", "表示設定名変更", gstrItiranSetteiv2(Index), -1, -1)
				If Trim(RtStr) <> "" Then
					Option2(Index).Text = Trim(RtStr)
					' CShort(True) is -1, so the size is 8 for names up to 3 characters, 7 for 4,
					' and 6 for 5 or more; the last term is multiplied by 0 and adds nothing.
					Option2(Index).Font = FenteRio.NFontSize(Option2(Index).Font, 8 + CShort(Len(Trim(RtStr)) > 3) + CShort(Len(Trim(RtStr)) > 4) + CShort(Len(Trim(RtStr)) > 5) * 0)
					gstrItiranSetteiv2(Index) = Option2(Index).Text
				End If
				SaveSetting("belneDexT", "v2SIZE" & sAA, "SetteiName", gstrItiranSetteiv2(Index))
			End If

			If Option2(Index).Enabled Then
				' Zero or negative stored sizes fall back to 8 rows, 12 columns and a ratio of 8.
				YMAX = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "YMAX", CStr(YMAX)))
				If YMAX <= 0 Then YMAX = 8
				XMAX = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "XMAX", CStr(XMAX)))
				If XMAX <= 0 Then XMAX = 12
				Hiritu = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Hiritu", CStr(Hiritu)))
				If Hiritu <= 0 Then Hiritu = 8
				' The default Ydiff takes 15 times the form height, subtracts 2320, spreads the
				' rest over YMAX+2 rows and divides by 15 again; with Height 600 and YMAX 8 this
				' gives (9000-2320)/10/15 ≈ 44.5, so 45, and Xdiff defaults to 45*8/5 = 72.
				Ydiff = CInt(GetSetting("belneDexT", "v2SIZE" & sAA, "Ydiff", CStr((15 * Me.Height - 2320) / (YMAX + 2) / 15)))
				Xdiff = CInt(GetSetting("belneDexT", "v2SIZE" & sAA, "Xdiff", CStr(Ydiff * Hiritu / 5)))
				iYOKOFLG = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG)))
				iNokoriDisp = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "iNokoriDisp", "10"))

				' The font setting lives in the "SIZE" section, not "v2SIZE". Only 7, 10 and 12
				' have Option4 buttons, so any other stored value stays in gintFontRatiov2 without
				' checking a button.
				Define.gintFontRatiov2 = CShort(GetSetting("belneDexT", "SIZE" & sAA, "FontRatiov2", CStr(Define.gintFontRatiov2)))
				If Define.gintFontRatiov2 = 7 Or Define.gintFontRatiov2 = 10 Or Define.gintFontRatiov2 = 12 Then '下限は７ポイント
					Option4(Define.gintFontRatiov2).Checked = True
				End If
			End If

			'UPGRADE_WARNING: フォーム プロパティ Me.WindowState の既定値が、プロパティが設定されなくても変更されています。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="167DA1DD-2E83-48F5-8A5D-097B54102FB7"' をクリックしてください。
			If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				' Sizes are stored at 15 times the pixel value and divided back here; Abs ignores
				' a stored sign. They are applied only in Normal window state.
				Me.Height = 0.06666666666666667 * System.Math.Abs(CDbl(GetSetting("belneDexT", "v2SIZE" & sAA, "TenaHei", CStr(15 * Me.Height))))
				Me.Width = 0.06666666666666667 * System.Math.Abs(CDbl(GetSetting("belneDexT", "v2SIZE" & sAA, "Tenawid", CStr(15 * Me.Width))))
			End If

			'UPGRADE_WARNING: SaveSetting に既定のプロパティ以外が導入されました。"既定のプロパティ"を解決する"にクリックしてください。'をクリックしてください。
			_Check1_0.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk10", CStr(System.Windows.Forms.CheckState.Checked)))
			'UPGRADE_WARNING: SaveSetting に既定のプロパティ以外が導入されました。"既定のプロパティ"を解決する"にクリックしてください。'をクリックしてください。
			_Check1_1.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk11", CStr(System.Windows.Forms.CheckState.Checked)))
			'UPGRADE_WARNING: SaveSetting に既定のプロパティ以外が導入されました。"既定のプロパティ"を解決する"にクリックしてください。'をクリックしてください。
			_Check1_2.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk12", CStr(System.Windows.Forms.CheckState.Unchecked)))
			'UPGRADE_WARNING: SaveSetting に既定のプロパティ以外が導入されました。"既定のプロパティ"を解決する"にクリックしてください。'をクリックしてください。
			_Check1_3.CheckState = CShort(GetSetting("belneDexT", "v2SIZE" & sAA, "Chk13", CStr(System.Windows.Forms.CheckState.Unchecked)))

			' Checking the stored mode (default 1) runs Option1_CheckedChanged, which saves the
			' checkbox states just loaded back under the same profile.
			Option1(CInt(GetSetting("belneDexT", "v2SIZE" & sAA, "AOption", "1"))).Checked = True

			' Only an enabled profile becomes the selection. iSizeSEL is saved in the plain
			' "v2SIZE" section, which all profiles share.
			If Option2(Index).Enabled Then
				iSizeSEL = Index
				SaveSetting("belneDexT", "v2SIZE", "iSizeSEL", CStr(iSizeSEL))
				Call frmTenav2_Resize(Me, New System.EventArgs())
			End If
		End If
	End Sub

	''' <summary>
	''' Same rename as in Option2_CheckedChanged, but it runs whether or not the profile already has
	''' a name. A blank reply keeps the old name, which is saved again.
	''' </summary>
	Private Sub Option2_DblClick(ByRef Index As Integer)
		sAA = CStr(Index)
		Dim RtStr As String
		RtStr = FenteRio.InhInputBox("四文字以下で「ｸﾗｽ用」や「教師用」など分かり易い表示設定名を入力してください", "表示設定名変更", gstrItiranSetteiv2(Index), -1, -1)
		If Trim(RtStr) <> "" Then
			Option2(Index).Text = Trim(RtStr)
			Option2(Index).Font = FenteRio.NFontSize(Option2(Index).Font, 8 + CShort(Len(Trim(RtStr)) > 3) + CShort(Len(Trim(RtStr)) > 4) + CShort(Len(Trim(RtStr)) > 5) * 0)
			gstrItiranSetteiv2(Index) = Option2(Index).Text
		End If
		SaveSetting("belneDexT", "v2SIZE" & sAA, "SetteiName", gstrItiranSetteiv2(Index))
	End Sub

	Private Sub Option2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Option2_4.KeyPress, _Option2_3.KeyPress, _Option2_2.KeyPress, _Option2_1.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag

		If KeyAscii = 27 And Define.gintDAME = 1 Then
			Define.gintCHUDAN = 1
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_12.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
		'UPGRADE_WARNING: Option4 を差し替える Option4 にイベントを移動すると、Load イベント中に発生するエラーを解決できます。' をクリックしてください。
		If Not SFin Then Exit Sub

		If eventSender.Checked Then
			Dim Index As Integer = eventSender.Tag

			' Tag carries the point value itself (7, 10 or 12), which is stored in the "SIZE"
			' section that Option2_CheckedChanged reads back.
			Define.gintFontRatiov2 = Index
			SaveSetting("belneDexT", "SIZE" & sAA, "FontRatiov2", CStr(Define.gintFontRatiov2))
			Call frmTenav2_Resize(Me, New System.EventArgs())

		End If
	End Sub

End Class

' Drives a text-export settings form: Load reads the saved settings for the current slot, builds
' the print-order work tables for teachers, rooms, lessons and classes, and calls
' fmdcPrnSettei1_Paint to copy the shared settings into the controls. The radio-button handlers
' write choices back to shared variables and the "belneDexT" registry area, then repaint. sFin
' stays False until Load finishes, and the handlers do nothing while it is False. Every close runs
' subSetPrinterReg through FormClosing, and the export button calls FormClosing directly so it can
' open the output form for the chosen format.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class PrnSet1
	Inherits System.Windows.Forms.Form

	Private Sub comPrnSetOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comPrnSetOK_4.Click, _comPrnSetOK_2.Click, _comPrnSetOK_0.Click
		' The button's Tag holds its index, and this handler serves buttons 0, 2 and 4. Case 1
		' stays the value Load presets, so any close that no button triggered is handled as a
		' cancel.
		Dim Index As Integer = CInt(eventSender.Tag)


		intcomPrinSetOK = Index


		Select Case intcomPrinSetOK
			Case 0
				subSetPrinterReg()
				Me.Close()
			Case 1
				Me.Close()
			Case 2
				' Calls the closing handler directly with CloseReason.None, and that is the only
				' pairing that makes it open an output form. The settings form itself stays open.
				fmdcPrnSettei1_FormClosing(Me, New System.Windows.Forms.FormClosingEventArgs(System.Windows.Forms.CloseReason.None, False))
			Case 3
			Case 4
				' Close runs FormClosing, which also calls subSetPrinterReg. With index 4 that
				' handler takes its Else branch, and PrnSet3 is then shown on top.
				Me.Close()
				subSetPrinterReg()
				PrnSet3.Instance.Show()
				PrnSet3.Instance.BringToFront()

		End Select
	End Sub

	Private Sub fmdcPrnSettei1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim idx As Integer
		Dim i As Integer

		' The control arrays keep Nothing at unused positions so that each array index equals the
		' control's Tag, for example Option3(32) is _Option3_32.
		OptSen = New System.Windows.Forms.RadioButton() {_OptSen_0, _OptSen_1}
		Option1 = New System.Windows.Forms.RadioButton() {_Option1_0, _Option1_1, _Option1_2}
		Option2 = New System.Windows.Forms.RadioButton() {_Option2_0, _Option2_1, _Option2_2, _Option2_3, _Option2_4, _Option2_5}
		Option3 = New System.Windows.Forms.RadioButton() {Nothing, _Option3_1, _Option3_2, _Option3_3, _Option3_4, _Option3_5, _Option3_6, _Option3_7, _Option3_8, Nothing, _Option3_10, _Option3_11, _Option3_12, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option3_32, _Option3_33, _Option3_34, _Option3_35, _Option3_36, _Option3_37}
		OptionMoji = New System.Windows.Forms.RadioButton() {_OptionMoji_0, _OptionMoji_1, _OptionMoji_2}
		OptsenM = New System.Windows.Forms.RadioButton() {_OptsenM_0, _OptsenM_1}
		chkCls = New System.Windows.Forms.CheckBox() {_chkCls_0, _chkCls_1, _chkCls_2, _chkCls_3}
		chkLsn = New System.Windows.Forms.CheckBox() {_chkLsn_0, _chkLsn_1, _chkLsn_2, _chkLsn_3}
		chkRom = New System.Windows.Forms.CheckBox() {_chkRom_0, _chkRom_1, _chkRom_2, _chkRom_3}
		chkTea = New System.Windows.Forms.CheckBox() {_chkTea_0, _chkTea_1, _chkTea_2, _chkTea_3}
		comPrnSetOK = New System.Windows.Forms.Button() {_comPrnSetOK_0, Nothing, _comPrnSetOK_2, Nothing, _comPrnSetOK_4}
		optLetter = New System.Windows.Forms.RadioButton() {Nothing, _optLetter_1, _optLetter_2, _optLetter_3, _optLetter_4, _optLetter_5, _optLetter_6}
		txtCls = New System.Windows.Forms.Label() {_txtCls_0, _txtCls_1, _txtCls_2, _txtCls_3}
		txtLsn = New System.Windows.Forms.Label() {_txtLsn_0, _txtLsn_1, _txtLsn_2, _txtLsn_3}
		txtRom = New System.Windows.Forms.Label() {_txtRom_0, _txtRom_1, _txtRom_2, _txtRom_3}
		txtTea = New System.Windows.Forms.Label() {_txtTea_0, _txtTea_1, _txtTea_2, _txtTea_3}
		Me.Top = 0
		Me.Left = 0
		' The design size is divided by the system font ratio, so a ratio of 1.25 gives 663/1.25 →
		' 530 pixels wide.
		Me.Width = CInt(663 / Define.GSngSysFntHRatio)
		Me.Height = CInt(562 / Define.GSngSysFntHRatio)


		intcomPrinSetOK = 1 'キャンセルクリック時


		'登録情報の読み込み
		subGetReg(0)


		gintPrnBANGO = gintCSVBANGO

		' A stored format number of 0 or below falls back to format 1.
		If gintPrnBANGO <= 0 Then gintPrnBANGO = 1

		' Putting "0" in front of the slot string turns an empty string into 0, and "3" becomes
		' "03" → 3. This runs while sFin is still False, so Option2_CheckedChanged returns without
		' acting.
		Option2(CShort("0" & MainAndSub.gstrCSVReg)).Checked = True
		Select Case gintPrnBANGO
			' These are exactly the indices at which Option3 holds a control. Any other number,
			' including 9, would hit a Nothing entry, so the format resets to 5.
			Case 1, 2, 3, 4, 5, 10, 6, 7, 8, 11, 12, 32, 33, 34, 35, 36, 37
				Option3(gintPrnBANGO).Checked = True
			Case Else
				gintPrnBANGO = 5
				Option3(gintPrnBANGO).Checked = True
		End Select


		'ガイドメッセージ表示
		If Define.MESfmdcPrinSettei1 = 0 Then
			Define.gstrGuideMES(1) = "形式を選択し設定を行いってからファイル名を入力してテキストファイルを書き出します。" & vbCr & vbCr & "はじめに右の出力する形式をクリックして選択します"
			Define.gstrGuideMES(2) = "必要な項目やオプションを指定します。" & vbCr & vbCr & "「テキスト出力」ボタンをクリックして、出力対象の選択と出力順の設定のあと出力を行って下さい" & vbCr & vbCr & "学事システム用出力では右下の学事システム溶出力を選択してから[学事システム用の出力設定]ボタンで設定のあと出力を行って下さい"

			' MESfmdcPrinSettei1 is set to 1 afterwards, so the guide texts are installed only on
			' the first load.
			Define.gintGuideFLG = 2
			Define.gintGuideNum = 0
			Define.MESfmdcPrinSettei1 = 1
		End If


		'授業いの印刷選択配列のセット
		Call TprnTBLSet(gintPrnOptClass, WKintPrnOptClass, gintClass, 1)
		' The last argument selects the table kind: 1 class, 2 room, 3 lesson, 4 teacher.
		Call TprnTBLSet(gintPrnOptRoom, WKintPrnOptRoom, gintRoom, 2)
		Call TprnTBLSet(gintPrnOptLesson, WKintPrnOptLesson, gintLesson, 3)
		Call TprnTBLSet(gintPrnOptTeach, WKintPrnOptTeach, gintTeach, 4)

		'先生
		ReDim WKintPrnOptTeach(gintTeach + 1)
		' ReDim without Preserve leaves every entry zeroed, so slot 0, used as the entry count,
		' starts at 0. For each print position idx, the first teacher whose intPRTJun equals idx
		' is recorded there. With three teachers whose intPRTJun values are 2,1,0, position 1 gets
		' teacher 2, position 2 gets teacher 1, position 3 stays empty, and the count is 2.
		For idx = 1 To gintTeach

			For i = 1 To gintTeach
				If Teach(i).intPRTJun = idx Then
					WKintPrnOptTeach(idx).iJUN = idx
					WKintPrnOptTeach(idx).iNum = i
					WKintPrnOptTeach(idx).FLG = 1
					'印刷選択にデータが一つ以上あることにする
					WKintPrnOptTeach(0).iNum += 1
					Exit For
				End If
			Next

		Next
		' When no teacher had a print position, the natural order 1..gintTeach is used and the
		' count becomes the full size.
		If WKintPrnOptTeach(0).iNum <= 0 Then
			For idx = 1 To gintTeach
				WKintPrnOptTeach(idx).iJUN = idx
				WKintPrnOptTeach(idx).iNum = idx
				WKintPrnOptTeach(idx).FLG = 1
			Next
			'印刷選択にデータが一つ以上あることにする
			WKintPrnOptTeach(0).iNum = gintTeach 'データサイズ、とした
		End If

		'教室
		ReDim WKintPrnOptRoom(gintRoom + 1)
		' Builds the room table the same way as the teacher table, from Room(i).intPRTJun.
		For idx = 1 To gintRoom

			For i = 1 To gintRoom
				If Room(i).intPRTJun = idx Then
					WKintPrnOptRoom(idx).iJUN = idx
					WKintPrnOptRoom(idx).iNum = i
					WKintPrnOptRoom(idx).FLG = 1
					'印刷選択にデータが一つ以上あることにする
					WKintPrnOptRoom(0).iNum += 1
					Exit For
				End If
			Next

		Next
		If WKintPrnOptRoom(0).iNum <= 0 Then
			For idx = 1 To gintRoom
				WKintPrnOptRoom(idx).iJUN = idx
				WKintPrnOptRoom(idx).iNum = idx
				WKintPrnOptRoom(idx).FLG = 1
			Next
			'印刷選択にデータが一つ以上あることにする
			WKintPrnOptRoom(0).iNum = gintRoom 'データサイズ、とした
		End If

		'レッスン
		ReDim WKintPrnOptLesson(gintLesson + 1)
		' Builds the lesson table the same way, from Lesson(i).intPRTJun.
		For idx = 1 To gintLesson

			For i = 1 To gintLesson
				If Lesson(i).intPRTJun = idx Then
					WKintPrnOptLesson(idx).iJUN = idx
					WKintPrnOptLesson(idx).iNum = i
					WKintPrnOptLesson(idx).FLG = 1
					'印刷選択にデータが一つ以上あることにする
					WKintPrnOptLesson(0).iNum += 1
					Exit For
				End If
			Next

		Next
		If WKintPrnOptLesson(0).iNum <= 0 Then
			For idx = 1 To gintLesson
				WKintPrnOptLesson(idx).iJUN = idx
				WKintPrnOptLesson(idx).iNum = idx
				WKintPrnOptLesson(idx).FLG = 1
			Next
			'印刷選択にデータが一つ以上あることにする
			WKintPrnOptLesson(0).iNum = gintLesson 'データサイズ、とした
		End If

		'クラス
		ReDim WKintPrnOptClass(gintClass + 1)
		' Builds the class table the same way, from Class_Renamed(i).intPRTJun.
		For idx = 1 To gintClass

			For i = 1 To gintClass
				If Class_Renamed(i).intPRTJun = idx Then
					WKintPrnOptClass(idx).iJUN = idx
					WKintPrnOptClass(idx).iNum = i
					WKintPrnOptClass(idx).FLG = 1
					'印刷選択にデータが一つ以上あることにする
					WKintPrnOptClass(0).iNum += 1
					Exit For
				End If
			Next

		Next
		If WKintPrnOptClass(0).iNum <= 0 Then
			For idx = 1 To gintClass
				WKintPrnOptClass(idx).iJUN = idx
				WKintPrnOptClass(idx).iNum = idx
				WKintPrnOptClass(idx).FLG = 1
			Next
			'印刷選択にデータが一つ以上あることにする
			WKintPrnOptClass(0).iNum = gintClass 'データサイズ、とした
		End If

		'選択
		ReDim Preserve gintPrnOptSentaku(gintSJyugyo + 1)
		' Slot 0 of the selection array counts the entries that equal 1. Preserve keeps earlier
		' selections when the size changes.
		For idx = 1 To gintSJyugyo
			If gintPrnOptSentaku(idx) = 1 Then
				gintPrnOptSentaku(0) = gintPrnOptSentaku(0) + 1
			End If
		Next
		' When nothing is selected, every entry is selected and the count is set to gintSJyugyo.
		If gintPrnOptSentaku(0) = 0 Then
			For idx = 1 To gintSJyugyo
				gintPrnOptSentaku(idx) = 1
			Next
			gintPrnOptSentaku(0) = gintSJyugyo
		End If


		'レッスンコマの印刷選択配列のセット
		For idx = 1 To gintClass
			' A class order is kept only when it falls in 1..gintClass. Any other value clears
			' both the order and the flag.
			If gintPrnOptClass(idx).iJUN > 0 And gintPrnOptClass(idx).iJUN <= gintClass Then
				gintPrnOptClass(idx).FLG = 1
			Else
				gintPrnOptClass(idx).iJUN = 0
				gintPrnOptClass(idx).FLG = 0
			End If
		Next


		'画面の初期化


		fmdcPrnSettei1_Paint(Me)


		Me.Visible = True


		' From here on the CheckedChanged handlers act on changes, because they all test sFin
		' first.
		sFin = True

		TextBox1.Text = FunTempWrite()
	End Sub

	Private Sub fmdcPrnSettei1_Paint(ByVal eventSender As System.Object)
		Dim I As Integer
		Dim wkstr As String

		'クラスコマの出力設定変更

		For I = 0 To 5
			' Each of the six slots can hold a saved name under "CSVOUT"+I. A name equal to the
			' default "出力設定"+(I+1), for example "出力設定1" for I=0, leaves the designer caption
			' unchanged.
			wkstr = GetSetting("belneDexT", "CSVOUT" & CStr(I), "SetteiName", "")
			If (wkstr <> "") And (Trim(wkstr) <> "出力設定" & CStr(I + 1)) Then
				Option2(I).Text = Trim(wkstr)
			End If
		Next I

		' Values outside 0..2 fall back to the first option.
		If (gintCSVRYAKU >= 0) And (gintCSVRYAKU <= 2) Then
			Option1(gintCSVRYAKU).Checked = True
		Else
			Option1(0).Checked = True
		End If

		'タイトル大きさ＆既定値
		intCLetters = gintCLetters

		'専科指導フラグ
		OptSen(gintCSVSenflg).Checked = True

		ChkScls.CheckState = gintCSVSenClsflg
		CheckSuchi.CheckState = gintCSVSenUchiflg
		OptsenM(gintCSVSenMeiflg).Checked = True

		' Either setting of gintCSVSenflg enables both OptsenM buttons. Only ChkScls and
		' CheckSuchi switch, and exactly one of the two is enabled.
		If gintCSVSenflg = 1 Then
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

		'ファイル名初期化
		gintFileflg = 1

		'縦書きならデータ罫線枠チェックボックスは動作しない
		ChkTate.CheckState = gintCSVTateFlg
		' A vertical layout disables the "all" check box, as the comment above says.
		If ChkTate.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			CheckPrnALL.Enabled = True
		Else
			CheckPrnALL.Enabled = False
		End If

		'すべて

		CheckPrnALL.CheckState = gintCSVALLFLG

		CheckDATE.CheckState = gintCSVDATE
		If CheckDATE.CheckState = System.Windows.Forms.CheckState.Checked Then
			CommandDate.Enabled = True
		Else
			CommandDate.Enabled = False
		End If

		'クラス

		For I = 0 To 3
			chkCls(I).Enabled = False
			If gintCCflg(I + 1) <> 0 Then
				txtCls(I).Text = CStr(gintCCflg(I + 1))
				chkCls(I).CheckState = System.Windows.Forms.CheckState.Checked
			Else
				txtCls(I).Text = ""
				chkCls(I).CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			chkCls(I).Enabled = True
		Next I
		ClsPaint()

		'先生

		For I = 0 To 3
			chkTea(I).Enabled = False
			If gintTCflg(I + 1) <> 0 Then
				txtTea(I).Text = CStr(gintTCflg(I + 1))
				chkTea(I).CheckState = System.Windows.Forms.CheckState.Checked
			Else
				txtTea(I).Text = ""
				chkTea(I).CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			chkTea(I).Enabled = True
		Next I
		TeaPaint()

		'教室

		For I = 0 To 3
			chkRom(I).Enabled = False
			If gintRCflg(I + 1) <> 0 Then
				txtRom(I).Text = CStr(gintRCflg(I + 1))
				chkRom(I).CheckState = System.Windows.Forms.CheckState.Checked
			Else
				txtRom(I).Text = ""
				chkRom(I).CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			chkRom(I).Enabled = True
		Next I
		RomPaint()

		'レッスン

		For I = 0 To 3
			chkLsn(I).Enabled = False
			If gintLCflg(I + 1) <> 0 Then
				txtLsn(I).Text = CStr(gintLCflg(I + 1))
				chkLsn(I).CheckState = System.Windows.Forms.CheckState.Checked
			Else
				txtLsn(I).Text = ""
				chkLsn(I).CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			chkLsn(I).Enabled = True
		Next I
		LsnPaint()

		'復活 101227

		' タイトル大きさ
		optLetter(gintCLetters).Checked = True

		'デリミタ
		OptionMoji(0).Enabled = False
		OptionMoji(1).Enabled = False
		OptionMoji(2).Enabled = False
		' A half-width space selects option 0 and a full-width space selects option 1. Any other
		' delimiter selects option 2, whose caption then shows the character.
		Select Case gstrFileMoji
			Case " "
				OptionMoji(0).Checked = True
			Case "　"
				OptionMoji(1).Checked = True
			Case Else
				OptionMoji(2).Checked = True
				OptionMoji(2).Text = "他(指定文字：" & gstrFileMoji & " )"
		End Select
		' The three delimiter options are enabled only while the delimiter check box is on.
		If gintFileMoji = 0 Then
			CheckMoji.CheckState = System.Windows.Forms.CheckState.Unchecked
			OptionMoji(0).Enabled = False
			OptionMoji(1).Enabled = False
			OptionMoji(2).Enabled = False
		Else
			CheckMoji.CheckState = System.Windows.Forms.CheckState.Checked
			OptionMoji(0).Enabled = True
			OptionMoji(1).Enabled = True
			OptionMoji(2).Enabled = True
		End If

		If gintCSVKome = 0 Then
			ChkNaname.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			ChkNaname.CheckState = System.Windows.Forms.CheckState.Checked
		End If

		Call sEnblCtrl()


		'レッスンコマの印刷選択配列のNEW
		ReDim Preserve WKintPrnOptTeach(gintTeach + 1)
		ReDim Preserve WKintPrnOptClass(gintClass + 1)
		ReDim Preserve WKintPrnOptRoom(gintRoom + 1)
		ReDim Preserve WKintPrnOptLesson(gintLesson + 1)
		ReDim Preserve gintPrnOptTeach(gintTeach + 1)
		ReDim Preserve gintPrnOptClass(gintClass + 1)
		ReDim Preserve gintPrnOptRoom(gintRoom + 1)
		ReDim Preserve gintPrnOptLesson(gintLesson + 1)

		'選択
		ReDim Preserve gintPrnOptSentaku(gintSJyugyo + 1)
		' Unlike in Load, the count is reset before recounting, so calling this repeatedly does
		' not inflate it.
		gintPrnOptSentaku(0) = 0
		For I = 1 To gintSJyugyo
			If gintPrnOptSentaku(I) = 1 Then
				gintPrnOptSentaku(0) = gintPrnOptSentaku(0) + 1
			End If
		Next I
		If gintPrnOptSentaku(0) = 0 Then
			For I = 1 To gintSJyugyo
				gintPrnOptSentaku(I) = 1
			Next I
			gintPrnOptSentaku(0) = gintSJyugyo
		End If
		TextBox1.Text = FunTempWrite()
	End Sub

	Private Sub fmdcPrnSettei1_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

		' Settings are saved on every close path, including the direct call from the export
		' button.
		Call subSetPrinterReg()


		' Only the export button builds CloseReason.None together with intcomPrinSetOK = 2. Format
		' 9 matches an empty case and opens nothing.
		If intcomPrinSetOK = 2 AndAlso UnloadMode = System.Windows.Forms.CloseReason.None Then
			gintFileflg = 1
			Select Case gintPrnBANGO

				' Output forms by format: PrnFrm1 for 1, 4, 7 and 35; PrnFrm2 for 2, 5, 8, 32, 36
				' and 37; PrnFrm3 for 3; PrnFrm4 for 6; PrnFrm5 for 10, 11 and 33; PrnFrm6 for 12
				' and 34.
				Case 1 '先生授業出力
					gstrPrnCapName = "先生授業設定出力"
					gstrComCapName = "出力"
					PrnFrm1.Instance.Show()

				Case 2 'クラス授業出力
					gstrPrnCapName = "クラス授業設定出力"
					gstrComCapName = "出力"
					PrnFrm2.Instance.Show()

				Case 3 '選択授業出力
					gstrPrnCapName = "選択授業設定出力"
					gstrComCapName = "出力"
					PrnFrm3.Instance.Show()

				Case 4 '先生時間割出力
					gstrPrnCapName = "先生時間割出力"
					gstrComCapName = "出力"
					PrnFrm1.Instance.Show()

				Case 5 'クラス時間割出力
					gstrPrnCapName = "クラス時間割出力"
					gstrComCapName = "出力"
					PrnFrm2.Instance.Show()

				Case 10 '教室時間割出力
					gstrPrnCapName = "教室時間割出力"
					gstrComCapName = "出力"
					PrnFrm5.Instance.Show()

				Case 6 '先生余り駒出力順指定
					gstrPrnCapName = "残り駒　出力順指定"
					gstrComCapName = "出力"
					PrnFrm4.Instance.Show()
				Case 7 '先生一覧
					gstrPrnCapName = "先生一覧出力"
					gstrComCapName = "出力"
					PrnFrm1.Instance.Show() '選択後　出力
				Case 8 'クラス一覧
					gstrPrnCapName = "クラス一覧出力"
					gstrComCapName = "出力"
					PrnFrm2.Instance.Show()
				Case 11 '教室一覧
					gstrPrnCapName = "教室一覧出力"
					gstrComCapName = "出力"
					PrnFrm5.Instance.Show()
				Case 12 '科目一覧
					gstrPrnCapName = "科目一覧出力"
					gstrComCapName = "出力"
					PrnFrm6.Instance.Show()
				Case 32 'クラス名
					gstrPrnCapName = "クラス名出力"
					gstrComCapName = "出力"
					PrnFrm2.Instance.Show()
				Case 33 '教室名
					gstrPrnCapName = "教室名出力"
					gstrComCapName = "出力"
					PrnFrm5.Instance.Show()
				Case 34 '科目名
					gstrPrnCapName = "科目名出力"
					gstrComCapName = "出力"
					PrnFrm6.Instance.Show()
				Case 35 '先生名
					gstrPrnCapName = "先生名出力"
					gstrComCapName = "出力"
					PrnFrm1.Instance.Show()

				Case 36
					gstrPrnCapName = " 授業設定出力"
					gstrComCapName = "出力"
					PrnFrm2.Instance.Show()

				Case 37
					gstrPrnCapName = "学事システム用出力"
					gstrComCapName = "出力"
					PrnFrm2.Instance.Show()

				Case 9
			End Select
		Else

			Call sfrmEnableALLnMe(Me, True)
		End If
	End Sub

	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_2.CheckedChanged, _Option1_1.CheckedChanged, _Option1_0.CheckedChanged
		' CheckedChanged also fires for the button that becomes unchecked, so only the newly
		' checked one is processed.
		If eventSender.Checked Then
			Dim Index As Integer = CInt(eventSender.Tag)
			gintCSVRYAKU = Index
			' The preview is refreshed only after Load has finished.
			If sFin Then
				TextBox1.Text = FunTempWrite()
			End If
		End If
	End Sub

	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option2_0.CheckedChanged, _Option2_1.CheckedChanged, _Option2_2.CheckedChanged, _Option2_3.CheckedChanged, _Option2_4.CheckedChanged, _Option2_5.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = CInt(eventSender.Tag)


			If sFin = False Then Exit Sub

			' This runs before gstrCSVReg changes, so the save happens while the previous slot
			' number is still current.
			Call subSetPrinterReg()

			gstrCSVReg = CStr(Index)

			' The chosen slot is stored under USER so that the next subGetReg(0) loads it.
			SaveSetting("belneDexT", "USER", "gstrCSVReg", gstrCSVReg)

			'登録情報読み込み
			subGetReg(0)
			gintPrnBANGO = gintCSVBANGO
			' A slot with no name prompts for one, but only once the form is visible.
			If gstrCSVSettei = "" And Me.Visible Then
				Call Option2_DblClick(Index)
			End If

			' Applies the same format fallback as Load: 0 or below becomes 1, and an index with no
			' control becomes 5.
			If gintPrnBANGO <= 0 Then gintPrnBANGO = 1

			Select Case gintPrnBANGO
				Case 1, 2, 3, 4, 5, 10, 6, 7, 8, 11, 12, 32, 33, 34, 35, 36, 37
					Option3(gintPrnBANGO).Checked = True
				Case Else
					gintPrnBANGO = 5
					Option3(gintPrnBANGO).Checked = True
			End Select

			Call sEnblCtrl()

			'画面の初期化
			fmdcPrnSettei1_Paint(Me)
			Me.Enabled = True
		End If
	End Sub
	''' <summary>
	''' Trims nonempty input and uses it as both the caption and gstrCSVSettei. Empty input keeps
	''' the old name, and that name is saved again under the current slot's SetteiName.
	''' </summary>
	Private Sub Option2_DblClick(ByRef Index As Integer)
		Dim wkstr As String
		wkstr = FenteRio.InhInputBox("六文字以下で出力設定名を入力してください", "出力設定名変更", gstrCSVSettei, -1, -1)
		If wkstr <> "" Then
			Option2(Index).Text = Trim(wkstr)
			gstrCSVSettei = Option2(Index).Text
		End If

		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SetteiName", gstrCSVSettei)

	End Sub
	Private Sub Option3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option3_37.CheckedChanged, _Option3_36.CheckedChanged, _Option3_35.CheckedChanged, _Option3_34.CheckedChanged, _Option3_33.CheckedChanged, _Option3_32.CheckedChanged, _Option3_12.CheckedChanged, _Option3_11.CheckedChanged, _Option3_8.CheckedChanged, _Option3_7.CheckedChanged, _Option3_6.CheckedChanged, _Option3_10.CheckedChanged, _Option3_5.CheckedChanged, _Option3_4.CheckedChanged, _Option3_3.CheckedChanged, _Option3_2.CheckedChanged, _Option3_1.CheckedChanged
		If sFin = False Then Exit Sub
		If eventSender.Checked Then
			Dim Index As Integer = CInt(eventSender.Tag)
			' The format is kept both as the working value and as the stored value, and it is
			' saved at once under the current slot.
			gintPrnBANGO = Index
			gintCSVBANGO = Index

			SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CSVBANGO", CStr(gintCSVBANGO))

			' The controls are re-enabled only once the form is visible, but the repaint below
			' always runs.
			If Me.Visible Then

				Call sEnblCtrl()
			End If

			'画面の初期化
			fmdcPrnSettei1_Paint(Me)

		End If

	End Sub

End Class

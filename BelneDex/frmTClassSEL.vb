''' <summary>
''' Lets the user choose which classes take part, and in what order, from a paged grid of check
''' boxes, each paired with a text box that holds the class's order number. gintSenClass is the
''' shared state: FLG marks a chosen class and iJUN holds its position, from 1 up to intTjunMax. The
''' check-box handler, the text-box Leave handler and the two renumbering routines keep those
''' positions contiguous. Load builds the control arrays and passes frmTClassSELchkbox to
''' DialogDesign, which lays out the controls and assigns the first numbering. The buttons set
''' closetype, and FormClosing reads it either to go back to frmAutoReport or to copy the chosen
''' classes, in order, into WKintPrnOptClass, write the output files and reset the option values.
''' </summary>
Public Class frmTClassSEL

	'         Classに所属学年を設定するフォーム
	'
	'       クラス情報を元に選択式でクラスを設定する
	'                                   2002/01/15 

	Dim closetype As Integer = 2    ' クラス情報のセーブ
	Dim WidthMax As Integer     ' お知らせラベルの幅
	Dim PageNow As Integer      ' 現在の表示頁
	Dim PageLow As Integer      ' 表示最小項目数
	Dim PageMax As Integer      ' 表示最大項目数
	Dim PagePer As Integer      ' 表示可能項目
	Dim teaRes As Integer
	''' <summary>
	''' A newly ticked class takes the next number above this, and numbers typed into a text box are
	''' clamped to it.
	''' </summary>
	Dim intTjunMax As Integer       ' 順番の１トップ
	Dim kaigiCC As Integer
	Dim kaigiRR As Integer

	''' <summary>
	''' Indexed by class number from 1 to gintClass, with element 0 being the designer check box
	''' whose width the others copy. The handlers read the index from each control's Tag, so each
	''' Tag must equal its array position.
	''' </summary>
	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	''' <summary>
	''' Parallel to chkSenPrn3: the box at the same index shows and edits that class's order number,
	''' and element 0 is the designer box used as the width template.
	''' </summary>
	Public txtSenPrin() As REMOVEcrlfTextBox
	' 一つインスタンス生成時に配列を動的生成
	Private Shared _instance As frmTClassSEL

	''' <summary>
	''' Recreates the form when it is missing or disposed, so callers can reach it again after it
	''' has been closed.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmTClassSEL
		Get
			' インスタンスが生成されていないか、既に破棄されていたら、再生成する
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmTClassSEL()
			End If
			' インスタンスを返す
			Return frmTClassSEL._instance
		End Get
	End Property

	''クラスの順番を入力された番号に移動し、間のクラスの順番を前後にずらす
	Private Sub gintSenClassR(iTD As Integer)
		' Moves class iTD to the number typed in its box and shifts only ticked classes in
		' between. For example, with orders 1 to 5, moving 4 to 2 turns 2 and 3 into 3 and 4.
		' Moving 2 to 4 turns 3 and 4 into 2 and 3. An unchanged number does nothing.
		Dim iRRK, iRRe, vCC As Integer

		'変更先が上の場合
		'件数埋め込み用
		If gintSenClass(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			''上記に該当するデータを抽出
			iRRK = CInt(Val(txtSenPrin(iTD).Text))
			iRRe = gintSenClass(iTD).iJUN
			For vCC = 1 To gintClass
				If gintSenClass(vCC).FLG = 1 Then
					' The half-open range leaves out the moving class itself, whose number is
					' still iRRe.
					If gintSenClass(vCC).iJUN >= iRRK And gintSenClass(vCC).iJUN < iRRe Then
						'上部処理（優先度が高い方）は後退
						gintSenClass(vCC).iJUN = gintSenClass(vCC).iJUN + 1
						txtSenPrin(vCC).Text = gintSenClass(vCC).iJUN
					End If
				End If
			Next
			gintSenClass(iTD).iJUN = iRRK

		ElseIf gintSenClass(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
			'変更先が下の場合
			'件数埋め込み用
			iRRK = gintSenClass(iTD).iJUN
			iRRe = CInt(Val(txtSenPrin(iTD).Text))

			For vCC = 1 To gintClass
				If gintSenClass(vCC).FLG = 1 Then
					' Here the excluded end is iRRK, the moving class's current number.
					If gintSenClass(vCC).iJUN > iRRK And gintSenClass(vCC).iJUN <= iRRe Then
						'上の処理を１つ繰り上げ
						gintSenClass(vCC).iJUN = gintSenClass(vCC).iJUN - 1
						txtSenPrin(vCC).Text = gintSenClass(vCC).iJUN
					End If
				End If
			Next
			gintSenClass(iTD).iJUN = iRRe
		End If
	End Sub

	'クラスの順番をプルダウン番号変化に伴い１件削減
	'
	Private Sub gintSenClassD(iTD As Integer)
		' Clears iTD and closes the gap it leaves. For example, with orders 1 to 4, removing 2
		' gives 3→2 and 4→3, and intTjunMax becomes 3.
		Dim iRRK, vCC, After As Integer

		iRRK = gintSenClass(iTD).iJUN
		gintSenClass(iTD).iJUN = 0
		gintSenClass(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		' 順番の１トップを求めるため
		After = 0
		For vCC = 1 To gintClass
			'プルダウン番号が変わる場合は変更の締め処理もこちらで行う
			If iRRK <= gintSenClass(vCC).iJUN Then
				gintSenClass(vCC).iJUN = gintSenClass(vCC).iJUN - 1
				txtSenPrin(vCC).Text = gintSenClass(vCC).iJUN
			End If
			' 順番の１トップを求めるため
			If gintSenClass(vCC).iJUN > After Then
				After = gintSenClass(vCC).iJUN
			End If
		Next

		' Recomputed as the largest remaining number rather than decremented, so the next tick
		' appends directly after the last class.
		intTjunMax = After
	End Sub

	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Fires for code-driven changes too, including select-all, the grade combo and ticking on
		' entry to an empty text box.
		Dim iTD As Integer = eventSender.Tag
		If chkSenPrn3(iTD).CheckState = CheckState.Checked Then
			gintSenClass(iTD).FLG = 1

			' gintSenClassの値で変わるから
			If gintSenClass(iTD).iJUN > 0 Then
				txtSenPrin(iTD).Text = gintSenClass(iTD).iJUN
			Else
				' Appends at the end. With 3 classes numbered, the newly ticked class gets 4.
				intTjunMax = intTjunMax + 1
				gintSenClass(iTD).iJUN = intTjunMax
				txtSenPrin(iTD).Text = gintSenClass(iTD).iJUN
			End If
		Else
			' Unticking removes the class from the order and renumbers those after it.
			gintSenClassD(iTD)
		End If
	End Sub

	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		Dim I, kaisu As Integer

		' Load disables the combo while filling it, so setting the initial selection raises no
		' prompt.
		If Combo2.Enabled = False Then Exit Sub

		' 2 means no prompt or a cancelled prompt, 0 means confirmed but no class matched, and 1
		' means at least one class matched.
		kaisu = 2
		If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
			Select Case MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを追加します", vbOKCancel, "学年指定")
				Case vbOK
					kaisu = 0
					For I = 1 To gintClass
						If Trim(Class_Renamed(I).strZoku1) = Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
							' Each tick runs the check-box handler, so matching classes are
							' appended in class-index order.
							chkSenPrn3(I).CheckState = CheckState.Checked
							kaisu = 1
						End If
					Next
				Case vbCancel
			End Select
		End If

		If kaisu = 0 Then
			MsgBox("指定された学年の属性を持つクラスが見つかりませんでした。クラスの詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
			Exit Sub
		End If
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		subHELPOpen("html/05051xwx.htm")
	End Sub

	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click

		' The Tag picks the action: 0 execute, 1 cancel, 2 tick all, 3 untick all, 4 next page.
		Select Case CInt(eventSender.Tag)
			Case 0 ''実行クリック時
				Dim cntClass, ccClass As Integer

				cntClass = 0
				For ccClass = 1 To gintClass
					If chkSenPrn3(ccClass).CheckState = CheckState.Checked Then
						cntClass = cntClass + 1
					End If
				Next
				If cntClass = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If

				' FormClosing treats 1 as execute and builds the ordered class list.
				closetype = 1
				Me.Close()

			Case 1  ''キャンセルの場合
				'キャンセルの時もチェックされてれば表示する
				Select Case MsgBox("クラスの設定を行わずに作業を終わりますか", vbYesNo, "試験時間割の作成")
					Case vbOK, vbYes
						' FormClosing treats 2 as a cancel and returns to frmAutoReport without
						' saving.
						closetype = 2
						Me.Close()
					Case vbNo
						' The button's DialogResult still starts a close. closetype 3 makes
						' FormClosing cancel that close, then fall back to 2.
						closetype = 3
				End Select

			Case 2      ''全てチェックボックスON
				Dim ii As Integer
				For ii = 1 To gintClass
					' Classes that were unticked are appended in index order, and those already
					' ticked keep their numbers.
					chkSenPrn3(ii).CheckState = CheckState.Checked
				Next

			Case 3      ''全てチェックボックスOFF
				Dim ii As Integer
				For ii = 1 To gintClass
					' Each untick runs gintSenClassD, so the numbering collapses step by step to
					' nothing.
					chkSenPrn3(ii).CheckState = CheckState.Unchecked
				Next

			Case 4      ''頁切り替え
				Dim PS, PE, ii As Integer
				' With PagePer 20 and PageNow 2, this range is 21 to 40, cut off at gintClass.
				PS = (PageNow - 1) * PagePer + 1 : PE = PageNow * PagePer
				For ii = PS To PE
					If ii > gintClass Then Exit For
					chkSenPrn3(ii).Visible = False
					txtSenPrin(ii).Visible = False
				Next
				PageNow = PageNow + 1

				' After the last page, display wraps back to page 1.
				If PageMax < PageNow Then
					PageNow = 1
				End If

				PS = (PageNow - 1) * PagePer + 1 : PE = PageNow * PagePer
				For ii = PS To PE
					If ii > gintClass Then Exit For
					chkSenPrn3(ii).Visible = True
					txtSenPrin(ii).Visible = True
				Next
				System.Windows.Forms.Application.DoEvents()
		End Select

		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub frmTClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim I As Integer

		Call CntMake.CheckBoxARM(chkSenPrn3, gintClass)
		Call CntMake.TextBoxARM(txtSenPrin, gintClass)
		intTjunMax = 0

		' Preserve keeps the numbering from an earlier use of the form.
		ReDim Preserve gintSenClass(gintClass + 1)

		''クラス選択フォームの初期設定

		_comSenPrn1_5.Visible = False
		' Keeps Combo2_SelectedIndexChanged from prompting while the items and the initial
		' selection are set.
		Combo2.Enabled = False


		Call sComb2Set(Combo2, "")
		Combo2.Items.Insert(1, "学年指定")
		Combo2.SelectedIndex = 1  ''（空白が１になる）

		Combo2.Enabled = True

		'*******    既存 プリンタ毎に格納変数を変えていました
		Select Case gintPrnBANGO
			' Printer numbers 1 and 4 set PageLow to 20, and the other cases leave it as it is.
			Case 1
				'******* 項目数
				PageLow = 20
			Case 4
				'******* 項目数
				PageLow = 20
			Case 7

			Case 41
				Command1.Left = 360
				_comSenPrn1_5.Visible = True

		End Select
		PageNow = 1   '' 初期は１頁
		'　TabStop = False のため別途呼ぶ
		txtSenPrin(0) = _txtSenPrin_0
		' These must be set before layout, because frmTClassSELchkbox copies their widths.
		chkSenPrn3(0) = _chkSenPrn1_0

		' The layout routine divides by PagePer, so PagePer must be positive by the time that
		' routine runs.
		DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn1_4, 10, Define.gintClass, New Task(AddressOf frmTClassSELchkbox), PageLow, 20, Me.PagePer, Me.PageMax, Me.WidthMax, Me.PageNow, True)

		Controls.AddRange(chkSenPrn3)
		Controls.AddRange(txtSenPrin)

		For I = 1 To gintClass
			' テキストボックス群は既定値が裏だから
			txtSenPrin(I).BringToFront()
		Next I

		Me.Enabled = True

	End Sub


	Private Sub frmTClassSELchkbox()

		Dim I As Integer
		Dim ii As Integer

		ii = 0
		For I = 1 To gintClass

			''座標設定(縦は２０で改行)
			If gintCColorFlg = 0 Then
				' When the colour flag is set, each class uses its own stored lngColor.
				chkSenPrn3(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn3(I).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(I).lngColor)
			End If
			' Twips are divided by 15 to get pixels at ratio 1. The row is (I-1) Mod PagePer Mod
			' 20 and the column is that position divided by 20. With PagePer 40, I=1 gives Top 72
			' and Left 47, and I=21 gives Top 72 and Left 160.
			chkSenPrn3(I).Top = CInt(((((((CInt((((I - 1) Mod PagePer) Mod 20)) + 1) * 280) + 800) * (1 / 15)) / GSngSysFntHRatio)))

			''順番(横は１００Ｈ単位で改行)
			chkSenPrn3(I).Left = CInt(((((((Int((((I - 1) Mod PagePer) / 20)) + 1) * 1700) - 1000) * (1 / 15)) / GSngSysFntHRatio)))
			chkSenPrn3(I).Text = Trim(Class_Renamed(I).strName)                 ''クラス名称
			' The page is Int((I-1)/PagePer)+1. With PagePer 20, I=45 is on page 3.
			chkSenPrn3(I).Visible = (Int((I - 1) / PagePer) + 1 = PageNow)
			chkSenPrn3(I).TabIndex = I                                          ''タブオーダー
			chkSenPrn3(I).Height = CInt(15 / GSngSysFntHRatio)
			chkSenPrn3(I).Width = chkSenPrn3(0).Width
			' Names of 6 or more characters get a tooltip and a font 2 points smaller, and names
			' of 9 or more lose a further 1.5 points.
			If Len(Trim(Class_Renamed(I).strName)) >= 6 Then
				'クラス名称が長い時
				Me.ToolTip1.SetToolTip(chkSenPrn3(I), Trim(Class_Renamed(I).strName))
				chkSenPrn3(I).Font = NFontSize(chkSenPrn3(I).Font, chkSenPrn3(I).Font.SizeInPoints - 2)
				If Len(Trim(Class_Renamed(I).strName)) >= 9 Then
					chkSenPrn3(I).Font = NFontSize(chkSenPrn3(I).Font, chkSenPrn3(I).Font.SizeInPoints - 1.5)
				End If
			End If
			txtSenPrin(I).Top = CInt(((((((CInt((((I - 1) Mod PagePer) Mod 20)) + 1) * 280) + 800) * (1 / 15)) / GSngSysFntHRatio)))
			' 幅をテキストボックスの幅に　位置もテキストボックスの左にする
			txtSenPrin(I).Width = txtSenPrin(0).Width
			' The text box sits directly to the left of its check box.
			txtSenPrin(I).Left = chkSenPrn3(I).Left - txtSenPrin(I).Width
			txtSenPrin(I).Visible = (Int((I - 1) / PagePer) + 1 = PageNow)
			txtSenPrin(I).TabIndex = I
			txtSenPrin(I).Height = CInt((200 / 15) / GSngSysFntHRatio)

			' Classes for which fChave is true are ticked and numbered 1, 2, 3 and so on in index
			' order. All others are cleared and hidden.
			If fChave(I) Then
				ii = ii + 1
				gintSenClass(I).iJUN = ii
				gintSenClass(I).FLG = 1
				txtSenPrin(I).Text = gintSenClass(I).iJUN
			Else
				''クラス名称が存在しなければ不可視にする
				gintSenClass(I).iJUN = 0
				gintSenClass(I).FLG = 0
				txtSenPrin(I).Text = ""
				chkSenPrn3(I).Visible = False
				txtSenPrin(I).Visible = False
			End If

			''クラス設定履歴があればチェックとテキストボックスに設置
			If gintSenClass(I).iJUN > 0 Then txtSenPrin(I).Text = gintSenClass(I).iJUN
			' On the first pass no handler is attached yet, so setting the check state here does
			' not renumber.
			chkSenPrn3(I).CheckState = gintSenClass(I).FLG

			''使用するイベントでリスナーの数は違うみたい
			''使用可能なイベント　Enter, KeyPress, Leave (LostFocus）, Validating

			RemoveHandler txtSenPrin(I).Enter, AddressOf txtSenPrin_Enter
			' Removing before adding leaves one subscription per control if this routine runs
			' again.
			RemoveHandler txtSenPrin(I).KeyPress, AddressOf txtSenPrin_KeyPress
			RemoveHandler txtSenPrin(I).Leave, AddressOf txtSenPrin_Leave

			AddHandler txtSenPrin(I).Enter, AddressOf txtSenPrin_Enter
			AddHandler txtSenPrin(I).KeyPress, AddressOf txtSenPrin_KeyPress
			AddHandler txtSenPrin(I).Leave, AddressOf txtSenPrin_Leave

			RemoveHandler chkSenPrn3(I).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
			AddHandler chkSenPrn3(I).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged

		Next I
		' After this pass the numbering runs from 1 to the count of numbered classes.
		intTjunMax = ii
	End Sub

	Private Sub frmTClassSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		Try

			Dim ii, KK As Integer

			''チェック及び入力からの逆取得
			For ii = 1 To gintClass
				' FLG is taken from the boxes for every close path.
				If chkSenPrn3(ii).CheckState = CheckState.Checked Then
					gintSenClass(ii).FLG = 1
				Else
					gintSenClass(ii).FLG = 0
				End If
			Next ii

			''キャンセルの場合
			If closetype = 2 Then
				mdi2020.Instance.Enabled = True
				''自動編成フォームの前のフォームを表示する
				gintDAME = 0
				frmAutoReport.Instance.Show()
				frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)

			Else ''実行の場合

				If closetype = 3 Then
					' Cancels the close, and resetting to 2 makes a later close count as a cancel.
					eventArgs.Cancel = True
					closetype = 2
					Exit Sub
				End If
				''プリント順序（クラス）情報更新
				ReDim WKintPrnOptClass(gintClass + 1)

				' Slot ii receives the class numbered ii. For example, if class 5 has number 1,
				' slot 1 is a clone of class 5 with iNum 5.
				For ii = 1 To gintClass
					''順序データがマッチしているか
					''再コピー記述
					If ii <= intTjunMax Then
						For KK = 1 To gintClass
							If gintSenClass(KK).iJUN = ii Then    'マッチ
								WKintPrnOptClass(ii) = gintSenClass(KK).Clones()
								WKintPrnOptClass(ii).iNum = KK
								Exit For
							End If
						Next
					Else
						' Slots past the last number are marked unused.
						WKintPrnOptClass(ii).FLG = 0
						WKintPrnOptClass(ii).iNum = 0
					End If
				Next
				'' 最大クラス数を入れておく
				WKintPrnOptClass(0).iNum = intTjunMax

				''ＪＣＴＬ＇ファイルを出力する
				'ここではクラスの順序番号とかは書かないとみたい
				'ファイルの作成は毎回古いものを消して作成する
				If CheckNCG.CheckState = CheckState.Checked Then
					' CheckNCG decides which of the two file writers runs.
					Call subCreateJ2()
				Else
					Call subCreateJ()
				End If

				Call subSetOptReg()
				gintSIKO = 6    ' 試験時間割
				gintABC = 0
				gintOPTYOKO = 0
				gintONAJI = 0
				gintNoTndm = 0 ' 0 = 会議等考慮無し
				' Abs followed by negation keeps the magnitude but forces the value to zero or
				' below, so running this again does not flip the sign.
				gintOPTMAX = -Math.Abs(gintOPTMAX)
				gintOPTREN = -Math.Abs(gintOPTREN)
				gintOPT1JKN = -Math.Abs(gintOPT1JKN)
				gstrOptReg = "0"
				' Persists the cleared value in the VB program-settings store, so it survives a
				' restart.
				SaveSetting("belneDexT", "USER", "gstrOptReg", "0")
				Call subSetOptReg()
				For ii = 1 To gintTeach
					' The same sign rule is applied to each teacher's values.
					Teach(ii).optMAX = -Math.Abs(Teach(ii).optMAX)
					Teach(ii).optNJKN = -Math.Abs(Teach(ii).optNJKN)
					Teach(ii).optONAJ = 0
				Next ii
				Call sJSSETALL(False)
				gintDAME = 0
				frmAutoReport.Instance.Show()
				frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
			End If
			mdi2020.Instance.Enabled = True
			' Both the cancel and the execute paths end here, while closetype 3 has already left
			' the method.
			Call subUNLoadAllWithOutAI()
			sinkiMODE = 0
			Me.Visible = False
			' The confirmation appears only after execute.
			If closetype <> 2 Then
				Dim strMessage As String = "試験時間割のデータを登録しました。作成をおこなって時間割を完成させてください"
				MsgBox(strMessage, MsgBoxStyle.OkOnly, "登録終了")
			End If


		Catch ex As Exception
			' Errors are only reported, and because Cancel stays unset the form still closes.
			MsgBox(ex.Message, MsgBoxStyle.Critical, "エラー")
		End Try
	End Sub

	'-------------------------------------------------------------------------------
	'   各テキストEnter処理
	'-------------------------------------------------------------------------------
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag
		' Static, so nested Enter events raised while this handler runs are ignored.
		Static bFocusFlgTKCS As Boolean

		'再エントリ（2重初期化）防止
		If bFocusFlgTKCS = True Then Exit Sub
		bFocusFlgTKCS = True

		' Entering an empty box ticks the class, which appends it and fills in its number.
		If txtSenPrin(Index).Text = "" Then chkSenPrn3(Index).CheckState = CheckState.Checked

		' Cleared so that Enter and Esc reach KeyPress instead of pressing the execute or cancel
		' button. Leave restores both.
		Me.AcceptButton = Nothing
		Me.CancelButton = Nothing

		Call Text_Sel(txtSenPrin(Index)) 'テキストの選択

		bFocusFlgTKCS = False
		System.Windows.Forms.Application.DoEvents()
	End Sub

	'-------------------------------------------------------------------------------
	'   テキストキー押下処理
	'-------------------------------------------------------------------------------
	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag

		' Enter commits the number through the Leave logic and then moves focus to the execute
		' button.
		If KeyAscii = 13 Then 'Enterｷｰ
			KeyAscii = 0
			Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs()) 'フォーカスアウト＝最終処理（連動）
			Me._comSenPrn1_0.Focus()

		ElseIf KeyAscii = 27 Then 'Escｷｰ
			' Esc restores the stored number before committing it.
			txtSenPrin(Index).Text = gintSenClass(Index).iJUN
			KeyAscii = 0
			Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			Me._comSenPrn1_0.Focus()

		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			' A zeroed key is swallowed, so Enter and Esc add no character.
			eventArgs.Handled = True
		End If
	End Sub

	'-------------------------------------------------------------------------------
	'   最終処理（連動）
	'-------------------------------------------------------------------------------
	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag
		' Static guard, so a Leave raised again during its own work exits at once.
		Static bEventFlg As Boolean

		If bEventFlg = True Then Exit Sub
		bEventFlg = True

		' Converts full-width digits to half-width before Val reads them.
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, vbNarrow)

		If txtSenPrin(Index).Text = "" Then
			chkSenPrn3(Index).CheckState = CheckState.Unchecked
		Else
			' With intTjunMax 5, typing 9 becomes 5 and typing 0 becomes 1, after which
			' gintSenClassR shifts the others.
			If Val(txtSenPrin(Index).Text) > intTjunMax Then
				txtSenPrin(Index).Text = intTjunMax
			ElseIf Val(txtSenPrin(Index).Text) < 1 Then
				txtSenPrin(Index).Text = 1
			End If
			gintSenClassR(Index)
		End If

		' Restores Enter and Esc to execute and cancel after editing.
		Me.AcceptButton = _comSenPrn1_0
		Me.CancelButton = _comSenPrn1_1

		bEventFlg = False
		System.Windows.Forms.Application.DoEvents()
	End Sub


	Private Sub frmTClassSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
		' Disposes every control in both arrays, including the designer controls in element 0.
		Array.ForEach(Of CheckBox)(chkSenPrn3, Sub(cBX As CheckBox) cBX.Dispose())
		Array.ForEach(Of REMOVEcrlfTextBox)(txtSenPrin, Sub(tBX As REMOVEcrlfTextBox) tBX.Dispose())
		GC.Collect()

	End Sub
End Class

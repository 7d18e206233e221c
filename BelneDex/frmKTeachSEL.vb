Public Class frmKTeachSEL
	''' <summary>
	''' Close mode read by the FormClosing handler: 2 (the default, set by a confirmed cancel)
	''' closes and re-enables the main window, 1 (set by the Next button) hands the selection on to
	''' the lesson form, and -1 (cancel declined) makes the next close attempt be cancelled once and
	''' reset to 2.
	''' </summary>
	Private closetype As Integer = 2
	Private WidthMax As Integer
	Private PagePer As Integer
	Private PageMax As Integer
	Private PageLow As Integer
	Private PageNow As Integer
	''' <summary>
	''' Rows per column in the teacher grid, derived from the font ratio as 20 + 2 * (10 - ratio):
	''' ratio 10 gives 20 rows, 7 gives 26 and 13 gives 14.
	''' </summary>
	Private LowPer As Integer
	Private teaRes As Integer
	''' <summary>
	''' Highest order number currently handed out; raised by one when a teacher without an order is
	''' checked, recomputed when one is removed, used as the upper clamp for typed numbers and
	''' capped at 32 when the selection is handed on.
	''' </summary>
	Private intTjunMax As Integer
	''' <summary>
	''' Moves teacher iTD from its stored order to the number typed in its box, shifting every
	''' checked teacher in between by one so the orders stay a gap-free sequence; the Leave handler
	''' has already clamped the typed value to 1..intTjunMax.
	''' </summary>
	Private Sub gintSenTeachR(ByVal iTD As Integer)
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		' Moving earlier: with orders A1 B2 C3 D4 and 2 typed for D, j=2 and k=4, so B and C
		' (orders in [2,4)) become 3 and 4 and D becomes 2, giving A1 D2 B3 C4; an unchanged
		' number matches neither branch and changes nothing.
		If prin.gintSenTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			j = CInt(Val(txtSenPrin(iTD).Text))
			k = prin.gintSenTeach(iTD).iJUN
			For i = 1 To Define.gintTeach
				If prin.gintSenTeach(i).FLG = 1 Then
					If prin.gintSenTeach(i).iJUN >= j And prin.gintSenTeach(i).iJUN < k Then
						prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN + 1
						txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
					End If
				End If
			Next 
			prin.gintSenTeach(iTD).iJUN = j
		ElseIf prin.gintSenTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then 
			j = prin.gintSenTeach(iTD).iJUN
			k = CInt(Val(txtSenPrin(iTD).Text))
			For i = 1 To Define.gintTeach
				If prin.gintSenTeach(i).FLG = 1 Then
					If prin.gintSenTeach(i).iJUN > j And prin.gintSenTeach(i).iJUN <= k Then
						prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN - 1
						txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
					End If
				End If
			Next 
			prin.gintSenTeach(iTD).iJUN = k
		End If
		
	End Sub
	''' <summary>
	''' Removes teacher iTD from the ordering: its order and flag are zeroed, its box blanked, every
	''' order from the removed one upward drops by one, and intTjunMax becomes the largest order
	''' left, e.g. removing order 2 from 1,2,3 turns the 3 into 2 and leaves a maximum of 2.
	''' </summary>
	Private Sub gintSenTeachD(ByVal iTD As Integer)
		
		Dim i As Integer
		Dim j As Integer
		Dim son As Integer
		
		j = prin.gintSenTeach(iTD).iJUN
		prin.gintSenTeach(iTD).iJUN = 0
		prin.gintSenTeach(iTD).FLG = 0
		
		txtSenPrin(iTD).Text = ""
		son = 0
		For i = 1 To Define.gintTeach
			If j <= prin.gintSenTeach(i).iJUN Then
				prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN - 1
				txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
			End If
			If prin.gintSenTeach(i).iJUN > son Then son = prin.gintSenTeach(i).iJUN
		Next 
		intTjunMax = son
		
	End Sub
	
	''' <summary>
	''' Wired to every checkbox in Load; the Tag carries the teacher index and index 0 is the
	''' template control. Checking keeps an existing order or appends the teacher at intTjunMax + 1;
	''' unchecking removes it through gintSenTeachD.
	''' </summary>
	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
		Dim Index As Integer = CInt(eventSender.Tag)
		If Index = 0 Then Exit Sub
		If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
			prin.gintSenTeach(Index).FLG = 1
			If prin.gintSenTeach(Index).iJUN > 0 Then
				txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
			Else
				intTjunMax = intTjunMax + 1
				prin.gintSenTeach(Index).iJUN = intTjunMax
				txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
			End If
		Else
			gintSenTeachD(Index)
		End If
	End Sub
	
	''' <summary>
	''' Load inserts a placeholder at item 1 and toggles Enabled around filling the list, so only a
	''' user pick above index 1 acts. On OK each teacher whose strZoku2 contains the chosen text
	''' (text comparison) is checked, which in turn assigns its order through the checkbox handler.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo1.SelectedIndexChanged
		
		Dim i As Integer
		Dim ict As Integer
		If Not Combo1.Enabled Then Exit Sub
		ict = 2
		If Combo1.SelectedIndex > 1 Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", vbOKCancel, "科(ｺﾒﾝﾄ)指定")
				
				Case MsgBoxResult.Ok
					ict = 0
					
					For i = 1 To Define.gintTeach
						If InStr(1, Define.Teach(i).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
							ict = 1
						End If
					Next 
					
				Case MsgBoxResult.Cancel
			End Select
		End If
		
		
	End Sub
	
	''' <summary>
	''' Same flow as Combo1 but matching strZoku1; ict stays 2 when no search ran, becomes 0 after
	''' OK and 1 once any teacher matches.
	''' </summary>
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo2.SelectedIndexChanged
		
		Dim i As Integer
		Dim ict As Integer
		If Not Combo2.Enabled Then Exit Sub
		ict = 2
		If Combo2.SelectedIndex > 1 Then
			
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", vbOKCancel, "学年指定")
				
				Case MsgBoxResult.Ok
					ict = 0
					
					For i = 1 To Define.gintTeach
						If InStr(1, Define.Teach(i).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
							ict = 1
						End If
					Next 
					
				Case MsgBoxResult.Cancel
			End Select
		End If
		' Only reached with ict = 0, meaning the user confirmed the search and no teacher matched.
		If ict = 0 Then MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
	End Sub
	
	''' <summary>
	''' Same flow as Combo1 but matching strZoku4.
	''' </summary>
	Private Sub Combo3_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo3.SelectedIndexChanged
		
		Dim i As Integer
		Dim ict As Integer
		If Not Combo3.Enabled Then Exit Sub
		ict = 2
		If Combo3.SelectedIndex > 1 And Combo3.Enabled = True Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex) & "の先生を追加します", vbOKCancel, "校務ほかの指定")
				
				Case MsgBoxResult.Ok
					ict = 0
					For i = 1 To Define.gintTeach
						If InStr(1, Define.Teach(i).strZoku4, Trim(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
							ict = 1
						End If
					Next 
				Case MsgBoxResult.Cancel
			End Select
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
		MainAndSub.subHELPOpen("html/05045m9e.htm")
	End Sub
	
	Private Sub Command6_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command6.Click
		' *****************************************************************
		' *
		' *   機能:        先生名検索
		' *   パラメータ:  なし
		' *   戻り値:      なし
		' *   機能説明:    入力された文字列を含む先生をチェック
		' *
		' *****************************************************************
		
		Static SearBusy As Boolean
		
		' The Static flag keeps a second click from starting a search while the input box of a
		' running one is open.
		If SearBusy Then Exit Sub
		SearBusy = True
		
		'ローカル変数定義
		Dim strSearTxt As String
		Dim intSearFlg As Integer
		Dim i As Integer
		
		' Errors skip to the next statement, so the flag reset at the end is still reached.
		On Error Resume Next
		
		If Define.gintTeach > 0 Then
			
			intSearFlg = 0 '0:見つからなかった(検索失敗)　1:見つかった(検索成功)
			
			strSearTxt = FenteRio.InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", "", -1, -1)
			If strSearTxt <> "" Then
				
				For i = 1 To Define.gintTeach
					' Matching only adds checks and never clears existing ones, so repeated
					' searches build up the selection.
					If InStr(Trim(Define.Teach(i).strName), Trim(strSearTxt)) <> 0 Then
						intSearFlg = 1
						chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
					End If
				Next 
				
				If intSearFlg = 0 Then MsgBox("[" & strSearTxt & "]" & "を含む先生が見つかりませんでした" _
						, MsgBoxStyle.Critical, "先生名称の検索")
			End If
		End If
		
		SearBusy = False
		
	End Sub
	''' <summary>
	''' The Tag picks the action: 0 Next, 1 Cancel, 2 select all, 3 clear all, 4 next page.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
		Dim i_comSenPrn1_Index As Integer
		Select Case CInt(eventSender.Tag)
			Case 0 '次へ 
				Dim iplusSen As Integer
				Dim i As Integer
				iplusSen = 0
				For i = 1 To Define.gintTeach
					If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then iplusSen = iplusSen + 1
				Next 
				' Next refuses an empty selection or one above 32 teachers; otherwise it sets
				' closetype 1 and closes, and the FormClosing handler does the hand-off.
				If iplusSen = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				Else
					If iplusSen > 32 Then
						MsgBox("選択されている先生の数が多すぎます。一度の授業登録は３０人以下を目安にして登録してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
						Exit Sub
					End If
					closetype = 1
				End If
				Me.Close()
				
			Case 1
				Select Case MsgBox("登録をキャンセルしますか", vbYesNo, "授業・選択授業の新規登録")
					' The dialog is Yes/No, so Yes closes in cancel mode and No stores -1, which
					' the FormClosing handler treats as a request to stay open.
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2
						Me.Close()
					Case MsgBoxResult.Cancel, MsgBoxResult.No
						closetype = -1
				End Select
			Case 2 '全選択 
				For i_comSenPrn1_Index = 1 To Define.gintTeach
					chkSenPrn1(i_comSenPrn1_Index).CheckState = System.Windows.Forms.CheckState.Checked
				Next 
			Case 3 '全解除 
				For i_comSenPrn1_Index = 1 To Define.gintTeach
					chkSenPrn1(i_comSenPrn1_Index).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next 
			' Paging hides indices (PageNow-1)*PagePer+1 to PageNow*PagePer, advances the page
			' wrapping to 1 after PageMax, and shows the new range; with PagePer 40, page 2 covers
			' 41 to 80, and the bound check stops at the last teacher.
			Case 4
				Dim jkl As Integer
				jkl = (PageNow - 1) * PagePer + 1
				For i_comSenPrn1_Index = jkl To PageNow * PagePer
					If i_comSenPrn1_Index > Define.gintTeach Then Exit For
					chkSenPrn1(i_comSenPrn1_Index).Visible = False
					txtSenPrin(i_comSenPrn1_Index).Visible = False
				Next 
				PageNow = PageNow + 1
				If PageMax < PageNow Then
					PageNow = 1
				End If
				jkl = (PageNow - 1) * PagePer + 1
				For i_comSenPrn1_Index = jkl To PageNow * PagePer
					If i_comSenPrn1_Index > Define.gintTeach Then Exit For
					chkSenPrn1(i_comSenPrn1_Index).Visible = True
					txtSenPrin(i_comSenPrn1_Index).Visible = True
				Next 
		End Select
	End Sub
	''' <summary>
	''' Builds the control arrays, sizes the selection array, fills the three filter lists, restores
	''' the font ratio and lays out the grid before wiring the per-control handlers.
	''' </summary>
	Private Sub frmKTeachSEL_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		
		
		comSenPrn1 = New Button(){_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
		' Indexed by font ratio so Option4(7), Option4(10) and Option4(13) reach their buttons
		' directly.
		Option4 = New RadioButton(){Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
		intTjunMax = 0
		CntMake.CheckBoxARM(chkSenPrn1, Define.gintTeach)
		CntMake.TextBoxARM(txtSenPrin, Define.gintTeach)
		chkSenPrn1(0) = _chkSenPrn1_0
		txtSenPrin(0) = _txtSenPrin_0
		' ReDim without Preserve starts every teacher unflagged with order 0, which matches
		' intTjunMax being reset to 0 above.
		ReDim prin.gintSenTeach(Define.gintTeach + 1)
		
		'プレビューボタン削除
		comSenPrn1(5).Visible = False
		
		'検索オプション
		Combo2.Enabled = False
		
		'クリアー
		MainAndSub.sComb2Set(Combo2, "")
		Combo2.Items.Insert(1, "学年指定")
		Combo2.SelectedIndex = 1
		Combo2.Enabled = True
		
		'検索オプション
		Combo1.Enabled = False
		'クリアー
		MainAndSub.sComb1Set(Combo1, "")
		Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
		Combo1.SelectedIndex = 1
		Combo1.Enabled = True
		
		'検索オプション
		Combo3.Enabled = False
		'クリアー
		MainAndSub.sComb3Set(Combo3, "")
		Combo3.Items.Insert(1, "校務ほかの指定")
		Combo3.SelectedIndex = 1
		Combo3.Enabled = True
		
		' The stored ratio defaults to 10; only 7, 10 and 13 have a radio button to select.
		Define.gintFontRatioT = CShort(GetSetting("belneDexT", "SIZE", "FontRatioT", "10"))
		If Define.gintFontRatioT = 13 Or Define.gintFontRatioT = 10 Or Define.gintFontRatioT = 7 Then
			Option4(Define.gintFontRatioT).Checked = True
		End If
		
		LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
		
		Select Case prin.gintPrnBANGO
			Case 1
			Case 4 '長体
			Case 7
			Case 41
				Command1.Left = 360
				comSenPrn1(5).Visible = True
		End Select
		
		PageNow = 1
		' Passes the grid layout values together with the control-placement routine wrapped in a
		' Task, before the handlers are attached and the controls added to the form.
		DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New Task(Sub() frmKTeachSELchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
		Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
		Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
		Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)
		Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
		Me.Controls.AddRange(txtSenPrin)
		Me.Controls.AddRange(chkSenPrn1)
		
	End Sub
	
	''' <summary>
	''' Places each teacher's checkbox and order box: the position within the page is (i-1) Mod
	''' PagePer, its row that value Mod LowPer and its column that value divided by LowPer. It also
	''' restores each box from the stored order and flag.
	''' </summary>
	Private Sub frmKTeachSELchkbox()
		Dim i As Integer
		
		
		For i = 1 To Define.gintTeach
			
			If Define.gintTColorFlg = 0 Then
				chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(i).lngColor)
			End If
			' With LowPer 20 and PagePer at least 22, teacher 22 is at page position 21, which
			' lands in row 1 of column 1.
			chkSenPrn1(i).Top = CInt(1 / 15 * ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 750) / Define.GSngSysFntHRatio)
			' In an integer expression True is -1, so at ratio 7 the column divisor becomes LowPer
			' - 1.
			chkSenPrn1(i).Left = CInt(1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / CShort(LowPer + (Define.gintFontRatioT = 7)) * 20 + 700) / Define.GSngSysFntHRatio)
			chkSenPrn1(i).Text = Trim(Define.Teach(i).strName)
			' Visible only when the teacher's page, Int((i-1)/PagePer) + 1, is the current page.
			chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			chkSenPrn1(i).TabIndex = i
			txtSenPrin(i).Font = FenteRio.NFontSize(txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * Define.gintFontRatioT / 10)
			txtSenPrin(i).Height = CInt(txtSenPrin(0).Height * Define.gintFontRatioT / 10)
			txtSenPrin(i).Width = CInt(txtSenPrin(0).Width * (10 + Define.gintFontRatioT) / 20)
			chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * Define.gintFontRatioT / 10)
			chkSenPrn1(i).Height = CInt(chkSenPrn1(0).Height * Define.gintFontRatioT / 10)
			' The Boolean terms are -1 when true, so widths shrink by 50 whenever the ratio is not
			' 10 and by another 250 at ratio 13.
			chkSenPrn1(i).Width = CInt(chkSenPrn1(0).Width * Define.gintFontRatioT / 10 - (Define.gintFontRatioT <> 10) * 50 - (Define.gintFontRatioT = 13) * 250)
			' Names of 6 or more characters get a tooltip and a font 2 points smaller; 9 or more
			' lose another 1.5 points.
			If Len(Trim(Define.Teach(i).strName)) >= 6 Then
				ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Define.Teach(i).strName))
				chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
				If Len(Trim(Define.Teach(i).strName)) >= 9 Then
					chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
				End If
			End If
			
			txtSenPrin(i).Top = CInt(1 / 15 * ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 750) / Define.GSngSysFntHRatio)
			' Each order box sits directly to the left of its checkbox.
			txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			txtSenPrin(i).TabIndex = i
			txtSenPrin(i).Height = CInt(15 * Define.gintFontRatioT / 10 / Define.GSngSysFntHRatio)
			' Orders outside 1..gintTeach are reset to 0 and shown blank.
			If prin.gintSenTeach(i).iJUN > 0 And prin.gintSenTeach(i).iJUN <= Define.gintTeach Then
				txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
			Else
				prin.gintSenTeach(i).iJUN = 0
				txtSenPrin(i).Text = ""
			End If
			' FLG 0 and 1 map to Unchecked and Checked.
			chkSenPrn1(i).CheckState = prin.gintSenTeach(i).FLG
			
		Next 
		
	End Sub
	''' <summary>
	''' Not bound to the Paint event; called from the font-size handler to redo the layout.
	''' </summary>
	Private Sub frmKTeachSEL_Paint(ByVal eventSender As Object)
		Call DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New Task(Sub() frmKTeachSELchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
	End Sub
	Private Sub frmKTeachSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing
		Dim i As Integer
		Dim ikoi As Integer
		ikoi = 0

        ' A declined cancel keeps the form open and resets closetype, so the following close
        ' proceeds in cancel mode.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If
        ' Flags are copied from the checkboxes on every close.
        For i = 1 To Define.gintTeach
            If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintSenTeach(i).FLG = 1
                ikoi = ikoi + 1
            Else
                prin.gintSenTeach(i).FLG = 0
            End If
        Next

        If closetype = 2 Then
            mdi2020.Instance.Enabled = True
        Else
            ' Handing on needs at least one checked teacher; otherwise the close is cancelled.
            If ikoi = 0 Then
                MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                eventArgs.Cancel = True
                Exit Sub
            Else
                ReDim prin.WKintPrnOptTeach(Define.gintTeach + 1)

                ' Slots 1 to intTjunMax (at most 32) each receive a clone of the teacher holding
                ' that order, with iNum set to the teacher's index; higher slots are cleared. Slot
                ' 0's iNum carries the count, also stored in Define.intTjunMaxMAX.
                If intTjunMax > 32 Then
                    intTjunMax = 32
                End If
                For i = 1 To Define.gintTeach
                    If i <= intTjunMax Then
                        Dim k As Integer
                        For k = 1 To Define.gintTeach
                            If prin.gintSenTeach(k).iJUN = i Then
                                prin.WKintPrnOptTeach(i) = prin.gintSenTeach(k).Clones
                                prin.WKintPrnOptTeach(i).iNum = k
                                Exit For
                            End If
                        Next
                    Else
                        prin.WKintPrnOptTeach(i).FLG = 0
                        prin.WKintPrnOptTeach(i).iNum = 0
                    End If
                Next i
                Define.intTjunMaxMAX = intTjunMax
                prin.WKintPrnOptTeach(0).iNum = intTjunMax
                Me.Visible = False
                ' The lesson form is shown modally from inside this handler, so this form finishes
                ' closing only after that dialog returns.
                frmKLessonSEL.Instance.ShowDialog(mdi2020.Instance)
            End If
        End If
    End Sub
	''' <summary>
	''' The Tag holds the ratio itself (7, 10 or 13); it is saved, then LowPer and PageMax are
	''' recomputed and the grid laid out again.
	''' </summary>
	Private Sub Option4_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = CInt(eventSender.Tag)
			Define.gintFontRatioT = Index
			SaveSetting("belneDexT", "SIZE", "FontRatioT", CStr(Define.gintFontRatioT))
			
			LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
			PageMax = CInt(Int(((Int(Define.gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1))
			frmKTeachSEL_Paint(Me)
		End If
	End Sub
	''' <summary>
	''' Entering an empty order box checks its teacher, which assigns the next order through the
	''' checkbox handler.
	''' </summary>
	Private Sub txtSenPrin_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
		' *****************************************************************
		' *
		' *   機能:        コントロールフォーカス取得事のチェックボックス・テキストボックスチェック処理
		' *   パラメータ:  Index As Integer：テキストのインデックス
		' *   戻り値:      なし
		' *
		' *****************************************************************
		Static BusyExTxt As Boolean
		
		Dim Index As Integer = CInt(eventSender.Tag)
        If BusyExTxt Then
            Exit Sub
        End If
        BusyExTxt = True

        'インデックスナンバーに書かれた時チェックボックスはオン
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Clearing the default buttons lets Enter and Esc reach the KeyPress handler; Leave
        ' restores them.
        AcceptButton = Nothing
        CancelButton = Nothing
        MainAndSub.Text_Sel(txtSenPrin(Index))
        BusyExTxt = False
    End Sub
	''' <summary>
	''' Enter commits the box through the Leave handler; Esc first puts back the stored order and
	''' then commits. Either key then moves focus to Next, and KeyChar becomes Chr(0) with Handled
	''' set so the key is not typed.
	''' </summary>
	Private Sub txtSenPrin_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = CInt(eventSender.Tag)
		If KeyAscii = 13 Then '改行 
			KeyAscii = 0
			txtSenPrin_Leave((txtSenPrin(Index)), New System.EventArgs())
			comSenPrn1(0).Focus()
		ElseIf KeyAscii = 27 Then 'エスケープ 
			txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
			KeyAscii = 0
			txtSenPrin_Leave((txtSenPrin(Index)), New System.EventArgs())
			comSenPrn1(0).Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Clearing the box removes the teacher from the ordering; any other entry is clamped and
	''' applied through gintSenTeachR. The Static flag blocks re-entry when the Enter or Esc path
	''' calls this directly and focus then leaves.
	''' </summary>
	Private Sub txtSenPrin_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
		
		' *****************************************************************
		' *
		' *   機能:        テキストボックスの内容によるチェックボックスオンオフ
		' *   パラメータ:  Index As Integer：イベント発生元テキストボックス
		' *   戻り値:      なし
		' *   機能説明:    テキストボックスの内容によるチェックのオンオフ
		' *
		' *****************************************************************
		Static ExTxtLeave As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
		
		
		If ExTxtLeave Then Exit Sub
		ExTxtLeave = True
		
		'::::::::::::::::::::::::::::::::::::::'
		' 全角数値を半角に変換(Ver.006946追加) '
		'::::::::::::::::::::::::::::::::::::::'
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, vbNarrow)
		
		If txtSenPrin(Index).Text = "" Then
			chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			' Numbers above the current highest order are clamped to it, and numbers below 1
			' (including non-numeric text) are raised to 1.
			If Val(txtSenPrin(Index).Text) > intTjunMax Then
				txtSenPrin(Index).Text = CStr(intTjunMax)
			ElseIf Val(txtSenPrin(Index).Text) < 1 Then
				txtSenPrin(Index).Text = "1"
			End If
			gintSenTeachR(Index)
		End If
		AcceptButton = _comSenPrn1_0
        CancelButton = _comSenPrn1_1
        ExTxtLeave = False
    End Sub
	
    Private Sub frmKTeachSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every control in both arrays.
        Array.ForEach(Me.txtSenPrin, Sub(tBox) tBox.Dispose())
		Array.ForEach(Me.chkSenPrn1, Sub(cBox) cBox.Dispose())
	End Sub
	
	Private Shared _instance As frmKTeachSEL
	
	''' <summary>
	''' Recreates the form when missing or disposed, since a closed form is disposed and cannot be
	''' shown again.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmKTeachSEL
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmKTeachSEL
			End If
			Return _instance
		End Get
	End Property
End Class

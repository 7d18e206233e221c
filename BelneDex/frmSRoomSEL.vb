' Lets the user pick rooms, one checkbox per room, and give each picked room an order number in
' the textbox beside it, keeping the shared gintSenRoom array in step. Checking a box adds the
' room after the current last order. Unchecking it or clearing its textbox removes the room and
' closes the gap. Typing a number moves the room and shifts the rooms in between. After each
' change, sworkSet rebuilds WKintPrnOptRoom in order and lblPaint redraws the summary label. On
' close, closetype decides whether the choice is discarded, the close is refused, or the ordered
' rooms are written into Sentaku(gintSNameSS).CRLT and frmSClassSEL is shown.
Partial Public Class frmSRoomSEL
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Read by FormClosing: 1 after the run button passes its checks, 2 for discard (the default),
	''' 3 to refuse one close and then fall back to 2.
	''' </summary>
	Dim closetype As Integer = 2
	Dim WidthMax As Integer
	Dim PageNow As Integer
	Dim PageLow As Integer
	Dim PageMax As Integer
	Dim PagePer As Integer
	Dim teaRes As Integer
	''' <summary>
	''' Count of rooms that currently hold an order number; it is also the highest order, since
	''' orders run 1..intTjunMax without gaps.
	''' </summary>
	Dim intTjunMax As Integer

	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	Public txtSenPrin() As REMOVEcrlfTextBox

    Private Shared _instance As frmSRoomSEL

    ''' <summary>
    ''' frmSRoomSELクラスの唯一のインスタンスを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns>唯一のインスタンス</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Instance() As frmSRoomSEL
        Get
            ' A new form is built when none exists or the last one was disposed, so each reopening
            ' after a close starts from Load again.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSRoomSEL()
            End If
            Return _instance
        End Get

    End Property
	''' <summary>
	''' Moves room iTD to the order typed in its textbox and shifts only the selected rooms (FLG =
	''' 1) between the old and new positions. Example: moving from 4 to 2 turns rooms at 2 and 3
	''' into 3 and 4; moving from 2 to 4 turns rooms at 3 and 4 into 2 and 3.
	''' </summary>
	Private Sub gintSenRoomR(ByVal iTD As Integer)

		Dim i As Integer	'//ループカウンタ//
		Dim ntmp As Integer	'//新しい順番用ワーク//
		Dim otmp As Integer	'//現在の順番用ワーク//
		'//科目選択で最大多時限の変動あり//

		'//
		'//順番号振り直し//
		'//
		'//現在の順番より手前に移動した場合//
		If gintSenRoom(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			ntmp = CInt(Val(txtSenPrin(iTD).Text))
			otmp = gintSenRoom(iTD).iJUN
			For i = 1 To gintRoom
				If gintSenRoom(i).FLG = 1 Then
					' The range excludes otmp itself, so iTD is not shifted before it receives
					' ntmp.
					If gintSenRoom(i).iJUN >= ntmp And gintSenRoom(i).iJUN < otmp Then
						gintSenRoom(i).iJUN = gintSenRoom(i).iJUN + 1
						txtSenPrin(i).Text = CStr(gintSenRoom(i).iJUN)
					End If
				End If
			Next 
			gintSenRoom(iTD).iJUN = ntmp
			'//現在の順番より後に移動した場合//
		ElseIf gintSenRoom(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then 
			otmp = gintSenRoom(iTD).iJUN
			ntmp = CInt(Val(txtSenPrin(iTD).Text))
			For i = 1 To gintRoom
				If gintSenRoom(i).FLG = 1 Then
					If gintSenRoom(i).iJUN > otmp And gintSenRoom(i).iJUN <= ntmp Then
						gintSenRoom(i).iJUN = gintSenRoom(i).iJUN - 1
						txtSenPrin(i).Text = CStr(gintSenRoom(i).iJUN)
					End If
				End If
			Next 
			gintSenRoom(iTD).iJUN = ntmp
		End If
	End Sub

	''' <summary>
	''' Removes room iTD from the order and moves every later room up by one, then recomputes
	''' intTjunMax. Example: orders 1,2,3 with room 2 removed become 1,2 and intTjunMax becomes 2.
	''' </summary>
	Private Sub gintSenRoomD(ByVal iTD As Integer)

		Dim i As Integer
		Dim ctmp As Integer
		Dim otmp As Integer
		'//選択中から登録中に移動の場合//
		'//順番号を0にし選択中のフラグをリセットする//

		'//
		'//順番号振り直し//
		'//
		'//現在の順番より後のものを1づつ繰り上げる//
		ctmp = gintSenRoom(iTD).iJUN
		gintSenRoom(iTD).iJUN = 0
		gintSenRoom(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		'//今の最大順番を取得する//
		otmp = 0
		For i = 1 To gintRoom
			' iTD was already reset to 0, so only rooms after the removed order match here.
			If ctmp <= gintSenRoom(i).iJUN Then
				gintSenRoom(i).iJUN = gintSenRoom(i).iJUN - 1
				txtSenPrin(i).Text = CStr(gintSenRoom(i).iJUN)
			End If
			If gintSenRoom(i).iJUN > otmp Then
				otmp = gintSenRoom(i).iJUN
			End If
		Next 
		intTjunMax = otmp

	End Sub

	''' <summary>
	''' Builds WKintPrnOptRoom so that slot i holds a copy of the room whose order is i, with iNum
	''' set to that room's index. Example: rooms 7 and 3 with orders 1 and 2 give slot 1 = room 7,
	''' slot 2 = room 3 and slot 0.iNum = 2.
	''' </summary>
	Private Sub sworkSet()

		Dim i, j As Integer

		ReDim WKintPrnOptRoom(gintRoom + 1)
		WKintPrnOptRoom(0).iNum = 0
		For i = 1 To gintRoom
			' Slots past the last order are cleared so that entries from a longer earlier
			' selection do not remain.
			If i <= intTjunMax Then
				For j = 1 To gintRoom
					If gintSenRoom(j).iJUN = i Then
						WKintPrnOptRoom(i) = gintSenRoom(j).Clones()
						WKintPrnOptRoom(i).iNum = j
						Exit For
					End If
				Next 
			Else
				WKintPrnOptRoom(i).FLG = 0
				WKintPrnOptRoom(i).iNum = 0
			End If
		Next 
		' intTjunMaxMAX only ever grows; it keeps the largest count seen so far.
		If intTjunMax > intTjunMaxMAX Then
			intTjunMaxMAX = intTjunMax
		End If
		' Slot 0 carries the count of ordered rooms, which lblPaint reads as its room limit.
		WKintPrnOptRoom(0).iNum = intTjunMax

	End Sub

	''' <summary>
	''' Builds LblTeach as teacher(lesson:room) entries joined by "、", pairing teacher i with lesson
	''' j and room i. If lessons outnumber teachers, the last teacher lists all remaining lessons.
	''' Example: 2 teachers, 3 lessons and 1 room give "T1(L1:R1)、T2(L2:R1、L3:R1)".
	''' </summary>
	Private Sub lblPaint()
		Dim i, j As Integer
		Dim RRR As String

		j = 1
		LblTeach.Text = " "
		RRR = ""
		For i = 1 To WKintPrnOptTeach(0).iNum
			If i <= WKintPrnOptRoom(0).iNum Then
				' RRR is not reset, so teachers beyond the room count reuse the last room name.
				RRR = ":" & Trim(Room(WKintPrnOptRoom(i).iNum).strName)
			End If

			If i <> WKintPrnOptTeach(0).iNum Then

				LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(i).iNum).strName) & "(" & Trim(Lesson(WKintPrnOptLesson(j).iNum).strName) & RRR & ")"
				LblTeach.Text = LblTeach.Text & "、"
			Else
				' For the last teacher, lessons left over from j onward are all placed inside that
				' teacher's parentheses.
				If j < WKintPrnOptLesson(0).iNum Then
					LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(i).iNum).strName) & "("
					For j = i To WKintPrnOptLesson(0).iNum
						LblTeach.Text = LblTeach.Text & Trim(Lesson(WKintPrnOptLesson(j).iNum).strName)
						If j < WKintPrnOptLesson(0).iNum Then
							LblTeach.Text = LblTeach.Text & RRR & "、"
						End If
					Next 
					LblTeach.Text = LblTeach.Text & RRR & ")"
				Else
					LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(i).iNum).strName) & "(" & Trim(Lesson(WKintPrnOptLesson(j).iNum).strName) & RRR & ")"
				End If
			End If
			If j < WKintPrnOptLesson(0).iNum Then
				j = j + 1
			End If
		Next 
	End Sub

	''' <summary>
	''' Tag holds the row index. Index 0 is the template control copied for layout and is ignored.
	''' </summary>
	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = CInt(eventSender.Tag)
		If Index = 0 Then Exit Sub

		If chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
			gintSenRoom(Index).FLG = 1
			If gintSenRoom(Index).iJUN > 0 Then
				txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			Else
				' A room that has no order yet is appended after the current last one; a room that
				' already has an order keeps it.
				intTjunMax = intTjunMax + 1
				gintSenRoom(Index).iJUN = intTjunMax
				txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			End If
		Else
			gintSenRoomD(Index)
		End If
		sworkSet()
		lblPaint()
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Call subHELPOpen("html/05051xwx.htm")
	End Sub

	''' <summary>
	''' Tag selects the action: 0 runs, 1 cancels, 2 checks all, 3 unchecks all, 4 shows the next
	''' page.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click, _comSenPrn1_4.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim cntCHK As Integer
		Dim TTTT As Integer
		Dim Ret As MsgBoxResult
		Select Case Index
			Case 0 '//実行ボタン選択
				'//選択された場合//
				'//CheckboxのVisible=TrueがCheckかを調べて分岐//
				'//選択Flgのセット//
				cntCHK = 0
				For TTTT = 1 To gintRoom
					If chkSenPrn3(TTTT).CheckState = System.Windows.Forms.CheckState.Checked Then
						cntCHK = cntCHK + 1
					End If
				Next 
				If cntCHK = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				' Fifty is also the cap FormClosing applies to intTjunMax before writing CRLT.
				If cntCHK > 50 Then
					MsgBox("選択されている教室の数が多すぎます。一つの選択授業には５０以下を目安にして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				closetype = 1
				Me.Close()
			Case 1 '//Cancelボタン選択
				Ret = MsgBox("選択授業の登録／変更をキャンセルしますか", MsgBoxStyle.YesNo, "選択授業の新規登録／変更")
				Select Case Ret
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2
						Me.Close()
					' The form stays open, but closetype stays 3, so the next close attempt is
					' refused once and closetype is reset to 2.
					Case MsgBoxResult.No, MsgBoxResult.Cancel
						closetype = 3
				End Select
			Case 2    '//全ON指示選択
				' Each state change runs chkSenPrn3_CheckStateChanged, so newly checked rooms
				' receive orders in room index order.
				For TTTT = 1 To gintRoom
					chkSenPrn3(TTTT).CheckState = System.Windows.Forms.CheckState.Checked
				Next 
			Case 3    '//全OFF指示選択
				For TTTT = 1 To gintRoom
					chkSenPrn3(TTTT).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next 
			Case 4    '//頁切り替え選択
				' Hides the current page's rows and then shows the next page's rows, wrapping from
				' PageMax back to 1. Example: with PagePer 40, moving to page 2 shows rows 41 to
				' 80.
				For TTTT = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If TTTT > gintRoom Then Exit For
					chkSenPrn3(TTTT).Visible = False
					txtSenPrin(TTTT).Visible = False
				Next 
				PageNow = PageNow + 1
				If PageMax < PageNow Then PageNow = 1
				For TTTT = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If TTTT > gintRoom Then Exit For
					chkSenPrn3(TTTT).Visible = True
					txtSenPrin(TTTT).Visible = True
				Next 
				System.Windows.Forms.Application.DoEvents()
		End Select


		System.Windows.Forms.Application.DoEvents()

	End Sub

	Private Sub frmSRoomSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Dim i, j As Integer
		Dim rRoom As Integer

		'//科目選択から表示モードの時//
		intTjunMax = 0

		'// チェックボックス配列の初期化
		CntMake.CheckBoxARM(chkSenPrn3, gintRoom)
		CntMake.TextBoxARM(txtSenPrin, gintRoom)
		'//会議の場合　先生の名前の代わりに、会議の名前をセットする//
		If gintSNameSFlg = 8 Then
			Me.Text = "会議の教室設定"

			rRoom = 0
			j = 0

			For i = 1 To gintRoom
				If Trim(Room(i).strName) = Trim(Sentaku(gintSNameSS).strName) Then
					rRoom = i
					Exit For
				End If
			Next 
			For i = 1 To gintRoom
				If Trim(Room(i).strName) = Trim(Sentaku(gintSNameSS).strName) Or Trim(Room(i).strName) = "会議" Or Trim(Room(i).strName) = "会議室" Then
					j = i
					Exit For
				End If
			Next 
		End If

		chkSenPrn3(0) = _chkSenPrn1_0
		txtSenPrin(0) = _txtSenPrin_0
		' Clears all selection flags and orders before the layout routine fills the controls from
		' them.
		ReDim gintSenRoom(gintRoom + 1)
		_comSenPrn1_5.Visible = False
		Select Case gintPrnBANGO
			Case 41
				Command1.Left = 360
				_comSenPrn1_5.Visible = True
			Case Else
				'処理なし
		End Select
		' Paging values are handed to DialogDesigner.DialogDesign, which receives
		' frmSRoomSELchkbox as a Task for placing the rows.
		PageNow = 1
		'// 画面の表示状況を設定する
		DialogDesigner.DialogDesign(Me, 554, 500, 500, 500, chkSenPrn3, _comSenPrn1_4, 10, gintRoom, New Task(AddressOf frmSRoomSELchkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

		' rRoom stays 0 when no room name matches the meeting name; the template checkbox is then
		' set, and its handler ignores index 0.
		If gintSNameSFlg = 8 Then
			'//会議の場合は一つのみ選択可能なので//
			chkSenPrn3(rRoom).CheckState = System.Windows.Forms.CheckState.Checked
		End If

		' Rooms stored in the referenced entry are checked in CRLT order, so when the change
		' handler is attached their orders follow that same sequence.
		If gintSansyo > 0 Then
			' 2017/06/09 キャストエラーが起きるため追記
			For i = 1 To Sentaku(gintSansyo).intCRLTMAX
				If chkSenPrn3(Sentaku(gintSansyo).CRLT(i).intR).CheckState = System.Windows.Forms.CheckState.Unchecked Then
					chkSenPrn3(Sentaku(gintSansyo).CRLT(i).intR).CheckState = System.Windows.Forms.CheckState.Checked
				End If
			Next

		End If

		Call CntMake.ReduceTextLength(chkSenPrn3, 16)
		Me.Controls.AddRange(chkSenPrn3)
		Me.Controls.AddRange(txtSenPrin)
        ' Brings the textboxes to the front so they are not covered by neighbouring checkboxes.
        For i = 1 To gintRoom
            Me.txtSenPrin(i).BringToFront()
        Next

		Me.Enabled = True
		Me.ResumeLayout(False)
		sworkSet()
		lblPaint()

	End Sub

	''' <summary>
	''' Places rows in columns of 20 within each page and fills text, colour, order and check state
	''' from the shared arrays.
	''' </summary>
	Private Sub frmSRoomSELchkbox()

		Dim i As Integer

		For i = 1 To gintRoom
			If gintLColorFlg = 0 Then
				chkSenPrn3(i).ForeColor = ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn3(i).ForeColor = ColorTranslator.FromOle(Room(i).lngColor)
			End If
			' Coordinates are in twips divided by 15 and by the font ratio. Example: i = 25 with
			' PagePer 40 gives row 5 (top (5*280+900)/15) and column 2 (left (2*1700-1000)/15 =
			' 160).
			chkSenPrn3(i).Top = 1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 280 + 900) / GSngSysFntHRatio
			chkSenPrn3(i).Left = 1 / 15 * ((Int(((i - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio
			chkSenPrn3(i).Text = Trim(Room(i).strName)
			chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			chkSenPrn3(i).TabIndex = i
			chkSenPrn3(i).Height = chkSenPrn3(0).Height
			' Names of 6 or more characters get a tooltip and a font 2 points smaller; names of 9
			' or more lose a further 1.5 points.
			If Len(Trim(Room(i).strName)) >= 6 Then
				Me.ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Room(i).strName))
				chkSenPrn3(i).Font = FenteRio.NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
				If Len(Trim(Room(i).strName)) >= 9 Then
					chkSenPrn3(i).Font = FenteRio.NFontSize(chkSenPrn3(i).Font, CSng(chkSenPrn3(i).Font.SizeInPoints - 1.5))
				End If
			End If

			txtSenPrin(i).Width = txtSenPrin(0).Width
			chkSenPrn3(i).Width = chkSenPrn3(0).Width
			txtSenPrin(i).Top = 1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 280 + 900) / GSngSysFntHRatio
			txtSenPrin(i).Left = chkSenPrn3(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			txtSenPrin(i).TabIndex = i
			txtSenPrin(i).Height = txtSenPrin(0).Height

			' An order outside 1..gintRoom is treated as none and reset to 0.
			If gintSenRoom(i).iJUN > 0 And gintSenRoom(i).iJUN <= gintRoom Then
				txtSenPrin(i).Text = CStr(gintSenRoom(i).iJUN)
			Else
				gintSenRoom(i).iJUN = 0
				txtSenPrin(i).Text = ""
			End If
			chkSenPrn3(i).CheckState = gintSenRoom(i).FLG
			' Each handler is removed before it is added, so repeated layout calls leave exactly
			' one subscription per control.
			RemoveHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
			RemoveHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
			RemoveHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
			AddHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
			AddHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
			AddHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
			RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf Me.chkSenPrn3_CheckStateChanged
			AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf Me.chkSenPrn3_CheckStateChanged
		Next 
	End Sub

	Private Sub frmSRoomSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

		Try

			Dim i, j As Integer

			' Flags are taken from the checkboxes first, so every branch below sees the final
			' selection.
			For i = 1 To gintRoom
				If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
					gintSenRoom(i).FLG = 1
				Else
					gintSenRoom(i).FLG = 0
				End If
			Next 
			' Discard path: sItteModosi is called, the parent grid is redrawn, and the main window
			' is enabled again.
			If closetype = 2 Then
				Call sItteModosi()
				frmSJyugyo.Instance.grdSJyu_ALL()
				frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
				mdi2020.Instance.Enabled = True
			ElseIf closetype = 3 Then 
				eventArgs.Cancel = True
				closetype = 2
			Else

				ReDim WKintPrnOptRoom(gintRoom + 1)
				' This repeats sworkSet, but caps the count at 50 first.
				If intTjunMax > 50 Then
					intTjunMax = 50
				End If
				For i = 1 To gintRoom
					If i <= intTjunMax Then
						For j = 1 To gintRoom
							If gintSenRoom(j).iJUN = i Then
								WKintPrnOptRoom(i) = gintSenRoom(j).Clones()
								WKintPrnOptRoom(i).iNum = j
								Exit For
							End If
						Next 
					Else
						WKintPrnOptRoom(i).FLG = 0
						WKintPrnOptRoom(i).iNum = 0
					End If
				Next 
				If intTjunMax > intTjunMaxMAX Then
					intTjunMaxMAX = intTjunMax
				End If
				WKintPrnOptRoom(0).iNum = intTjunMax
				' intCRLTMAX only grows. Slots after the new count are first zeroed and then
				' filled with the room before them. Example: intCRLTMAX 5 with rooms A, B, C gives
				' A, B, C, C, C.
				If Sentaku(gintSNameSS).intCRLTMAX < intTjunMax Then
					Sentaku(gintSNameSS).intCRLTMAX = intTjunMax
				End If
				For i = 1 To Sentaku(gintSNameSS).intCRLTMAX
					If i <= intTjunMax Then
						Sentaku(gintSNameSS).CRLT(i).intR = WKintPrnOptRoom(i).iNum
						Sentaku(gintSNameSS).CRLT(i).jFlg = Sentaku(gintSNameSS).CRLT(0).jFlg
					Else
						Sentaku(gintSNameSS).CRLT(i).intR = 0
					End If
				Next 
				If Sentaku(gintSNameSS).intCRLTMAX > intTjunMax Then
					For i = intTjunMax + 1 To Sentaku(gintSNameSS).intCRLTMAX
						Sentaku(gintSNameSS).CRLT(i).intR = Sentaku(gintSNameSS).CRLT(i - 1).intR
					Next 
				End If
				' The grid is sized to the order count plus 2 rows before frmSClassSEL is opened
				' modally.
				Me.Visible = False

				'// グリッド行数を設定
				frmSJyugyo.Instance.grdSJyu.RowCount = intTjunMax + 2

				'//全RECの選択を解除してから//
				frmSJyugyo.Instance.grdSJyu_ALL()

				frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
				'// 2013/02/27 st 閉じる際に結合授業の設定が発生画面も表示するように処理を追加
				frmSClassSEL.Instance.ShowDialog(mdi2020.Instance)
			End If
		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' The Static flag blocks re-entry while checking the box raises further events.
	''' </summary>
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static Entered As Boolean
        Dim Index As Integer = CInt(eventSender.Tag)
        If Entered Then Exit Sub
        Entered = True


		' Entering an empty textbox checks its room, which gives it the next order number.
		If txtSenPrin(Index).Text = "" Then
			chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Checked
		End If

		' Accept and cancel buttons are removed while typing, so Enter and Esc reach KeyPress
		' instead of pressing the run or cancel buttons; Leave restores them.
		Me.AcceptButton = Nothing
		Me.CancelButton = Nothing
		Text_Sel(txtSenPrin(Index)) '全選択
		Entered = False
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)
        ' Enter commits the value through the Leave logic. Esc first restores the stored order and
        ' then commits.
        If KeyAscii = 13 Then
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			_comSenPrn1_0.Focus()
		ElseIf KeyAscii = 27 Then 
			txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			_comSenPrn1_0.Focus()
		End If
		' Setting the key to Chr(0) and Handled to True stops Enter or Esc from being inserted
		' into the text.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Commits a typed order. The Static flag blocks re-entry when Leave is called directly from
	''' KeyPress and then by focus events.
	''' </summary>
	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static Called As Boolean
        Dim Index As Integer = CInt(eventSender.Tag)
        If Called Then Exit Sub
        Called = True

		' Full-width digits are converted to narrow ones so that Val can read them.
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)
		' Clearing the textbox unchecks the room, which removes its order.
		If txtSenPrin(Index).Text = "" Then
			chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			'上限をオーバーしようとしたらオーバー分を表示
			If Val(txtSenPrin(Index).Text) > intTjunMax Then
				' Values above the current count are clamped to it. Example: with three ordered
				' rooms, typing 7 becomes 3.
				txtSenPrin(Index).Text = CStr(intTjunMax)
			End If
			' A value below 1, or one that is not a number, falls back to the room's stored order.
			If Val(txtSenPrin(Index).Text) < 1 Then
				txtSenPrin(Index).Text = CStr(gintSenRoom(Index).iJUN)
			End If
			'//iJUNをセットしなおす//
			gintSenRoomR(Index)
		End If
		Me.AcceptButton = _comSenPrn1_0
		Me.CancelButton = _comSenPrn1_1
		sworkSet()
		lblPaint()
		Called = False
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub frmSRoomSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' The arrays are filled with controls created in Load and are disposed here with the form.
		Array.ForEach(Of CheckBox)(chkSenPrn3, Sub(chb As CheckBox) chb.Dispose())
		Array.ForEach(Of REMOVEcrlfTextBox)(txtSenPrin, Sub(txb As REMOVEcrlfTextBox) txb.Dispose())
	End Sub
End Class

' Lets the user tick teachers and give each ticked teacher a position in an ordered list. The
' chosen teachers and their order are then written back into the shared selection data when the
' dialog closes with OK. Each per-teacher checkbox is paired with a text box holding its position.
' Ticking a box appends the teacher at intTjunMax + 1, unticking removes it and closes the gap,
' and typing a number moves the teacher there while shifting the others. FormClosing turns the
' order numbers into the CRLT list of Sentaku(gintSNameSS), refreshes frmSJyugyo and opens the
' next selection dialog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Threading
Imports System.Threading.Tasks

Partial Public Class frmSTeachSEL
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Decides what FormClosing does: 1 commits the selection (OK), 2 undoes it (Cancel or any
	''' other close), and 3 cancels the close once and then reverts to 2.
	''' </summary>
	Private closetype As Integer = 2
	''' <summary>
	''' Paging and layout values: LowPer is rows per column, PagePer controls per page, PageNow the
	''' visible page (1-based), PageMax the page count.
	''' </summary>
	Private WidthMax, PagePer, PageMax, PageLow, PageNow, LowPer As Integer
	''' <summary>
	''' intTjunMax is the highest order number in use; a newly ticked teacher gets intTjunMax + 1.
	''' </summary>
	Private teaRes, intTjunMax As Integer
	''' <summary>
	''' Element 0 is the designer-placed template: its font and size are the base for scaling, and
	''' handlers ignore Tag 0.
	''' </summary>
	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	Public txtSenPrin() As REMOVEcrlfTextBox
	Private Shared _instance As frmSTeachSEL

	Public Shared ReadOnly Property Instance As frmSTeachSEL
		Get
			' Rebuilt after the form has been closed and disposed, so callers always get a usable
			' form.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmSTeachSEL
			End If

			Return _instance
		End Get
	End Property

	''' <summary>
	''' Moves teacher iTD from its stored position to the number in its text box, which
	''' txtSenPrin_Leave has already clamped. Moving earlier, 5 to 2: flagged teachers at 2, 3 and 4
	''' become 3, 4 and 5. Moving later, 2 to 5: those at 3, 4 and 5 become 2, 3 and 4. Teacher iTD
	''' never matches its own range test, so it is changed only by the final assignment.
	''' </summary>
	Private Sub gintSenTeachR(ByVal iTD As Integer)
		'順番追加　前側を判定してからの方がスムーズ



		Dim iTCnt, Ija, iJun As Integer


		If prin.gintSenTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			Ija = Val(txtSenPrin(iTD).Text)
			iJun = prin.gintSenTeach(iTD).iJUN
			For iTCnt = 1 To Define.gintTeach
				If prin.gintSenTeach(iTCnt).FLG = 1 Then
					If prin.gintSenTeach(iTCnt).iJUN >= Ija And prin.gintSenTeach(iTCnt).iJUN < iJun Then
						prin.gintSenTeach(iTCnt).iJUN = prin.gintSenTeach(iTCnt).iJUN + 1
						txtSenPrin(iTCnt).Text = CStr(prin.gintSenTeach(iTCnt).iJUN)
					End If
				End If
			Next

			prin.gintSenTeach(iTD).iJUN = Ija
		Else
			If prin.gintSenTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
				Ija = prin.gintSenTeach(iTD).iJUN
				iJun = Val(txtSenPrin(iTD).Text)
				For iTCnt = 1 To Define.gintTeach
					If prin.gintSenTeach(iTCnt).FLG = 1 Then
						If prin.gintSenTeach(iTCnt).iJUN > Ija And prin.gintSenTeach(iTCnt).iJUN <= iJun Then
							prin.gintSenTeach(iTCnt).iJUN = prin.gintSenTeach(iTCnt).iJUN - 1
							txtSenPrin(iTCnt).Text = CStr(prin.gintSenTeach(iTCnt).iJUN)
						End If
					End If
				Next

				prin.gintSenTeach(iTD).iJUN = iJun
			End If
		End If
	End Sub

	''' <summary>
	''' Removes teacher iTD from the order and closes the gap: every entry at or after the removed
	''' position moves down one. intTjunMax becomes the highest remaining position, so removing 2
	''' from 1..4 gives 1..3 and a max of 3.
	''' </summary>
	Private Sub gintSenTeachD(ByVal iTD As Integer)
		Dim iTCnt, Ija, jjCnt As Integer

		Ija = prin.gintSenTeach(iTD).iJUN
		prin.gintSenTeach(iTD).iJUN = 0 : prin.gintSenTeach(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""

		'順番削除
		jjCnt = 0
		For iTCnt = 1 To Define.gintTeach
			If Ija <= prin.gintSenTeach(iTCnt).iJUN Then
				prin.gintSenTeach(iTCnt).iJUN = prin.gintSenTeach(iTCnt).iJUN - 1
				txtSenPrin(iTCnt).Text = CStr(prin.gintSenTeach(iTCnt).iJUN)
			End If
			If jjCnt < prin.gintSenTeach(iTCnt).iJUN Then jjCnt = prin.gintSenTeach(iTCnt).iJUN
		Next

		intTjunMax = jjCnt

	End Sub

	''' <summary>
	''' Ticking appends the teacher at the end unless it still holds a position; unticking removes
	''' it. Bulk ticking from combos, search, select-all or Load therefore numbers teachers in the
	''' order they are ticked.
	''' </summary>
	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag

		If Index = 0 Then
			Exit Sub
		Else


			If chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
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


		End If
	End Sub
	''' <summary>
	''' Index 1 is the prompt item inserted in Load, so only later items act. Load disables the
	''' combo while filling it, so filling does not trigger this prompt. On OK, each teacher whose
	''' strZoku2 contains the item text, ignoring case, is ticked, and the check handler appends its
	''' order number.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged

		If Combo1.Enabled = False Then Exit Sub

		Dim H As Integer
		Select Case Combo1.SelectedIndex
			Case Is > 1
				Select Case MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
					Case MsgBoxResult.Ok
						For H = 1 To Define.gintTeach
							If InStr(1, Teach(H).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
								chkSenPrn3(H).CheckState = System.Windows.Forms.CheckState.Checked
							End If
						Next H
					Case MsgBoxResult.Cancel

				End Select
		End Select
	End Sub
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged

		If Combo2.Enabled = False Then Exit Sub

		' Addcheck is 2 when nothing was confirmed, 0 when confirmed with no match (shows the
		' not-found message), and 1 when at least one teacher was ticked.
		Dim H, Addcheck As Integer
		Addcheck = 2
		If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
				Case MsgBoxResult.Ok
					Addcheck = 0
					For H = 1 To Define.gintTeach
						If InStr(1, Teach(H).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn3(H).CheckState = System.Windows.Forms.CheckState.Checked
							Addcheck = 1
						End If
					Next H
				Case MsgBoxResult.Cancel

			End Select
		End If
		If Addcheck = 0 Then MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
	End Sub
	''' <summary>
	''' Same as the grade combo but matches strZoku4; no not-found message is shown here.
	''' </summary>
	Private Sub Combo3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo3.SelectedIndexChanged

		If Combo3.Enabled = False Then Exit Sub

		Dim H, Addcheck As Integer
		Addcheck = 2
		If Combo3.SelectedIndex > 1 Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "校務ほかの指定")
				Case MsgBoxResult.Ok
					Addcheck = 0
					For H = 1 To Define.gintTeach
						If InStr(1, Teach(H).strZoku4, Trim(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn3(H).CheckState = System.Windows.Forms.CheckState.Checked
							Addcheck = 1
						End If
					Next H
				Case MsgBoxResult.Cancel

			End Select
		End If
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		subHELPOpen("html/05051xwx.htm")

	End Sub
	Private SearchBusy As Boolean
	''' <summary>
	''' SearchBusy blocks re-entry while the input box is open. An empty answer does nothing, and
	''' every teacher whose trimmed name contains the trimmed key is ticked.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		If SearchBusy = True Then Exit Sub
		SearchBusy = True

		Dim i As Integer
		On Error Resume Next

		If Define.gintTeach > 0 Then
			Dim keysubect As String
			Dim sjunsts As Integer = vbFalse
			keysubect = FenteRio.InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & _
				"名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", "", -1, -1)
			If keysubect <> "" Then
				For i = 1 To Define.gintTeach

					If InStr(Trim(Teach(i).strName), Trim(keysubect)) Then
						sjunsts = vbTrue
						chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
					End If
				Next i
				If sjunsts = vbFalse Then
					MsgBox("[" & keysubect & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
				End If
			End If
		End If

		SearchBusy = False
		Application.DoEvents()

	End Sub
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click

		'現在選択されている個数をカウントし、もし一定数以上だったら警告を表示する
		Dim intCNT, intChked As Integer
		' The button's Tag selects the action: 0 OK, 1 Cancel, 2 tick all, 3 untick all, 4 next
		' page.
		Select Case eventSender.Tag

			Case 0 : 'OKボタン

				intChked = 0
				For intCNT = 1 To Define.gintTeach
					If chkSenPrn3(intCNT).CheckState = System.Windows.Forms.CheckState.Checked Then intChked = intChked + 1
				Next intCNT
				' OK closes only when between 1 and 50 teachers are ticked; otherwise the form
				' stays open.
				If intChked = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください") : Exit Sub
				Else
					If intChked > 50 Then
						MsgBox("選択されている先生の数が多すぎます。一つの選択授業には５０人以下を目安にして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください") : Exit Sub
					End If
				End If

				closetype = 1 : Me.Close()

			Case 1 :  'cnlボタン
				'キャンセルのときフラグをクリア
				Select Case MsgBox("選択授業の登録／変更をキャンセルしますか", MsgBoxStyle.YesNo, "選択授業の新規登録／変更")
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2 : GYOJIFLG = 2 : Me.Close()
					Case MsgBoxResult.No
						' "No" sets closetype 3 so that a close already under way is cancelled
						' once in FormClosing.
						closetype = 3 : Exit Sub
				End Select

			Case 2 : 'すべて選択
				' Element 0 is included, but its handler ignores Tag 0. The others are numbered in
				' index order after teachers that already have a position.
				Array.ForEach(chkSenPrn3, Sub(chb) chb.CheckState = System.Windows.Forms.CheckState.Checked)


			Case 3 :  'すべて解除
				Array.ForEach(chkSenPrn3, Sub(chb) chb.CheckState = System.Windows.Forms.CheckState.Unchecked)

			Case 4

				' Hides the current page's range, for example 41..80 for PageNow 2 with PagePer
				' 40. It then advances, wrapping after PageMax back to 1, and shows the new range,
				' clipped at gintTeach.
				For intCNT = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If intCNT > Define.gintTeach Then Exit For

					chkSenPrn3(intCNT).Visible = False
					txtSenPrin(intCNT).Visible = False
				Next intCNT

				PageNow = PageNow + 1
				If PageMax < PageNow Then PageNow = 1
				For intCNT = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If intCNT > Define.gintTeach Then Exit For

					chkSenPrn3(intCNT).Visible = True
					txtSenPrin(intCNT).Visible = True
				Next intCNT

				Application.DoEvents()

		End Select

	End Sub

	Private Sub frmSTeachSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		intTjunMax = 0

		Me.SuspendLayout()

		' gintSNameSFlg picks the title, and in FormClosing it also decides which dialog follows
		' OK.
		If gintSNameSFlg = 8 Then
			Me.Text = "会議の先生設定"
		ElseIf gintSNameSFlg = 9 Or gintSNameSFlg = 10 Then
			Me.Text = "行事に加わる先生の設定"
		Else
			Me.Text = "選択・合同・展開授業の先生設定"
		End If

		CntMake.CheckBoxARM(chkSenPrn3, Define.gintTeach)
		CntMake.TextBoxARM(txtSenPrin, Define.gintTeach)
		chkSenPrn3(0) = _chkSenPrn1_0
		txtSenPrin(0) = _txtSenPrin_0

		' The per-teacher flag and order array is sized for indexes 1..gintTeach.
		ReDim gintSenTeach(Define.gintTeach + 1)

		_comSenPrn1_5.Visible = False

		Combo2.Enabled = False : sComb2Set(Combo2, "") : Combo2.Items.Insert(1, "学年指定") : Combo2.SelectedIndex = 1 : Combo2.Enabled = True
		Combo1.Enabled = False : sComb1Set(Combo1, "") : Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定") : Combo1.SelectedIndex = 1 : Combo1.Enabled = True
		Combo3.Enabled = False : sComb3Set(Combo3, "") : Combo3.Items.Insert(1, "校務ほかの指定") : Combo3.SelectedIndex = 1 : Combo3.Enabled = True

		gintFontRatioT = CShort(GetSetting("belneDexT", "SIZE", "FontRatioT", 10))
		Select Case gintFontRatioT
			Case 7 : _Option4_7.Checked = True
			Case 13 : _Option4_13.Checked = True
			Case Else : _Option4_10.Checked = True
		End Select
		' Rows per column shrink as the font grows: ratio 7 gives 26, 10 gives 20, 13 gives 14.
		LowPer = 20 + 2 * (10 - gintFontRatioT)

		Select Case gintPrnBANGO
			Case 1 : PageLow = 19

			Case 4 : PageLow = 18

			Case 7 : PageLow = 19
			Case 41 : Command1.Left = 360 : _comSenPrn1_5.Visible = True : PageLow = 19

		End Select

		PageNow = 1

		DialogDesigner.DialogDesign(Me, 554, 500, 1200, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioT, gintTeach, New System.Threading.Tasks.Task(AddressOf frmSTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)


		' Pre-ticks the teachers already stored in Sentaku(gintSansyo) in CRLT order, so a teacher
		' without an earlier position gets a number that follows that order.
		If gintSansyo > 0 Then
			Dim cCnt As Integer
			For cCnt = 1 To Sentaku(gintSansyo).intCRLTMAX
				If chkSenPrn3(Sentaku(gintSansyo).CRLT(cCnt).intT).CheckState = System.Windows.Forms.CheckState.Unchecked Then
					chkSenPrn3(Sentaku(gintSansyo).CRLT(cCnt).intT).CheckState = System.Windows.Forms.CheckState.Checked
				End If
			Next
		End If


		CntMake.ReduceTextLength(chkSenPrn3, 16)


		Me.Controls.AddRange(txtSenPrin)

		Me.Controls.AddRange(chkSenPrn3)

		Dim i As Integer
		For i = 1 To Define.gintTeach
			' Keeps each order box drawn above the checkboxes next to it.
			txtSenPrin(i).BringToFront()
		Next

		Me.Enabled = True

		Me.ResumeLayout(False)

	End Sub

	''' <summary>
	''' Lays out, labels and restores every teacher's checkbox and order box. Check handlers are
	''' detached while CheckState is restored from FLG, so restoring does not append order numbers.
	''' The text-box handlers are detached while positions are filled in.
	''' </summary>
	Private Sub frmSTeachSELchkbox()
		Dim i As Integer

		For i = 1 To Define.gintTeach

			If gintTColorFlg = 0 Then
				chkSenPrn3(i).ForeColor = ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn3(i).ForeColor = ColorTranslator.FromOle(Teach(i).lngColor)
			End If


			' Row = ((i-1) Mod PagePer) Mod LowPer, in twips, converted to pixels by dividing by
			' 15. With LowPer 20 and a ratio of 1, row 3 gives (840 + 750) / 15 = 106.
			chkSenPrn3(i).Top = 1 / 15 * ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 750) / GSngSysFntHRatio

			' Column = Int(((i-1) Mod PagePer) / LowPer). The comparison is -1 when true, so ratio
			' 7 divides by LowPer - 1 and gets slightly wider columns.
			chkSenPrn3(i).Left = 1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioT = 7)) * 20 + 700) / GSngSysFntHRatio

			chkSenPrn3(i).Text = Trim(Teach(i).strName)
			chkSenPrn3(i).Visible = CBool(Int((i - 1) / PagePer) + 1 = PageNow)
			chkSenPrn3(i).TabIndex = i

			chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioT / 10)

			chkSenPrn3(i).Height = chkSenPrn3(0).Height * gintFontRatioT / 10
			' Boolean terms are -1 when true: a ratio other than 10 adds 50, and ratio 13 adds 280
			' more.
			chkSenPrn3(i).Width = chkSenPrn3(0).Width * gintFontRatioT / 10 - (gintFontRatioT <> 10) * 50 - (gintFontRatioT = 13) * 280
			' Names of 6 or more characters get a tooltip and a font 2 points smaller; 9 or more
			' lose a further 1.5 points.
			If Len(Trim(Teach(i).strName)) >= 6 Then
				ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Teach(i).strName))
				chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
				If Len(Trim(Teach(i).strName)) >= 9 Then
					chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5)
				End If
			End If
			RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
			chkSenPrn3(i).CheckState = gintSenTeach(i).FLG
			AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged

			RemoveHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
			RemoveHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
			RemoveHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
			'スタンダードだと順番指定がないので
			If gintSenTeach(i).iJUN > 0 And gintSenTeach(i).iJUN <= gintTeach Then
				txtSenPrin(i).Text = CStr(gintSenTeach(i).iJUN)
			Else
				gintSenTeach(i).iJUN = 0
				txtSenPrin(i).Text = ""
			End If
			AddHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
			AddHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
			AddHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
			txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioT / 10)
			txtSenPrin(i).Height = txtSenPrin(0).Height * gintFontRatioT / 10
			txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + gintFontRatioT) / 20

			txtSenPrin(i).Top = 1 / 15 * ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 750) / GSngSysFntHRatio
			' The order box sits directly to the left of its checkbox.
			txtSenPrin(i).Left = chkSenPrn3(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = CBool(Int((i - 1) / PagePer) + 1 = PageNow)
			txtSenPrin(i).TabIndex = i

		Next i

	End Sub
	''' <summary>
	''' Re-runs the dialog layout with the current font ratio; it is called from the font-size
	''' option handler.
	''' </summary>
	Private Sub frmSTeachSEL_Paint(ByVal eventSender As System.Object)

		DialogDesigner.DialogDesign(Me, 554, 500, 1200, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioT, gintTeach, New System.Threading.Tasks.Task(AddressOf frmSTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)


	End Sub
	Private Sub frmSTeachSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim H1, H2 As Integer
		Try
			' Copies the final tick states into FLG before any branch runs, cancel included.
			For H1 = 1 To gintTeach
				If chkSenPrn3(H1).CheckState = System.Windows.Forms.CheckState.Checked Then
					gintSenTeach(H1).FLG = 1
				Else
					gintSenTeach(H1).FLG = 0
				End If
			Next
			'キャンセルボタンも兼ねていたので
			If closetype = 2 Then
				'選択のキャンセル分はFLGを消しておく
				'選択授業と同じ処理
				sItteModosi()

				frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
				mdi2020.Instance.Enabled = True
			ElseIf closetype = 3 Then
				eventArgs.Cancel = True
				closetype = 2
			Else

				' Builds the ordered list: slot H1 gets a clone of the teacher whose position is
				' H1, with iNum set to that teacher's index. If teacher 7 is at 1 and teacher 4 is
				' at 2, slot 1 holds 7 and slot 2 holds 4. Positions past the 50 cap are cleared,
				' and slot 0's iNum holds the count.
				ReDim WKintPrnOptTeach(gintTeach + 1)
				If intTjunMax > 50 Then intTjunMax = 50
				For H1 = 1 To gintTeach
					If H1 <= intTjunMax Then
						For H2 = 1 To gintTeach
							If gintSenTeach(H2).iJUN = H1 Then
								WKintPrnOptTeach(H1) = gintSenTeach(H2).Clones()
								WKintPrnOptTeach(H1).iNum = H2
								Exit For
							End If
						Next H2
					Else
						WKintPrnOptTeach(H1).FLG = 0
						WKintPrnOptTeach(H1).iNum = 0
					End If
				Next H1

				intTjunMaxMAX = intTjunMax

				WKintPrnOptTeach(0).iNum = intTjunMax

				' intCRLTMAX only grows, so leftover slots beyond the new count are zeroed below
				' instead of dropped.
				If Sentaku(gintSNameSS).intCRLTMAX < intTjunMax Then Sentaku(gintSNameSS).intCRLTMAX = intTjunMax

				For H1 = 1 To Sentaku(gintSNameSS).intCRLTMAX
					If H1 <= intTjunMax Then
						Sentaku(gintSNameSS).CRLT(H1).intT = WKintPrnOptTeach(H1).iNum
						' Each filled slot takes its jFlg from slot 0.
						Sentaku(gintSNameSS).CRLT(H1).jFlg = Sentaku(gintSNameSS).CRLT(0).jFlg
					Else
						Sentaku(gintSNameSS).CRLT(H1).intT = 0
					End If
				Next

				' Two rows are added on top of one per selected teacher.
				frmSJyugyo.Instance.grdSJyu.RowCount = intTjunMax + 2
				' The form is hidden before the follow-up dialog opens modally, and its
				' DialogResult mirrors that dialog's result.
				Me.Visible = False
				frmSJyugyo.Instance.grdSJyu_ALL()
				frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
				'クラスの選択ができないモードだったらクラスを聞く

				If gintSNameSFlg = 9 Or gintSNameSFlg = 10 Then
					If frmSClassSEL.Instance.ShowDialog(mdi2020.Instance) = Windows.Forms.DialogResult.OK Then
						Me.DialogResult = DialogResult.OK
					Else
						Me.DialogResult = DialogResult.Cancel
					End If

				Else
					If frmSLessonSEL.Instance.ShowDialog(mdi2020.Instance) = Windows.Forms.DialogResult.OK Then
						Me.DialogResult = DialogResult.OK
					Else
						Me.DialogResult = DialogResult.Cancel
					End If

				End If

			End If

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
		End Try
	End Sub

	Private Sub Option4_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged

		' CheckedChanged fires for the option being unchecked too, so only the newly checked one
		' acts. Its Tag is the ratio 7, 10 or 13, which is saved to the registry.
		If eventSender.Checked Then

			Dim Index As Integer = eventSender.Tag
			gintFontRatioT = Index
			SaveSetting("belneDexT", "SIZE", "FontRatioT", gintFontRatioT)
			LowPer = 20 + 2 * (10 - gintFontRatioT)
			' With 100 teachers, LowPer 20 and a form 800 wide: (6 * 1700 + 1668) / 12000 = 0.99,
			' so Int(0.99 + 1) = 1 page.
			PageMax = Int(((Int(gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
			frmSTeachSEL_Paint(Me)
		End If

	End Sub
	Private SenPrinEnterBusy As Boolean
	''' <summary>
	''' Entering an empty box ticks its teacher, which appends a position. Accept and Cancel buttons
	''' are cleared so Enter and Esc reach KeyPress instead of closing the form; Leave restores
	''' them.
	''' </summary>
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag

		If SenPrinEnterBusy = True Then Exit Sub
		SenPrinEnterBusy = True
		If txtSenPrin(Index).Text = "" Then chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Checked

		Me.AcceptButton = Nothing
		Me.CancelButton = Nothing
		Text_Sel(txtSenPrin(Index))
		SenPrinEnterBusy = False


	End Sub

	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag

		' Enter applies the typed number; Esc restores the stored position before applying. Both
		' then move focus to OK and swallow the key by setting it to Chr(0) and Handled.
		If KeyAscii = 13 Then
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())

			' 2. フォーカスを他コントロールに移して、Enterキーを無効にします
			_comSenPrn1_0.Focus()
		ElseIf KeyAscii = 27 Then
			txtSenPrin(Index).Text = CStr(gintSenTeach(Index).iJUN)

			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())

			' 2. フォーカスを他コントロールに移して、Enterキーを無効にします
			_comSenPrn1_0.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private SenPrinLeaveBusy As Boolean
	''' <summary>
	''' The busy flag stops a nested Leave while focus moves. Clearing the box unticks the teacher
	''' and removes its position.
	''' </summary>
	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag

		If SenPrinLeaveBusy = True Then Exit Sub
		SenPrinLeaveBusy = True

		' Full-width digits are narrowed so Val can read them: with intTjunMax 5, a typed "９"
		' becomes "9" and is then clamped to 5.
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow, 0)
		If txtSenPrin(Index).Text = "" Then
			chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			' A number past the last place is clamped to the last place, and one below 1 to the first.
			If Val(txtSenPrin(Index).Text) > intTjunMax Then
				txtSenPrin(Index).Text = CStr(intTjunMax)
			End If
			If Val(txtSenPrin(Index).Text) < 1 Then
				txtSenPrin(Index).Text = "1"
			End If
			'順番にセット
			gintSenTeachR(Index)
		End If

		Me.AcceptButton = _comSenPrn1_0
		Me.CancelButton = _comSenPrn1_1
		SenPrinLeaveBusy = False
		Application.DoEvents()

	End Sub

	Private Sub frmSTeachSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
	  ' Disposes every control in both arrays, including the designer template at index 0.
	  Array.ForEach(chkSenPrn3, Sub(cBX) cBX.Dispose())
	  Array.ForEach(txtSenPrin, Sub(tBX) tBX.Dispose())
		GC.Collect()
	End Sub
End Class

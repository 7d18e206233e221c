' Lets the user choose teachers for a selection lesson by ticking checkboxes laid out in pages,
' and gives each ticked teacher an order number in the text box beside it. The control arrays are
' built at load with Define.gintTeach entries. Slot 0 holds the designer controls, which serve as
' the size and font template, and frmTSTeachSELchkbox positions and fills the rest whenever
' DialogDesigner lays out the form. Ticking a teacher appends it after intTjunMax, while unticking
' it or typing a new number shifts the other numbers by one through gintSenTeachD or
' gintSenTeachR, with prin.gintSenTeach holding each teacher's FLG and iJUN. On closing, closetype
' decides whether the ordered teachers are copied into prin.WKintPrnOptTeach and
' Sentaku(gintSNameSS).CRLT for frmSJyugyo, or whether the close is dropped.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Public Class frmTSTeachSEL
	Inherits System.Windows.Forms.Form
	
	Dim closetype As Integer = 2 '1「0=次へ」で閉じる(次へ) 2「1=キャンセル」で閉じる(終了) 3キャンセルで終了だが終了しないで表示する
	''' <summary>
	''' Layout state passed to DialogDesigner.DialogDesign on every layout: PagePer is teachers per
	''' page, LowPer rows per column, PageNow the 1-based page shown and PageMax the page count used
	''' for wrapping.
	''' </summary>
	Dim WidthMax As Integer
	Dim PagePer As Integer
	Dim PageMax As Integer
	Dim PageLow As Integer
	Dim PageNow As Integer
	Dim LowPer As Integer
	Dim teaRes As Integer
	''' <summary>
	''' Highest order number in use; a newly ticked teacher without a number receives intTjunMax +
	''' 1.
	''' </summary>
	Dim intTjunMax As Integer
	
	
	''' <summary>
	''' Index i matches teacher i in Define.Teach and prin.gintSenTeach; element 0 is the
	''' designer-placed control used as a template and ignored by the handlers.
	''' </summary>
	Public txtSenPrin() As REMOVEcrlfTextBox
	Public chkSenPrn1() As CheckBox
	
	Private Shared _instance As frmTSTeachSEL
	
	''' <summary>
	''' Returns one shared form, creating a new one when none exists or the previous one was
	''' disposed.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmTSTeachSEL
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmTSTeachSEL()
			End If
			
			Return _instance
		End Get
	End Property
	
	''' <summary>
	''' Moves teacher iTD from its stored order to the number typed in its box, shifting only ticked
	''' teachers in between. Example: stored 5, typed 2, so ticked teachers numbered 2 to 4 become 3
	''' to 5 and iTD becomes 2.
	''' </summary>
	Private Sub gintSenTeachR(ByVal iTD As Integer)
		Dim i As Integer
		Dim ii As Integer
		Dim iK As Integer
		If prin.gintSenTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			ii = Val(txtSenPrin(iTD).Text)
			iK = prin.gintSenTeach(iTD).iJUN
			For i = 1 To Define.gintTeach
				If prin.gintSenTeach(i).FLG = 1 Then
					' iTD itself is excluded because its stored number equals iK and the upper
					' bound is strict.
					If prin.gintSenTeach(i).iJUN >= ii And prin.gintSenTeach(i).iJUN < iK Then
						prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN + 1
						txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
					End If
				End If
			Next 
			prin.gintSenTeach(iTD).iJUN = ii
		Else
			' Moving later, e.g. stored 2 and typed 5: ticked teachers numbered 3 to 5 become 2 to
			' 4 and iTD takes 5; the strict lower bound skips iTD.
			If prin.gintSenTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
				ii = prin.gintSenTeach(iTD).iJUN
				iK = Val(txtSenPrin(iTD).Text)
				For i = 1 To Define.gintTeach
					If prin.gintSenTeach(i).FLG = 1 Then
						If prin.gintSenTeach(i).iJUN > ii And prin.gintSenTeach(i).iJUN <= iK Then
							prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN - 1
							txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
						End If
					End If
				Next 
				prin.gintSenTeach(iTD).iJUN = iK
			End If
		End If
	End Sub
	
	''' <summary>
	''' Removes teacher iTD from the order: its number and flag are cleared, every teacher numbered
	''' at or above the removed number drops by one, and intTjunMax becomes the largest remaining
	''' number. Example: removing 3 turns 4 and 5 into 3 and 4, so intTjunMax is 4.
	''' </summary>
	Private Sub gintSenTeachD(ByVal iTD As Integer)
		Dim i As Integer
		Dim ii As Integer
		Dim j As Integer
		
		ii = prin.gintSenTeach(iTD).iJUN
		
		prin.gintSenTeach(iTD).iJUN = 0
		prin.gintSenTeach(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		j = 0
		For i = 1 To Define.gintTeach
			If prin.gintSenTeach(i).iJUN >= ii Then
				prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN - 1
				txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
			End If
			If prin.gintSenTeach(i).iJUN > j Then
				j = prin.gintSenTeach(i).iJUN
			End If
		Next 
		
		intTjunMax = j
	End Sub
	
	''' <summary>
	''' Also fires when code sets CheckState (combo picks, search, select all, load), so those paths
	''' number teachers in index order. A teacher that already has a number keeps it.
	''' </summary>
	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag
		If Index = 0 Then
			Exit Sub
		End If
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
	''' Load disables the combo while filling it, so this returns early there. Indexes 0 and 1 add
	''' nothing; index 1 is the label inserted at load. Matching ticks each teacher whose strZoku2
	''' contains the item text, ignoring case.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		If Combo1.Enabled = False Then
			Exit Sub
		End If
		
		Dim i As Integer
		Dim iRet As Integer
		iRet = 2
		If Combo1.SelectedIndex > 1 Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
				Case MsgBoxResult.Ok
					iRet = 0
					For i = 1 To Define.gintTeach
						If InStr(1, Define.Teach(i).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
							iRet = 1
						End If
					Next 
				Case MsgBoxResult.Cancel
			End Select
		End If
		
	End Sub
	
	''' <summary>
	''' Same as Combo1 but matches strZoku1. iRet stays 0 only when OK was pressed and no teacher
	''' matched, which triggers the message.
	''' </summary>
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		If Combo2.Enabled = False Then
			Exit Sub
		End If
		
		Dim i As Integer
		Dim iRet As Integer
		iRet = 2
		If Combo2.SelectedIndex > 1 Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
				Case MsgBoxResult.Ok
					iRet = 0
					For i = 1 To Define.gintTeach
						If InStr(1, Define.Teach(i).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
							iRet = 1
						End If
						
					Next 
				Case MsgBoxResult.Cancel
			End Select
		End If
		If iRet = 0 Then
			MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
		End If
	End Sub
	
	''' <summary>
	''' Same pattern, matching strZoku4.
	''' </summary>
	Private Sub Combo3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo3.SelectedIndexChanged
		If Combo3.Enabled = False Then
			Exit Sub
		End If
		
		Dim i As Integer
		Dim iRet As Integer
		iRet = 2
		If Combo3.SelectedIndex > 1 And Combo3.Enabled = True Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "校務ほかの指定")
				Case MsgBoxResult.Ok
					iRet = 0
					For i = 1 To Define.gintTeach
						If InStr(1, Define.Teach(i).strZoku4, Trim(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex)), CompareMethod.Text) > 0 Then
							chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
							iRet = 1
						End If
						
					Next 
				Case MsgBoxResult.Cancel
			End Select
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Call subHELPOpen("html/05051xwx.htm")
	End Sub
	
    Dim Command6_Click_busy As Boolean '再入チェック用変数

    ''' <summary>
    ''' The busy flag ignores a second click while the input box is open; with On Error Resume Next
    ''' an error moves on to the next line, so the flag is still reset at the end. An empty entry
    ''' changes nothing; otherwise every teacher whose trimmed name contains the text is ticked.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Dim srh As String
        Dim i As Integer
        Dim c As Integer

        If Command6_Click_busy = True Then
            Exit Sub
            'ボタン2回押し対策
        End If

        Command6_Click_busy = True

        On Error Resume Next

        If Define.gintTeach > 0 Then

            c = 0

            srh = FenteRio.InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", "", -1, -1)
            If srh <> "" Then

                For i = 1 To Define.gintTeach
                    If InStr(VB.Trim(Define.Teach(i).strName), VB.Trim(srh)) <> 0 Then
                        c = 1
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next
                If c = 0 Then
                    MsgBox("[" & srh & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
                End If
            End If
        End If
        Command6_Click_busy = False
    End Sub
    
	''' <summary>
	''' Tag selects the action: 0 accepts, 1 asks to cancel, 2 ticks all, 3 unticks all, 4 pages
	''' forward.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click
		Dim Index As Integer = eventSender.Tag
		Dim i As Integer
		Dim cnt As Integer
		Dim NowPageStartNo As Integer
		Dim NowPageLastNo As Integer
		
		
		Select Case Index
			Case 0
				
				cnt = 0
				For i = 1 To Define.gintTeach
					If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
						cnt = cnt + 1
					End If
				Next 
				If cnt = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				' Accept needs between 1 and 50 ticked teachers; closetype 1 makes FormClosing
				' copy the order out.
				If cnt > 50 Then
					If cnt > 50 Then
						MsgBox("選択されている先生の数が多すぎます。一つの選択授業には５０人以下を目安にして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
						Exit Sub
					End If
				End If
				
				closetype = 1
				Me.Close()
				
			Case 1
				
				' Yes closes with closetype 2, so nothing is copied. No sets closetype 3, which
				' makes FormClosing cancel the close that may follow.
				Select Case MsgBox("先生などの設定を行わずに選択授業の登録を終わりますか", MsgBoxStyle.YesNo, "選択授業の新規登録")
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2
						Me.Close()
					Case MsgBoxResult.No
						closetype = 3
				End Select
				
			Case 2
				For i = 1 To Define.gintTeach
					chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
				Next 
			Case 3
				For i = 1 To Define.gintTeach
					chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next 
			' Example: PagePer 40 on page 2 hides 41 to 80 and shows 81 to 120, stopping at
			' Define.gintTeach; moving past PageMax wraps to page 1.
			Case 4
				
				NowPageStartNo = (PageNow - 1) * PagePer + 1
				NowPageLastNo = PageNow * PagePer
				
				For i = NowPageStartNo To NowPageLastNo
					If i > Define.gintTeach Then
						Exit For
					End If
					chkSenPrn1(i).Visible = False
					txtSenPrin(i).Visible = False
				Next 
				
				PageNow = PageNow + 1
				If PageMax < PageNow Then
					PageNow = 1
				End If
				
				NowPageStartNo = (PageNow - 1) * PagePer + 1
				NowPageLastNo = PageNow * PagePer
				
				For i = NowPageStartNo To NowPageLastNo
					If i > Define.gintTeach Then
						Exit For
					End If
					chkSenPrn1(i).Visible = True
					txtSenPrin(i).Visible = True
				Next 
				
		End Select
		
	End Sub
	
	Private Sub frmTSTeachSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		intTjunMax = 0
		If MainAndSub.gintSNameSFlg = 8 Then
			Text = "会議の先生設定"
		End If
		
		' The arrays are created first, then slot 0 is pointed at the designer controls.
		Call CntMake.TextBoxARM(txtSenPrin, Define.gintTeach)
		Call CntMake.CheckBoxARM(chkSenPrn1, Define.gintTeach)
		
		txtSenPrin(0) = _txtSenPrin_0
		chkSenPrn1(0) = _chkSenPrn1_0
		' Grows the shared array while keeping stored values, so indexes 1 to Define.gintTeach can
		' be read below.
		ReDim Preserve prin.gintSenTeach(Define.gintTeach + 1)
		' Teachers checked during setup without an order are placed after the highest stored one.
		For i = 1 To Define.gintTeach
			' Numbers above Define.gintTeach are left out, since frmTSTeachSELchkbox clears them.
			If prin.gintSenTeach(i).FLG = 1 And prin.gintSenTeach(i).iJUN <= Define.gintTeach And prin.gintSenTeach(i).iJUN > intTjunMax Then
				intTjunMax = prin.gintSenTeach(i).iJUN
			End If
		Next 
		
		_comSenPrn1_5.Visible = False
		
		' Each combo is disabled while it is filled and its label selected, so its
		' SelectedIndexChanged handler does nothing until it is enabled again.
		Combo2.Enabled = False
		Call MainAndSub.sComb2Set(Combo2, "")
		Combo2.Items.Insert(1, "学年指定")
		Combo2.SelectedIndex = 1
		Combo2.Enabled = True
		
		Combo1.Enabled = False
		Call MainAndSub.sComb1Set(Combo1, "")
		Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
		Combo1.SelectedIndex = 1
		Combo1.Enabled = True
		
		Combo3.Enabled = False
		Call MainAndSub.sComb3Set(Combo3, "")
		Combo3.Items.Insert(1, "校務ほかの指定")
		Combo3.SelectedIndex = 1
		Combo3.Enabled = True
		
		' Font ratio 7, 10 or 13 is read from the registry with 10 as default; LowPer gives rows
		' per column of 26, 20 or 14 respectively.
		gintFontRatioT = GetSetting("belneDexT", "SIZE", "FontRatioT", 10)
		
		Select Case gintFontRatioT
			Case 7
				_Option4_7.Checked = True
			Case 10
				_Option4_10.Checked = True
			Case 13
				_Option4_13.Checked = True
		End Select
		
		LowPer = 20 + 2 * (10 - gintFontRatioT)
		
		Select Case gintPrnBANGO
			Case 1
				
			Case 4
				
			Case 7
				
			Case 41 '中学用近畿
				Command1.Left = 360
				_comSenPrn1_5.Visible = True
			Case Else
				
		End Select
		PageNow = 1
		' Layout sets each CheckState from FLG, which runs the check handler and so numbers the
		' ticked teachers.
		Call frmTSTeachSEL_Paint(Me)
		
		' Teachers of the referenced entry gintSansyo are ticked in CRLT order; unticked ones are
		' appended after intTjunMax.
		If gintSansyo > 0 Then
			For i = 1 To Sentaku(gintSansyo).intCRLTMAX
				If chkSenPrn1(Sentaku(gintSansyo).CRLT(i).intT).CheckState = System.Windows.Forms.CheckState.Unchecked Then
					chkSenPrn1(Sentaku(gintSansyo).CRLT(i).intT).CheckState = System.Windows.Forms.CheckState.Checked
				End If
			Next 
		End If
		' intTjunMax is recounted as the number of ticked teachers, which treats their numbers as
		' running from 1 to that count.
		intTjunMax = 0
		Call CntMake.ReduceTextLength(chkSenPrn1, 16)
		
		For i = 1 To Define.gintTeach
			If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				intTjunMax = intTjunMax + 1
			End If
		Next 
		
		
		' The generated controls join the form only after layout and ticking are done.
		Me.Controls.AddRange(chkSenPrn1)
		Me.Controls.AddRange(txtSenPrin)
	End Sub
	
	''' <summary>
	''' Lays out and fills every generated checkbox and text box for the current page and font
	''' ratio.
	''' </summary>
	Private Sub frmTSTeachSELchkbox()
		Dim i As Integer
		
		For i = 1 To Define.gintTeach
			If Define.gintTColorFlg = 0 Then
				chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
			Else
				chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(i).lngColor)
			End If
			
			' Row is (i - 1) Mod PagePer Mod LowPer, in twips divided by 15. Example: LowPer 20,
			' PagePer 40, i = 23 gives row 2, so 2 * 280 / 20 * 20 + 750 = 1310 twips, about 87
			' pixels before the font ratio.
			chkSenPrn1(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 750) / Define.GSngSysFntHRatio)
			' Column is Int(((i - 1) Mod PagePer) / LowPer); True converts to -1, so ratio 7
			' divides by LowPer - 1. Example: column 1 with LowPer 20 gives 1700 + 600 = 2300
			' twips, about 153 pixels.
			chkSenPrn1(i).Left = CInt(1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / CShort(LowPer + (gintFontRatioT = 7)) * 20 + 600) / Define.GSngSysFntHRatio)
			
			chkSenPrn1(i).Text = Trim(Define.Teach(i).strName)
			chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			chkSenPrn1(i).TabIndex = i
			chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioT / 10)
			chkSenPrn1(i).Height = CInt(chkSenPrn1(0).Height * gintFontRatioT / 10)
			' Because True is -1, subtracting the comparisons adds 50 twips when the ratio is not
			' 10 and another 280 when it is 13.
			chkSenPrn1(i).Width = CInt(1 / 15 * (15 * chkSenPrn1(0).Width * gintFontRatioT / 10 - (gintFontRatioT <> 10) * 50 - (gintFontRatioT = 13) * 280))
			
			' Names of 6 or more characters get a tooltip and a font 2 points smaller; 9 or more
			' lose a further 1.5 points.
			If Len(Trim(Define.Teach(i).strName)) >= 6 Then
				ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Define.Teach(i).strName))
				chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
				If Len(Trim(Define.Teach(i).strName)) >= 9 Then
					chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, CSng(chkSenPrn1(i).Font.SizeInPoints - 1.5))
				End If
			End If
			txtSenPrin(i).Font = FenteRio.NFontSize(txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioT / 10)
			txtSenPrin(i).Height = CInt(txtSenPrin(0).Height * gintFontRatioT / 10)
            txtSenPrin(i).Width = CInt(txtSenPrin(0).Width * (10 + gintFontRatioT) / 20)
            txtSenPrin(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 750) / Define.GSngSysFntHRatio)
			txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			txtSenPrin(i).TabIndex = i
			' Handlers are removed before being added, so repeated layouts keep one subscription
			' per control.
			RemoveHandler txtSenPrin(i).Enter, New System.EventHandler(AddressOf txtSenPrin_Enter)
			RemoveHandler txtSenPrin(i).KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf txtSenPrin_KeyPress)
			RemoveHandler txtSenPrin(i).Leave, New System.EventHandler(AddressOf txtSenPrin_Leave)
			' Stored numbers outside 1 to Define.gintTeach are reset to 0 and shown empty.
			If prin.gintSenTeach(i).iJUN > 0 And prin.gintSenTeach(i).iJUN <= Define.gintTeach Then
				txtSenPrin(i).Text = CStr(prin.gintSenTeach(i).iJUN)
			Else
				prin.gintSenTeach(i).iJUN = 0
				txtSenPrin(i).Text = ""
			End If
			AddHandler txtSenPrin(i).Enter, New System.EventHandler(AddressOf txtSenPrin_Enter)
			AddHandler txtSenPrin(i).KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf txtSenPrin_KeyPress)
			AddHandler txtSenPrin(i).Leave, New System.EventHandler(AddressOf txtSenPrin_Leave)
			
			RemoveHandler chkSenPrn1(i).CheckStateChanged, New System.EventHandler(AddressOf chkSenPrn1_CheckStateChanged)
			AddHandler chkSenPrn1(i).CheckStateChanged, New System.EventHandler(AddressOf chkSenPrn1_CheckStateChanged)
			' FLG 0 or 1 maps to Unchecked or Checked and runs chkSenPrn1_CheckStateChanged.
			chkSenPrn1(i).CheckState = prin.gintSenTeach(i).FLG
			
		Next 
	End Sub
	
	''' <summary>
	''' Not an event handler: called at load and after a font change, it hands the layout state and
	''' frmTSTeachSELchkbox to DialogDesigner.
	''' </summary>
	Private Sub frmTSTeachSEL_Paint(ByVal eventSender As Object)
        Call DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioT, Define.gintTeach, New Task(AddressOf frmTSTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
	End Sub
	
	Private Sub frmTSTeachSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Try
			'キャンセル
			If closetype = 3 Then
				' Keeps the dialog open after No in the cancel prompt. When the form is shown
				' modally, the Cancel button's DialogResult.Cancel would close it after the click.
				' That one close is cancelled and closetype falls back to 2.
				eventArgs.Cancel = True
				closetype = 2
				Exit Sub
			End If
			Dim i As Integer
			
			' FLG is rewritten from the checkboxes and intTjunMax recounted before either path
			' uses them.
			intTjunMax = 0
			For i = 1 To Define.gintTeach
				If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
					prin.gintSenTeach(i).FLG = 1
					intTjunMax = intTjunMax + 1
				Else
					prin.gintSenTeach(i).FLG = 0
				End If
			Next 
			
			
			If frmSJyugyo.Instance.Visible = False Then
				frmSJyugyo.Instance.Show()
			End If
			System.Windows.Forms.Application.DoEvents()
			
			If closetype = 2 Then
				Call frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
				mdi2020.Instance.Enabled = True
			Else
				
				' Builds the ordered list: slot k receives a copy of the teacher numbered k, with
				' iNum set to that teacher's index. Example: teachers 9 and 4 numbered 1 and 2
				' give slot 1 iNum 9 and slot 2 iNum 4.
				ReDim prin.WKintPrnOptTeach(Define.gintTeach + 1)
				
				If intTjunMax > 50 Then
					intTjunMax = 50
				End If
				
				For i = 1 To Define.gintTeach
					If i <= intTjunMax Then
						Dim ii As Integer
						For ii = 1 To Define.gintTeach
							If prin.gintSenTeach(ii).iJUN = i Then
								prin.WKintPrnOptTeach(i) = prin.gintSenTeach(ii).Clones
								prin.WKintPrnOptTeach(i).iNum = ii
								Exit For
							End If
						Next 
					Else
						prin.WKintPrnOptTeach(i).FLG = 0
						prin.WKintPrnOptTeach(i).iNum = 0
					End If
				Next 
				If intTjunMax > Define.intTjunMaxMAX Then
					Define.intTjunMaxMAX = intTjunMax
				End If
				' Slot 0 carries the count of listed teachers.
				prin.WKintPrnOptTeach(0).iNum = intTjunMax
				
				' intCRLTMAX only grows; rows past the new count take the teacher of the row
				' above.
				If Sentaku(gintSNameSS).intCRLTMAX < intTjunMax Then
					Sentaku(gintSNameSS).intCRLTMAX = intTjunMax
				End If
				For i = 1 To Sentaku(gintSNameSS).intCRLTMAX
					If i <= intTjunMax Then
						Sentaku(gintSNameSS).CRLT(i).intT = prin.WKintPrnOptTeach(i).iNum
						Sentaku(gintSNameSS).CRLT(i).jFlg = Sentaku(gintSNameSS).CRLT(0).jFlg
					Else
						Sentaku(gintSNameSS).CRLT(i).intT = Sentaku(gintSNameSS).CRLT(i - 1).intT
					End If
				Next 
				
				' Empty C, R, L, jFlg and name fields inherit from the row above, so new rows copy
				' row 0 down the chain.
				For i = 1 To Sentaku(gintSNameSS).intCRLTMAX
					If Sentaku(gintSNameSS).CRLT(i).intC = 0 Then
						Sentaku(gintSNameSS).CRLT(i).intC = Sentaku(gintSNameSS).CRLT(i - 1).intC
					End If
					If Sentaku(gintSNameSS).CRLT(i).intR = 0 Then
						Sentaku(gintSNameSS).CRLT(i).intR = Sentaku(gintSNameSS).CRLT(i - 1).intR
					End If
					If Sentaku(gintSNameSS).CRLT(i).intL = 0 Then
						Sentaku(gintSNameSS).CRLT(i).intL = Sentaku(gintSNameSS).CRLT(i - 1).intL
					End If
					If Trim(Sentaku(gintSNameSS).CRLT(i).jFlg) = "" Then
						Sentaku(gintSNameSS).CRLT(i).jFlg = Sentaku(gintSNameSS).CRLT(i - 1).jFlg
					End If
					If Trim(Sentaku(gintSNameSS).JName(i)) = "" Then
						Sentaku(gintSNameSS).JName(i) = Sentaku(gintSNameSS).JName(i - 1)
						Sentaku(gintSNameSS).JName1(i) = Sentaku(gintSNameSS).JName1(i - 1)
						Sentaku(gintSNameSS).JName2(i) = Sentaku(gintSNameSS).JName2(i - 1)
					End If
				Next 
				' Two grid rows beyond the teacher count are kept.
				frmSJyugyo.Instance.grdSJyu.RowCount = intTjunMax + 2
				Call frmSJyugyo.Instance.grdSJyu_ALL()
				Call frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
				
			End If
			
			Dim frm As Object
			' Brings any open frmClassT child forward after the selection form closes.
			For	Each frm In mdi2020.Instance.MdiChildren
				If frm.Name = "frmClassT" Then
					frm.BringToFront()
				End If
			Next frm
			
			
		Catch ex As Exception
			
		Finally
			
		End Try
	End Sub
	
	
	''' <summary>
	''' Tag holds the ratio. It is saved to the registry, and rows per column and page count are
	''' recomputed before layout.
	''' </summary>
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
		If eventSender.Checked Then
			Dim intFontHTemp As Integer = eventSender.Tag
			gintFontRatioT = intFontHTemp
			SaveSetting("belneDexT", "SIZE", "FontRatioT", gintFontRatioT)
			
			LowPer = 20 + 2 * (10 - gintFontRatioT)
			PageMax = Int(((Int(Define.gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
			Call frmTSTeachSEL_Paint(Me)
		End If
	End Sub
	
	Dim txtSenPrin_Enter_busy As Boolean '再入チェック用変数
    ''' <summary>
    ''' Entering an empty box ticks the teacher, which numbers it. Accept and Cancel are cleared so
    ''' Enter and Esc reach KeyPress; Leave restores them.
    ''' </summary>
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag

        If txtSenPrin_Enter_busy = True Then Exit Sub

        txtSenPrin_Enter_busy = True

        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing

        Call MainAndSub.Text_Sel(txtSenPrin(Index))
        txtSenPrin_Enter_busy = False
    End Sub
	
	''' <summary>
	''' Enter commits the typed number; Esc restores the stored number first. Both then move focus
	''' to the accept button and clear the key so the box receives no character.
	''' </summary>
	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		
		If KeyAscii = 13 Then
			KeyAscii = 0

            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())

            _comSenPrn1_0.Focus()
		ElseIf KeyAscii = 27 Then
			txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
			KeyAscii = 0
            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn1_0.Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Dim txtSenPrin_Leave_busy As Boolean '再入チェック用変数
	
    ''' <summary>
    ''' Full-width digits are narrowed so Val can read them. An empty box unticks the teacher.
    ''' Otherwise the number is clamped to 1 through intTjunMax, e.g. 9 with intTjunMax 6 becomes 6
    ''' and 0 becomes 1, before gintSenTeachR reorders.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag

        If txtSenPrin_Leave_busy = True Then
            Exit Sub
        End If

        txtSenPrin_Leave_busy = True

        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            If Val(txtSenPrin(Index).Text) > intTjunMax Then
                txtSenPrin(Index).Text = CStr(intTjunMax)
            ElseIf Val(txtSenPrin(Index).Text) <= 1 Then
                txtSenPrin(Index).Text = "1"
            End If
            Call gintSenTeachR(Index)
        End If

        Me.AcceptButton = _comSenPrn1_0
        Me.CancelButton = _comSenPrn1_1
        txtSenPrin_Leave_busy = False
    End Sub
	
	''' <summary>
	''' Disposes every generated control, including slot 0, once the form has closed.
	''' </summary>
	Private Sub frmTSTeachSEL_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Array.ForEach(chkSenPrn1, (Sub(cBX) cBX.Dispose))
		Array.ForEach(txtSenPrin, (Sub(tBX) tBX.Dispose))
	End Sub
	
	
End Class

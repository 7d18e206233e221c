' Lets the user tick the lessons that belong to one selection class and give each ticked lesson an
' order number, shown in a text box to the left of its checkbox. Ticking a lesson appends it after
' intTjunMax. Unticking it closes the gap in the numbering. Typing a new number shifts the lessons
' in between. After each change, sworkSet rebuilds prin.WKintPrnOptLesson in order and lblPaint
' rewrites LblTeach from it. How the form closes is set by closetype: 1 writes the order into
' Define.Sentaku(gintSNameSS).CRLT and opens the next dialog, 2 calls sItteModosi, and 3 cancels
' the close.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class frmSLessonSEL
	
	''' <summary>
	''' Highest order number currently given to a checked lesson; the next newly checked lesson gets
	''' intTjunMax + 1, and Load resets it to 0.
	''' </summary>
	Dim intTjunMax As Integer

	''' <summary>
	''' Indexed by lesson number 1..gintLesson; element 0 is set in Load to the designer control,
	''' which frmSLessonSELchkbox uses as the size and font template and the event handlers ignore.
	''' </summary>
	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	Public txtSenPrin() As REMOVEcrlfTextBox

	Private Shared _instance As frmSLessonSEL

	Public Shared ReadOnly Property Instance() As frmSLessonSEL
		Get
			' A new form is built when none exists yet or the last one was disposed, so each
			' reopening after a close starts from fresh controls.
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSLessonSEL()
			Return _instance
		End Get
	End Property

	''' <summary>
	''' Moves lesson iTD from its stored order to the number typed in its box and shifts only the
	''' checked lessons in between by one, keeping the numbers contiguous without duplicates.
	''' Example with A=1, B=2, C=3, D=4: typing 2 for D moves B and C to 3 and 4, and D becomes 2.
	''' Typing 3 for A moves B and C to 1 and 2, and A becomes 3. An equal number changes nothing.
	''' </summary>
	Private Sub gintSenlessonR(ByVal iTD As Integer)
		Dim i, iNow, iNT As Integer
		
		With prin.gintSenLesson(iTD)
			
			If .iJUN > Val(txtSenPrin(iTD).Text) Then
				iNow = Val(txtSenPrin(iTD).Text)
				iNT = .iJUN
				For i = 1 To Define.gintLesson
					If prin.gintSenLesson(i).FLG = 1 Then
						' The moving lesson itself holds iJUN = iNT, so the strict < keeps it out
						' of the shift.
						If prin.gintSenLesson(i).iJUN >= iNow And prin.gintSenLesson(i).iJUN < iNT Then
							prin.gintSenLesson(i).iJUN = prin.gintSenLesson(i).iJUN + 1
							txtSenPrin(i).Text = prin.gintSenLesson(i).iJUN
						End If
					End If
				Next 
				.iJUN = iNow
			ElseIf .iJUN < Val(txtSenPrin(iTD).Text) Then 
				iNow = .iJUN
				iNT = Val(txtSenPrin(iTD).Text)
				For i = 1 To Define.gintLesson
					If prin.gintSenLesson(i).FLG = 1 Then
						If prin.gintSenLesson(i).iJUN > iNow And prin.gintSenLesson(i).iJUN <= iNT Then
							prin.gintSenLesson(i).iJUN = prin.gintSenLesson(i).iJUN - 1
							txtSenPrin(i).Text = prin.gintSenLesson(i).iJUN
						End If
					End If
				Next 
				.iJUN = iNT
			End If
		End With
	End Sub
	''' <summary>
	''' Clears lesson iTD, moves every lesson at or above its old number down by one, and meanwhile
	''' tracks the largest remaining number to reset intTjunMax. Example: removing order 2 from
	''' 1,2,3 turns 3 into 2, and intTjunMax becomes 2.
	''' </summary>
	Private Sub gintSenlessonD(ByVal iTD As Integer)
		Dim i, iNow, iNT As Integer
		
		iNow = prin.gintSenLesson(iTD).iJUN
		With prin.gintSenLesson(iTD)
			.iJUN = 0
			.FLG = 0
			txtSenPrin(iTD).Text = ""
			iNT = 0
			For i = 1 To Define.gintLesson
				If iNow <= prin.gintSenLesson(i).iJUN Then
					prin.gintSenLesson(i).iJUN = prin.gintSenLesson(i).iJUN - 1
					txtSenPrin(i).Text = prin.gintSenLesson(i).iJUN
				End If
				If prin.gintSenLesson(i).iJUN > iNT Then
					iNT = prin.gintSenLesson(i).iJUN
				End If
			Next 
			intTjunMax = iNT
		End With
	End Sub
	
	''' <summary>
	''' Rebuilds the work list in order: slot i holds a clone of the lesson whose iJUN equals i,
	''' with iNum set to that lesson's index. Slots above intTjunMax are cleared, and slot 0's iNum
	''' holds the count. Example: lessons 5 and 2 numbered 1 and 2 give slot1.iNum=5, slot2.iNum=2
	''' and slot0.iNum=2.
	''' </summary>
	Private Sub sworkSet()
		Dim i, j As Integer
		
		ReDim prin.WKintPrnOptLesson(Define.gintLesson + 1)
		For i = 1 To Define.gintLesson
			If i <= intTjunMax Then
				For j = 1 To Define.gintLesson
					If prin.gintSenLesson(j).iJUN = i Then
						prin.WKintPrnOptLesson(i) = prin.gintSenLesson(j).Clones()
						prin.WKintPrnOptLesson(i).iNum = j
						Exit For
					End If
				Next 
			Else
				prin.WKintPrnOptLesson(i).FLG = 0
				prin.WKintPrnOptLesson(i).iNum = 0
			End If
		Next 
		
		' intTjunMaxMAX is only ever raised here, so lblPaint keeps looping over the largest count
		' reached so far.
		If intTjunMax > Define.intTjunMaxMAX Then Define.intTjunMaxMAX = intTjunMax
		prin.WKintPrnOptLesson(0).iNum = intTjunMax
	End Sub
	
	''' <summary>
	''' Builds the summary text position by position up to intTjunMaxMAX, joined by "、". Each entry
	''' is the teacher name from WKintPrnOptTeach, if within gintTeach, followed by the lesson name
	''' in parentheses. Example: two teachers and two lessons give " T1(L1)、T2(L2)".
	''' </summary>
	Private Sub lblPaint()
		Dim LessonS As String
		Dim i As Integer
		
		LessonS = ""
		LblTeach.Text = " "
		For i = 1 To Define.intTjunMaxMAX
			If i <= prin.WKintPrnOptLesson(0).iNum Then
				LessonS = Trim(Define.Lesson(prin.WKintPrnOptLesson(i).iNum).strName)
			End If
			If i <= Define.gintTeach Then
				LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName)
			End If
			If LessonS <> "" Then
				LblTeach.Text = LblTeach.Text & "(" & LessonS & ")"
			End If
			If i < Define.intTjunMaxMAX Then
				If i <= Define.gintTeach Then
					LblTeach.Text = LblTeach.Text & "、"
				End If
			End If
		Next 
	End Sub
	
	'UPGRADE_WARNING: イベント chkSenPrn3.CheckStateChanged はコントロール配列の大半を把握しているとは限りません。Windows フォーム デザイナを使用してすべてのコントロールとそのインデックス値で初期化してください。詳細は次を参照してください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6558C74C-D1A5-4157-9B4A-99FA913318DC"' をクリックしてください。
	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' The Tag carries the lesson index; index 0 is the template control and is skipped.
		Dim Index As Integer = eventSender.Tag
		If Index = 0 Then
			Exit Sub
		End If
		
		With chkSenPrn3(Index)
			' Checking keeps an order number the lesson already has, or else appends it at
			' intTjunMax + 1. Unchecking renumbers through gintSenlessonD.
			If .CheckState = 1 Then
				prin.gintSenLesson(Index).FLG = 1
				If prin.gintSenLesson(Index).iJUN > 0 Then
					txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
				Else 
					intTjunMax = intTjunMax + 1
					prin.gintSenLesson(Index).iJUN = intTjunMax
					txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
				End If
			Else 
				gintSenlessonD(Index)
			End If
		End With
		
		' Both refreshes run after every change, so the work list and label always follow the
		' numbering.
		sworkSet()
		lblPaint()
	End Sub
	
	Dim closetype As Integer = 2
    Private WidthMax As Integer
    Private PagePer As Integer
    Private PageMax As Integer
    Private PageLow As Integer
    Private PageNow As Integer
    Private LowPer As Integer

    Private teaRes As Integer

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05051xwx.htm")
    End Sub

    ''' <summary>
    ''' isExec2 blocks re-entry while DoEvents or the input box lets another click arrive.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        '科目名称の検索、指定された文字列を含む科目を選択する
        Static isExec2 As Boolean    '再入可否フラグ


        If isExec2 = True Then Exit Sub
        isExec2 = True

        '科目の検索  Create     2008/07/14  
        Dim strSarchString As String
        Dim i As Integer
        Dim found As Integer = 0

        ' On Error Resume Next makes any failure inside the search continue with the next line
        ' instead of leaving the handler.
        On Error Resume Next

        If gintLesson > 0 Then

            found = 0

            strSarchString = FenteRio.InhInputBox("検索する科目名称を入力してください" & vbCr _
            & vbCr & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "", -1, -1)

            ' An empty entry or a cancelled input box does nothing. The search only ever adds
            ' checks, and each check fires CheckStateChanged, so matches are numbered in lesson
            ' index order.
            If strSarchString <> "" Then
                For i = 1 To gintLesson
                    ' InStr returns 0 when the text is absent, which counts as False.
                    If InStr(Trim(Define.Lesson(i).strName), Trim(strSarchString)) Then
                        found = 1
                        chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next i

                If found = 0 Then
                    MsgBox("[" & strSarchString & "]を含む科目が見つかりませんでした", vbCritical, "科目名称の検索")
                End If
            End If
        End If

        isExec2 = False
        Application.DoEvents()   'DoEvents:他のプロセスに処理を譲る
    End Sub

	''' <summary>
	''' The button is identified by its Tag: 0 finish, 1 cancel, 2 select all, 3 clear all, 4 next
	''' page.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click
		Dim Index As Integer = eventSender.Tag
		Dim i, Pg As Integer
		
		Select Case Index
			Case 0 '次へ（入力完了）
				'選択をチェック
				Pg = 0
				For i = 1 To Define.gintLesson
					If chkSenPrn3(i).CheckState = 1 Then
						Pg = Pg + 1
					End If
				Next i
				' Finishing needs between 1 and 50 checked lessons. closetype = 1 is set before
				' Close so that FormClosing takes the saving branch.
				If Pg = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				If Pg > 50 Then
					MsgBox("選択されている科目の数が多すぎます。一つの選択授業には５０以下を目安にして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				closetype = 1
				Me.Close()
				
            Case 1 'キャンセル
                'UPGRADE_WARNING: VB のメッセージ ボックス結果がリソース値 vbOK に変更されました。
				Select Case MsgBox("選択授業の登録／変更をキャンセルしますか？", MsgBoxStyle.YesNo, "選択授業の新規登録／変更")
					' Yes sets closetype 2 before closing, so FormClosing restores the earlier
					' state. No only sets closetype 3, which makes the next FormClosing cancel
					' once and reset to 2.
					Case MsgBoxResult.Ok, MsgBoxResult.Yes
						closetype = 2
						Me.Close()
					Case MsgBoxResult.Cancel, MsgBoxResult.No
						closetype = 3
				End Select
				
			Case 2 '全選択
				' Each assignment fires the check handler, so lessons without a number are
				' appended in index order. Clearing all removes them one by one through
				' gintSenlessonD.
				For i = 1 To Define.gintLesson
					chkSenPrn3(i).CheckState = 1
				Next i
				
			Case 3 '全解除
				For i = 1 To Define.gintLesson
					chkSenPrn3(i).CheckState = 0
				Next i
				
			Case 4 '頁切替
				' Hides the rows of the current page, advances the page and wraps past PageMax to
				' 1, then shows the new rows. Example with PagePer=40 and PageNow=2: rows 41..80
				' are hidden and 81..120, capped at gintLesson, are shown.
				For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If i > Define.gintLesson Then Exit For
					chkSenPrn3(i).Visible = False
					txtSenPrin(i).Visible = False
				Next i
				PageNow = PageNow + 1
				If PageMax < PageNow Then PageNow = 1
				For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If i > Define.gintLesson Then Exit For
					chkSenPrn3(i).Visible = True
					txtSenPrin(i).Visible = True
				Next i
				
				Application.DoEvents()
		End Select
		Application.DoEvents()
	End Sub
	
	Private Sub frmSLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim Cntc As Integer
		Dim i As Integer
		
		' Resets the counter and the room option before any check is restored, so the numbering is
		' rebuilt from the checks made below.
		intTjunMax = 0
		Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		
		If MainAndSub.gintSNameSFlg = 8 Then 
			Me.Text = "会議の科目設定"
			Dim j As Integer = 0
			Cntc = 0
			For i = 1 To Define.gintLesson
				' Cntc becomes the first lesson whose trimmed name equals the current Sentaku
				' entry's name, or stays 0 if none matches.
				If Trim(Define.Lesson(i).strName) = Trim(Define.Sentaku(gintSNameSS).strName) Then
					Cntc = i
					Exit For
				End If
			Next 
			
			For i = 1 To Define.gintRoom
                ' Takes the first room named like the entry, or named "会議" or "会議室".
                If Trim(Define.Room(i).strName) = Trim(Define.Sentaku(gintSNameSS).strName) Or Trim(Define.Room(i).strName) = "会議" Or Trim(Define.Room(i).strName) = "会議室" Then
                    j = i
                    Exit For
                End If
			Next 
			
            'まず会議室をチェック
            'もしないなら会議室を作る
            If j = 0 Then
                ' Appends a new room. Both arrays are grown with Preserve to gintRoom + 1, keeping
                ' one spare slot, and RoomCHG is then called with the frmSJyugyo room combo.
                Define.gintRoom = Define.gintRoom + 1
                j = Define.gintRoom
                ReDim Preserve Define.Room(Define.gintRoom + 1)
                ReDim Preserve InRoom2020(Define.gintRoom + 1)
                Define.Room(gintRoom) = New Define.tblClass(True)
                Define.Room(gintRoom).intNum = gintRoom
                Define.Room(gintRoom).strName = "会議室"
                Define.Room(gintRoom).strName1 = "会議室"
                Define.Room(gintRoom).strName2 = "会議室"
                Define.Room(gintRoom).strsCHOOL = Define.gstrGakkoFLG
                Define.Room(gintRoom).intLEN = 1
                Define.Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone
                InRoom2020(gintRoom) = New TblIN2020(True)
                Define.RCHGFlg3 = Define.RCHGFlg3 + 1
                Call RoomCHG(frmSJyugyo.Instance.comboR, 0)
            End If

            ' Appends a lesson named after the entry and linked to room j through intRoom, then
            ' calls LessonCHG with the frmSJyugyo lesson combo.
            If Cntc = 0 Then
                Define.gintLesson = Define.gintLesson + 1
                Cntc = Define.gintLesson
                ReDim Preserve Define.Lesson(gintLesson + 1)
                ReDim Preserve InLesson2020(gintLesson + 1)
				Define.Lesson(gintLesson) = New Define.tblLesson(True)
                Define.Lesson(gintLesson).intNum = gintLesson
				Define.Lesson(gintLesson).strName = Trim(Define.Sentaku(gintSNameSS).strName)
				Define.Lesson(gintLesson).strName1 = Trim(Define.Sentaku(gintSNameSS).strName)
				Define.Lesson(gintLesson).strName2 = Trim(Define.Sentaku(gintSNameSS).strName)
				Define.Lesson(gintLesson).strsCHOOL = Define.gstrGakkoFLG
				Define.Lesson(gintLesson).intLEN = 1
                Define.Lesson(gintLesson).iOPT.iNM = gintKihon.iNM.Clone
                Define.Lesson(gintLesson).intRoom = j
                InLesson2020(gintLesson) = New TblIN2020(True)
                Define.LCHGFlg3 = Define.LCHGFlg3 + 1
                Call LessonCHG(frmSJyugyo.Instance.comboL, 0)
            End If

		Else 
			Me.Text = "選択・合同・展開・TT授業の科目設定"
		End If
		
		Me.SuspendLayout()
		Call CntMake.CheckBoxARM(chkSenPrn3, Define.gintLesson)
		Call CntMake.TextBoxARM(txtSenPrin, Define.gintLesson)
		
		' Slot 0 is replaced with the designer controls so their size and font serve as the
		' scaling base.
		chkSenPrn3(0) = _chkSenPrn1_0
		txtSenPrin(0) = _txtSenPrin_0
		' ReDim without Preserve discards any earlier selection state before the checks are
		' restored.
		ReDim prin.gintSenLesson(Define.gintLesson + 1)
		
		_comSenPrn1_5.Visible = False
		
		''86のとき
		Select Case prin.gintPrnBANGO
			Case 1, 4 '86の時
			Case 41 'PATTERNの作成 00/11/08 Add-End
				Command1.Left = 360
				_comSenPrn1_5.Visible = True
		End Select

        'フォントサイズによる変更対応
        gintFontRatioL = GetSetting("belneDexT", "SIZE", "FontRatioL", 10)

        Select Case (gintFontRatioL)
            Case 7
                _Option4_7.Checked = True
            Case 13
                _Option4_13.Checked = True
            Case Else
                _Option4_10.Checked = True
        End Select

        ' Rows per column: ratio 7 gives 26, 10 gives 20, and 13 gives 14.
        LowPer = 20 + 2 * (10 - gintFontRatioL) '画面に並べる数


        PageNow = 1
        '事例印刷用
        Call DialogDesigner.DialogDesign(Me, 554, 500, 1200, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioL, Define.gintLesson, New Task(AddressOf frmSLessonSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
		
		If MainAndSub.gintSNameSFlg = 8 Then
			' Checking fires the handler, so the meeting lesson is numbered before the others.
			chkSenPrn3(Cntc).CheckState = System.Windows.Forms.CheckState.Checked
		End If
		
		' Copies the checks from Sentaku(gintSansyo) in CRLT order, so the new numbering follows
		' that list. Only unchecked boxes are set, so a lesson listed twice is numbered once.
		If gintSansyo > 0 Then
			For i = 1 To Define.Sentaku(gintSansyo).intCRLTMAX
				If chkSenPrn3(Define.Sentaku(gintSansyo).CRLT(i).intL).CheckState = System.Windows.Forms.CheckState.Unchecked Then
					chkSenPrn3(Define.Sentaku(gintSansyo).CRLT(i).intL).CheckState = System.Windows.Forms.CheckState.Checked
				End If
			Next i
		End If
		
		Call CntMake.ReduceTextLength(chkSenPrn3, 16)
		Me.Controls.AddRange(chkSenPrn3)
		Me.Controls.AddRange(txtSenPrin)
		For i = 1 To Define.gintLesson
			' The text boxes sit just left of their checkboxes and are raised so that no checkbox
			' covers them.
			txtSenPrin(i).BringToFront()
		Next 
		Me.Enabled = True
		Me.ResumeLayout(False)
		
		''ワークより印刷オプション表示に移動
		Call sworkSet()
		Call lblPaint()
	End Sub
	
	
	''' <summary>
	''' Lays out each row from its position on the page, p = (i-1) Mod PagePer: the row is p Mod
	''' LowPer and the column is p \ LowPer. Example with LowPer=20, PagePer=40 and i=23: p=22, row
	''' 2, column 1, and Top = (2*280/20*20+1000)/15 = 104, divided by GSngSysFntHRatio.
	''' </summary>
	Private Sub frmSLessonSELchkbox()
		
		Dim i As Integer
		
		For i = 1 To Define.gintLesson
			
			If Define.gintLColorFlg = 0 Then
				chkSenPrn3(i).ForeColor = System.Drawing.ColorTranslator.FromOle(-2147483630)
			Else
				chkSenPrn3(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Lesson(i).lngColor)
			End If
			
			chkSenPrn3(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 1000) * 0.06666666666666667 / Define.GSngSysFntHRatio
			' A True comparison is -1 in VB, so at ratio 7 the column spacing divides by LowPer-1.
			chkSenPrn3(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioL = 7)) * 20 + 700) * 0.06666666666666667 / Define.GSngSysFntHRatio
			chkSenPrn3(i).Text = Trim(Define.Lesson(i).strName)
            chkSenPrn3(i).Visible = ((Int((i - 1) / PagePer) + 1) = PageNow)
            chkSenPrn3(i).TabIndex = i
            chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioL / 10.0F)
            chkSenPrn3(i).Height = chkSenPrn3(0).Height * gintFontRatioL / 10
            ' The same -1 rule adds 50 whenever the ratio is not 10, and a further 280 at ratio
            ' 13.
            chkSenPrn3(i).Width = chkSenPrn3(0).Width * gintFontRatioL / 10 - (gintFontRatioL <> 10) * 50 - (gintFontRatioL = 13) * 280

            ' Names longer than 6 characters get a tooltip and a font 2 points smaller; names
            ' longer than 9 characters lose another 1.5 points.
            If Len(Trim(Define.Lesson(i).strName)) > 6 Then '文字数が多すぎる場合
                ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Define.Lesson(i).strName))
                chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
                If Len(Trim(Define.Lesson(i).strName)) > 9 Then  '文字数が多すぎる場合
                    chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5)
                End If
            End If

            ' The handler is detached while FLG is restored, so restoring a check does not append
            ' a new order number.
            RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            chkSenPrn3(i).CheckState = prin.gintSenLesson(i).FLG
            AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged

            txtSenPrin(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 1000) * 0.06666666666666667 / Define.GSngSysFntHRatio
			txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + gintFontRatioL) / 20
			txtSenPrin(i).Left = chkSenPrn3(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = ((Int((i - 1) / PagePer) + 1) = PageNow)
            txtSenPrin(i).TabIndex = i
            txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioL / 10.0F)
            txtSenPrin(i).Height = txtSenPrin(0).Height * gintFontRatioL / 10

            RemoveHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
            RemoveHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
            RemoveHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
            ' Numbers outside 1..gintLesson are reset to 0 and shown blank.
            If prin.gintSenLesson(i).iJUN > 0 And prin.gintSenLesson(i).iJUN <= gintLesson Then
                txtSenPrin(i).Text = CStr(prin.gintSenLesson(i).iJUN)
            Else
                prin.gintSenLesson(i).iJUN = 0
                txtSenPrin(i).Text = ""
            End If
            AddHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
            AddHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
            AddHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave


        Next i
	End Sub
	
	Private Sub frmSLessonSEL_Paint(ByVal eventSender As System.Object)
        Call DialogDesigner.DialogDesign(Me, 554, 500, 1200, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(AddressOf frmSLessonSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub
	
	''' <summary>
	''' Copies every check state into FLG first, and sets intNOCount when gintKaigiCNT &gt; 0, so
	''' every closing path sees the final selection. Exceptions are swallowed by the empty Catch.
	''' </summary>
	Private Sub frmSLessonSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles Me.FormClosing
		Try
			Dim i As Integer
			Dim ii As Integer
			
			For i = 1 To gintLesson
				If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
					prin.gintSenLesson(i).FLG = 1
					If gintKaigiCNT > 0 Then
						Define.Lesson(i).intNOCount = 1
					End If
				Else
					prin.gintSenLesson(i).FLG = 0
				End If
			Next 
			
			Select Case closetype
				Case 2
					Call ItteModosi.sItteModosi()
					frmSJyugyo.Instance.grdSJyu_ALL()
					Call frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
					mdi2020.Instance.Enabled = True
				Case 3
					eventArgs.Cancel = True
					closetype = 2
				Case Else
					
					'ワークの印刷オプション番号を科目配列番号に
					ReDim prin.WKintPrnOptLesson(Define.gintLesson + 1)
					' Repeats the sworkSet rebuild, but with the count capped at 50 to match the
					' limit enforced when finishing.
					If intTjunMax > 50 Then
						intTjunMax = 50
					End If
					For i = 1 To gintLesson
						If i <= intTjunMax Then
							For ii = 1 To gintLesson
								If prin.gintSenLesson(ii).iJUN = i Then
									prin.WKintPrnOptLesson(i) = prin.gintSenLesson(ii).Clones()
									prin.WKintPrnOptLesson(i).iNum = ii
									Exit For
								End If
							Next ii
						Else
							prin.WKintPrnOptLesson(i).FLG = 0
							prin.WKintPrnOptLesson(i).iNum = 0
						End If
					Next i

                    If intTjunMax > Define.intTjunMaxMAX Then Define.intTjunMaxMAX = intTjunMax
					prin.WKintPrnOptLesson(0).iNum = intTjunMax
					
					' Writes the order into CRLT, and each slot takes jFlg from slot 0. When
					' CRLTMAX was larger, the tail repeats the last chosen lesson. Example: 3
					' chosen and CRLTMAX 5 give slots 4 and 5 the lesson of slot 3.
					If Define.Sentaku(gintSNameSS).intCRLTMAX < intTjunMax Then Define.Sentaku(gintSNameSS).intCRLTMAX = intTjunMax
					For i = 1 To Define.Sentaku(gintSNameSS).intCRLTMAX
						If i <= intTjunMax Then
							Define.Sentaku(gintSNameSS).CRLT(i).intL = prin.WKintPrnOptLesson(i).iNum
							Define.Sentaku(gintSNameSS).CRLT(i).jFlg = Define.Sentaku(gintSNameSS).CRLT(0).jFlg
						Else
							Define.Sentaku(gintSNameSS).CRLT(i).intL = 0
						End If
					Next i
					
					If Define.Sentaku(gintSNameSS).intCRLTMAX > intTjunMax Then
						For i = intTjunMax + 1 To Define.Sentaku(gintSNameSS).intCRLTMAX
							Define.Sentaku(gintSNameSS).CRLT(i).intL = Define.Sentaku(gintSNameSS).CRLT(i - 1).intL
						Next 
					End If
					
					With Me
						
						'-----------------文字入力補正付き LostFocus対応版
						frmSJyugyo.Instance.grdSJyu.RowCount = intTjunMax + 2
						frmSJyugyo.Instance.grdSJyu_ALL()
						Call frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
						.Visible = False 'UPGRADE_ISSUE: フォーム frmSLessonSEL オブジェクト .Visible のアクティブ化メソッドはサポートされていません。 ’ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0BA686E9-D53A-44F4-A6A7-AB75FCDA2772"’ をクリックしてください。
						If Check1.CheckState = 1 Then
							frmSRoomSEL.Instance.ShowDialog(mdi2020.Instance)
						Else
							ReDim prin.WKintPrnOptRoom(Define.gintRoom + 1)
							prin.WKintPrnOptRoom(0).iNum = 0
							frmSClassSEL.Instance.ShowDialog(mdi2020.Instance)
						End If
                    End With
			End Select
		Catch ex As Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Tag holds the ratio 7, 10 or 13. It is saved with SaveSetting, read back in Load with a
	''' default of 10, and LowPer and PageMax are recomputed before the relayout.
	''' </summary>
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
		If eventSender.Checked Then
			Dim intIndex As Integer = eventSender.Tag
			gintFontRatioL = intIndex
			SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))
			LowPer = 20 + 2 * (10 - gintFontRatioL) '画面に並べる数
			PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            Call frmSLessonSEL_Paint(Me)
        End If
	End Sub
	
	'UPGRADE_WARNING: イベント txtSenPrin.Enter はコントロール配列の大半を把握しているとは限りません。Windows フォーム デザイナを使用してすべてのコントロールとそのインデックス値で初期化してください。詳細は次を参照してください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6558C74C-D1A5-4157-9B4A-99FA913318DC"' をクリックしてください。
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		Dim Index As Integer = eventSender.Tag
		
        Static isExec      As Boolean    '再入可否フラグ

        If isExec = True Then Exit Sub
        isExec = True

        ' Entering an empty box checks its lesson, which gives it the next order number.
        If txtSenPrin(Index).Text = "" Then
            'UPGRADE_WARNING: オブジェクト chkSenPrn3(). の既定のメンバーを解決できませんでした。
            chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Clearing AcceptButton and CancelButton lets Enter and Escape reach KeyPress instead of
        ' pressing the form's buttons; Leave restores both.
        AcceptButton = Nothing
        CancelButton = Nothing
        'UPGRADE_WARNING: Couldn't resolve default property of object txtSenPrin(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Call Text_Sel(txtSenPrin(Index))

        isExec = False
        Application.DoEvents()   'DoEvents:他のプロセスに処理を譲る
    End Sub
	
	'UPGRADE_WARNING: イベント txtSenPrin.KeyPress はコントロール配列の大半を把握しているとは限りません。Windows フォーム デザイナを使用してすべてのコントロールとそのインデックス値で初期化してください。詳細は次を参照してください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6558C74C-D1A5-4157-9B4A-99FA913318DC"' をクリックしてください。
	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = eventSender.Tag
		'UPGRADE_WARNING: オブジェクト txtSenPrin().Text をメソッドの既定プロパティに解決するための限定がありません。".
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			KeyAscii = 0
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
			_comSenPrn1_0.Focus()
            'UPGRADE_WARNING: オブジェクト txtSenPrin(). の既定のメンバーを解決できませんでした。
        ElseIf KeyAscii = System.Windows.Forms.Keys.Escape Then
            txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn1_0.Focus()
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	'UPGRADE_WARNING: イベント txtSenPrin.Leave はコントロール配列の大半を把握しているとは限りません。Windows フォーム デザイナを使用してすべてのコントロールとそのインデックス値で初期化してください。詳細は次を参照してください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6558C74C-D1A5-4157-9B4A-99FA913318DC"' をクリックしてください。
	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		Dim Index As Integer = eventSender.Tag

        ' The static flag stops the nested Leave that can run when KeyPress calls this handler and
        ' then moves the focus.
        Static isExec         As Boolean    '再入可否フラグ

        If isExec = True Then Exit Sub
        isExec = True

        ' Full-width digits are converted to narrow ones so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, vbNarrow)

        If txtSenPrin(Index).Text = "" Then
            'UPGRADE_WARNING: オブジェクト chkSenPrn3(). の既定のメンバーを解決できませんでした。

            chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else

            ' Numbers above intTjunMax are clamped. Example: with intTjunMax 4, typing 9 becomes
            ' 4, and gintSenlessonR then moves the lesson to the last place.
            If Val(txtSenPrin(Index).Text) > intTjunMax Then
                txtSenPrin(Index).Text = CStr(intTjunMax)
            End If
            ' A number below 1 keeps the stored order number.
            If Val(txtSenPrin(Index).Text) < 1 Then
                txtSenPrin(Index).Text = CStr(prin.gintSenLesson(Index).iJUN)
            End If

            Call gintSenlessonR(Index)

        End If

        AcceptButton = _comSenPrn1_0
        CancelButton = _comSenPrn1_1

        Call sworkSet()
        Call lblPaint()

        isExec = False
    End Sub
	
	Private Sub frmSLessonSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		'テキストボックスを破棄
		Array.ForEach(chkSenPrn3, Sub(cBX) cBX.Dispose())
		Array.ForEach(txtSenPrin, Sub(tBX) tBX.Dispose())
	End Sub
End Class

' Lets the user choose which classes to print and in what order, storing an order number for each
' class that printing reads later. Load creates a checkbox and a number box for each class. It
' restores the numbers saved on the class records, clears any that are out of range, duplicated or
' after a gap, and lays the controls out in pages. Checking, unchecking, editing a number, the
' grade combo and the bulk buttons each renumber the other classes so the sequence closes up
' around the change. On print or apply, FormClosing writes the numbers back and builds
' WKintPrnOptClass in print order. It then prints or reopens a settings form; cancel only reopens
' the settings form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class PrnFrm2
	Inherits System.Windows.Forms.Form
	'
	' ***********************************************************
	'   名称    : 授業設定印刷
	'   機能    : 授業設定印刷のクラス選択
	'   備考    : 授業設定印刷にのみ使われる
	'  修正履歴 : 2004.02.01
	' ***********************************************************
	'
	Dim closetype As Integer = 2 '各キー割当    2(ｷｬﾝｾﾙ)
	'1(印刷)-----印刷に行く
	'2(ｷｬﾝｾﾙ)----親画面に戻る
	'
	Dim WidthMax As Integer '表示可能幅
	
	''' <summary>
	''' Page of checkbox rows now shown; the page-switch button advances it and wraps to 1 after
	''' PageMax.
	''' </summary>
	Dim PageNow As Integer '現在表示しているデータのページ数*
	Dim PageLow As Integer ' 1の増分のページ数**
	Dim PageMax As Integer '必要なページ数***
	''' <summary>
	''' PagePer and PageMax are assigned in this class only by being passed to
	''' DialogDesigner.DialogDesign in Load, together with PageLow, WidthMax and PageNow.
	''' </summary>
	Dim PagePer As Integer '1ページ当たりのデータ数***
	'*   印刷出力するデータのページ数格納
	'**  CRT型(新宿)なら50 LCD型なら20 Smallなら6 データの増分格納
	'*** 全選択の時必要(必要ないかも)
	
	'// UPGRADE_NOTE: 変数はDim classRes をはじいてクラス レベル変数にコンバートしました。1756
	Dim classRes As Integer '検索用
	''' <summary>
	''' Set to 1 by PrnFrm2chkbox when at least one class row stays enabled; Load checks it for 0 to
	''' report that nothing can be printed.
	''' </summary>
	Dim tCount As Integer '印刷データがあるかのチェック
	Private Shared _instance As PrnFrm2
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
		' Each new instance is docked in the mdi2020 main window, and that window is shown as
		' well.
		Me.MdiParent = mdi2020.Instance
		mdi2020.Instance.Show()
	End Sub
Public Shared ReadOnly Property Instance() As PrnFrm2
        Get
            ' A closed form is disposed, so the next access builds a fresh form and runs Load
            ' again.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnFrm2()
            End If
            Return _instance
        End Get
End Property
    ''' <summary>
    ''' Moves class iTD from its stored number j to the number k typed in its box, shifting selected
    ''' classes between the two positions by one. Example: A=1, B=2, C=3, and C is set to 1 (k=1,
    ''' j=3). Numbers in [1,3) rise by one, giving A=2, B=3, and then C=1.
    ''' </summary>
    Private Sub gintPrnOptClassR(ByVal iTD As Integer)
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer

        ' If the typed value equals the stored number, neither branch runs. This is why a second
        ' Leave after Enter changes nothing.
        If (gintPrnOptClass(iTD).iJUN > Val(txtSenPrin(iTD).Text)) Then
            k = Val(txtSenPrin(iTD).Text)
            j = gintPrnOptClass(iTD).iJUN
            For i = 1 To gintClass
                If (gintPrnOptClass(i).FLG = 1) Then
                    ' The ranges leave out j itself, so class iTD is not shifted by its own loop.
                    If (gintPrnOptClass(i).iJUN >= k And gintPrnOptClass(i).iJUN < j) Then
                        gintPrnOptClass(i).iJUN = gintPrnOptClass(i).iJUN + 1
                        txtSenPrin(i).Text = gintPrnOptClass(i).iJUN
                    End If
                End If
            Next
            gintPrnOptClass(iTD).iJUN = k
        ElseIf (gintPrnOptClass(iTD).iJUN < Val(txtSenPrin(iTD).Text)) Then
            j = gintPrnOptClass(iTD).iJUN
            k = CInt(Val(txtSenPrin(iTD).Text))
            For i = 1 To gintClass
                If (gintPrnOptClass(i).FLG = 1) Then
                    If (gintPrnOptClass(i).iJUN > j And gintPrnOptClass(i).iJUN <= k) Then
                        gintPrnOptClass(i).iJUN = gintPrnOptClass(i).iJUN - 1
                        txtSenPrin(i).Text = gintPrnOptClass(i).iJUN
                    End If
                End If
            Next
            gintPrnOptClass(iTD).iJUN = k
        End If
    End Sub

    ''' <summary>
    ''' Removes class iTD from the order. Every number at or above its old one drops by one, and
    ''' gintPrnTjunMax is recalculated as the largest remaining number.
    ''' </summary>
    Private Sub gintPrnOptClassD(ByVal iTD As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim imax As Integer

        j = gintPrnOptClass(iTD).iJUN '複数チェックOFF対策
        gintPrnOptClass(iTD).iJUN = 0
        gintPrnOptClass(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""

        imax = 0
        On Error GoTo err_rtn
        For i = 1 To gintClass
            ' If the removed class had no number (j=0), nothing shifts and only the maximum is
            ' recalculated. Example: numbers 1, 2, 3 with the class at 2 removed become 1, 2, and
            ' the maximum becomes 2.
            If (j > 0 And j <= gintPrnOptClass(i).iJUN) Then
                If (gintPrnOptClass(i).iJUN > 0) Then
                    gintPrnOptClass(i).iJUN = gintPrnOptClass(i).iJUN - 1
                    txtSenPrin(i).Text = gintPrnOptClass(i).iJUN
                End If
            End If
            If (gintPrnOptClass(i).iJUN > imax) Then
                imax = gintPrnOptClass(i).iJUN
            End If
        Next
' After a runtime error, the loop stops and the maximum found so far is still stored.
err_rtn:
        gintPrnTjunMax = imax
    End Sub
    ''' <summary>
    ''' Checking a box appends the class at gintPrnTjunMax+1 unless it already has a number.
    ''' Unchecking closes the gap through gintPrnOptClassD.
    ''' </summary>
    Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static orderErrorShown As Integer
        Dim Index As Integer = CInt(eventSender.Tag)
        If (chkSenPrn2(Index).CheckState = 1) Then
            gintPrnOptClass(Index).FLG = 1
            If (gintPrnOptClass(Index).iJUN > 0) Then
                txtSenPrin(Index).Text = CStr(gintPrnOptClass(Index).iJUN)
            ElseIf (gintPrnTjunMax >= gintClass) Then
                If (orderErrorShown = 0) Then
                    MsgBox("印刷の番号指定に欠番があります。一度[全解除]をおこなってから指定してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "印刷順のエラー")
                    orderErrorShown = 1
                End If
            Else
                orderErrorShown = 0
                gintPrnTjunMax = gintPrnTjunMax + 1
                gintPrnOptClass(Index).iJUN = gintPrnTjunMax
                txtSenPrin(Index).Text = gintPrnOptClass(Index).iJUN
            End If
        Else
            Call gintPrnOptClassD(Index)
        End If
    End Sub
    ''' <summary>
    ''' Index 0 comes from sComb2Set and index 1 is the inserted prompt item, so only later entries
    ''' act. Load disables the combo while filling it, which stops this handler from running then.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        If Combo2.Enabled = False Then Exit Sub
        If (Combo2.SelectedIndex > 1) And (Combo2.Enabled) Then
            Select Case MsgBox(CMBGetItemString(Combo2, CInt(Combo2.SelectedIndex)) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case MsgBoxResult.Ok
                    Dim i As Integer
                    For i = 1 To gintClass
                        ' Setting CheckState raises the change handler registered in Load.
                        ' Matching classes therefore get numbers in class-index order unless they
                        ' already have one.
                        If (VB.Trim(Class_Renamed(i).strZoku1) = VB.Trim(CMBGetItemString(Combo2, CInt(Combo2.SelectedIndex)))) Then
                            chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked
                            gintPrnOptClass(i).FLG = 1
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/0508235c.htm")
	End Sub
	''' <summary>
	''' Each button's Tag selects the action: 0 print, 6 apply and return, 1 cancel, 2 select all, 3
	''' clear all, 4 next page. The value stored in closetype tells FormClosing what to do next.
	''' </summary>
	Private Sub comSenPrn2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn2_0.Click, _comSenPrn2_6.Click, _comSenPrn2_1.Click, _comSenPrn2_2.Click, _comSenPrn2_3.Click, _comSenPrn2_4.Click, _comSenPrn2_5.Click
		Dim Index As Integer = CInt(eventSender.Tag)
        Dim j As Integer
        Dim i As Integer
        Select Case Index
            Case 0, 6 '印刷,適用して戻る
                ' Looks at the checkbox states rather than FLG, so the test matches what is shown
                ' on screen.
                For i = 1 To gintClass
                    If (chkSenPrn2(i).CheckState = 1) Then
                        j = 1
                    End If
                Next
                If (j = 0) Then
                    MsgBox("何も選択されていません。印刷対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                Else
                    If (Index = 0) Then
                        closetype = 1
                    Else
                        ' Value 5 means apply and return. FormClosing treats any value other than
                        ' 2 as a request to save the order, and only 1 leads to printing.
                        closetype = 5
                    End If
                    Me.Close()
                End If
            Case 1 'ｷｬﾝｾﾙ
                closetype = 2
                Me.Close()
            Case 2 '全選択
                For i = 1 To gintClass
                    ' Rows disabled in Load are skipped. Newly checked rows get numbers through
                    ' the change handler.
                    If (chkSenPrn2(i).Enabled) Then
                        chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked
                        gintPrnOptClass(i).FLG = 1
                    End If
                Next
            Case 3 '全解除
                For i = 1 To gintClass
                    ' Each uncheck runs gintPrnOptClassD through the handler. After the loop,
                    ' every number is 0 and gintPrnTjunMax is 0.
                    chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                    gintPrnOptClass(i).FLG = 0
                Next
            Case 4 '表示頁切替
                ' Hides the rows of the current page, then shows the next one. Example: with
                ' PagePer=20 and 45 classes, page 3 covers rows 41 to 45, where the loop stops
                ' early, and the next press goes back to page 1.
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If (i > gintClass) Then
                        Exit For
                    End If
                    chkSenPrn2(i).Visible = False
                    txtSenPrin(i).Visible = False
                Next
                PageNow = PageNow + 1
                If (PageMax < PageNow) Then
                    PageNow = 1
                End If
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If (i > gintClass) Then
                        Exit For
                    End If
                    chkSenPrn2(i).Visible = True
                    txtSenPrin(i).Visible = True
                Next
        End Select
	End Sub
	Private Sub fmdcPrnFrm2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Both arrays start empty and are filled by CntMake. Element 0 is then replaced by the
        ' control placed in the designer, whose Width sets the width of every generated row.
        chkSenPrn2 = New CheckBox() {}
        comSenPrn2 = New Button() {_comSenPrn2_0, _comSenPrn2_1, _comSenPrn2_2, _comSenPrn2_3, _comSenPrn2_4, _comSenPrn2_5, _comSenPrn2_6}
        txtSenPrin = New REMOVEcrlfTextBox() {}
        gintPrnTjunMax = 0
		comSenPrn2(5).Visible = False
        CntMake.CheckBoxARM(chkSenPrn2, gintClass)
        chkSenPrn2(0) = _chkSenPrn2_0
        CntMake.TextBoxARM(txtSenPrin, gintClass)
        txtSenPrin(0) = _txtSenPrin_0
		tCount = 0
		closetype = 2
		
		'// インスタンス変数
		ReDim Preserve gintPrnOptClass(gintClass + 1)
		ReDim WKintPrnOptClass(gintClass + 1)
		
		Dim i As Short
        Dim j As Integer
		For i = 1 To gintClass
			'1番目の番号を1番目のパラメータどおりに
			gintPrnOptClass(i).iJUN = Class_Renamed(i).intPRTJun
			' Saved numbers above the class count are dropped. A number already used by an earlier
			' class is also dropped, so only the first class keeps it.
			If gintPrnOptClass(i).iJUN > gintClass Then
				gintPrnOptClass(i).iJUN = 0
				gintPrnOptClass(i).FLG = 0
			Else
				If i > 1 Then
					'チェックする
					For j = 1 To CInt(i) - 1
						If gintPrnOptClass(i).iJUN = gintPrnOptClass(j).iJUN Then
							'番号がかぶってたらはじく
							gintPrnOptClass(i).iJUN = 0
							gintPrnOptClass(i).FLG = 0
						End If
					Next j
				End If
			End If
			' Classes left without a number all write to slot 0, so slot 0 carries no meaning
			' afterwards.
			WKintPrnOptClass(gintPrnOptClass(i).iJUN).iNum = CInt(i)
		Next 
		WKintPrnOptClass(0).iJUN = 0
		'1番目のした消し
		'1番目の番号をちゃんと並ぶようにする。
		'第1次印刷を振る
		For i = 1 To gintClass
			If gintPrnBANGO <> 55 Then '時間割
				If WKintPrnOptClass(i).iNum = 0 Then
					WKintPrnOptClass(0).iJUN = 1
				End If
				If WKintPrnOptClass(0).iJUN = 1 Then
					gintPrnOptClass(WKintPrnOptClass(i).iNum).iJUN = 0
					gintPrnOptClass(WKintPrnOptClass(i).iNum).FLG = 0
				Else
					gintPrnTjunMax = i
				End If
			Else
				' In mode 55, a class at this position for which fintCMPInHn returns 0 is cleared.
				' Its slot is emptied without counting as a gap.
				j = fintCMPInHn(InClass2020(WKintPrnOptClass(i).iNum), HnClass2020(WKintPrnOptClass(i).iNum)) '塗り染め分けチェック
				If j = 0 Then
					gintPrnOptClass(WKintPrnOptClass(i).iNum).iJUN = 0
					gintPrnOptClass(WKintPrnOptClass(i).iNum).FLG = 0
					WKintPrnOptClass(i).iNum = 0
				Else
					If WKintPrnOptClass(i).iNum = 0 Then
						WKintPrnOptClass(0).iJUN = 1
					End If
					If WKintPrnOptClass(0).iJUN = 1 Then
						gintPrnOptClass(WKintPrnOptClass(i).iNum).iJUN = 0
						gintPrnOptClass(WKintPrnOptClass(i).iNum).FLG = 0
					Else
						gintPrnTjunMax = i
					End If
				End If
			End If
		Next 
        ' Filling with the combo disabled stops its handler from treating the fill as a choice.
        ' Selecting the inserted prompt at index 1 leaves the combo in its no-action state.
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
		Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
		Combo2.Enabled = True
		Select Case gintPrnBANGO
			Case 2 '明細データ
			Case 5 '基本情報データ
			Case 42 '時間割CheckListに不足教科
				Command1.Left = 360
				' Button 5 is shown only in mode 42, with the help button moved to make room for
				' it.
				comSenPrn2(5).Visible = True
			Case Else
		End Select
		Me.Text = gstrPrnCapName
		comSenPrn2(0).Text = gstrComCapName
		PageNow = 1
        ' The handlers are attached before DialogDesign lays out the rows. Because of this,
        ' CheckState changes made during layout already go through the numbering logic.
        Call ControlCheckStateChanged(chkSenPrn2, New System.EventHandler(AddressOf chkSenPrn2_CheckStateChanged))
        ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
        ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)
        ' Passes PrnFrm2chkbox to DialogDesign for the per-row layout, together with the page
        ' variables this form uses for paging.
        DialogDesigner.DialogDesign(Me, 554, 300, 500, 500, chkSenPrn2, _comSenPrn2_4, 10, gintClass, New Task(AddressOf PrnFrm2chkbox), PageLow, 10, PagePer, PageMax, WidthMax, PageNow, True)
        If (tCount = 0) Then
            If (gintClass > 0) Then
                MsgBox("印刷対象になる授業を変更されたクラスがありません。振り替えの作業を行ったあとで印刷を行ってください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "印刷対象がありません")
            Else
                MsgBox("クラスが登録されていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "印刷対象がありません")
            End If
        Else
            ' MESfmdcPrnFrm2 keeps the guide text from being shown again once it has been
            ' displayed.
            If (MESfmdcPrnFrm2 = 0) Then '２度出ないようにする。
                gstrGuideMES(1) = "チェックを付けてクラスを指定します。チェックした順番になります。" & vbCr & vbCr & "番号を変更して順番を変えることもできます。「全解除」や「全選択」などまとめての処理も可能です。" & vbCr & vbCr & "「全解除」してから、コンボボックスで対象のみにチェックを付けることもできます"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfmdcPrnFrm2 = 1
            End If
        End If
        ' Runs when no row is selectable and nothing is checked. The order maximum is reset and
        ' class 1 is checked.
        If (tCount = 0 AndAlso Array.TrueForAll(chkSenPrn2, Function(cb) cb.CheckState = 0)) Then
            If (chkSenPrn2.Length > 2) Then
                gintPrnTjunMax = 0
                chkSenPrn2(1).CheckState = CheckState.Checked
            End If
        End If
        CntMake.ReduceTextLength(chkSenPrn2, 16)
        Controls.AddRange(chkSenPrn2)
        Controls.AddRange(txtSenPrin)
    End Sub
    ''' <summary>
    ''' Positions, captions, colours and initial numbers for each class row. Rows stack 10 per
    ''' column within a page. Example: i=13 with PagePer=20 gives row (12 Mod 10)+1 = 3, so Top is
    ''' (3·285+510)/15 = 91 before font scaling. The column is Int(12/10)+1 = 2, so Left is
    ''' (2·1700−1000)/15 = 160.
    ''' </summary>
    Private Sub PrnFrm2chkbox()
        Dim i As Integer
        For i = 1 To gintClass
            If gintCColorFlg = 0 Then 'Ａカラーではない
                chkSenPrn2(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else ' Ａカラーである
                chkSenPrn2(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(i).lngColor)
            End If
            chkSenPrn2(i).Top = CInt(1 / 15 * (((i - 1) Mod 10 Mod PagePer + 1) * 285 + 510) / GSngSysFntHRatio)
            chkSenPrn2(i).Left = CInt(1 / 15 * ((VB.Int(((i - 1) Mod PagePer) / 10) + 1) * 1700 - 1000) / GSngSysFntHRatio)
            chkSenPrn2(i).Text = VB.Trim(Class_Renamed(i).strName) 'クラス名セットできない
            chkSenPrn2(i).Visible = (VB.Int((i - 1) / PagePer) + 1 = PageNow)
            chkSenPrn2(i).TabIndex = i
            chkSenPrn2(i).Height = 15
            chkSenPrn2(i).Width = chkSenPrn2(0).Width
            ' Long class names get a smaller font: 2 points less from 6 characters, and a further
            ' 1.5 points less from 9 characters.
            If Len(VB.Trim(Class_Renamed(i).strName)) >= 6 Then
                chkSenPrn2(i).Font = NFontSize(chkSenPrn2(i).Font, chkSenPrn2(i).Font.SizeInPoints - 2)
                If Len(VB.Trim(Class_Renamed(i).strName)) >= 9 Then
                    chkSenPrn2(i).Font = NFontSize(chkSenPrn2(i).Font, chkSenPrn2(i).Font.SizeInPoints - 1.5)
                End If
            End If
            ' The number box sits 400 units (about 27 pixels after division by 15) left of its
            ' checkbox and slightly higher.
            txtSenPrin(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod 10 + 1) * 285 + 500) / GSngSysFntHRatio)
            txtSenPrin(i).Left = CInt(1 / 15 * ((VB.Int(((i - 1) Mod PagePer) / 10) + 1) * 1700 - 1400) / GSngSysFntHRatio)
            txtSenPrin(i).Visible = (VB.Int((i - 1) / PagePer) + 1 = PageNow)
            txtSenPrin(i).TabIndex = i
            txtSenPrin(i).Height = 13
            txtSenPrin(i).Width = txtSenPrin(0).Width
            ' Only numbers from 1 to the class count survive. FLG follows whether the class has a
            ' number, and the checkbox is then set from FLG.
            If (gintPrnOptClass(i).iJUN > 0 And gintPrnOptClass(i).iJUN <= gintClass) Then
                txtSenPrin(i).Text = gintPrnOptClass(i).iJUN
                gintPrnOptClass(i).FLG = 1
            Else
                gintPrnOptClass(i).iJUN = 0
                gintPrnOptClass(i).FLG = 0
                txtSenPrin(i).Text = ""
            End If
            chkSenPrn2(i).CheckState = gintPrnOptClass(i).FLG
            ' In mode 55, classes for which fintCMPInHn returns 0 are locked and unchecked. All
            ' other classes count as printable through tCount.
            If gintPrnBANGO = 55 AndAlso fintCMPInHn(InClass2020(i), HnClass2020(i)) = 0 Then
                txtSenPrin(i).Enabled = False
                chkSenPrn2(i).Enabled = False
                chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Unchecked
            Else
                tCount = 1
            End If
        Next 
    End Sub
    ''' <summary>
    ''' Cancel (closetype 2) only reopens a settings form. The form is chosen from the print
    ''' button's caption and gintFileflg.
    ''' </summary>
    Private Sub fmdcPrnFrm2_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error GoTo err
        If closetype = 2 Then '２．ｷｬﾝｾﾙ
            If (comSenPrn2(0).Text <> "HTMLへ") Then
                If (gintFileflg = 0) Then
                    PrnSet.Instance.Show()
                Else
                    PrnSet1.Instance.Show()
                End If
            Else
                PrnSet2.Instance.Show()
            End If
        Else
            Dim i As Integer
            Dim j As Integer
            ' Rebuilds FLG from the checkboxes so it matches what is shown, then saves each order
            ' number on its class record for the next time the form opens.
            For i = 1 To gintClass
                If (chkSenPrn2(i).CheckState = 1) Then
                    gintPrnOptClass(i).FLG = 1
                Else
                    gintPrnOptClass(i).FLG = 0
                End If
            Next i
            For j = 1 To gintClass
                Class_Renamed(j).intPRTJun = gintPrnOptClass(j).iJUN
            Next
            ReDim WKintPrnOptClass(gintClass + 1)
            '番号を順番通りにする
            For i = 1 To gintClass
                If i <= gintPrnTjunMax Then
                    For j = 1 To gintClass
                        If gintPrnOptClass(j).iJUN = i Then
                            WKintPrnOptClass(CInt(i)) = gintPrnOptClass(j).Clones
                            WKintPrnOptClass(i).iNum = j
                            Exit For
                        End If
                    Next j
                Else
                    WKintPrnOptClass(i).FLG = 0
                    WKintPrnOptClass(i).iNum = 0
                End If
            Next 
            WKintPrnOptClass(0).iNum = gintPrnTjunMax

            Me.Visible = False
            If closetype = 1 Then
                CDLinsatu()
            Else
                If (comSenPrn2(0).Text <> "HTMLへ") Then
                    If (gintFileflg = 0) Then
                        PrnSet.Instance.Show()
                    Else
                        PrnSet1.Instance.Show()
                        ' The queued events are processed before the settings form's Activated
                        ' handler is called directly, so that form refreshes from the new order.
                        System.Windows.Forms.Application.DoEvents()
                        PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
                    End If
                Else
                    PrnSet2.Instance.Show()
                End If
            End If
        End If
' Any runtime error in this handler jumps here and the close continues.
err:
    End Sub
    ''' <summary>
    ''' Focusing an empty number box checks its class, which assigns the next number. The static
    ''' flag blocks re-entry while that happens.
    ''' </summary>
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static entering As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
        If entering Then Exit Sub
        entering = True
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
		' Clearing the default buttons lets Enter and Esc reach KeyPress instead of triggering
		' print or cancel. Leave restores them.
		AcceptButton = Nothing
		CancelButton = Nothing
		Call Text_Sel(txtSenPrin(Index))
        entering = False
	End Sub
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)
        ' Enter commits the typed number and moves focus to the print button. Esc first puts back
        ' the stored number. Setting KeyAscii to 0 marks the key as handled.
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn2(0).Focus()
        ElseIf KeyAscii = 27 Then
            txtSenPrin(Index).Text = gintPrnOptClass(Index).iJUN
            KeyAscii = 0
            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn2(0).Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static leaving As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
        If leaving Then Exit Sub
        leaving = True
		' Converts full-width digits to narrow ones so that Val can read them.
		txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow, 0)
        If txtSenPrin(Index).Text = "" Then
            ' Clearing the box unchecks the class, which removes its number and closes the gap.
            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked '2003/9/20 追加
        Else
            ' The value is held to the range 1 to gintPrnTjunMax. Example: typing 9 when the
            ' maximum is 4 becomes 4, and 0 or text that is not a number restores the stored
            ' number.
            If (Val(txtSenPrin(Index).Text) > gintPrnTjunMax) Then
                txtSenPrin(Index).Text = gintPrnTjunMax
            ElseIf (Val(txtSenPrin(Index).Text) < 1) Then
                txtSenPrin(Index).Text = gintPrnOptClass(Index).iJUN
            End If
            '2003/9/9 番号変更処理
            Call gintPrnOptClassR(Index)
        End If
		AcceptButton = comSenPrn2(0)
		CancelButton = comSenPrn2(1)
        leaving = False
	End Sub
    Private Sub fmdcPrnFrm2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The row controls are created in code, so they are disposed here when the form closes.
        Array.ForEach(chkSenPrn2, Sub(cbox As CheckBox)
                                      cbox.Dispose()
                                  End Sub)
        Array.ForEach(txtSenPrin, Sub(tbox As REMOVEcrlfTextBox)
                                      tbox.Dispose()
                                  End Sub)
        GC.Collect()
    End Sub
End Class

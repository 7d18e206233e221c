' Lets the user choose which of 21 items go into the 学事システム CSV output and in what order. The
' choices live in prin.gintGakujiOpt: entries 1 to 21 each hold a selected flag (FLG) and an order
' number (iJUN), and entry 0 holds the highest order number in use (iNum). Each checkbox
' chkSenPrn2(i) and text box txtSenPrin(i) mirrors entry i, matched through the control's Tag.
' Checking an item appends it at the end, unchecking it closes the gap it leaves, and typing a
' number moves it and shifts the items in between. Handlers ignore events until Load has synced
' the controls, and closing the form writes the order numbers with SaveSetting.
Option Strict Off
Option Explicit On
Partial Public Class PrnSet3
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Stays False until Load has filled the controls, so the checkbox and text box handlers ignore
	''' the events fired while Load sets check states, and loading never appends or removes items.
	''' </summary>
	Private sFin As Boolean = False
	
	' 複数のフォーム周りのコードを 1 つのスタティック フォーム "PrnSet3" で代用できます___スタティック変数___________________________
	Private Shared _instance As PrnSet3
    Public Shared ReadOnly Property Instance() As PrnSet3
	    Get
	        ' A closed form is disposed, so the next request builds a fresh form whose Load
	        ' reloads the controls from prin.gintGakujiOpt.
	        If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New PrnSet3
			End If
	        Return _instance
	    End Get
	End Property
	'コンストラクタ
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		' Opens as a child of the main MDI window, which is shown so the child has a visible
		' parent.
		Me.MdiParent = mdi2020.Instance
		mdi2020.Instance.Show()
	End Sub
	
	'=========================================================
	' 学事システム用出力　CSV型式！
	'=========================================================
	'------------------------------------
	' 出力順
	'------------------------------------
	Private Sub gintGakujiOptR(ByVal iTD As Integer)
        ' Moves item iTD from its stored order number to the one typed in its box and shifts the
        ' selected items in between by one. Example: moving from 5 to 2 turns items 2, 3 and 4
        ' into 3, 4 and 5, then gives iTD 2; moving from 2 to 5 turns 3, 4 and 5 into 2, 3 and 4,
        ' then gives iTD 5. The typed value is expected to lie between 1 and iNum, which
        ' txtSenPrin_Leave enforces before calling.
        Dim iTI As Integer
        Dim iS1, iS2 As Integer
		
		If prin.gintGakujiOpt(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			iS1 = CInt(Val(txtSenPrin(iTD).Text))
			iS2 = prin.gintGakujiOpt(iTD).iJUN
			For iTI = 1 To 21
				If prin.gintGakujiOpt(iTI).FLG = 1 Then
					' The half-open range leaves out iTD itself, whose number equals iS2, so only
					' the items it passes over move.
					If prin.gintGakujiOpt(iTI).iJUN >= iS1 And prin.gintGakujiOpt(iTI).iJUN < iS2 Then
						prin.gintGakujiOpt(iTI).iJUN = prin.gintGakujiOpt(iTI).iJUN + 1
						txtSenPrin(iTI).Text = CStr(prin.gintGakujiOpt(iTI).iJUN)
					End If
				End If
			Next iTI
			prin.gintGakujiOpt(iTD).iJUN = iS1
		ElseIf prin.gintGakujiOpt(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then 
			iS1 = prin.gintGakujiOpt(iTD).iJUN
			iS2 = CInt(Val(txtSenPrin(iTD).Text))
			For iTI = 1 To 21
				If prin.gintGakujiOpt(iTI).FLG = 1 Then
					' iTD's own number equals iS1 and fails the strict test, so it is not shifted
					' here.
					If prin.gintGakujiOpt(iTI).iJUN > iS1 And prin.gintGakujiOpt(iTI).iJUN <= iS2 Then
						prin.gintGakujiOpt(iTI).iJUN = prin.gintGakujiOpt(iTI).iJUN - 1
						txtSenPrin(iTI).Text = CStr(prin.gintGakujiOpt(iTI).iJUN)
					End If
				End If
			Next iTI
			prin.gintGakujiOpt(iTD).iJUN = iS2
		Else
			'変わっていないときは放置
		End If
	End Sub
	''' <summary>
	''' Removes item iTD from the order and closes the gap: every item numbered at or above its old
	''' number drops by one, then iNum becomes the highest number left. Example: removing number 3
	''' from 1 to 5 leaves 1 and 2 unchanged, turns 4 and 5 into 3 and 4, and sets iNum to 4.
	''' </summary>
	Private Sub gintGakujiOptD(ByVal iTD As Integer)
        Dim iS1 As Integer
        Dim iTI As Integer
        Dim iS2 As Integer

		iS1 = prin.gintGakujiOpt(iTD).iJUN
		' Cleared before the loop so the removed item is not shifted along with the others.
		prin.gintGakujiOpt(iTD).iJUN = 0
		prin.gintGakujiOpt(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		
		iS2 = 0
		For iTI = 1 To 21
			If iS1 <= prin.gintGakujiOpt(iTI).iJUN Then
				If prin.gintGakujiOpt(iTI).iJUN > 0 Then
					prin.gintGakujiOpt(iTI).iJUN = prin.gintGakujiOpt(iTI).iJUN - 1
					txtSenPrin(iTI).Text = CStr(prin.gintGakujiOpt(iTI).iJUN)
				End If
			End If 
			' Runs for every item, shifted or not, so iS2 ends as the highest number still in use.
			If prin.gintGakujiOpt(iTI).iJUN > iS2 Then
				iS2 = prin.gintGakujiOpt(iTI).iJUN
			End If 
		Next iTI
		prin.gintGakujiOpt(0).iNum = iS2
	End Sub

    Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkSenPrn2_0.CheckStateChanged, _chkSenPrn2_1.CheckStateChanged, _chkSenPrn2_2.CheckStateChanged, _chkSenPrn2_3.CheckStateChanged, _chkSenPrn2_4.CheckStateChanged, _chkSenPrn2_5.CheckStateChanged, _chkSenPrn2_6.CheckStateChanged, _chkSenPrn2_7.CheckStateChanged, _chkSenPrn2_8.CheckStateChanged, _chkSenPrn2_9.CheckStateChanged, _chkSenPrn2_10.CheckStateChanged, _chkSenPrn2_11.CheckStateChanged, _chkSenPrn2_12.CheckStateChanged, _chkSenPrn2_13.CheckStateChanged, _chkSenPrn2_14.CheckStateChanged, _chkSenPrn2_15.CheckStateChanged, _chkSenPrn2_16.CheckStateChanged, _chkSenPrn2_17.CheckStateChanged, _chkSenPrn2_18.CheckStateChanged, _chkSenPrn2_19.CheckStateChanged, _chkSenPrn2_20.CheckStateChanged, _chkSenPrn2_21.CheckStateChanged
        ' Remembers that the full-order warning was shown, so it appears once during a run of
        ' refused appends and again only after an append succeeds.
        Static zt As Integer
        If Not sFin Then Exit Sub
		
        ' Tag holds the control's index, read late bound under Option Strict Off; it must match
        ' the slot that Load assigns to this control.
        Dim y As Integer = eventSender.Tag
        If chkSenPrn2(y).CheckState = System.Windows.Forms.CheckState.Checked Then
				prin.gintGakujiOpt(y).FLG = 1
            ' Unchecking by hand zeroes the number in gintGakujiOptD, so a number survives here
            ' when it was written before the box was checked, as the preset buttons do.
            If prin.gintGakujiOpt(y).iJUN > 0 Then
                ' 元の番号があります
                txtSenPrin(y).Text = CStr(prin.gintGakujiOpt(y).iJUN)
            Else
                '前のが欠番がある場合 省略
                If prin.gintGakujiOpt(0).iNum >= 21 Then
                    If zt = 0 Then
                        MsgBox("出力順指定に欠番があります。一度全解除をおこなってから指定してください。", MsgBoxStyle.Exclamation, "印刷順のエラー")
                        zt = 1
                    End If
                Else
                    zt = 0
                    prin.gintGakujiOpt(0).iNum = prin.gintGakujiOpt(0).iNum + 1 '追加なので一番後ろへ
                    prin.gintGakujiOpt(y).iJUN = prin.gintGakujiOpt(0).iNum
                    txtSenPrin(y).Text = CStr(prin.gintGakujiOpt(y).iJUN)
                End If
            End If
        Else
                gintGakujiOptD(y)
        End If
		If y = 21 Then
			Call MainAndSub.sLessonSQSet()
		End If
		Application.DoEvents()
	End Sub
	
	
    ''' <summary>
    ''' Tag selects the action. The branches that leave close this form, and its FormClosing writes
    ''' the order numbers to the registry before the next form takes over.
    ''' </summary>
    Private Sub comPrnSetOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comPrnSetOK_0.Click, _comPrnSetOK_2.Click, _comPrnSetOK_4.Click
        Dim y As Integer = eventSender.Tag
        Select Case y

            Case 0 '閉じる
                Call prin.subSetPrinterReg()
                 Me.Close()
			Case 1 'キャンセル
                Me.Close()
            Case 2 '出力へ
                Me.Close()
				' The same number goes to both the print and the CSV selectors, and both are set
				' before subSetPrinterReg is called.
				prin.gintPrnBANGO = 37 '学事システム用
				prin.gintCSVBANGO = 37 '学事システム用
				Call prin.subSetPrinterReg() 
				prin.gstrPrnCapName = "学事システム用出力"
				prin.gstrComCapName = "出力"
                PrnFrm2.Instance.Show() 'プリンターの選択へ
            Case 3
            Case 4 '印刷設定１へ
                Me.Close()
                Call prin.subSetPrinterReg() 
				PrnSet1.Instance.Show()
				PrnSet1.Instance.BringToFront()
        End Select
    End Sub
	
    ''' <summary>
    ''' Buttons 2 and 3 only toggle the checkboxes, so each change passes through the check handler:
    ''' checking all keeps existing numbers and appends unnumbered items in index order, and
    ''' unchecking all removes items one at a time.
    ''' </summary>
    Private Sub comSenPrn2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn2_2.Click, _comSenPrn2_3.Click, _comSenPrn2_10.Click, _comSenPrn2_11.Click
        Dim Index As Integer
        Dim y As Integer = eventSender.Tag
        If Not sFin Then Exit Sub

        Select Case y
            Case 2
                    For Index = 1 To 21
                        chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked
                    Next Index

            Case 3
                    For Index = 1 To 21
                        chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                    Next Index

            ' Entries are zeroed before their boxes are unchecked; whatever the check handler does
            ' to entries not yet reached is undone as the loop zeroes them, and iNum is
            ' overwritten below.
            Case 10 '例１
                    For Index = 1 To 21
                        prin.gintGakujiOpt(Index).iJUN = 0
                        prin.gintGakujiOpt(Index).FLG = 0
                        txtSenPrin(Index).Text = ""
                        chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                    Next Index
                    Application.DoEvents()
                    ' iNum is set to the highest preset number, 7 here, so a later append
                    ' continues at 8.
                    prin.gintGakujiOpt(0).iNum = 7
                    prin.gintGakujiOpt(1).iJUN = 1
                    prin.gintGakujiOpt(1).FLG = 1 '4
                    '授業開始時刻
                    '授業終了時刻
                    prin.gintGakujiOpt(3).iJUN = 2
                    prin.gintGakujiOpt(3).FLG = 1
                    prin.gintGakujiOpt(4).iJUN = 3
                    prin.gintGakujiOpt(4).FLG = 1 'NO7
                    prin.gintGakujiOpt(5).iJUN = 4
                    prin.gintGakujiOpt(5).FLG = 1 'NO9
                    prin.gintGakujiOpt(6).iJUN = 5
                    prin.gintGakujiOpt(6).FLG = 1 'NO10
                    'ここから
                    prin.gintGakujiOpt(7).iJUN = 6
                    prin.gintGakujiOpt(7).FLG = 1
                    prin.gintGakujiOpt(8).iJUN = 7
                    prin.gintGakujiOpt(8).FLG = 1
                    ' ここまで
                    For Index = 1 To 21
                        If prin.gintGakujiOpt(Index).FLG = 1 Then
                            txtSenPrin(Index).Text = CStr(prin.gintGakujiOpt(Index).iJUN)
                            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked
                        Else
                            txtSenPrin(Index).Text = ""
                            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
                    Next Index
            ' Same pattern with 11 items; entries 9 to 12 are interleaved, so in output order the
            ' entries run 1, 3, 4, 5, 9, 6, 10, 7, 11, 8, 12, and iNum is 11.
            Case 11 '例２
                    For Index = 1 To 21
                        prin.gintGakujiOpt(Index).iJUN = 0
                        prin.gintGakujiOpt(Index).FLG = 0
                        txtSenPrin(Index).Text = ""
                        chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                    Next Index
                    Application.DoEvents()

                    prin.gintGakujiOpt(0).iNum = 11
                    prin.gintGakujiOpt(1).iJUN = 1
                    prin.gintGakujiOpt(1).FLG = 1 '4
                    '授業開始時刻
                    '授業終了時刻
                    prin.gintGakujiOpt(3).iJUN = 2
                    prin.gintGakujiOpt(3).FLG = 1
                    prin.gintGakujiOpt(4).iJUN = 3
                    prin.gintGakujiOpt(4).FLG = 1 'NO7

                    prin.gintGakujiOpt(5).iJUN = 4
                    prin.gintGakujiOpt(5).FLG = 1 'NO9

                    prin.gintGakujiOpt(9).iJUN = 5
                    prin.gintGakujiOpt(9).FLG = 1
                    prin.gintGakujiOpt(6).iJUN = 6
                    prin.gintGakujiOpt(6).FLG = 1 'NO10

                    prin.gintGakujiOpt(10).iJUN = 7
                    prin.gintGakujiOpt(10).FLG = 1

                    prin.gintGakujiOpt(7).iJUN = 8
                    prin.gintGakujiOpt(7).FLG = 1

                    prin.gintGakujiOpt(11).iJUN = 9
                    prin.gintGakujiOpt(11).FLG = 1

                    prin.gintGakujiOpt(8).iJUN = 10
                    prin.gintGakujiOpt(8).FLG = 1

                    prin.gintGakujiOpt(12).iJUN = 11
                    prin.gintGakujiOpt(12).FLG = 1

                    For Index = 1 To 21
                        If prin.gintGakujiOpt(Index).FLG = 1 Then
                            txtSenPrin(Index).Text = CStr(prin.gintGakujiOpt(Index).iJUN)
                            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked
                        Else
                            txtSenPrin(Index).Text = ""
                            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
                    Next Index
            End Select
    End Sub
	
    ''' <summary>
    ''' Rebuilds the control arrays from the designer fields. Each slot index must equal the
    ''' control's Tag, since the handlers look controls up by Tag; button slots with no control stay
    ''' Nothing.
    ''' </summary>
    Private Sub fmdcPrnSettei3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ReDim Preserve chkSenPrn2(21)
        chkSenPrn2(0) = _chkSenPrn2_0
        chkSenPrn2(1) = _chkSenPrn2_1
        chkSenPrn2(2) = _chkSenPrn2_2
        chkSenPrn2(3) = _chkSenPrn2_3
        chkSenPrn2(4) = _chkSenPrn2_4
        chkSenPrn2(5) = _chkSenPrn2_5
        chkSenPrn2(6) = _chkSenPrn2_6
        chkSenPrn2(7) = _chkSenPrn2_7
        chkSenPrn2(8) = _chkSenPrn2_8
        chkSenPrn2(9) = _chkSenPrn2_9
        chkSenPrn2(10) = _chkSenPrn2_10
        chkSenPrn2(11) = _chkSenPrn2_11
        chkSenPrn2(12) = _chkSenPrn2_12
        chkSenPrn2(13) = _chkSenPrn2_13
        chkSenPrn2(14) = _chkSenPrn2_14
        chkSenPrn2(15) = _chkSenPrn2_15
        chkSenPrn2(16) = _chkSenPrn2_16
        chkSenPrn2(17) = _chkSenPrn2_17
        chkSenPrn2(18) = _chkSenPrn2_18
        chkSenPrn2(19) = _chkSenPrn2_19
        chkSenPrn2(20) = _chkSenPrn2_20
        chkSenPrn2(21) = _chkSenPrn2_21
        ReDim Preserve comPrnSetOK(4)
        comPrnSetOK(0) = _comPrnSetOK_0
        comPrnSetOK(2) = _comPrnSetOK_2
        comPrnSetOK(4) = _comPrnSetOK_4
        ReDim Preserve comSenPrn2(11)
        comSenPrn2(2) = _comSenPrn2_2
        comSenPrn2(3) = _comSenPrn2_3
        comSenPrn2(10) = _comSenPrn2_10
        comSenPrn2(11) = _comSenPrn2_11
        ReDim Preserve txtSenPrin(21)
        txtSenPrin(0) = _txtSenPrin_0
        txtSenPrin(1) = _txtSenPrin_1
        txtSenPrin(2) = _txtSenPrin_2
        txtSenPrin(3) = _txtSenPrin_3
        txtSenPrin(4) = _txtSenPrin_4
        txtSenPrin(5) = _txtSenPrin_5
        txtSenPrin(6) = _txtSenPrin_6
        txtSenPrin(7) = _txtSenPrin_7
        txtSenPrin(8) = _txtSenPrin_8
        txtSenPrin(9) = _txtSenPrin_9
        txtSenPrin(10) = _txtSenPrin_10
        txtSenPrin(11) = _txtSenPrin_11
        txtSenPrin(12) = _txtSenPrin_12
        txtSenPrin(13) = _txtSenPrin_13
        txtSenPrin(14) = _txtSenPrin_14
        txtSenPrin(15) = _txtSenPrin_15
        txtSenPrin(16) = _txtSenPrin_16
        txtSenPrin(17) = _txtSenPrin_17
        txtSenPrin(18) = _txtSenPrin_18
        txtSenPrin(19) = _txtSenPrin_19
        txtSenPrin(20) = _txtSenPrin_20
        txtSenPrin(21) = _txtSenPrin_21
		
		' From here on, any runtime error is skipped and the next statement runs.
		On Error Resume Next
		Me.Top = 0
		Me.Left = 0
		' Sizes are given in twips, divided by 15 twips per pixel and then by the system font
		' ratio; 8400 twips gives 560 pixels at a ratio of 1.
		Me.Width = CInt(8400 / 15 / Define.GSngSysFntHRatio)
        Me.Height = CInt(4100 / 15 / Define.GSngSysFntHRatio)
		comPrnSetOK(2).Text = "出 力"
		
		Dim Index As Integer
		' sFin is still False, so setting check states here only mirrors the data and leaves the
		' order unchanged.
		Me.Enabled = False
		For Index = 1 To 21
			If prin.gintGakujiOpt(Index).FLG = 1 Then
				txtSenPrin(Index).Text = CStr(prin.gintGakujiOpt(Index).iJUN)
                chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked
			Else
				txtSenPrin(Index).Text = ""
                chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
		Next Index
		Me.Enabled = True
		
		' The guide text is set up only on the first Load; the flag then stops it being set again.
		If Define.MESfmdcPrinSettei3 = 0 Then
			ReDim Preserve Define.gstrGuideMES(2)
			Define.gstrGuideMES(1) = "学事システム用のデータを作成します。" & vbCrLf & vbCrLf & "お使いの学事システムで指定されている項目と出力順を指定してからファイルを書き出します"
			Define.gstrGuideMES(2) = "「出力へ」ボタンをクリックして、出力対象の選択と出力順の設定のあと出力を行って下さい"
			Define.gintGuideFLG = 2
			Define.gintGuideNum = 0
			Define.MESfmdcPrinSettei3 = 1
		End If
		
		' Set last, so user events are handled only once the controls match the data.
		sFin = True
    End Sub
	
    ''' <summary>
    ''' Saves each item's order number under keys 1 to 21 in the section "GAKUJI" plus gstrCSVReg,
    ''' and entry 0's FLG under "RENZOKU". An item removed through gintGakujiOptD is saved as 0,
    ''' because removal zeroes its number.
    ''' </summary>
    Private Sub fmdcPrnSettei3_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim i As Integer
		For i = 1 To 21
			Call SaveSetting(gconstRegName, "GAKUJI" & MainAndSub.gstrCSVReg, CStr(i), CStr(prin.gintGakujiOpt(i).iJUN))
		Next i
		Call SaveSetting(gconstRegName, "GAKUJI" & MainAndSub.gstrCSVReg, "RENZOKU", CStr(prin.gintGakujiOpt(0).FLG))
	End Sub
	
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtSenPrin_0.Enter, _txtSenPrin_1.Enter, _txtSenPrin_2.Enter, _txtSenPrin_3.Enter, _txtSenPrin_4.Enter, _txtSenPrin_5.Enter, _txtSenPrin_6.Enter, _txtSenPrin_7.Enter, _txtSenPrin_8.Enter, _txtSenPrin_9.Enter, _txtSenPrin_10.Enter, _txtSenPrin_11.Enter, _txtSenPrin_12.Enter, _txtSenPrin_13.Enter, _txtSenPrin_14.Enter, _txtSenPrin_15.Enter, _txtSenPrin_16.Enter, _txtSenPrin_17.Enter, _txtSenPrin_18.Enter, _txtSenPrin_19.Enter, _txtSenPrin_20.Enter, _txtSenPrin_21.Enter
        ' Re-entry guard held while the checkbox is set and the text is selected.
        Static zu As Boolean
        If Not sFin Then Exit Sub
        Dim y As Integer = eventSender.Tag
        If zu = True Then Exit Sub
		zu = True

        ' Focusing an empty box checks its item, which appends it at the end so the box shows a
        ' number ready to edit.
        If txtSenPrin(y).Text = "" Then chkSenPrn2(y).CheckState = System.Windows.Forms.CheckState.Checked

        Call MainAndSub.Text_Sel(txtSenPrin(y))
		zu = False
		Application.DoEvents()
	End Sub
	
    ''' <summary>
    ''' Enter applies the typed number through txtSenPrin_Leave and moves focus to the item's
    ''' checkbox. Esc first puts back the stored number, so the same call leaves the order
    ''' unchanged. Setting KeyAscii to 0 marks the key as handled, so it is not typed into the box.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtSenPrin_0.KeyPress, _txtSenPrin_1.KeyPress, _txtSenPrin_2.KeyPress, _txtSenPrin_3.KeyPress, _txtSenPrin_4.KeyPress, _txtSenPrin_5.KeyPress, _txtSenPrin_6.KeyPress, _txtSenPrin_7.KeyPress, _txtSenPrin_8.KeyPress, _txtSenPrin_9.KeyPress, _txtSenPrin_10.KeyPress, _txtSenPrin_11.KeyPress, _txtSenPrin_12.KeyPress, _txtSenPrin_13.KeyPress, _txtSenPrin_14.KeyPress, _txtSenPrin_15.KeyPress, _txtSenPrin_16.KeyPress, _txtSenPrin_17.KeyPress, _txtSenPrin_18.KeyPress, _txtSenPrin_19.KeyPress, _txtSenPrin_20.KeyPress, _txtSenPrin_21.KeyPress
		Dim y As Integer
		If Not sFin Then Exit Sub
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		y = eventSender.Tag
		
		If KeyAscii = 13 Then 'ENTER
			KeyAscii = 0
			Call txtSenPrin_Leave(txtSenPrin(y), New System.EventArgs())
			' Moving focus fires the real Leave event, which runs again but finds the stored
			' number equal to the text and moves nothing.
			Call chkSenPrn2(y).Focus()
		ElseIf KeyAscii = 27 Then  'ESC
			txtSenPrin(y).Text = CStr(prin.gintGakujiOpt(y).iJUN)
			KeyAscii = 0
			Call txtSenPrin_Leave(txtSenPrin(y), New System.EventArgs())
			Call chkSenPrn2(y).Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub
	
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtSenPrin_0.Leave, _txtSenPrin_1.Leave, _txtSenPrin_2.Leave, _txtSenPrin_3.Leave, _txtSenPrin_4.Leave, _txtSenPrin_5.Leave, _txtSenPrin_6.Leave, _txtSenPrin_7.Leave, _txtSenPrin_8.Leave, _txtSenPrin_9.Leave, _txtSenPrin_10.Leave, _txtSenPrin_11.Leave, _txtSenPrin_12.Leave, _txtSenPrin_13.Leave, _txtSenPrin_14.Leave, _txtSenPrin_15.Leave, _txtSenPrin_16.Leave, _txtSenPrin_17.Leave, _txtSenPrin_18.Leave, _txtSenPrin_19.Leave, _txtSenPrin_20.Leave, _txtSenPrin_21.Leave
        ' Re-entry guard: clearing the text unchecks the box, and the check handler then writes to
        ' this box while this handler is still running.
        Static zv As Boolean
		Dim y As Integer
        If Not sFin Then Exit Sub
        y = eventSender.Tag
        If zv Then Exit Sub
		zv = True
		
		' Full-width digits are narrowed to half-width so that Val can read them.
		txtSenPrin(y).Text = StrConv(txtSenPrin(y).Text, VbStrConv.Narrow, 0)
		' An emptied box removes the item, because the uncheck runs gintGakujiOptD through the
		' check handler.
		If txtSenPrin(y).Text = "" Then
			chkSenPrn2(y).CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			' Numbers are clamped to the range 1 to iNum, so gintGakujiOptR only shifts within the
			' current order. Example: with iNum 7, typing 9 becomes 7.
			If Val(txtSenPrin(y).Text) > prin.gintGakujiOpt(0).iNum Then
				txtSenPrin(y).Text = CStr(prin.gintGakujiOpt(0).iNum)
			ElseIf Val(txtSenPrin(y).Text) < 1 Then
				' Zero or text that is not a number puts back the stored number, so nothing moves.
				txtSenPrin(y).Text = CStr(prin.gintGakujiOpt(y).iJUN)
			End If
			' Compares the adjusted text with the stored number and moves the item only when they
			' differ.
			Call gintGakujiOptR(y)
		End If
        zv = False
		Application.DoEvents()
	End Sub
End Class

' Lets the user reorder a list of entries held in the global Sentaku table. Each entry is shown as
' a check box paired with a position text box. PwkSENTAKU is the working order, WKSentak2 a
' snapshot of it, and prin.gintPrnOptSen(I) holds per-row data: the position (iJUN), a key built
' from the matched gstrNEN indices (iCNT) and a rank by that key (iNum). Typed positions,
' check-triggered moves, the two sort buttons and the name search all rebuild the order, recompute
' those fields and then call frmSSort_Paint. On close the working order is either copied back to
' Sentaku or dropped, and the counters raised in Load are either kept or undone.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Partial Public Class frmSSort
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Read in FormClosing: 1 copies PwkSENTAKU back to Sentaku, 2 undoes the counter increments
	''' made in Load. The default of 2 means closing through the window's close box discards the
	''' changes.
	''' </summary>
	Dim closetype As Integer = 2 '1.終了ボタン 2.×ボタン
	Dim WidthMax As Integer
	''' <summary>
	''' The paging values are filled by Option4_CheckedChanged and also passed to DialogDesigner.
	''' Within a page, LowPer is the number of rows per column, PagePer the number of entries per
	''' page, PageMax the number of pages and PageNow the shown page, starting at 1.
	''' </summary>
	Dim PagePer As Integer
	Dim PageMax As Integer
    Dim PageLow As Integer '行数
    Dim PageNow As Integer
	Dim LowPer As Integer
	''' <summary>
	''' Element 0 of each array is the designer control, whose font, height and width act as the
	''' base for scaling. Elements 1 to gintSJyugyo are created in Load, one pair per entry, and
	''' each control's Tag holds its index.
	''' </summary>
	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	Public txtSenPrin() As REMOVEcrlfTextBox
	
	Private Shared _instance As frmSSort
	''' <summary>
	''' Gives one shared form; a new one is built only when none exists yet or the previous one has
	''' been disposed after closing.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmSSort
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmSSort()
			End If
			
			Return _instance
		End Get
	End Property
	
	
	''' <summary>
	''' Moves entry iTD to the position typed in its box, shifting the entries in between by one so
	''' that positions stay 1..gintSJyugyo without gaps. It then rebuilds PwkSENTAKU in the new
	''' order, renumbers iJUN, recomputes iCNT and iNum, and repaints. Only rows with FLG = 1, which
	''' frmSSortchkbox sets, take part in the shift.
	''' </summary>
	Private Sub gintPrnOptSENR(ByVal iTD As Integer)
		
		Dim I As Integer
		Dim j As Integer
		Dim k As Integer
		Dim m As Integer
		Dim wkARR(20) As Integer
		
		' Moving up, e.g. from 5 to 2: rows at 2, 3 and 4 become 3, 4 and 5, then iTD takes 2. iTD
		' itself stays out of the range test because its own iJUN equals m.
		If prin.gintPrnOptSen(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then 
			k = Val(txtSenPrin(iTD).Text)
			m = prin.gintPrnOptSen(iTD).iJUN
			For I = 1 To gintSJyugyo
				If prin.gintPrnOptSen(I).FLG = 1 Then 
					If prin.gintPrnOptSen(I).iJUN >= k And prin.gintPrnOptSen(I).iJUN < m Then 
						prin.gintPrnOptSen(I).iJUN = prin.gintPrnOptSen(I).iJUN + 1
						txtSenPrin(I).Text = prin.gintPrnOptSen(I).iJUN
					End If
				End If
			Next 
			
			prin.gintPrnOptSen(iTD).iJUN = k
		ElseIf prin.gintPrnOptSen(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then 
			j = prin.gintPrnOptSen(iTD).iJUN
			k = Val(txtSenPrin(iTD).Text)
			For I = 1 To gintSJyugyo
				If prin.gintPrnOptSen(I).FLG = 1 Then 
					If prin.gintPrnOptSen(I).iJUN > j And prin.gintPrnOptSen(I).iJUN <= k Then 
						prin.gintPrnOptSen(I).iJUN = prin.gintPrnOptSen(I).iJUN - 1
						txtSenPrin(I).Text = prin.gintPrnOptSen(I).iJUN
					End If
				End If
			Next 
			
			prin.gintPrnOptSen(iTD).iJUN = k
		End If
		
		For I = 1 To gintSJyugyo
			PwkSENTAKU(prin.gintPrnOptSen(I).iJUN) = tblGoudoClones(WKSentak2(I))
		Next 
		
		For I = 1 To gintSJyugyo
			WKSentak2(I) = tblGoudoClones(PwkSENTAKU(I))
			prin.gintPrnOptSen(I).iJUN = I
			prin.gintPrnOptSen(I).iCNT = 0
			prin.gintPrnOptSen(I).iNum = 0
			Array.Clear(wkARR, 0, wkARR.Length)
			For J = 1 To PwkSENTAKU(I).intCRLTMAX
				If (PwkSENTAKU(I).CRLT(J).intC > 0 And PwkSENTAKU(I).CRLT(J).intC <= gintClass) Then 
					For k = 0 To 19
						If Trim(Class_Renamed(PwkSENTAKU(I).CRLT(J).intC).strZOKU1) = gstrNEN(k) Then 
							wkARR(k) = 1
							Exit For 
						End If
					Next 
				End If
			Next 
			' The key is 100 times the lowest marked index plus one for each further marked index.
			' For example, indices 2 and 3 give 200 + 1 = 201.
			For k = 0 To 19
				If wkARR(k) = 1 Then 
					If prin.gintPrnOptSen(I).iCNT = 0 Then 
						prin.gintPrnOptSen(I).iCNT = k * 100
					Else
						prin.gintPrnOptSen(I).iCNT = prin.gintPrnOptSen(I).iCNT + 1
					End If
				End If
			Next 
		Next 
		
		' Ranks rows by key: bases 0..1600 in steps of 100, and within each base 0..15 extra
		' marks. Ties keep their current order. For keys 100, 201 and 200, the ranks are 1, 3 and
		' 2. A row whose key falls outside these values keeps iNum 0.
		m = 0
		For k = 0 To 1600 Step 100
			For j = 0 To 15
				For I = 1 To gintSJyugyo
					If prin.gintPrnOptSen(I).iCNT = k + j Then 
						m = m + 1
						prin.gintPrnOptSen(I).iNum = m
					End If
				Next 
			Next 
		Next 
		
		' Rebuilds the layout so that the check boxes and position boxes show the new order.
		frmSSort_Paint(Me)
	End Sub
	''' <summary>
	''' Checking a box moves its entry according to the selected Option1 button: to first, up one,
	''' down one or to last. The new position goes through txtSenPrin_Leave, so a move out of range
	''' is clamped; for example, up from 1 gives 0, which becomes 1.
	''' </summary>
	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = eventSender.Tag
		Static rz As Boolean
		' Setting the state to Indeterminate at the end raises this event again. The static flag
		' makes that nested call return at once.
		If rz = True Then Exit Sub
		rz = True
		
		If _Option1_0.Checked = True Then 
			txtSenPrin(Index).Text = "1"
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
		ElseIf _Option1_1.Checked = True Then 
			txtSenPrin(Index).Text = CShort(txtSenPrin(Index).Text) - 1
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
		ElseIf _Option1_2.Checked = True Then 
			txtSenPrin(Index).Text = CShort(txtSenPrin(Index).Text) + 1
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
		ElseIf _Option1_3.Checked = True Then 
			txtSenPrin(Index).Text = gintSJyugyo
			txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
		End If
		' Leaves the box in its neutral state, so a later check raises the event again.
		chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Indeterminate
		rz = False
	End Sub
	
	''' <summary>
	''' Applies the key ranking: each row's iNum becomes its position. The entries are then rebuilt
	''' in that order, and the keys and ranks are recomputed for the new order.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim I As Integer
		Dim j As Integer
		Dim k As Integer
		Dim m As Integer
		Dim wkARR(20) As Integer
		
		
		' Any runtime error in this handler moves on to the next statement without a message.
		On Error Resume Next
		
		
		For k = 1 To gintSJyugyo
			prin.gintPrnOptSen(k).iJUN = prin.gintPrnOptSen(k).iNum
			txtSenPrin(k).Text = prin.gintPrnOptSen(k).iJUN
		Next 
		
		For k = 1 To gintSJyugyo
			PwkSENTAKU(prin.gintPrnOptSen(k).iJUN) = tblGoudoClones(WKSentak2(k))
		Next 
		
		For k = 1 To gintSJyugyo
			WKSentak2(k) = tblGoudoClones(PwkSENTAKU(k))
			prin.gintPrnOptSen(k).iJUN = k
			prin.gintPrnOptSen(k).iCNT = 0
			prin.gintPrnOptSen(k).iNum = 0
			Array.Clear(wkARR, 0, wkARR.Length)
			For J = 1 To PwkSENTAKU(k).intCRLTMAX
				If (PwkSENTAKU(k).CRLT(J).intC > 0 And PwkSENTAKU(k).CRLT(J).intC <= gintClass) Then 
					For I = 0 To 19
						If Trim(Class_Renamed(PwkSENTAKU(k).CRLT(J).intC).strZOKU1) = gstrNEN(I) Then 
							wkARR(I) = 1
							Exit For 
						End If
					Next 
				End If
			Next 
			For I = 0 To 19
				If wkARR(I) = 1 Then 
					If prin.gintPrnOptSen(k).iCNT = 0 Then 
						prin.gintPrnOptSen(k).iCNT = I * 100
					Else
						prin.gintPrnOptSen(k).iCNT = prin.gintPrnOptSen(k).iCNT + 1
					End If
				End If
			Next 
		Next 
		
		m = 0
		For I = 0 To 1600 Step 100
			For j = 0 To 15
				For k = 1 To gintSJyugyo
					If prin.gintPrnOptSen(k).iCNT = I + j Then 
						m = m + 1
						prin.gintPrnOptSen(k).iNum = m
					End If
				Next 
			Next 
		Next 
		
		frmSSort_Paint(Me)
	End Sub
	
	''' <summary>
	''' Bubble sort of the working order. The clicked button's Tag is passed to funSComp as the
	''' comparison mode, and a result of 1 swaps the adjacent pair. After gintSJyugyo - 1 passes,
	''' the positions, snapshot, keys and ranks are rebuilt as in the other reorder paths.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_4.Click, _Command2_3.Click, _Command2_2.Click, _Command2_1.Click
		Dim Index As Integer = eventSender.Tag
		
		Dim I As Integer
		Dim j As Integer
		Dim k As Integer
		Dim P As New TblAllJYUGYO(True)
		Dim Q As Integer
		Dim R As Integer
		Dim wkARR(20) As Integer
		
		If gintSJyugyo <= 1 Then Exit Sub
		
		
		On Error Resume Next
		
		
		' On pass j the last j - 1 slots are already final, so the inner loop stops at gintSJyugyo
		' - j.
		For j = 1 To gintSJyugyo - 1
			For k = 1 To gintSJyugyo - j
				If funSComp(PwkSENTAKU(k), PwkSENTAKU(k + 1), Index) = 1 Then 
					P = tblGoudoClones(PwkSENTAKU(k))
					PwkSENTAKU(k) = tblGoudoClones(PwkSENTAKU(k + 1))
					PwkSENTAKU(k + 1) = tblGoudoClones(P)
				End If
			Next 
		Next 
		
		For I = 1 To gintSJyugyo
			WKSentak2(I) = tblGoudoClones(PwkSENTAKU(I))
			prin.gintPrnOptSen(I).iJUN = I
			prin.gintPrnOptSen(I).iCNT = 0
			prin.gintPrnOptSen(I).iNum = 0
			Array.Clear(wkARR, 0, wkARR.Length)
			For J = 1 To PwkSENTAKU(I).intCRLTMAX
				If (PwkSENTAKU(I).CRLT(J).intC > 0 And PwkSENTAKU(I).CRLT(J).intC <= gintClass) Then 
					For Q = 0 To 19
						If Trim(Class_Renamed(PwkSENTAKU(I).CRLT(J).intC).strZOKU1) = gstrNEN(Q) Then 
							wkARR(Q) = 1
							Exit For 
						End If
					Next 
				End If
			Next 
			For Q = 0 To 19
				If wkARR(Q) = 1 Then 
					If prin.gintPrnOptSen(I).iCNT = 0 Then 
						prin.gintPrnOptSen(I).iCNT = Q * 100
					Else
						prin.gintPrnOptSen(I).iCNT = prin.gintPrnOptSen(I).iCNT + 1
					End If
				End If
			Next 
		Next 
		Q = 0
		For I = 0 To 1600 Step 100
			For R = 0 To 15
				For j = 1 To gintSJyugyo
					If prin.gintPrnOptSen(j).iCNT = I + R Then 
						Q = Q + 1
						prin.gintPrnOptSen(j).iNum = Q
					End If
				Next 
			Next 
		Next 
		
		frmSSort_Paint(Me)
	End Sub
	
	
	''' <summary>
	''' Prompts for text and checks every row whose label contains it. Each check runs
	''' chkSenPrn3_CheckStateChanged, which moves that entry. The static flag blocks a second search
	''' while one is still running.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Static Sflg As Boolean
		If Sflg = True Then Exit Sub
		Sflg = True
		
		
		On Error Resume Next
		
		If gintSJyugyo <= 0 Then
			Sflg = False
			Application.DoEvents()
			Exit Sub
		End If
		
		Dim Fmoji As String
		Dim I As Integer
		Dim h As Integer
		h = 0
		
		Fmoji = InhInputBox("検索する選択授業名を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる選択合同展開ＴＴ授業にチェックをつけます", "選択合同展開ＴＴ授業の検索", "", -1, -1)
		If Fmoji = "" Then
			Sflg = False
			Application.DoEvents()
			Exit Sub
		End If
		
		
		' For the down and last moves the rows are walked from the end, and for the other moves
		' from the start. This way a row displaced by a move lands on an index that has already
		' been visited instead of being matched again.
		If _Option1_2.Checked = True Or _Option1_3.Checked = True Then 
			For I = gintSJyugyo To 1 Step -1
				If InStr(Trim(chkSenPrn3(I).Text), Trim(Fmoji)) Then 
					h = 1
					chkSenPrn3(I).CheckState = System.Windows.Forms.CheckState.Checked
				End If
			Next 
		Else
			For I = 1 To gintSJyugyo
				If InStr(Trim(chkSenPrn3(I).Text), Trim(Fmoji)) Then 
					h = 1
					chkSenPrn3(I).CheckState = System.Windows.Forms.CheckState.Checked
				End If
			Next 
		End If
		
		If h = 0 Then MsgBox("[" & Fmoji & "]を含む選択授業が見つかりませんでした", MsgBoxStyle.Critical, "選択授業名の検索")
		
		Sflg = False
		Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Tag 0 closes and keeps the new order, Tag 1 closes and discards it, and Tag 4 shows the next
	''' page.
	''' </summary>
	Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_1.Click, _comSenPrn3_0.Click, _comSenPrn3_4.Click
		Dim Index As Integer = eventSender.Tag
		Dim I, J, k As Integer
		
		
		Select Case Index
			Case 0 
				closetype = 1
				Me.Close()
			Case 1
				closetype = 2
				Me.Close()
			Case 4
				
				' Hides the current page's controls, then shows the next page, wrapping to 1 after
				' PageMax. With PagePer 300 and PageNow 1, entries 1-300 are hidden and 301-600
				' are shown.
				j = (PageNow - 1) * PagePer + 1
				k = PageNow * PagePer
				For I = j To k
					If I > gintSJyugyo Then Exit For
					chkSenPrn3(I).Visible = False
					txtSenPrin(I).Visible = False
				Next I
				PageNow = PageNow + 1
				If PageMax < PageNow Then
					PageNow = 1
				End If
				j = (PageNow - 1) * PagePer + 1
				k = PageNow * PagePer
				For I = j To k
					If I > gintSJyugyo Then Exit For
					chkSenPrn3(I).Visible = True
					txtSenPrin(I).Visible = True
				Next I
		End Select
	End Sub
	
	
	''' <summary>
	''' Sizes the shared arrays and builds one control pair per entry. It then copies Sentaku into
	''' both working arrays, computes the keys and ranks, marks an undo step, selects the saved font
	''' ratio and lays the form out.
	''' </summary>
	Private Sub frmSSort_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim I, J, k, m As Integer
        Dim wkARR(20) As Integer

        ' One slot more than gintSJyugyo is kept, and index 0 is also filled by the copy loop
        ' below.
        ReDim Preserve prin.gintPrnOptSen(gintSJyugyo + 1)
        ReDim Preserve PwkSENTAKU(gintSJyugyo + 1)
        ReDim Preserve WKSentak2(gintSJyugyo + 1)
        ' CntMake fills elements 1..gintSJyugyo; slot 0 is then pointed at the designer control.
        CntMake.CheckBoxARM(chkSenPrn3, gintSJyugyo)
        chkSenPrn3(0) = _chkSenPrn3_0
        CntMake.TextBoxARM(txtSenPrin, gintSJyugyo)
        txtSenPrin(0) = _txtSenPrin_0

        Me.SuspendLayout()

        InitTbGOUDO(WKSentak2)
        InitTbGOUDO(PwkSENTAKU)

        gintFontRatioS = CShort(GetSetting("belneDexT", "SIZE", "FontRatioS", 10))

        ' Rows per column shrink as the font grows: ratio 7 gives 26, 10 gives 20 and 13 gives 14.
        LowPer = 20 + 2 * (10 - gintFontRatioS)
        If gintUsers = 5 Then
            FrameS.Visible = True
        Else
            FrameS.Visible = False
        End If

        prin.gintPrnTjunMax = gintSJyugyo

        ' 現在値をセット
		For I = 0 To gintSJyugyo
            ' Each array gets its own clone, so later edits to the working order leave Sentaku
            ' unchanged until the form commits on close.
            PwkSENTAKU(I) = tblGoudoClones(Sentaku(I))
            WKSentak2(I) = tblGoudoClones(Sentaku(I))
            prin.gintPrnOptSen(I).iJUN = I
            prin.gintPrnOptSen(I).iCNT = 0
            prin.gintPrnOptSen(I).iNum = 0
            Array.Clear(wkARR, 0, wkARR.Length)
			For J = 1 To Sentaku(I).intCRLTMAX
                If (Sentaku(I).CRLT(J).intC > 0 And Sentaku(I).CRLT(J).intC <= gintClass) Then
                    For k = 0 To 19
                        If Trim(Class_Renamed(Sentaku(I).CRLT(J).intC).strZOKU1) = gstrNEN(k) Then
                            wkARR(k) = 1
                            Exit For
                        End If
                    Next
                End If
			Next 
            For k = 0 To 19
                If wkARR(k) = 1 Then
                    If prin.gintPrnOptSen(I).iCNT = 0 Then
                        prin.gintPrnOptSen(I).iCNT = k * 100
                    Else
                        prin.gintPrnOptSen(I).iCNT = prin.gintPrnOptSen(I).iCNT + 1
                    End If
                End If
            Next 
        Next 
        m = 0
        For k = 0 To 1600 Step 100
            For J = 0 To 15
                For I = 1 To gintSJyugyo
                    If prin.gintPrnOptSen(I).iCNT = k + J Then
                        m = m + 1
                        prin.gintPrnOptSen(I).iNum = m
                    End If
                Next 
            Next 
        Next 

        ' These increments are undone in FormClosing when closetype is 2.
        TesuCNT += 1
        ItteModosi.ItteCount += 1
        gintUpdateFlg = 1
        ItteModosi.sItteS(0)

		Select Case gintFontRatioS
			Case 7
                _Option4_7.Checked = True
			Case 10
                _Option4_10.Checked = True
			Case 13
                _Option4_13.Checked = True
		End Select

		PageNow = 1
		' Lays out the dialog. The same call is made by frmSSort_Paint after each change.
		DialogDesigner.DialogDesign(Me, 554, 520, 1400, 1600, chkSenPrn3, _
									_comSenPrn3_4, _
									gintFontRatioS, gintSJyugyo, _
									New System.Threading.Tasks.Task(Sub() frmSSortchkbox()), _
									PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

		' 動的コントロールの作成
        Me.Controls.AddRange(chkSenPrn3)
        Me.Controls.AddRange(txtSenPrin)
		' Raised above the check boxes, because each position box sits just left of its check box
		' and may overlap it.
		For I = 1 To gintSJyugyo
			txtSenPrin(I).BringToFront()
		Next 
		
		Me.Enabled = True
        Me.ResumeLayout(False)
    End Sub


	''' <summary>
	''' Positions, labels, colours, sizes and fonts every row for the current page settings, and
	''' attaches the row event handlers.
	''' </summary>
	Private Sub frmSSortchkbox()
		Dim I As Integer
		
		For I = 1 To gintSJyugyo
			If gintSColorFlg = 1 Then
				If I <= gintSJyugyo Then
					chkSenPrn3(I).ForeColor = System.Drawing.ColorTranslator.FromOle(CType(PwkSENTAKU(I).lngColor, Integer))
				Else
					chkSenPrn3(I).ForeColor = System.Drawing.Color.Black
				End If
			Else
				chkSenPrn3(I).ForeColor = System.Drawing.Color.Black
			End If
			' Converts twips to pixels (1/15). The row within the column is ((I - 1) Mod PagePer)
			' Mod LowPer. With LowPer 20, entry 1 and entry 21 both land at 1400 twips, the top
			' row.
			chkSenPrn3(I).Top = System.Math.Round(1 / 15 * ((((((I - 1) Mod PagePer) Mod LowPer) * 280) / LowPer * 20 + 1400)) / GSngSysFntHRatio)
			' The column is Int(((I - 1) Mod PagePer) / LowPer), so entry 21 with LowPer 20 is in
			' column 1. In Visual Basic True is -1, so at ratio 7 the divisor is LowPer - 1 = 25.
			chkSenPrn3(I).Left = System.Math.Round(1 / 15 * (Int(((I - 1) Mod PagePer) / LowPer) * 1700 / CShort(LowPer + (gintFontRatioS = 7)) * 20 + 700) / GSngSysFntHRatio)
			chkSenPrn3(I).Text = Trim(PwkSENTAKU(I).strName)
            chkSenPrn3(I).Visible = Int((I - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(I).TabIndex = I
            ' The handler is detached while the state is reset, so repainting does not move any
            ' entries.
            RemoveHandler chkSenPrn3(I).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            chkSenPrn3(I).CheckState = System.Windows.Forms.CheckState.Indeterminate
            AddHandler chkSenPrn3(I).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            chkSenPrn3(I).Font = NFontSize(chkSenPrn3(I).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)
            ' 高さ
            chkSenPrn3(I).Height = chkSenPrn3(0).Height * gintFontRatioS / 10
            ' Each True comparison is -1, so the subtraction adds 50 twips at ratios other than 10
            ' and another 280 at ratio 13.
            chkSenPrn3(I).Width = System.Math.Round(1 / 15 * (chkSenPrn3(0).Width * 15 * gintFontRatioS / 10 - ((gintFontRatioS <> 10) * 50) - ((gintFontRatioS = 13) * 280)))

            ' Names longer than 6 characters drop 1.8 points, and names longer than 9 characters
            ' drop a further 1.2 points, 3.0 in total.
            If Len(Trim(PwkSENTAKU(I).strName)) > 6 Then
                chkSenPrn3(I).Font = NFontSize(chkSenPrn3(I).Font, chkSenPrn3(I).Font.SizeInPoints - 1.8)
                '名称が長いとき
                If Len(Trim(PwkSENTAKU(I).strName)) > 9 Then
                    chkSenPrn3(I).Font = NFontSize(chkSenPrn3(I).Font, chkSenPrn3(I).Font.SizeInPoints - 1.2)
                End If
            End If
            With txtSenPrin(I)
                ' 初期書式設定
                .Font = NFontSize(.Font, 7.5! * gintFontRatioS / 10)
                .Width = .Font.SizeInPoints * 3 / GSngSysFntHRatio
                .Top = System.Math.Round(1 / 15 * ((((((I - 1) Mod PagePer) Mod LowPer) * 280) / LowPer * 20 + 1400)) / GSngSysFntHRatio)
                ' The position box sits directly left of its check box, on the same row.
                .Left = chkSenPrn3(I).Left - .Width
                .Visible = Int((I - 1) / PagePer) + 1 = PageNow
                .TabIndex = I
                .Height = txtSenPrin(0).Height * gintFontRatioS / 10

                ' 初期値をセット
                RemoveHandler .Enter, AddressOf txtSenPrin_Enter
                ' The handlers are removed before being added again, so repeated repaints leave
                ' exactly one subscription of each.
                RemoveHandler .KeyPress, AddressOf txtSenPrin_KeyPress
                RemoveHandler .Leave, AddressOf txtSenPrin_Leave
                .Text = prin.gintPrnOptSen(I).iJUN
                AddHandler .Enter, AddressOf txtSenPrin_Enter
                AddHandler .KeyPress, AddressOf txtSenPrin_KeyPress
                AddHandler .Leave, AddressOf txtSenPrin_Leave
                ' Marks every laid-out row as taking part in the shifting done by gintPrnOptSENR.
                prin.gintPrnOptSen(I).FLG = 1
            End With
			
		Next 
End Sub

    ''' <summary>
    ''' Not wired to the Paint event; it is called after each reorder or font change and repeats the
    ''' layout call from Load. The Task passed in is created without being started here.
    ''' </summary>
    Private Sub frmSSort_Paint(ByVal eventSender As Object)
        DialogDesigner.DialogDesign(Me, 554, 520, 1400, 1600, chkSenPrn3, _
                                    _comSenPrn3_4, _
                                    gintFontRatioS, gintSJyugyo, _
                                    New System.Threading.Tasks.Task(Sub() frmSSortchkbox()), _
                                    PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub


    ''' <summary>
    ''' Copies each box's checked state into FLG. When closetype is 2, the undo counters are
    ''' reversed and Sentaku is left as it was; otherwise ItteCountMAX is set and the working order
    ''' is written back. SentakuPrepareAI runs in both cases, and any exception is swallowed.
    ''' </summary>
    Private Sub frmSSort_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim I As Integer

        Try
            ' 現在のチェック状況を記録
            For I = 1 To gintSJyugyo
                If chkSenPrn3(I).CheckState = System.Windows.Forms.CheckState.Checked Then
                    prin.gintPrnOptSen(I).FLG = 1
                Else
                    prin.gintPrnOptSen(I).FLG = 0
                End If
            Next

            If closetype = 2 Then
                TesuCNT -= 1
                ItteModosi.ItteCount -= 1
            Else
                ItteModosi.ItteCountMAX = ItteModosi.ItteCount
                For I = 0 To gintSJyugyo
                    Sentaku(I) = tblGoudoClones(PwkSENTAKU(I))
                Next I
            End If

            SentakuPrepareAI()

        Catch ex As Exception
            ' エラー
        End Try
    End Sub

    ''' <summary>
    ''' The button's Tag holds the ratio (7, 10 or 13). The ratio is saved to the same setting read
    ''' in Load, and the paging values are recomputed before the layout is redone.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged

        If eventSender.Checked Then
            gintFontRatioS = eventSender.Tag
            SaveSetting("belneDexT", "SIZE", "FontRatioS", gintFontRatioS)
            LowPer = 20 + 2 * (10 - gintFontRatioS)
            ' At ratio 10, LowPer is 20 and PageLow is Int(15) = 15, so PagePer is 300; 250
            ' entries then give PageMax Int(0.83) + 1 = 1.
            PageLow = Int((LowPer - 10) / 2 + 10)
            PagePer = PageLow * LowPer
            PageMax = Int(gintSJyugyo / PagePer) + 1
            frmSSort_Paint(Me)
        End If
    End Sub

    ''' <summary>
    ''' The static flag and the Enabled check skip nested or early calls.
    ''' </summary>
    Private Sub txtSenPrin_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim Index As Integer = eventSender.Tag
        If Me.Enabled = False Then Exit Sub
        Static Sflg As Boolean
        If Sflg = True Then Exit Sub
        Sflg = True
        Text_Sel(txtSenPrin(Index))
        Sflg = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Enter commits the typed position, and Esc restores the stored position and commits it, which
    ''' leaves the order as it was. Both then move the focus to the keep-and-close button.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = 13 Then '改行
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn3_0.Focus()
        ElseIf KeyAscii = 27 Then 'ESC
            txtSenPrin(Index).Text = prin.gintPrnOptSen(Index).iJUN
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn3_0.Focus()
        End If
        ' A KeyChar of Chr(0) together with Handled stops the Enter or Esc key from reaching the
        ' box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Normalises the typed position before applying it. Full-width characters are converted to
    ''' narrow form. An empty value or one above gintSJyugyo becomes gintPrnTjunMax, which Load sets
    ''' to gintSJyugyo, and anything Val reads as 0 or less becomes 1; "abc", for example, becomes
    ''' 1.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim Index As Integer = eventSender.Tag
        If Me.Enabled = False Then Exit Sub
        Static Sflg As Boolean
        If Sflg = True Then Exit Sub
        Sflg = True

        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, Microsoft.VisualBasic.VbStrConv.Narrow)
        If txtSenPrin(Index).Text = "" Then txtSenPrin(Index).Text = prin.gintPrnTjunMax
        If Val(txtSenPrin(Index).Text) > gintSJyugyo Then txtSenPrin(Index).Text = prin.gintPrnTjunMax
        If Val(txtSenPrin(Index).Text) <= 0 Then txtSenPrin(Index).Text = "1"
        ' Applies the move, and its rebuild and repaint also refresh every row's box.
        gintPrnOptSENR(Index)
        Sflg = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disposes every control in both arrays, including the designer controls in slot 0.
    ''' </summary>
    Private Sub frmSSort_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Array.ForEach(Me.chkSenPrn3, Sub(cBX) cBX.Dispose())
        Array.ForEach(Me.txtSenPrin, Sub(tBX) tBX.Dispose())
    End Sub
End Class

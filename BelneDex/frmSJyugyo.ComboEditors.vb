' Handles the drop-down editors that float over the grid grdSJyu and edit row JNO of the group
' Sentaku(SNo), plus the boxes that pick the group (ComboS), its slot count (ComboN) and its type
' text (ComboZ). Each KeyUp handler turns Return into a commit, and Escape into a reset to the
' stored value followed by a commit, by calling the matching Leave handler directly. When sFin is
' True and the choice differs from the stored value, a Leave handler raises TesuCNT and ItteCount,
' sets gintUpdateFlg and calls sItteS. The row editors then call sSchange with a field code and
' both indexes, and store the index and the item text in a grid column. Finally a handler hides
' its box, blanks column 0 and repaints once under the PreventDoublePainted flag.
Option Strict Off
Option Explicit On

Partial Public Class frmSJyugyo
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Return commits. Escape first puts the stored intC back into the box, so the Leave call finds
	''' no difference, records nothing and only hides the box. Setting KeyCode to 0 just marks the
	''' event handled.
	''' </summary>
	Private Sub comboC_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboC.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return
				KeyCode = 0
				' Calling Leave directly commits at once instead of waiting for focus to move.
				' Once the index has been stored, a later real Leave finds no difference and
				' counts nothing more.
				comboC_Leave(comboC, New System.EventArgs())
			Case System.Windows.Forms.Keys.Escape
				comboC.SelectedIndex = Sentaku(SNo).CRLT(JNO).intC
				KeyCode = 0
				comboC_Leave(comboC, New System.EventArgs())
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub comboC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboC.Leave
		'◎科目_LostFocus
		
		'変更時のみ、後続の処理を実行する
		If sFin = False Then Exit Sub

		Dim HizukeTaihi, HizukeFromRETU, YobiMAX1, ij As Integer

		Try
			If Not comboC.SelectedIndex = Sentaku(SNo).CRLT(JNO).intC Then
				'------------
				'手直し処理
				'------------
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				gintUpdateFlg = 1
				Call sItteS(SNo)
				
				' HizukeTaihi keeps the class index from before the change, so the room rule below
				' can tell whether the row's room still follows the old class.
				HizukeTaihi = Sentaku(SNo).CRLT(JNO).intC
				HizukeFromRETU = Sentaku(SNo).CRLT(JNO).intR
				
				' sSchange gets field code 1 with the old and the new index, and it runs before
				' intC is overwritten.
				Call sSchange(SNo, 1, Sentaku(SNo).CRLT(JNO).intC, comboC.SelectedIndex, JNO)
				
				' Editing a row past the current row count grows intCRLTMAX to JNO. Every row past
				' the old maximum up to JNO then gets all slots marked.
				If JNO > Sentaku(SNo).intCRLTMAX Then
					YobiMAX1 = Sentaku(SNo).intCRLTMAX
					Sentaku(SNo).intCRLTMAX = JNO
					' For example, with intCRLTMAX 3, JNO 5 and numMAX 4, rows 4 and 5 get jFlg
					' positions 1 to 4 set to "○", and intCRLTMAX becomes 5.
					For jnow As Integer = YobiMAX1 + 1 To Sentaku(SNo).intCRLTMAX
						For j As Integer = 1 To Sentaku(SNo).numMAX
							Mid(Sentaku(SNo).CRLT(jnow).jFlg, j, 1) = "○"
						Next j
					Next jnow
				End If
				
				' With SelectedIndex -1 (no list item chosen), the stored index and both grid
				' cells stay as they were, even though the counters and sSchange have already run.
				If Not comboC.SelectedIndex < 0 Then
					Sentaku(SNo).CRLT(JNO).intC = comboC.SelectedIndex
					' The room is derived again only when it still follows the old class: it has
					' the old class's index, or its Room name equals the old Class_Renamed name,
					' or it is 0. A room chosen by hand for another class is kept.
					If Sentaku(SNo).CRLT(JNO).intR = HizukeTaihi Or Trim(Room(Sentaku(SNo).CRLT(JNO).intR).strName) = Trim(Class_Renamed(HizukeTaihi).strName) Or Sentaku(SNo).CRLT(JNO).intR = 0 Then
						ij = 0
						' Searches Room 1 to gintRoom for the name of the new Class_Renamed entry,
						' and the first match wins.
						For ijj As Integer = 1 To gintRoom
							If Trim(Class_Renamed(Sentaku(SNo).CRLT(JNO).intC).strName) = Trim(Room(ijj).strName) Then
								ij = ijj
								Exit For
							End If
						Next ijj
						' When no name matches, the room falls back to the class's own index if
						' that is within gintRoom; otherwise it becomes 0. For example, intC 7
						' with gintRoom 10 gives intR 7, and intC 12 gives intR 0.
						If ij = 0 And Sentaku(SNo).CRLT(JNO).intC <= gintRoom Then ij = Sentaku(SNo).CRLT(JNO).intC
						Sentaku(SNo).CRLT(JNO).intR = ij
						' Column 5 holds the room name and column 4 the class name.
						grdSJyu(5, JNO).Value = Trim(Room(Sentaku(SNo).CRLT(JNO).intR).strName)
					End If
					grdSJyu(4, JNO).Value = Trim(CMBGetItemString(comboC, comboC.SelectedIndex))
				End If
			End If
			comboC.Visible = False
			'20082226
			If JNO - grdSJyu.FirstDisplayedScrollingRowIndex > grdSJyu.DisplayedRowCount(False) - 3 And Me.WindowState = FormWindowState.Normal Then
				' This scrolls down one row when the edited row lies within the last three visible
				' rows and the window is in its normal state, so the next row stays in view.
				If grdSJyu.DisplayedRowCount(True) > 0 Then
					grdSJyu.FirstDisplayedScrollingRowIndex = grdSJyu.FirstDisplayedScrollingRowIndex + 1
				End If
			End If

			grdSJyu.Focus()

			' Column 0 is blanked from row 1 to the last row; row 0 is left alone.
			For YSS As Integer = 1 To grdSJyu.RowCount - 1
				grdSJyu(0, YSS).Value = "" '行ヘッダー
			Next

			' The flag keeps the two paint routines from running again while one of them is
			' painting. It is set back to False only after both have returned.
			If PreventDoublePainted = False Then
				PreventDoublePainted = True
				sfrmPaintALLnMe(Me)
				frmSJyugyo_Paint(Me) '20190111

				PreventDoublePainted = False
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	
	
	''' <summary>
	''' Same pattern as comboC, using the stored intL.
	''' </summary>
	Private Sub ComboL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboL.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return
				KeyCode = 0
				ComboL_Leave(comboL, New System.EventArgs())
			Case System.Windows.Forms.Keys.Escape
				comboL.SelectedIndex = Sentaku(SNo).CRLT(JNO).intL
				KeyCode = 0
				ComboL_Leave(comboL, New System.EventArgs())
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub ComboL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboL.Leave
		'◎講師_LostFocus
		'チェンジ後の処理
		If sFin = False Then Exit Sub
		
		Dim iReF, YobiMAX5 As Integer
		
		Try
			' Unlike the other row editors, this one treats an empty selection (-1) as no change,
			' so nothing is counted for it.
			If Not comboL.SelectedIndex = Sentaku(SNo).CRLT(JNO).intL And comboL.SelectedIndex >= 0 Then
				'------------
				'手直し処理
				'------------
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				gintUpdateFlg = 1
				Call sItteS(SNo)
				
				' Field code 3 is for the L column.
				Call sSchange(SNo, 3, Sentaku(SNo).CRLT(JNO).intL, comboL.SelectedIndex, JNO)
				
				If JNO > Sentaku(SNo).intCRLTMAX Then
					YobiMAX5 = Sentaku(SNo).intCRLTMAX
					Sentaku(SNo).intCRLTMAX = JNO
					For jnow As Integer = YobiMAX5 + 1 To Sentaku(SNo).intCRLTMAX
						For j As Integer = 1 To Sentaku(SNo).numMAX
							Mid(Sentaku(SNo).CRLT(jnow).jFlg, j, 1) = "○"
						Next j
					Next jnow
				End If
				
				If Not comboL.SelectedIndex < 0 Then
					Sentaku(SNo).CRLT(JNO).intL = comboL.SelectedIndex
					' iReF stays 0 unless a change was applied, so the follow-up below runs only
					' right after a real change to a row above 0.
					iReF = JNO
					' A Lesson entry with intRoom above 0 sets the row's room and column 5. With
					' 0, the row's room is left as it was.
					If Lesson(comboL.SelectedIndex).intRoom > 0 Then '省略無の講師Mならば
						Sentaku(SNo).CRLT(JNO).intR = Lesson(comboL.SelectedIndex).intRoom
						grdSJyu(5, JNO).Value = Trim(Room(Sentaku(SNo).CRLT(JNO).intR).strName)
					End If
					' Column 3 holds the L text.
					grdSJyu(3, JNO).Value = Trim(CMBGetItemString(comboL, comboL.SelectedIndex))
				End If
			End If
			comboL.Visible = False
			' After L has been set on a row that has no class yet (intC 0), and GrdFlg is 0, the
			' class editor opens over column 4 of the same row so entry can continue there.
			If Sentaku(SNo).CRLT(JNO).intC = 0 And GrdFlg = 0 And iReF = JNO Then
				comboC.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(4, JNO, False).Top
				comboC.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(4, JNO, False).Left
				comboC.Visible = True
				If Sentaku(SNo).CRLT(JNO).intC > 0 Then
					comboC.SelectedIndex = Sentaku(SNo).CRLT(JNO).intC
				End If
				comboC.Focus()
			Else
				' With GrdFlg not 0, focus is left where it is.
				If GrdFlg = 0 Then grdSJyu.Focus()
			End If

			For YSS As Integer = 1 To grdSJyu.RowCount - 1
				grdSJyu(0, YSS).Value = "" '行ヘッダー
			Next

			If PreventDoublePainted = False Then
				PreventDoublePainted = True
				frmSJyugyo_Paint(Me) '20190111

				sfrmPaintALLnMe(Me)

				PreventDoublePainted = False
			End If


		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' For Escape, the box is disabled while its index is set back to numMAX, so
	''' SelectedIndexChanged exits early. Leave then applies that restored count.
	''' </summary>
	Private Sub ComboN_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboN.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return
				KeyCode = 0
				ComboN_Leave(ComboN, New System.EventArgs())
			Case System.Windows.Forms.Keys.Escape
				ComboN.Enabled = False
				ComboN.SelectedIndex = Sentaku(SNo).numMAX
				ComboN.Enabled = True
				KeyCode = 0
				ComboN_Leave(ComboN, New System.EventArgs())
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Re-entry guard for ComboN_SelectedIndexChanged, because that handler changes state that can
	''' raise the event again.
	''' </summary>
	Dim ComboNChangeBusy As Boolean
	''' <summary>
	''' Applies a new slot count as soon as it is chosen. Slots 1 to newMax stay active, and the
	''' per-slot arrays (intHOPT, intDnum, intHnum, intJnum, intKnum) plus each row's jFlg are
	''' reshaped to that count.
	''' </summary>
	Private Sub ComboN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboN.SelectedIndexChanged
		Dim newMax, sNumOPT As Integer
		If sFin = False Then Exit Sub
		
		Dim i, iK, iR, k, ComboN_NewIndex As Integer
		Dim noCircle As Boolean = True
		
		' ComboNChangeBusy stops this handler from re-entering itself. The Escape key handler sets SelectedIndex
		' while Enabled is False, so that reset is also skipped here.
		If ComboNChangeBusy OrElse Not ComboN.Enabled Then Exit Sub
		ComboNChangeBusy = True
		
		Try
			If SNo < 1 Then
				MsgBox("[新規]ボタンをクリックして、選択科目を登録して下さい", MsgBoxStyle.OkOnly, "選択科目が存在しません")
				' ComboNChangeBusy must be cleared before this early exit, because the reset at the end of the
				' method is not reached. Otherwise every later change would be ignored.
				ComboNChangeBusy = False
				Exit Sub
			End If
			
			' Runs when the index differs from numMAX or the box holds any text.
			If Not ComboN.SelectedIndex = Sentaku(SNo).numMAX Or Not ComboN.Text = "" Then
				
				' Sets noCircle to False if any row from 1 to intCRLTMAX has "○" in any slot up to
				' numMAX. jFlg(iP - 1) is the zero-based form of Mid position iP.
				For iL As Integer = 1 To Sentaku(SNo).intCRLTMAX
					For iP As Integer = 1 To Sentaku(SNo).numMAX
						If Sentaku(SNo).CRLT(iL).jFlg(iP - 1) = "○"c Then
							noCircle = False
							Exit For
						End If
					Next
					If Not noCircle Then Exit For
				Next
				
				If ComboN.SelectedIndex = -1 And Not ComboN.Text = "" Then
					' StrConv Narrow turns full-width digits into half-width ones so Val can read
					' them, and the result is clamped to 0..32. For example, "１２" gives 12 and
					' "40" gives 32.
					ComboN_NewIndex = Val(StrConv(ComboN.Text, VbStrConv.Narrow))
					If ComboN_NewIndex <= 0 Then ComboN_NewIndex = 0
					If ComboN_NewIndex > 32 Then ComboN_NewIndex = 32
					newMax = ComboN_NewIndex
				Else
					newMax = ComboN.SelectedIndex
				End If
				
				If ComboN.Enabled = True Then
					'------------
					'手直し処理
					'------------
					TesuCNT = TesuCNT + 1
					ItteCount = ItteCount + 1
					gintUpdateFlg = 1
					Call sItteS(SNo)
				End If
				' On a shrink, each dropped slot puts iOPT back to gintKihon.iNM at its (intDnum,
				' intHnum) position. Going from 5 to 3, slots 4 and 5 are reverted.
				If Sentaku(SNo).numMAX > newMax Then
					For i = newMax + 1 To Sentaku(SNo).numMAX
						iK = Sentaku(SNo).intDnum(i)
						iR = Sentaku(SNo).intHnum(i)
						Sentaku(SNo).iOPT(iK, iR) = gintKihon.iNM(iK, iR)
					Next
				End If
				
				' sNumOPT keeps the old count, because the rules below compare the old count with
				' newMax.
				sNumOPT = Sentaku(SNo).numMAX
				Sentaku(SNo).numMAX = newMax
				
				' In VB, True is -1, so -x * (i <= newMax) gives x for slots up to newMax and 0
				' beyond. For example, with newMax 3, intHOPT(2) = 31 stays 31 and intHOPT(5) = 31
				' becomes 0. An empty active slot, or a newly added one, gets 30.
				For i = 1 To 32
					If i <= newMax And Sentaku(SNo).intHOPT(i) = 0 Then
						Sentaku(SNo).intHOPT(i) = 30
					ElseIf sNumOPT < newMax Then
						If i > sNumOPT Then
							Sentaku(SNo).intHOPT(i) = -30 * (i <= newMax)
							Sentaku(SNo).intDnum(i) = 0
							Sentaku(SNo).intHnum(i) = 0
						Else
							Sentaku(SNo).intHOPT(i) = -Sentaku(SNo).intHOPT(i) * (i <= newMax)
						End If
					Else
						Sentaku(SNo).intHOPT(i) = -Sentaku(SNo).intHOPT(i) * (i <= newMax)
					End If
					
					For k = 1 To Sentaku(SNo).intCRLTMAX
						If i <= newMax Then
							' An active slot is marked "○" in every row when it is new, when the
							' count shrank, or when no row had any mark. Growing from 3 to 5 with
							' marks present keeps the marks in slots 1 to 3 and marks slots 4 and
							' 5 everywhere.
							If Not (i <= sNumOPT AndAlso sNumOPT <= newMax) OrElse noCircle Then
								Mid(Sentaku(SNo).CRLT(k).jFlg, i, 1) = "○"
							End If
							
							' In the last active slot, 31 or 32 becomes 30. For 32 it also walks
							' back through the earlier slots, setting positive 31 or 32 values to
							' 30 and stopping at the first other positive value. Because this sits
							' inside the row loop, it happens only when at least one row exists.
							If i = newMax Then
								Select Case Sentaku(SNo).intHOPT(i)
									Case 31
										Sentaku(SNo).intHOPT(i) = 30
									Case 32
										Sentaku(SNo).intHOPT(i) = 30
										For Chgi As Integer = i - 1 To 1 Step -1
											If Chgi > 0 Then
												If Sentaku(SNo).intHOPT(Chgi) > 0 Then
													Select Case Sentaku(SNo).intHOPT(Chgi)
														Case 31
															Sentaku(SNo).intHOPT(Chgi) = 30
														Case 32
															Sentaku(SNo).intHOPT(Chgi) = 30
														Case Else
															Exit For
													End Select
												End If
											End If
										Next
								End Select
							End If
						Else
							' A slot past newMax is blanked with a full-width space in every row,
							' and its intJnum and intKnum are cleared.
							Mid(Sentaku(SNo).CRLT(k).jFlg, i, 1) = "　"
							Sentaku(SNo).intJnum(i) = 0
							Sentaku(SNo).intKnum(i) = 0
						End If
					Next
					' intDnum and intHnum are kept for active slots and zeroed beyond them. An
					' empty intJnum or intKnum in an active slot defaults to the slot number; for
					' example, slot 4 gets 4.
					Sentaku(SNo).intDnum(i) = -Sentaku(SNo).intDnum(i) * (i <= newMax)
					Sentaku(SNo).intHnum(i) = -Sentaku(SNo).intHnum(i) * (i <= newMax)
					If Sentaku(SNo).intJnum(i) = 0 Then Sentaku(SNo).intJnum(i) = -i * (i <= newMax)
					If Sentaku(SNo).intKnum(i) = 0 Then Sentaku(SNo).intKnum(i) = -i * (i <= newMax)
				Next
				
				For YSS As Integer = 1 To grdSJyu.RowCount - 1
					grdSJyu(0, YSS).Value = "" '行ヘッダー
				Next
				
			End If
			' sJSSETALL runs only after a shrink. If the block above was skipped, both values are
			' 0 and it does not run.
			If sNumOPT > newMax Then
				Call sJSSETALL((0))
			End If
			
			If PreventDoublePainted = False Then
				PreventDoublePainted = True
				sfrmPaintALLnMe(Me)
				frmSJyugyo_Paint(Me)
				
				PreventDoublePainted = False
			End If
		Catch ex As Exception
		End Try
		
		' Placed after the Try so the guard is also cleared when the empty Catch swallows an
		' exception.
		ComboNChangeBusy = False
	End Sub
	''' <summary>
	''' Repeats the reshaping from SelectedIndexChanged, but without the re-entry guard or Try, and
	''' with its own marking rule.
	''' </summary>
	Private Sub ComboN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboN.Leave
		'変更時のみ、後続の処理を実行する
		If sFin = False Then Exit Sub
		
		Dim i, iK, iR, k, sNumOPT, newMax, ComboN_NewIndex As Integer
		
		If SNo < 1 Then
			MsgBox("[新規]ボタンをクリックして、選択科目を登録して下さい", MsgBoxStyle.OKOnly, "選択科目が存在しません")
			Exit Sub
		End If
		
		
		If Not ComboN.SelectedIndex = Sentaku(SNo).numMAX Or Not ComboN.Text = "" Then
			
			If ComboN.SelectedIndex = -1 And Not ComboN.Text = "" Then
				ComboN_NewIndex = Val(StrConv(ComboN.Text, VbStrConv.Narrow))
				If ComboN_NewIndex <= 0 Then ComboN_NewIndex = 0
				If ComboN_NewIndex > 32 Then ComboN_NewIndex = 32
				newMax = ComboN_NewIndex
			Else
				newMax = ComboN.SelectedIndex
			End If
			
			
			'------------
			'手直し処理
			'------------
			TesuCNT = TesuCNT + 1
			ItteCount = ItteCount + 1
			gintUpdateFlg = 1
			Call sItteS(SNo)
			If Sentaku(SNo).numMAX > newMax Then
				For i = newMax + 1 To Sentaku(SNo).numMAX
					iK = Sentaku(SNo).intDnum(i)
					iR = Sentaku(SNo).intHnum(i)
					Sentaku(SNo).iOPT(iK, iR) = gintKihon.iNM(iK, iR)
				Next 
			End If
			
			sNumOPT = Sentaku(SNo).numMAX
			Sentaku(SNo).numMAX = newMax
			
			For i = 1 To 32
				If i <= newMax And Sentaku(SNo).intHOPT(i) = 0 Then
					Sentaku(SNo).intHOPT(i) = 30
				ElseIf sNumOPT < newMax Then 
					If i > sNumOPT Then
						Sentaku(SNo).intHOPT(i) = -30 * (i <= newMax)
						Sentaku(SNo).intDnum(i) = 0
						Sentaku(SNo).intHnum(i) = 0
					Else
						Sentaku(SNo).intHOPT(i) = -Sentaku(SNo).intHOPT(i) * (i <= newMax)
					End If
				Else
					Sentaku(SNo).intHOPT(i) = -Sentaku(SNo).intHOPT(i) * (i <= newMax)
				End If
				
				For k = 1 To Sentaku(SNo).intCRLTMAX
					If i <= newMax Then
						' Marks only the slots added by a growth, or every active slot after a
						' shrink. When the count is unchanged or grows, existing slots keep their
						' marks whatever noCircle would say.
						If sNumOPT <= newMax And i > sNumOPT Then
							Mid(Sentaku(SNo).CRLT(k).jFlg, i, 1) = "○"
						ElseIf sNumOPT > newMax Then
							Mid(Sentaku(SNo).CRLT(k).jFlg, i, 1) = "○"
						End If
					Else
						Mid(Sentaku(SNo).CRLT(k).jFlg, i, 1) = "　"
						Sentaku(SNo).intJnum(i) = 0
						Sentaku(SNo).intKnum(i) = 0
					End If
				Next 
				Sentaku(SNo).intDnum(i) = -Sentaku(SNo).intDnum(i) * (i <= newMax)
				Sentaku(SNo).intHnum(i) = -Sentaku(SNo).intHnum(i) * (i <= newMax)
				If Sentaku(SNo).intJnum(i) = 0 Then Sentaku(SNo).intJnum(i) = -i * (i <= newMax)
				If Sentaku(SNo).intKnum(i) = 0 Then Sentaku(SNo).intKnum(i) = -i * (i <= newMax)
			Next 
			
			For YSS As Integer = 1 To grdSJyu.RowCount - 1
				grdSJyu(0, YSS).Value = "" '行ヘッダー
			Next

		End If
		'20082229
		If sNumOPT > newMax Then
			Call sJSSETALL((0))
		End If


		If PreventDoublePainted = False Then
			PreventDoublePainted = True
			sfrmPaintALLnMe(Me)
			frmSJyugyo_Paint(Me) '20190111

			PreventDoublePainted = False
		End If
	End Sub
	
	
	''' <summary>
	''' Same pattern as comboC, using the stored intR.
	''' </summary>
	Private Sub comboR_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboR.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return
				KeyCode = 0
				comboR_Leave(comboR, New System.EventArgs())
			Case System.Windows.Forms.Keys.Escape
				comboR.SelectedIndex = Sentaku(SNo).CRLT(JNO).intR
				KeyCode = 0
				comboR_Leave(comboR, New System.EventArgs())
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub comboR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboR.Leave
		'◎教室_LostFocus
		
		'チェンジ時のみ、後続の処理実行
		If sFin = False Then Exit Sub
		
		Try
			Dim Yobimax2 As Integer
			If Not comboR.SelectedIndex = Sentaku(SNo).CRLT(JNO).intR Then
				'------------
				'手直し処理
				'------------
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				gintUpdateFlg = 1
				Call sItteS(SNo)
				
				' Field code 2 is for the room column.
				Call sSchange(SNo, 2, Sentaku(SNo).CRLT(JNO).intR, comboR.SelectedIndex, JNO)
				
				If JNO > Sentaku(SNo).intCRLTMAX Then
					Yobimax2 = Sentaku(SNo).intCRLTMAX
					Sentaku(SNo).intCRLTMAX = JNO
					For jnow As Integer = Yobimax2 + 1 To Sentaku(SNo).intCRLTMAX
						For j As Integer = 1 To Sentaku(SNo).numMAX
							Mid(Sentaku(SNo).CRLT(jnow).jFlg, j, 1) = "○"
						Next j
					Next jnow
				End If
				
				If Not comboR.SelectedIndex < 0 Then
					Sentaku(SNo).CRLT(JNO).intR = comboR.SelectedIndex
					' The room text comes straight from the list item, not from the Room array.
					grdSJyu(5, JNO).Value = Trim(CMBGetItemString(comboR, comboR.SelectedIndex))
				End If
			End If
			comboR.Visible = False

			grdSJyu.Focus()

			For YSS As Integer = 1 To grdSJyu.RowCount - 1
				grdSJyu(0, YSS).Value = "" '行ヘッダー
			Next

			If PreventDoublePainted = False Then
				PreventDoublePainted = True
				sfrmPaintALLnMe(Me)
				frmSJyugyo_Paint(Me) '20190111

				PreventDoublePainted = False
			End If


		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Switches to the chosen group right away, then selects cell (1,1) so the grid starts on the
	''' first row.
	''' </summary>
	Private Sub ComboS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboS.SelectedIndexChanged
		If sFin = False Then Exit Sub
		' Only the combo's own Enabled = False (while SentakuCHG fills it) is skipped: Mono disables
		' this window while a dialog such as 選択授業Jump is open, and that dialog sets the choice.
		If ComboS.Enabled = False AndAlso ComboS.Parent.Enabled Then Exit Sub

		For YSS As Integer = 1 To grdSJyu.RowCount - 1
			grdSJyu(0, YSS).Value = "" '行ヘッダー
		Next

		Call CMBSLeave(0)

		If grdSJyu.RowCount > 1 Then
			grdSJyu(1, 1).Selected = True
		End If
	End Sub
	
	Private Sub ComboS_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboS.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return
				KeyCode = 0
				' Clearing ActiveControl makes focus leave the box, which raises ComboS_Leave and
				' so commits the group; focus then returns to the box.
				Me.ActiveControl = Nothing
				ComboS.Focus()
			Case System.Windows.Forms.Keys.Escape
				' Escape puts back the current group, and CMBSLeave ignores a choice equal to SNo.
				ComboS.SelectedIndex = SNo
				KeyCode = 0
				ComboS_Leave(ComboS, New System.EventArgs())
			Case System.Windows.Forms.Keys.PageDown
				KeyCode = 39
			Case -32408 '2005/05/23
				KeyCode = -32410
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub ComboS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboS.Leave
		If sFin = False Then Exit Sub
		' A disabled box means its list is being filled, and that is not a user choice.
		If ComboS.Enabled = False Then Exit Sub
		
		
		Call CMBSLeave(0)
	End Sub
	
	''' <summary>
	''' Same pattern as comboC, using the stored intT.
	''' </summary>
	Private Sub comboT_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboT.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return
				KeyCode = 0
				comboT_Leave(comboT, New System.EventArgs())
			Case System.Windows.Forms.Keys.Escape
				comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO).intT
				KeyCode = 0
				comboT_Leave(comboT, New System.EventArgs())
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub comboT_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboT.Leave
		'◎先生_LostFocus
		
		'チェンジ時のみ、後続の処理実行
		If sFin = False Then Exit Sub
		
		Try
			Dim Yobimax4 As Integer
			If Not comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO).intT Then
				'------------
				'手直し処理
				'------------
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				gintUpdateFlg = 1
				Call sItteS(SNo)
				
				' Field code 4 is for the T column.
				Call sSchange(SNo, 4, Sentaku(SNo).CRLT(JNO).intT, comboT.SelectedIndex, JNO)
				
				If JNO > Sentaku(SNo).intCRLTMAX Then
					Yobimax4 = Sentaku(SNo).intCRLTMAX
					Sentaku(SNo).intCRLTMAX = JNO
					For jnow As Integer = Yobimax4 + 1 To Sentaku(SNo).intCRLTMAX
						For j As Integer = 1 To Sentaku(SNo).numMAX
							Mid(Sentaku(SNo).CRLT(jnow).jFlg, j, 1) = "○"
						Next j
					Next jnow
				End If
				
				If Not comboT.SelectedIndex < 0 Then
					Sentaku(SNo).CRLT(JNO).intT = comboT.SelectedIndex
					' Column 2 holds the T text.
					grdSJyu(2, JNO).Value = Trim(CMBGetItemString(comboT, comboT.SelectedIndex))
				End If
			End If
			comboT.Visible = False

			grdSJyu.Focus()

			For YSS As Integer = 1 To grdSJyu.RowCount - 1
				grdSJyu(0, YSS).Value = "" '行ヘッダー
			Next

			If PreventDoublePainted = False Then
				PreventDoublePainted = True
				sfrmPaintALLnMe(Me)
				frmSJyugyo_Paint(Me) '20190111

				PreventDoublePainted = False
			End If


		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub ComboZ_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboZ.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		' The list commits each choice as it is made, so Return and Escape only commit.
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Escape
				KeyCode = 0
				ComboZ_Leave(ComboZ, New System.EventArgs())
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Every choice is written to JName(0) at once, not only on Leave.
	''' </summary>
	Private Sub ComboZ_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.TextChanged
		ComboZ_Leave(ComboZ, New System.EventArgs())
	End Sub
	
	Private Sub ComboZ_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.Leave
		'◎授業タイプ_LostFocus
		' SentakuCHG refills the list with the box disabled, and the paint selects the stored type
		' while sFin is False; neither is an edit.
		If sFin = False Or ComboZ.Enabled = False Or SNo < 1 Then Exit Sub
		' The box text is compared with the trimmed stored name, and the untrimmed text is stored.
		If ComboZ.Text <> Trim(Sentaku(SNo).JName(0)) Then
			TesuCNT = TesuCNT + 1
			ItteCount = ItteCount + 1
			gintUpdateFlg = 1
			Call sItteS(SNo)
			Sentaku(SNo).JName(0) = ComboZ.Text
		End If
	End Sub
	
	''' <summary>
	''' Shows the elective group chosen in ComboS (item n is group n). Index is the control-array
	''' index the callers still pass; there is only one ComboS.
	''' </summary>
	Private Sub CMBSLeave(ByVal Index As Integer)
		' -1, or the group already shown, does nothing, so picking the same group again does not
		' reload the grid.
		If ComboS.SelectedIndex < 0 Or ComboS.SelectedIndex = SNo Then Exit Sub
		SNo = ComboS.SelectedIndex
		' SNo must be set before grdSJyu_ALL runs, because the reload and the paint both read the
		' new group.
		grdSJyu_ALL()
		If PreventDoublePainted = False Then
			PreventDoublePainted = True
			frmSJyugyo_Paint(Me)
			PreventDoublePainted = False
		End If
	End Sub
End Class

' Shows every selective-lesson entry and ordinary lesson of one class in the grid grdJyu, and lets
' the teacher, subject, room and unit count be edited in place through combo boxes laid over the
' double-clicked cell. frmClassJS_Load writes the title row and fills the combos; frmClassJS_Paint
' then recomputes the class total and calls prnClsJYUGYO to refill the rows, whose hidden columns
' 6 and 7 carry the lesson or entry index and the selective-lesson number. Double-click, Enter or
' Space decodes those columns into the shared SNo and JNO and opens an editor. Each editor's Leave
' handler writes into the shared Define tables and then calls sJSSETALL and sfrmPaintALL. Form
' size and column widths round-trip through the registry in sSaveRegC and sGetRegC, and sFin keeps
' the saving handlers idle until loading has finished.
Option Strict Off
Option Explicit On
Partial Public Class frmClassJS
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Reset to 0 by grdJyu_DblClick; TextName_Leave only chains into the teacher combo or
	''' refocuses the grid while it is 0.
	''' </summary>
	Dim GrdFlg As Integer
	''' <summary>
	''' Class being shown, 1 to Define.gintClass. It is reread from lblClass.Text on every paint, so
	''' the label is the copy that counts and the navigation buttons update both.
	''' </summary>
	Dim cNO As Integer
	''' <summary>
	''' Selective-lesson number of the row being edited, or 0 when the row is an ordinary lesson;
	''' every combo Leave handler branches on it.
	''' </summary>
	Dim SNo As Integer
	''' <summary>
	''' With SNo 0 an index into Define.JUGYO, otherwise the index of a CRLT entry inside
	''' Define.Sentaku(SNo); always set together with SNo in grdJyu_DblClick.
	''' </summary>
	Dim JNO As Integer
	Dim rNO As Integer
	Dim fonSZ As Single
	Dim fonSZW As Single
	Dim DwnFlg As Integer
	Dim pX As Single
	Dim pY As Single
	Dim pXX As Single
	Dim pYY As Single
	Dim optGflg As Integer
	''' <summary>
	''' Passed to RoomCHG whenever comboR is refilled and set to -1 in frmClassJS_Load before the
	''' first fill; the subject and teacher flags below follow the same pattern with LessonCHG and
	''' TeachCHG.
	''' </summary>
	Dim RCHGFlg0 As Integer
	Dim LCHGFlg0 As Integer
	Dim TCHGFlg0 As Integer
	''' <summary>
	''' Row count returned by subClsJyuPRN for the current class; the grid is pre-sized to it plus
	''' the title row.
	''' </summary>
	Dim SJyugyo As Integer
	Dim CurRowin As Integer
	''' <summary>
	''' False until frmClassJS_Load has restored the saved sizes. The check-box, resize and
	''' column-width handlers do nothing while it is False, so the restore cannot trigger saves that
	''' overwrite stored values not yet read back.
	''' </summary>
	Dim sFin As Boolean = False
	
	'////////////////////////////////////////////////////////////////////////
	'クラスに入った授業を表示
	'////////////////////////////////////////////////////////////////////////
	Public Sub prnClsJYUGYO()
		'//////////////////////////////////////////////////////////////////////////////////////
		'機能：クラスごとの授業リストを作成
		'
		'返り：なし
		'
		'機能説明
		'////////////////////////////////////////////////////////////////////////

        On Error Resume Next

		Dim tRow As Integer
		Dim CJRow As Integer
		Dim i As Integer
		Dim j As Integer
		Dim PreJNo As Integer
        ' CJRow is the last filled grid row; row 0 holds the titles written in frmClassJS_Load, so
        ' data starts at row 1.
        CJRow = 0
		' The grid is hidden and disabled while rows are rewritten. With On Error Resume Next
		' above, a failing statement is skipped instead of ending the method, so execution still
		' reaches the lines that show the grid again.
		grdJyu.Enabled = False
		grdJyu.Visible = False

		Text = "クラスの詳細（" & Trim(Define.Class_Renamed(cNO).strName) & ")"

		SJyugyo = subClsJyuPRN(cNO)
        tRow = SJyugyo
        ' RowCount includes row 0, so the last usable index is RowCount - 1; each fill step below
        ' adds one row when CJRow reaches RowCount.
        grdJyu.RowCount = SJyugyo + 1
        Dim CSjyugyoNO As Integer
        Dim OypCount As Integer
        Dim CRLTCount As Integer
		' Selective lessons are listed first, then ordinary lessons whose CRLT(0) belongs to this
		' class.
		For CSjyugyoNO = 1 To Define.gintSJyugyo
            Dim ErrorJugFlg As Integer

            Dim CRLTMAX As Integer
			ErrorJugFlg = 0

			' Validation pass: ErrorJugFlg becomes this selective-lesson number as soon as any
			' entry has a class, room, subject or teacher index of 0 or above its table size.
			' Column 1 of every row this lesson produces is then drawn with the pink &HFFC0FF
			' instead of yellow.
			CRLTMAX = Define.Sentaku(CSjyugyoNO).intCRLTMAX
			For i = 1 To CRLTMAX
				If Define.Sentaku(CSjyugyoNO).CRLT(i).intC = 0 Or Define.Sentaku(CSjyugyoNO).CRLT(i).intC > Define.gintClass Then
					ErrorJugFlg = CSjyugyoNO
					Exit For
				End If
				If Define.Sentaku(CSjyugyoNO).CRLT(i).intR = 0 Or Define.Sentaku(CSjyugyoNO).CRLT(i).intR > Define.gintRoom Then
					ErrorJugFlg = CSjyugyoNO
					Exit For
				End If
				If Define.Sentaku(CSjyugyoNO).CRLT(i).intL = 0 Or Define.Sentaku(CSjyugyoNO).CRLT(i).intL > Define.gintLesson Then
					ErrorJugFlg = CSjyugyoNO
					Exit For
				End If
				If Define.Sentaku(CSjyugyoNO).CRLT(i).intT = 0 Or Define.Sentaku(CSjyugyoNO).CRLT(i).intT > Define.gintTeach Then
					ErrorJugFlg = CSjyugyoNO
					Exit For
				End If
			Next
			CRLTMAX = Define.Sentaku(CSjyugyoNO).intCRLTMAX
			For i = 1 To CRLTMAX
				' Only entries for this class start output. With Define.SViewFLG 0 each matching
				' entry gets its own row; otherwise the first match lists every entry of the
				' selective lesson, whatever its class, and Exit For prevents a second listing.
				' Example: entries for classes 2, 5, 2 and cNO 2 give rows for entries 1 and 3, or
				' with the check box set rows for entries 1, 2 and 3 once.
				If Define.Sentaku(CSjyugyoNO).CRLT(i).intC = cNO Then
					If Define.SViewFLG = 0 Then
						CJRow = CJRow + 1
                        If grdJyu.RowCount = CJRow Then
                            grdJyu.RowCount = CJRow + 1
                        End If
						' ColorTranslator.FromOle reads the value as BGR, so &HC0FFFF is a light
						' yellow and &HFFFFFF white.
						grdJyu(0, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
						grdJyu(0, CJRow).Value = Trim(Define.Sentaku(CSjyugyoNO).JName(i))
						If ErrorJugFlg = CSjyugyoNO Then
							grdJyu(1, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
						Else
							grdJyu(1, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
						End If
						grdJyu(1, CJRow).Value = Trim(Define.Sentaku(CSjyugyoNO).strName)
						grdJyu(2, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
						grdJyu(2, CJRow).Value = Trim(Define.Teach(Define.Sentaku(CSjyugyoNO).CRLT(i).intT).strName)
						grdJyu(3, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
						grdJyu(3, CJRow).Value = Trim(Define.Lesson(Define.Sentaku(CSjyugyoNO).CRLT(i).intL).strName)
						grdJyu(4, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
						grdJyu(4, CJRow).Value = Trim(Define.Room(Define.Sentaku(CSjyugyoNO).CRLT(i).intR).strName)
						Dim kNO As Integer
						PreJNo = 0
						kNO = 0
						OypCount = 0
                        If Define.Sentaku(CSjyugyoNO).numMAX > 0 Then
                            Dim SjyugyoMaxKCount As Integer
                            SjyugyoMaxKCount = Define.Sentaku(CSjyugyoNO).numMAX
                            For j = 1 To SjyugyoMaxKCount
                                If Mid(CStr(Define.Sentaku(CSjyugyoNO).CRLT(i).jFlg), j, 1) = "○" Then
                                    OypCount = OypCount + 1
                                    If Define.Sentaku(CSjyugyoNO).intJnum(j) <> PreJNo Then
                                        kNO = kNO + 1
                                        PreJNo = Define.Sentaku(CSjyugyoNO).intJnum(j)
                                    End If
                                End If
                            Next j
                        End If
						grdJyu(5, CJRow).Value = CStr(OypCount)
						tRow = tRow + OypCount
                        ' Hidden column 6 gets the entry index and column 7 the selective-lesson
                        ' number; grdJyu_DblClick reads them back into JNO and SNo.
                        grdJyu(6, CJRow).Value = CStr(i)
						grdJyu(7, CJRow).Value = CStr(CSjyugyoNO)
					Else
                        Dim C3Count As Integer
                        C3Count = Define.Sentaku(CSjyugyoNO).intCRLTMAX
						For CRLTCount = 1 To C3Count
                            CJRow = CJRow + 1
                            If grdJyu.RowCount = CJRow Then
                                grdJyu.RowCount = CJRow + 1
                            End If
                            grdJyu(0, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
							grdJyu(0, CJRow).Value = Trim(Define.Sentaku(CSjyugyoNO).JName(CRLTCount))
							If ErrorJugFlg = CSjyugyoNO Then
								grdJyu(1, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
							Else
								grdJyu(1, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
							End If
							grdJyu(1, CJRow).Value = Trim(Define.Sentaku(CSjyugyoNO).strName)
							' In this listing a teacher, subject or room index of 0 or less, or
							' beyond its table, shows 未設定 on pink instead of being looked up.
							If Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intT <= 0 Or Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intT > Define.gintTeach Then
								grdJyu(2, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
								grdJyu(2, CJRow).Value = "未設定"
							Else
								grdJyu(2, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
								grdJyu(2, CJRow).Value = Trim(Define.Teach(Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intT).strName)
							End If
							If Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intL <= 0 Or Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intL > Define.gintLesson Then
								grdJyu(3, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
								grdJyu(3, CJRow).Value = "未設定"
							Else
								grdJyu(3, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
								grdJyu(3, CJRow).Value = Trim(Define.Lesson(Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intL).strName)
							End If
							If Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intR <= 0 Or Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intR > Define.gintRoom Then
								grdJyu(4, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
								grdJyu(4, CJRow).Value = "未設定"
							Else
								grdJyu(4, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
								grdJyu(4, CJRow).Value = Trim(Define.Room(Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).intR).strName)
							End If
							Dim kNO As Integer
                            PreJNo = 0
                            kNO = 0
                            OypCount = 0
                            If Define.Sentaku(CSjyugyoNO).numMAX > 0 Then
                                Dim SjyugyoMaxKCount As Integer
                                SjyugyoMaxKCount = Define.Sentaku(CSjyugyoNO).numMAX
                                For j = 1 To SjyugyoMaxKCount
                                    ' Same ○ count as in the per-entry branch, applied to entry
                                    ' CRLTCount.
                                    If Mid(CStr(Define.Sentaku(CSjyugyoNO).CRLT(CRLTCount).jFlg), j, 1) = "○" Then
                                        OypCount = OypCount + 1
                                        If Define.Sentaku(CSjyugyoNO).intJnum(j) <> PreJNo Then
                                            kNO = kNO + 1
                                            PreJNo = Define.Sentaku(CSjyugyoNO).intJnum(j)
                                        End If
                                    End If
                                Next j
                            End If
							grdJyu(5, CJRow).Value = CStr(OypCount)
							tRow = tRow + OypCount
                            grdJyu(6, CJRow).Value = CStr(CRLTCount)
							grdJyu(7, CJRow).Value = CStr(CSjyugyoNO)
						Next CRLTCount
						' Leaves the entry loop so the selective lesson is listed only once in
						' this mode.
						Exit For
					End If
				End If
			Next i
		Next CSjyugyoNO
        Dim SUJyugyoTNO As Integer
		' Ordinary lessons use only CRLT(0), and their unit column shows numMAX directly instead
		' of a ○ count.
		For SUJyugyoTNO = 1 To Define.gintJyugyo
            If Define.JUGYO(SUJyugyoTNO).CRLT(0).intC = cNO Then

				CJRow = CJRow + 1
                If grdJyu.RowCount = CJRow Then
                    grdJyu.RowCount = CJRow + 1
                End If
                ' Column 0 on light gray with an empty column 1 marks the row visually as an
                ' ordinary lesson.
                grdJyu(0, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                grdJyu(0, CJRow).Value = Trim(Define.JUGYO(SUJyugyoTNO).strName)
				grdJyu(1, CJRow).Style.BackColor = System.Drawing.SystemColors.Window
				grdJyu(1, CJRow).Value = ""
				If Define.JUGYO(SUJyugyoTNO).CRLT(0).intT <= 0 Or Define.JUGYO(SUJyugyoTNO).CRLT(0).intT > Define.gintTeach Then
					grdJyu(2, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
					grdJyu(2, CJRow).Value = "未設定"
				Else
					grdJyu(2, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					grdJyu(2, CJRow).Value = Trim(Define.Teach(Define.JUGYO(SUJyugyoTNO).CRLT(0).intT).strName)
				End If
				If Define.JUGYO(SUJyugyoTNO).CRLT(0).intL <= 0 Or Define.JUGYO(SUJyugyoTNO).CRLT(0).intL > Define.gintLesson Then
					grdJyu(3, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
					grdJyu(3, CJRow).Value = "未設定"
				Else
					grdJyu(3, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					grdJyu(3, CJRow).Value = Trim(Define.Lesson(Define.JUGYO(SUJyugyoTNO).CRLT(0).intL).strName)
				End If
				If Define.JUGYO(SUJyugyoTNO).CRLT(0).intR <= 0 Or Define.JUGYO(SUJyugyoTNO).CRLT(0).intR > Define.gintRoom Then
					grdJyu(4, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
					grdJyu(4, CJRow).Value = "未設定"
				Else
					grdJyu(4, CJRow).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					grdJyu(4, CJRow).Value = Trim(Define.Room(Define.JUGYO(SUJyugyoTNO).CRLT(0).intR).strName)
				End If
                Dim kNO As Integer
                PreJNo = 0
				kNO = 0
                If Define.JUGYO(SUJyugyoTNO).numMAX > 0 Then
                    Dim SjyugyoMaxKCount As Integer
                    SjyugyoMaxKCount = Define.JUGYO(SUJyugyoTNO).numMAX
                    For j = 1 To SjyugyoMaxKCount
                        If Define.JUGYO(SUJyugyoTNO).intJnum(j) <> PreJNo Then
                            kNO = kNO + 1
                            PreJNo = Define.JUGYO(SUJyugyoTNO).intJnum(j)
                        End If
                    Next j
                End If

                ' numMAX is the same value ComboN edits and preselects, so the cell and the combo
                ' agree.
                grdJyu(5, CJRow).Value = CStr(Define.JUGYO(SUJyugyoTNO).numMAX)
                tRow = tRow + Define.JUGYO(SUJyugyoTNO).numMAX
				grdJyu(6, CJRow).Value = CStr(SUJyugyoTNO)
				' An empty column 7 makes grdJyu_DblClick read SNo as 0 and treat the row as an
				' ordinary lesson.
				grdJyu(7, CJRow).Value = ""
			End If
		Next SUJyugyoTNO
		grdJyu.Enabled = True
		grdJyu.Visible = True
	End Sub
	
	''' <summary>
	''' Switches between one row per entry of this class (0) and whole selective lessons (1), stores
	''' the choice under the OPTION section and repaints; ignored before loading ends. When
	''' frmClassJS_Paint itself assigns CheckState and this fires, the static guard in Paint makes
	''' the nested repaint return at once.
	''' </summary>
	Private Sub CheckSS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSS.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckSS.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Define.SViewFLG = 0
        Else
            Define.SViewFLG = 1
        End If
        SaveSetting("belneDexT", "OPTION", "SVIEWFLG", CStr(Define.SViewFLG))
        frmClassJS_Paint(Me)
        System.Windows.Forms.Application.DoEvents()
	End Sub

    ''' <summary>
    ''' Enter commits through ComboL_Leave; Esc first puts back the stored subject index, so the
    ''' Leave call finds no difference and changes nothing. Either key is then swallowed by setting
    ''' KeyChar to Chr(0) and Handled.
    ''' </summary>
    Private Sub ComboL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles comboL.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            ComboL_Leave(comboL, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            If SNo = 0 Then
                comboL.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intL
            Else
                comboL.SelectedIndex = Define.Sentaku(SNo).CRLT(JNO).intL
            End If
            KeyAscii = 0
            ComboL_Leave(comboL, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Commits the subject chosen in comboL for the row set up by grdJyu_DblClick; index 0 or -1
    ''' commits nothing. On a real change the counters and update flag are raised, the ItteModosi
    ''' call runs while the record still holds the old value, and sJchange or TENAOSI.sSchange
    ''' receives code 3 with the old and new index before the record is written.
    ''' </summary>
    Private Sub ComboL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboL.Leave

        On Error Resume Next

        ' With no selected cell there is no target cell for the room text, so the combo is only
        ' hidden.
        If grdJyu.SelectedCells.Count = 0 Then
            comboL.Visible = False
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End If

        Dim Colin As Integer
        Colin = grdJyu.SelectedCells(0).ColumnIndex
        Dim Rowin As Integer
        Rowin = grdJyu.SelectedCells(0).RowIndex

        If comboL.SelectedIndex > 0 Then
            Dim Old As Integer
            Dim Count As Integer
            If SNo = 0 Then
                If comboL.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intL Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    ItteModosi.sItteJ(JNO)
                    sJchange(JNO, 3, Define.JUGYO(JNO).CRLT(0).intL, comboL.SelectedIndex)
                    If comboL.SelectedIndex > 0 Then
                        Define.JUGYO(JNO).CRLT(0).intL = comboL.SelectedIndex
                        ' A subject with a room of its own (Lesson.intRoom > 0) also sets the
                        ' lesson's room, and that room's name is written into the selected cell.
                        If Define.Lesson(comboL.SelectedIndex).intRoom > 0 Then
                            Define.JUGYO(JNO).CRLT(0).intR = Define.Lesson(comboL.SelectedIndex).intRoom
                            grdJyu(Colin, Rowin).Value = Trim(Define.Room(Define.JUGYO(JNO).CRLT(0).intR).strName)
                        End If
                    End If
                    ' sJSSETALL and sfrmPaintALL run after the record is written, so they work on
                    ' the new value.
                    sJSSETALL(False)
                    sfrmPaintALL()
                End If
            Else
                If comboL.SelectedIndex <> Define.Sentaku(SNo).CRLT(JNO).intL And comboL.SelectedIndex > 0 Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    ItteModosi.sItteS(SNo)
                    TENAOSI.sSchange(SNo, 3, Define.Sentaku(SNo).CRLT(JNO).intL, comboL.SelectedIndex, JNO)
                    ' An entry index past intCRLTMAX raises the entry count to JNO and marks
                    ' positions Old+1 to numMAX of the entry's jFlg with ○; the Mid statement
                    ' replaces characters in place. Example: intCRLTMAX 2, JNO 3 and numMAX 4 set
                    ' positions 3 and 4.
                    If JNO > Define.Sentaku(SNo).intCRLTMAX Then
                        Old = Define.Sentaku(SNo).intCRLTMAX
                        Define.Sentaku(SNo).intCRLTMAX = JNO
                        For Count = Old + 1 To Define.Sentaku(SNo).numMAX
                            Mid(Define.Sentaku(SNo).CRLT(JNO).jFlg, Count, 1) = "○"
                        Next Count
                    End If
                    If comboL.SelectedIndex > 0 Then
                        Define.Sentaku(SNo).CRLT(JNO).intL = comboL.SelectedIndex
                        If Define.Lesson(comboL.SelectedIndex).intRoom > 0 Then
                            Define.Sentaku(SNo).CRLT(JNO).intR = Define.Lesson(comboL.SelectedIndex).intRoom
                            grdJyu(Colin, Rowin).Value = Trim(Define.Room(Define.Sentaku(SNo).CRLT(JNO).intR).strName)
                        End If
                    End If
                    sJSSETALL(False)
                    sfrmPaintALL()
                End If
            End If
        End If
        comboL.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same Enter and Esc handling as the other combos; Esc restores the ordinary lesson's numMAX,
    ''' which is also the item index of that count.
    ''' </summary>
    Private Sub ComboN_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboN.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            ComboN_Leave(ComboN, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            ComboN.SelectedIndex = Define.JUGYO(JNO).numMAX
            KeyAscii = 0
            ComboN_Leave(ComboN, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the unit count numMAX of an ordinary lesson and rebuilds its 32 per-unit slots.
    ''' Selective rows are refused with a message, and an unchanged selection returns before any
    ''' counter or ItteModosi step.
    ''' </summary>
    Private Sub ComboN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboN.Leave

        On Error Resume Next

        If SNo <> 0 Then
            MsgBox("ここからは変更できません。選択授業の設定を使って変更して下さい", MsgBoxStyle.OkOnly, "注意!!")
            ComboN.Visible = False
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End If

        If ComboN.SelectedIndex = Define.JUGYO(JNO).numMAX Then
            ComboN.Visible = False
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End If

        Dim U As Integer
        Dim OldRen As Integer
        Dim tSu As Integer
        ' SelectedIndex -1 with text means typed input: StrConv Narrow turns full-width digits
        ' into ASCII before Val, and the result is clamped to 1..32. Example: "１２" gives 12, "40"
        ' gives 32, and text with no leading digits gives 0 and then 1.
        If ComboN.SelectedIndex = -1 And ComboN.Text <> "" Then
            tSu = Val(StrConv(ComboN.Text, VbStrConv.Narrow))
            If tSu <= 0 Then
                tSu = 1
            End If
            If tSu > 32 Then
                tSu = 32
            End If
            U = tSu
        Else
            If ComboN.SelectedIndex >= 0 Then
                ' Item 0 is 未設定 and item n is labelled n for 1 to 32, so the index is the count
                ' itself, and 0 is accepted here.
                U = ComboN.SelectedIndex
            Else
                U = 1
            End If
        End If
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        Define.gintUpdateFlg = 1
        ItteModosi.sItteJ(JNO)
        ' When shrinking, each dropped slot U+1 to the old numMAX returns its iOPT cell, addressed
        ' by that slot's intDnum and intHnum, to the value in Define.gintKihon.iNM; this has to
        ' happen before the loop below zeroes intDnum and intHnum.
        If Define.JUGYO(JNO).numMAX > U Then
            Dim K As Integer
            For OldRen = U + 1 To Define.JUGYO(JNO).numMAX
                K = Define.JUGYO(JNO).intDnum(OldRen)
                Dim KijiNO As Integer
                KijiNO = Define.JUGYO(JNO).intHnum(OldRen)
                Define.JUGYO(JNO).iOPT(K, KijiNO) = Define.gintKihon.iNM(K, KijiNO)
            Next OldRen
        End If
        Define.JUGYO(JNO).numMAX = U
        ' Under Option Strict Off the Boolean (OldRen <= U) converts to -1 or 0, so -x * (OldRen
        ' <= U) keeps x for slots within U and gives 0 beyond. Slots within U get ○ in jFlg,
        ' intHOPT 10 where it was 0, and intJnum and intKnum renumbered to the slot number; later
        ' slots get a full-width space and zeros. Example: U 3 leaves intJnum 1, 2, 3, then 0.
        For OldRen = 1 To 32
            If OldRen <= U And Define.JUGYO(JNO).intHOPT(OldRen) = 0 Then
                Define.JUGYO(JNO).intHOPT(OldRen) = 10
            Else
                Define.JUGYO(JNO).intHOPT(OldRen) = -Define.JUGYO(JNO).intHOPT(OldRen) * (OldRen <= U)
            End If
            If OldRen <= U Then
                Mid(Define.JUGYO(JNO).CRLT(0).jFlg, OldRen, 1) = "○"
            Else
                Mid(Define.JUGYO(JNO).CRLT(0).jFlg, OldRen, 1) = "　"
            End If
            Define.JUGYO(JNO).intDnum(OldRen) = -Define.JUGYO(JNO).intDnum(OldRen) * (OldRen <= U)
            Define.JUGYO(JNO).intHnum(OldRen) = -Define.JUGYO(JNO).intHnum(OldRen) * (OldRen <= U)
            Define.JUGYO(JNO).intJnum(OldRen) = -OldRen * (OldRen <= U)
            Define.JUGYO(JNO).intKnum(OldRen) = -OldRen * (OldRen <= U)
        Next OldRen
        sJSSETALL(False)
        sfrmPaintALL()

        ComboN.Visible = False
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Enter commits through comboR_Leave; Esc restores the stored room index first, so that commit
    ''' changes nothing.
    ''' </summary>
    Private Sub comboR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles comboR.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            comboR_Leave(comboR, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            If SNo = 0 Then
                comboR.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intR
            Else
                comboR.SelectedIndex = Define.Sentaku(SNo).CRLT(JNO).intR
            End If
            KeyAscii = 0
            comboR_Leave(comboR, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Room counterpart of ComboL_Leave with change code 2. It does not look at the selected cell
    ''' and writes no grid text itself.
    ''' </summary>
    Private Sub comboR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboR.Leave

        On Error Resume Next

        Dim Old As Integer
        Dim Count As Integer
        If comboR.SelectedIndex > 0 Then
            If SNo = 0 Then
                If comboR.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intR Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    ItteModosi.sItteJ(JNO)
                    sJchange(JNO, 2, Define.JUGYO(JNO).CRLT(0).intR, comboR.SelectedIndex)
                    If comboR.SelectedIndex > 0 Then
                        Define.JUGYO(JNO).CRLT(0).intR = comboR.SelectedIndex
                    End If
                    sJSSETALL(False)
                    sfrmPaintALL()
                End If
            Else
                If comboR.SelectedIndex <> Define.Sentaku(SNo).CRLT(JNO).intR Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    ItteModosi.sItteS(SNo)
                    TENAOSI.sSchange(SNo, 2, Define.Sentaku(SNo).CRLT(JNO).intR, comboR.SelectedIndex, JNO)
                    ' Same entry-count extension as in ComboL_Leave.
                    If JNO > Define.Sentaku(SNo).intCRLTMAX Then
                        Old = Define.Sentaku(SNo).intCRLTMAX
                        Define.Sentaku(SNo).intCRLTMAX = JNO
                        For Count = Old + 1 To Define.Sentaku(SNo).numMAX
                            Mid(Define.Sentaku(SNo).CRLT(JNO).jFlg, Count, 1) = "○"
                        Next Count
                    End If
                    If comboR.SelectedIndex > 0 Then
                        Define.Sentaku(SNo).CRLT(JNO).intR = comboR.SelectedIndex
                    End If
                    sJSSETALL(False)
                    sfrmPaintALL()
                End If
            End If
        End If

        comboR.Visible = False
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Enter commits through comboT_Leave; Esc restores the stored teacher index first, so that
    ''' commit changes nothing.
    ''' </summary>
    Private Sub comboT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles comboT.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            comboT_Leave(comboT, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            If SNo = 0 Then
                comboT.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intT
            Else
                comboT.SelectedIndex = Define.Sentaku(SNo).CRLT(JNO).intT
            End If
            KeyAscii = 0
            comboT_Leave(comboT, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Teacher counterpart with change code 4. For an ordinary lesson the new name, taken from the
    ''' combo item through CMBGetItemString, goes into column 2 of the selected row at once;
    ''' selective entries only update the record.
    ''' </summary>
    Private Sub comboT_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboT.Leave

        On Error Resume Next

        Dim Old As Integer
        Dim Count As Integer
        If comboT.SelectedIndex > 0 Then
            If SNo = 0 Then
                If comboT.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intT Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    ItteModosi.sItteJ(JNO)
                    sJchange(JNO, 4, Define.JUGYO(JNO).CRLT(0).intT, comboT.SelectedIndex)
                    If comboT.SelectedIndex > 0 Then
                        Define.JUGYO(JNO).CRLT(0).intT = comboT.SelectedIndex
                        grdJyu(2, grdJyu.SelectedCells(0).RowIndex).Value = Trim(CMBGetItemString(comboT, comboT.SelectedIndex))
                    End If
                    sJSSETALL(False)
                    sfrmPaintALL()
                End If
            Else
                If comboT.SelectedIndex <> Define.Sentaku(SNo).CRLT(JNO).intT Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    ItteModosi.sItteS(SNo)
                    TENAOSI.sSchange(SNo, 4, Define.Sentaku(SNo).CRLT(JNO).intT, comboT.SelectedIndex, JNO)
                    If JNO > Define.Sentaku(SNo).intCRLTMAX Then
                        Old = Define.Sentaku(SNo).intCRLTMAX
                        Define.Sentaku(SNo).intCRLTMAX = JNO
                        For Count = Old + 1 To Define.Sentaku(SNo).numMAX
                            Mid(Define.Sentaku(SNo).CRLT(JNO).jFlg, Count, 1) = "○"
                        Next Count
                    End If
                    If comboT.SelectedIndex > 0 Then
                        Define.Sentaku(SNo).CRLT(JNO).intT = comboT.SelectedIndex
                    End If
                    sJSSETALL(False)
                    sfrmPaintALL()
                End If
            End If
        End If

        comboT.Visible = False
        System.Windows.Forms.Application.DoEvents()

    End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Close()
	End Sub
	
	''' <summary>
	''' The static flag drops a second click while sItteModosiUndo is still running, and nothing
	''' happens while Define.gintDAME is above 0. frmClassJS_Paint enables this button only when
	''' ItteCountMAX is non-zero and ItteCount differs from it.
	''' </summary>
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		Static geOnFlg As Boolean
		If geOnFlg = True Then Exit Sub
		If Define.gintDAME > 0 Then Exit Sub
		geOnFlg = True
		ItteModosi.sItteModosiUndo()
		geOnFlg = False
	End Sub
	
	''' <summary>
	''' Restores the default size and column widths, each divided by Define.GSngSysFntHRatio as
	''' everywhere else, and hides columns 6 to 8 again; the width changes fire
	''' grdJyu_ColumnWidthChanged, which saves them.
	''' </summary>
	Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
		Me.Width = 443 / Define.GSngSysFntHRatio
		Me.Height = 352 / Define.GSngSysFntHRatio
		grdJyu.Columns(0).Width = 60 / Define.GSngSysFntHRatio
		grdJyu.Columns(1).Width = 60 / Define.GSngSysFntHRatio
		grdJyu.Columns(2).Width = 60 / Define.GSngSysFntHRatio
		grdJyu.Columns(3).Width = 60 / Define.GSngSysFntHRatio
		grdJyu.Columns(4).Width = 60 / Define.GSngSysFntHRatio
		grdJyu.Columns(5).Width = 60 / Define.GSngSysFntHRatio
		grdJyu.Columns(6).Visible = False   'JJ
		grdJyu.Columns(7).Visible = False   'SS
		grdJyu.Columns(8).Visible = False
	End Sub
	
	''' <summary>
	''' Moves to the next class, wrapping from gintClass to 1. If another open frmClassJS child
	''' already shows that class in its lblClass, that window is brought forward and this one
	''' closes, so one class is not shown twice; otherwise this form relabels itself and repaints.
	''' The children are reached late-bound through Object.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		cNO = cNO + 1
		WindowState = System.Windows.Forms.FormWindowState.Normal
		If cNO > Define.gintClass Then cNO = 1
		Dim frm As Object
        For Each frm In Mdi2020.Instance.MdiChildren
            If "frmClassJS" = frm.Name Then
                If Val(frm.lblClass.Text) = cNO Then
                    frm.Show()
                    frm.WindowState = 0
                    frm.BringToFront()
                    Close()
                    Exit Sub
                End If
            End If
        Next frm
        lblClass.Text = CStr(cNO)
		frmClassJS_Paint(Me)
	End Sub
	
	''' <summary>
	''' Previous class, wrapping from 1 to gintClass; otherwise as Command4_Click, with errors in
	''' the late-bound loop skipped.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		cNO = cNO - 1
        WindowState = System.Windows.Forms.FormWindowState.Normal
        If cNO <= 0 Then
            cNO = Define.gintClass
        End If
        On Error Resume Next
		Dim frm As Object
        For Each frm In Mdi2020.Instance.MdiChildren
            If "frmClassJS" = frm.Name Then
                If Val(frm.lblClass.Text) = cNO Then
                    frm.Show()
                    frm.WindowState = 0
                    frm.BringToFront()
                    Close()
                    Exit Sub
                End If
            End If
        Next frm
        lblClass.Text = CStr(cNO)
		frmClassJS_Paint(Me)
	End Sub
	
	''' <summary>
	''' Same re-entry and gintDAME guards as Command10_Click, around sItteModosi; frmClassJS_Paint
	''' enables this button only while ItteCount is above 0.
	''' </summary>
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		Static geOnFlg As Boolean
		If geOnFlg = True Then Exit Sub
		If Define.gintDAME > 0 Then Exit Sub
		geOnFlg = True
		ItteModosi.sItteModosi()
		geOnFlg = False
	End Sub
	
	''' <summary>
	''' Rereads the class from the label and closes the form when it is 0 or past the last class.
	''' </summary>
	Public Sub frmClassJS_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.DoubleClick
		cNO = Val(lblClass.Text)
		If cNO = 0 Or cNO > Define.gintClass Then Close()
	End Sub
	
	''' <summary>
	''' Runs on Shown. The class and combo contents are set before the grid, the titles are written
	''' into grid row 0 as ordinary cell values, saved sizes are restored before sFin becomes True,
	''' and only then is the first paint done.
	''' </summary>
	Private Sub frmClassJS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
		Define.gintUpdateFlg = 1
        RCHGFlg0 = -1
        LCHGFlg0 = -1
        TCHGFlg0 = -1
		cNO = Define.gintCNO
		lblClass.Text = CStr(cNO)
        optGflg = 0
		Me.Width = 443 / Define.GSngSysFntHRatio
		Me.Height = 352 / Define.GSngSysFntHRatio
		Text = "クラスの詳細（" & Trim(Define.Class_Renamed(cNO).strName) & ")"
		SJyugyo = subClsJyuPRN(cNO)
        RoomCHG(comboR, RCHGFlg0)
        LessonCHG(comboL, LCHGFlg0)
        TeachCHG(comboT, TCHGFlg0)
		grdJyu.Enabled = False
		' Columns: 0 ID, 1 selective lesson, 2 teacher, 3 subject, 4 room, 5 units; 6 (JJ, lesson
		' or entry index) and 7 (SS, selective-lesson number) are hidden keys, and 8 is hidden and
		' left empty.
		grdJyu.ColumnCount = 9
		grdJyu.RowCount = 1 + SJyugyo
		grdJyu.Columns(0).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		grdJyu(0, 0).Value = "授業ID"
		grdJyu(1, 0).Value = "選択授業"
		grdJyu.Columns(1).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		grdJyu(2, 0).Value = "先生"
		grdJyu.Columns(2).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		grdJyu(3, 0).Value = "科目"
		grdJyu.Columns(3).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		grdJyu(4, 0).Value = "教室"
		grdJyu.Columns(4).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		grdJyu(5, 0).Value = "単位数"
		grdJyu.Columns(5).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
		grdJyu(6, 0).Value = "JJ"
        grdJyu.Columns(6).Visible = False
        grdJyu(7, 0).Value = "SS"
        grdJyu.Columns(7).Visible = False
		grdJyu(8, 0).Value = ""
		grdJyu.Columns(8).Visible = False
		
		' ComboN gets 未設定 at index 0 and the counts 1 to 32 at indexes 1 to 32; NijiNO 7..38 minus
		' 6 gives both position and label.
		ComboN.Enabled = False
		ComboN.Items.Clear()
		ComboN.Items.Insert(0, "未設定")
		Dim NijiNO As Integer
        For NijiNO = 7 To 38
            ComboN.Items.Insert(NijiNO - 6, CStr(NijiNO - 6))
        Next NijiNO
		' Restoring sizes fires Resize and ColumnWidthChanged while sFin is still False, so
		' neither relayouts nor saves half-restored values.
		sGetRegC()
        sFin = True
        ComboN.Visible = False
		ComboN.Enabled = True
		frmClassJS_Paint(Me)
		If grdJyu.RowCount > 1 Then
		End If
		
		grdJyu.Enabled = True
		
		' The guide text goes to frmAutoReport only once; MESfrmClassJS set to 1 makes later
		' openings skip it.
		If Define.MESfrmClassJS = 0 Then
			Define.gstrGuideMES(1) = "クラスに登録されている授業時数と選択・合同・展開・ＴＴ授業時数の明細をクラス単位に表示します。" & vbCr & vbCr & "明細行をダブルクリックしてコンボボックスから修正したり、授業や選択・合同・展開・ＴＴ授業のウインドウを開いて明細を確認し編集できます"
			Define.gintGuideFLG = 1
			frmAutoReport.Instance.Visible = True
			Define.gintGuideNum = 0
			Define.MESfrmClassJS = 1
		End If
		
	End Sub
	
	''' <summary>
	''' Full refresh for the class in lblClass: title, check box, total line, grid and button
	''' states. The static geOnFlg drops nested calls, such as one set off by the CheckState
	''' assignment below, and the form closes itself when the label holds no valid class.
	''' </summary>
	Public Sub frmClassJS_Paint(ByVal eventSender As Object)
		Static geOnFlg As Boolean
		Dim tNum As Integer
        Dim i As Integer
		Dim j As Integer
		Dim Pnum As Integer
		Dim WNum As Integer
		If geOnFlg = True Then Exit Sub
		geOnFlg = True
		cNO = Val(lblClass.Text)
		If cNO = 0 Or cNO > Define.gintClass Then
			Close()
			Exit Sub
		End If
		Text = "クラスの詳細（" & Trim(Define.Class_Renamed(cNO).strName) & ")"
		
		CheckSS.Enabled = False
		' CheckState 0 is Unchecked and 1 Checked, matching the two SViewFLG values.
		CheckSS.CheckState = Define.SViewFLG
		CheckSS.Enabled = True             'コールバックを起こさない為
		
		' j, passed to fCJcheck with cNO, is shown as the total hours. The sign of the result
		' picks the label colour: red (&HFF in BGR) when positive, blue (&HFF0000) when negative,
		' a system text colour when 0.
		tNum = fCJcheck(cNO, i, Pnum, j, WNum)
        If tNum > 0 Then
            Label1.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        ElseIf tNum < 0 Then
            Label1.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
        Else
            Label1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
        End If
		Label1.Text = "合計 " & CStr(j) & " 時間"
        prnClsJYUGYO()
		If ItteCount > 0 Then
            Command9.Enabled = True
        Else
            Command9.Enabled = False
        End If
        If ItteCountMAX = 0 Or ItteCount = ItteCountMAX Then
            Command10.Enabled = False
        Else
            Command10.Enabled = True
        End If
        ' The guard is released before OnResize reruns the layout and the FenteRio helpers format
        ' the header and set the row height to 16.
        geOnFlg = False
        OnResize(New System.EventArgs())
        FenteRio.DGVHead(grdJyu)

        FenteRio.DGVRowH(grdJyu, 16)
    End Sub
	
    ''' <summary>
    ''' Sizes are compared in twips at 15 per pixel; the grid keeps margins of 30 in width and 90 in
    ''' height, divided by GSngSysFntHRatio. The form size is saved at once in the same unit
    ''' sSaveRegC uses.
    ''' </summary>
    Private Sub frmClassJS_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		If sFin = False Then Exit Sub
		If Me.Visible = False Then Exit Sub
        If WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            If 15 * Me.Width > 500 Then
                grdJyu.Width = Me.Width - 30 / Define.GSngSysFntHRatio
            End If

            If 15 * Me.Height > 1400 Then
                grdJyu.Height = Me.Height - 90 / Define.GSngSysFntHRatio
            End If
        End If
        SaveSetting("belneDexT", "CSIZE", "MeW", CStr(15 * (Me.Width * Define.GSngSysFntHRatio)))
        SaveSetting("belneDexT", "CSIZE", "MeH", CStr(15 * (Me.Height * Define.GSngSysFntHRatio)))

    End Sub
	
	''' <summary>
	''' Size and widths are saved on every close.
	''' </summary>
	Private Sub frmClassJS_FormClosing(ByVal eventSender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        sSaveRegC()

    End Sub
	
	Private Sub grdJyu_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDoubleClick

        grdJyu_DblClick(e.ColumnIndex, e.RowIndex)

    End Sub
	
	''' <summary>
	''' Shared by double-click and the Enter/Space key-up: decodes the row into SNo and JNO, opens
	''' the matching lesson window, and lays an editor over the cell. Row 0 holds titles and is
	''' rejected, as is the -1 of the column-header area.
	''' </summary>
	Sub grdJyu_DblClick(ByVal Colin As Integer, ByVal Rowin As Integer)
		
		If Rowin <= 0 Then Exit Sub
		If grdJyu.RowCount <= 1 Then Exit Sub

        System.Windows.Forms.Application.DoEvents()

        ' Open editors are committed first, while SNo and JNO still describe the row they were
        ' opened for; setting the new row before this would write the pending edit to the wrong
        ' record.
        If comboL.Visible = True Then ComboL_Leave(comboL, New System.EventArgs())
        If comboR.Visible = True Then comboR_Leave(comboR, New System.EventArgs())
        If comboT.Visible = True Then comboT_Leave(comboT, New System.EventArgs())
        If ComboN.Visible = True Then ComboN_Leave(ComboN, New System.EventArgs())
        If TextName.Visible = True Then TextName_Leave(TextName, New System.EventArgs())

        System.Windows.Forms.Application.DoEvents()

        GrdFlg = 0
		
		Dim GrdSNo As Integer
		'一覧上の授業番号
        Dim GrdJNo As Integer
		Dim tGrdi As System.Drawing.Rectangle
		
        ' An empty hidden cell reads as 0, so ordinary-lesson rows, whose column 7 is blank, take
        ' the SNo 0 branch.
        If grdJyu.Item(7, Rowin).Value <> "" Then
            GrdSNo = CShort(grdJyu.Item(7, Rowin).Value)
        Else
            GrdSNo = 0
        End If

        If grdJyu.Item(6, Rowin).Value <> "" Then
            GrdJNo = CShort(grdJyu.Item(6, Rowin).Value)
        Else
            GrdJNo = 0
        End If
		
		' The rectangle is relative to the grid; adding grdJyu.Top and Left below places each
		' combo exactly over the cell.
		tGrdi = grdJyu.GetCellDisplayRectangle(Colin, Rowin, False)
		
		If GrdSNo = 0 Then
			JNO = GrdJNo
			SNo = 0
			
			' A lesson number beyond gintJyugyo leaves JNO 0, so none of the JNO > 0 editors below
			' open.
			If JNO <= Define.gintJyugyo Then
				
				frmJyugyo.Instance.Show()
				System.Windows.Forms.Application.DoEvents()
                ' Row GrdJNo of frmJyugyo's grid is scrolled into view and its column 1 selected,
                ' then this form is brought back in front.
                If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                    frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = GrdJNo
                End If
                frmJyugyo.Instance.Activate()
                frmJyugyo.Instance.grdJyu.ClearSelection()
                frmJyugyo.Instance.grdJyu(1, JNO).Selected = True
                Me.BringToFront()
			Else
				JNO = 0
			End If
			
			If GrdJNo > 0 Then

                Select Case Colin
                    Case 0
                    Case 1
                    Case 2
                        If JNO > 0 Then
                            TeachCHG(comboT, TCHGFlg0)
                            comboT.Top = grdJyu.Top + tGrdi.Top
                            comboT.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                            comboT.Width = tGrdi.Width
                            comboT.Visible = True
                            ' The stored teacher is preselected only when set; otherwise the combo
                            ' keeps whatever selection it had.
                            If Define.JUGYO(JNO).CRLT(0).intT > 0 Then
                                comboT.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intT
                            End If
                            comboT.Focus()
                        End If
                    Case 3
                        If JNO > 0 Then
                            LessonCHG(comboL, LCHGFlg0)
                            comboL.Top = grdJyu.Top + tGrdi.Top
                            comboL.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                            comboL.Width = tGrdi.Width
                            comboL.Visible = True
                            If Define.JUGYO(JNO).CRLT(0).intL > 0 Then
                                comboL.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intL
                            End If
                            comboL.Focus()
                        End If
                    Case 4
                        If JNO > 0 Then
                            RoomCHG(comboR, RCHGFlg0)
                            comboR.Top = grdJyu.Top + tGrdi.Top
                            comboR.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                            comboR.Width = tGrdi.Width
                            comboR.Visible = True
                            If Define.JUGYO(JNO).CRLT(0).intR > 0 Then
                                comboR.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intR
                            End If
                            comboR.Focus()
                        End If
                    Case 5
                        If JNO > 0 Then
                            ComboN.Top = grdJyu.Top + tGrdi.Top
                            ComboN.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                            ComboN.Width = tGrdi.Width
                            ComboN.Visible = True
                            ' With numMAX 0, item 0 "未設定" is selected.
                            If Define.JUGYO(JNO).numMAX >= 0 Then
                                ComboN.SelectedIndex = Define.JUGYO(JNO).numMAX
                            End If
                            ComboN.Focus()
                        End If
                    Case 6
                    Case 7
                End Select

			End If
		Else
			
			SNo = GrdSNo
			JNO = GrdJNo
			
			' An out-of-range selective number resets SNo and JNO to 0, so the JNO > 0 test below
			' fails and no editor opens.
			If SNo <= Define.gintSJyugyo Then
				
				frmSJyugyo.Instance.Show()
				System.Windows.Forms.Application.DoEvents()
				' frmSJyugyo is switched to this selective lesson through its ComboS selection.
				frmSJyugyo.Instance.ComboS.SelectedIndex = GrdSNo
                Me.BringToFront()
			Else
				SNo = 0
				JNO = 0
			End If
			
			If JNO <= Define.Sentaku(SNo).intCRLTMAX And JNO > 0 Then
				
				Select Case Colin
                    Case 0
                    Case 1
                    Case 2
                        comboT.Top = grdJyu.Top + tGrdi.Top
                        comboT.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                        comboT.Width = tGrdi.Width
                        comboT.Visible = True
                        If Define.Sentaku(SNo).CRLT(JNO).intT > 0 Then
                            comboT.SelectedIndex = Define.Sentaku(SNo).CRLT(JNO).intT
                        End If
                        comboT.Focus()
                    Case 3
                        LessonCHG(comboL, LCHGFlg0)
                        comboL.Top = grdJyu.Top + tGrdi.Top
                        comboL.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                        comboL.Width = tGrdi.Width
                        comboL.Visible = True
                        If Define.Sentaku(SNo).CRLT(JNO).intL > 0 Then
                            comboL.SelectedIndex = Define.Sentaku(SNo).CRLT(JNO).intL
                        End If
                        comboL.Focus()
                    Case 4
                        RoomCHG(comboR, RCHGFlg0)
                        comboR.Top = grdJyu.Top + tGrdi.Top
                        comboR.Left = grdJyu.Left + tGrdi.Left 'コンボボックスの位置をセル Colin,Rowin にあわせる
                        comboR.Width = tGrdi.Width
                        comboR.Visible = True
                        If Define.Sentaku(SNo).CRLT(JNO).intR > 0 Then
                            comboR.SelectedIndex = Define.Sentaku(SNo).CRLT(JNO).intR
                        End If
                        comboR.Focus()
                    ' Unit counts of selective lessons are not editable from this form, matching
                    ' the refusal in ComboN_Leave.
                    Case 5
                        MsgBox("ここからは変更できません。選択授業の設定を使って変更して下さい", MsgBoxStyle.OkOnly, "注意")
                    Case 6
                    Case 7
                End Select
			End If
		End If
		
		Me.BringToFront()
		
	End Sub
	
	Private Sub grdJyu_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub


    ' The grid moves on to the next row as Enter goes down, so the row Enter was pressed on is
    ' kept here for the key-up.
    Private KeyRow As Integer
    Private Sub grdJyu_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdJyu.KeyDown
        If grdJyu.SelectedCells.Count > 0 Then KeyRow = grdJyu.SelectedCells(0).RowIndex
    End Sub
    Private Sub grdJyu_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdJyu.KeyUp

        If grdJyu.SelectedCells.Count <= 0 Then Exit Sub
        Dim Rowin As Integer
        Dim Colin As Integer
        Colin = grdJyu.SelectedCells(0).ColumnIndex
        Rowin = grdJyu.SelectedCells(0).RowIndex
        Select Case e.KeyValue
            ' Enter and Space open the editor just as a double-click does, Enter on the row it was
            ' pressed on.
            Case 13   'Enter key
                grdJyu_DblClick(Colin, KeyRow)
            Case 32   'SPACEキー
                grdJyu_DblClick(Colin, Rowin)
        End Select

    End Sub


    Private Sub grdJyu_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        sSaveRegC()
    End Sub

    ''' <summary>
    ''' Walks down from the first displayed row, taking one row height per step from the click's Y
    ''' less the height of row 0, to reach row MGNO; a non-positive start or a grid with only the
    ''' title row ends at once. Example: Y 50, row 0 height 20 and rows of 16 leave SY 30, 14, then
    ''' -2, so after the decrement MGNO is one past the first displayed row.
    ''' </summary>
    Private Sub grdJyu_CellMouseUp(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseUp

        Dim SY As Single
        SY = e.Y
        SY = SY - grdJyu.Rows(0).Height
        If SY <= 0 Or grdJyu.RowCount <= 1 Then Exit Sub
        Dim MGNO As Integer
        MGNO = grdJyu.FirstDisplayedScrollingRowIndex
        ' rNO receives the first displayed row index. comboT_Leave writes the teacher name into
        ' column 2 of the selected row.
        rNO = MGNO
        While SY > 0 And MGNO < grdJyu.RowCount
            SY = SY - grdJyu.Rows(e.RowIndex).Height
            MGNO = MGNO + 1
            If MGNO < grdJyu.RowCount Then
            End If
        End While

        MGNO = MGNO - 1
        ' Rows past gintJyugyo + 1 end the handler.
        If MGNO > Define.gintJyugyo + 1 Then
            Exit Sub
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
        End If
    End Sub

    Private Sub grdJyu_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static Scrollflg As Boolean
        Scrollflg = True
        If comboT.Visible = True Then comboT.Visible = False
        If comboR.Visible = True Then comboR.Visible = False
        If comboL.Visible = True Then comboL.Visible = False
        If ComboN.Visible = True Then ComboN.Visible = False
        If TextName.Visible = True Then TextName.Visible = False
        Scrollflg = False
    End Sub

    ''' <summary>
    ''' Enter commits the name through TextName_Leave; Esc restores the ordinary lesson's stored
    ''' name first.
    ''' </summary>
    Private Sub TextName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextName.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            TextName_Leave(TextName, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            TextName.Text = Define.JUGYO(JNO).strName
            KeyAscii = 0
            TextName_Leave(TextName, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Commits a lesson name typed into TextName. A JNO past the last lesson first appends a new
    ''' ordinary lesson; the name is then stored when it differs from the old one after trimming.
    ''' </summary>
    Private Sub TextName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextName.Leave

        If grdJyu.SelectedCells.Count = 0 Then Exit Sub

        Dim Colin As Integer
        Colin = grdJyu.SelectedCells(0).ColumnIndex
        Dim Rowin As Integer
        Rowin = grdJyu.SelectedCells(0).RowIndex

        Dim AddFlg As Integer

        AddFlg = 0
        ' Appending: the ItteModosi call gets the new index gintJyugyo + 1 before the count grows,
        ' and JUGYO is resized to keep one spare slot past the new last lesson. The new record
        ' gets iOPT copied from gintKihon.iNM, empty names, no units, unset class, room, subject
        ' and teacher, ○ at jFlg position 1, and slot 1 numbered 1 with intHOPT 10.
        If JNO > Define.gintJyugyo Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            AddFlg = 1
            Define.gintUpdateFlg = 1
            ItteModosi.sItteJ(Define.gintJyugyo + 1)

            Define.gintJyugyo = Define.gintJyugyo + 1
            ReDim Preserve Define.JUGYO(Define.gintJyugyo + 1)

            Define.JUGYO(Define.gintJyugyo + 1).Initialize()
            Define.JUGYO(0).strName = ""
            Define.JUGYO(0).strName1 = ""
            Define.JUGYO(0).strName2 = ""

            frmJyugyo.Instance.grdjyu_INS()

            Define.JUGYO(Define.gintJyugyo) = New Define2.TblAllJYUGYO(True)      'メモリー確保
            Define.JUGYO(Define.gintJyugyo).iOPT = Define.gintKihon.iNM.Clone()
            Define.JUGYO(Define.gintJyugyo).strName = ""
            Define.JUGYO(Define.gintJyugyo).strName1 = ""
            Define.JUGYO(Define.gintJyugyo).strName2 = ""
            Define.JUGYO(Define.gintJyugyo).numMAX = 0
            Mid(Define.JUGYO(Define.gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
            Define.JUGYO(Define.gintJyugyo).CRLT(0).intC = 0
            Define.JUGYO(Define.gintJyugyo).CRLT(0).intR = 0
            Define.JUGYO(Define.gintJyugyo).CRLT(0).intL = 0
            Define.JUGYO(Define.gintJyugyo).CRLT(0).intT = 0
            Define.JUGYO(Define.gintJyugyo).intJnum(1) = 1
            Define.JUGYO(Define.gintJyugyo).intKnum(1) = 1
            Define.JUGYO(Define.gintJyugyo).intHOPT(1) = 10
            System.Windows.Forms.Application.DoEvents()

        End If


        If Trim(TextName.Text) <> Trim(Define.JUGYO(JNO).strName) Then
            ' AddFlg avoids a second counter increase and ItteModosi step when this same edit
            ' already appended the lesson.
            If AddFlg = 0 Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                Define.gintUpdateFlg = 1
                ItteModosi.sItteJ(JNO)
            End If
            Define.JUGYO(JNO).strName = TextName.Text
            ' The name goes into column 1 of grid row JNO.
            grdJyu(1, JNO).Value = Trim(TextName.Text)
        End If

        TextName.Visible = False

        ' A named lesson without a teacher, with GrdFlg 0 and the selected row equal to JNO,
        ' chains straight into the teacher combo, preselected with the previous lesson's teacher
        ' when JNO > 1.
        If Define.JUGYO(JNO).CRLT(0).intT = 0 And GrdFlg = 0 And JNO = Rowin Then
            comboT.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
            comboT.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
            comboT.Visible = True
            If JNO > 1 Then
                If Define.JUGYO(JNO - 1).CRLT(0).intT > 0 Then
                    comboT.SelectedIndex = Define.JUGYO(JNO - 1).CRLT(0).intT
                End If
            Else
                If Define.JUGYO(JNO).CRLT(0).intT > 0 Then
                    comboT.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intT
                End If
            End If

            comboT.Focus()

        Else
            If GrdFlg = 0 Then
                grdJyu.Enabled = True
                grdJyu.Focus()
            End If
        End If

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves the form size and the six visible column widths under CSIZE, each multiplied by 15 and
    ''' by GSngSysFntHRatio; sGetRegC divides by both. Example: with ratio 1 a width of 443 is saved
    ''' as 6645 and read back as 443.
    ''' </summary>
    Private Sub sSaveRegC()
        SaveSetting("belneDexT", "CSIZE", "MeW", CStr(15 * (Me.Width * Define.GSngSysFntHRatio)))
        SaveSetting("belneDexT", "CSIZE", "MeH", CStr(15 * (Me.Height * Define.GSngSysFntHRatio)))
        SaveSetting("belneDexT", "CSIZE", "COLW00", CStr((15 * grdJyu.Columns(0).Width) * Define.GSngSysFntHRatio))
        SaveSetting("belneDexT", "CSIZE", "COLW01", CStr((15 * grdJyu.Columns(1).Width) * Define.GSngSysFntHRatio))
        SaveSetting("belneDexT", "CSIZE", "COLW02", CStr((15 * grdJyu.Columns(2).Width) * Define.GSngSysFntHRatio))
        SaveSetting("belneDexT", "CSIZE", "COLW03", CStr((15 * grdJyu.Columns(3).Width) * Define.GSngSysFntHRatio))
        SaveSetting("belneDexT", "CSIZE", "COLW04", CStr((15 * grdJyu.Columns(4).Width) * Define.GSngSysFntHRatio))
        SaveSetting("belneDexT", "CSIZE", "COLW05", CStr((15 * grdJyu.Columns(5).Width) * Define.GSngSysFntHRatio))
    End Sub

    ''' <summary>
    ''' Restores what sSaveRegC stored. A missing width defaults to 5860 and a missing height to the
    ''' current height; a width or height whose 15-fold value falls below 5860 or 4000 divided by
    ''' the ratio falls back to 443 by 352. Column widths default to 900, which is 60 pixels at
    ''' ratio 1, the same as Command12_Click.
    ''' </summary>
    Private Sub sGetRegC()
        Me.Width = CSng(GetSetting("belneDexT", "CSIZE", "MeW", "5860")) / 15 / Define.GSngSysFntHRatio
        If 15 * Me.Width < 5860 / Define.GSngSysFntHRatio Then Me.Width = 443 / Define.GSngSysFntHRatio
        Me.Height = CSng(GetSetting("belneDexT", "CSIZE", "MeH", CStr(15 * Me.Height))) / 15 / Define.GSngSysFntHRatio
        If 15 * Me.Height < 4000 / Define.GSngSysFntHRatio Then Me.Height = 352 / Define.GSngSysFntHRatio
        grdJyu.Columns(0).Width = CDbl(GetSetting("belneDexT", "CSIZE", "COLW00", "900")) / 15 / Define.GSngSysFntHRatio
        grdJyu.Columns(1).Width = CDbl(GetSetting("belneDexT", "CSIZE", "COLW01", "900")) / 15 / Define.GSngSysFntHRatio
        grdJyu.Columns(2).Width = CDbl(GetSetting("belneDexT", "CSIZE", "COLW02", "900")) / 15 / Define.GSngSysFntHRatio
        grdJyu.Columns(3).Width = CDbl(GetSetting("belneDexT", "CSIZE", "COLW03", "900")) / 15 / Define.GSngSysFntHRatio
        grdJyu.Columns(4).Width = CDbl(GetSetting("belneDexT", "CSIZE", "COLW04", "900")) / 15 / Define.GSngSysFntHRatio
        grdJyu.Columns(5).Width = CDbl(GetSetting("belneDexT", "CSIZE", "COLW05", "900")) / 15 / Define.GSngSysFntHRatio
    End Sub

    ''' <summary>
    ''' Wheel input over the form moves the focus to the grid.
    ''' </summary>
    Private Sub frmClassJS_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        grdJyu.Focus()
    End Sub

    ''' <summary>
    ''' Widths are saved on every change once loading is done; during sGetRegC the first restored
    ''' column would otherwise save the remaining columns before they were read back.
    ''' </summary>
    Private Sub grdJyu_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdJyu.ColumnWidthChanged
        If sFin = False Then Exit Sub
        sSaveRegC()
    End Sub
End Class

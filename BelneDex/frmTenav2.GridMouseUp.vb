' Finishes a drag on the timetable grid and opens detail windows on a double-click. The mouse-up
' handler turns the drop point into a destination cell (TeDDD), reads which lesson occupies it in
' the teacher, class or room view, and compares it with the source pick held in TeDDS. A drop on
' the pick's own row hands the lesson to STeianGONext. A drop on another row can, once the user
' confirms, reassign the lesson's teacher, class or room, splitting its rows first when asked. The
' code that TenaARI holds for the destination cell then decides whether the lesson moves or a
' reason is shown, after which both picks are cleared and the grid is repainted; the double-click
' handler reads TeMigi and shows or reuses the class, room and teacher MDI windows.
Partial Class frmTenav2
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Every left-button path either leaves early with a reason or ends in the TenaARI verdict, and
	''' every exit taken after Pic1 is disabled clears at least one of TeDDS and TeDDD and turns
	''' Pic1 back on. The order of steps matters: the masks are tested before any data changes, the
	''' reassignment of teacher, class or room runs before the time move, and the repaint comes
	''' last.
	''' </summary>
	Private Sub _Pic1_0_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseUp
		' MouseButtons values are bit flags (Left &H100000, Right &H200000, Middle &H400000), so
		' integer division by &H100000 gives the older 1/2/4 button codes; a right click gives
		' 2097152 \ 1048576 = 2.
		Dim Button As Integer = eventArgs.Button \ &H100000
		' Shift is 1 while the Shift key is down and 0 otherwise: the comparison converts to -1
		' for True, and Math.Abs turns that into 1.
		Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		
		Dim intNUM As Integer
		
		intNUM = eventSender.Tag
		
		' The cell column and row under the pointer come from the cell width Xdiff and height
		' Ydiff: X = 130 with Xdiff = 40 gives column 3. Int rounds down, so a point left of or
		' above the grid gives a negative index. They are set before the button test, so they are
		' current on the right-click path too.
		curOptLesx = Int(X / Xdiff)
		curOptLesy = Int(Y / Ydiff)
		
		If Button = 2 Then
			' Right button: only the popup menu is shown at the pointer. No drop is processed and
			' neither pick is touched.
			mdi2020.Instance.popITIRAN.Show(CType(eventSender, System.Windows.Forms.Control), X, Y)
			
		Else
			' While gintDAME is positive, a left-button release is ignored outright. This exit
			' comes before Pic1 is disabled, so there is nothing to restore.
			If gintDAME > 0 Then
				Exit Sub
			End If
			' Pic1 stays disabled while the drop is processed. Every later Exit Sub turns it back
			' on first, and the last line of the handler does the same.
			Pic1.Enabled = False
			
			' The M copies are the clamped indexes that the drop uses; curOptLesx and curOptLesy
			' above keep the raw values.
			curOptLesxM = Int(X / Xdiff)
			' The column and the row are clamped at 0. Under mouse capture, a mouse-up released past
			' the left or top edge reports a negative X or Y.
			If curOptLesxM < 0 Then
				curOptLesxM = 0
			End If
			
			curOptLesyM = Int(Y / Ydiff)
			If curOptLesyM < 0 Then
				curOptLesyM = 0
			End If

			Dim sDD As Integer
			Dim sHH As Integer
			Dim TiX As Integer
			Dim intC As Integer
            Dim intD, ii As Integer
            Dim intY3 As Integer
			Dim intDJ As Integer
			Dim intSSS As Integer
			Dim ik As Integer
			Dim KOKOMADE As Integer
			' gintKAKUmae holds the caller's gintSIKO while STeianGONext runs with gintSIKO forced
			' to 1, and it is copied back straight after each such call.
			Dim gintKAKUmae As Integer
			
			' Column index to schedule position: (1 - column - Xstart) * (column <> 0) relies on
			' True = -1, so a non-zero column gives column + Xstart - 1 and column 0 gives index
			' 0. Column 3 with Xstart 2 gives (1 - 3 - 2) * -1 = 4, so the day and hour come from
			' intNarabiD(4) and intNarabiH(4).
			sDD = AIgogo.intNarabiD(((1 - curOptLesxM - Xstart) * (curOptLesxM <> 0)))
			sHH = AIgogo.intNarabiH(((1 - curOptLesxM - Xstart) * (curOptLesxM <> 0)))
			Dim TiXY As Integer
			' TiXY picks which slot of a cell's intNum, intJnum, intKnum and intHOPT is read. It
			' stays 1 except in the room view, where vRoomNo supplies it.
			TiXY = 1
			TeDDD.sDD = sDD
			TeDDD.sHH = sHH
			
			' A pick with no day or hour is normalised to 0/0. Later, 0/0 marks a lesson not yet
			' placed and sends it to STeianGONext instead of ending after the reassignment.
			If TeDDS.sDD <= 0 Or TeDDS.sHH <= 0 Then
				TeDDS.sDD = 0
				TeDDS.sHH = 0
			End If
			
			' Cell mask: gintMASK.iNM(0, 0) acts as the on switch, and the destination's own entry
			' must be positive for the drop to be refused. On refusal only the source pick is
			' cleared.
			If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(sDD, sHH) > 0 Then
				MsgBox("提案マスクされています", MsgBoxStyle.OKOnly, "理由表示")
				
				TeDDD.sTT = 0
				sTeTCRTClear(TeDDS)
				
				Pic1.Enabled = True
				Exit Sub
			End If
			
            Dim intMOTO, intSAKI As Integer
            Dim intMOTOJ, intSAKIJ As Integer
            intMOTO = 0
            intMOTOJ = 0
            intSAKI = 0
            intSAKIJ = 0
            ' The drop only goes ahead while the current cursor is something other than the
            ' default arrow. With the arrow showing, the source pick is dropped and nothing
            ' changes.
            If System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default Then
                TeDDD.sTT = 0
                sTeTCRTClear(TeDDS)
                Pic1.Enabled = True
                Exit Sub
            End If
            ' The cursor is set back to the arrow before any later exit, so a further mouse-up
            ' stops at the check above unless the cursor has been changed again.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' The option buttons choose one of three views: _Option1_0 has one row per teacher,
            ' _Option1_2 one row per room entry, and any other choice one row per class. In each
            ' view the row gives the destination's teacher, room or class, and the lesson found in
            ' the cell fills the other fields.
            If _Option1_0.Checked = True Then
                '先生
                TeDDD.sTC = TeDDS.sTC
                ' The mapping is the same as for columns: row 0 gives 0, and row 5 with Ystart 1
                ' gives (1 - 5 - 1) * -1 = 5. Row 0 and rows past gintTeach fail the range test
                ' below.
                TeDDD.sTT = (1 - curOptLesyM - Ystart) * (curOptLesyM <> 0)
                If TeDDD.sTT < 1 Or TeDDD.sTT > gintTeach Then
                    TeDDD.sTT = 0
                    sTeTCRTClear(TeDDS)
                    Pic1.Enabled = True
                    Exit Sub
                End If
                ' A non-zero intNum(0) marks an occupied cell. An intHOPT(1) below 29 sends the
                ' lesson to the JUGYO table (sSJ = 1), and 29 or above sends it to Sentaku (sSJ =
                ' 2), where one lesson can have several CRLT rows. The later JUGYO tests for 11 to
                ' 13 and Sentaku tests for 31 to 33 fall on the two sides of this split.
                If InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> 0 Then
                    If InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) < 29 Then
                        ' The destination entry is read from slot 1 of the teacher's cell: sJJ is
                        ' the lesson, sjNUM its block and sKnum the entry within it.
                        TeDDD.sJJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                        TeDDD.sjNUM = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                        TeDDD.sKnum = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                        ' A JUGYO lesson keeps its class, room and lesson fields in CRLT(0).
                        TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                        TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                        TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                        TeDDD.sSJ = 1
                    Else
                        TeDDD.sJJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                        TeDDD.sjNUM = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                        TeDDD.sKnum = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                        ' This looks for the Sentaku row with this teacher whose jFlg has ○ at the
                        ' destination cell's sKnum position. jFlg holds one mark per slot and is read
                        ' 1-based with Mid.
                        For TiX = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                            If TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(TiX).intT And Mid(New String(Sentaku(TeDDD.sJJ).CRLT(TiX).jFlg), TeDDD.sKnum, 1) = "○" Then
                                Exit For
                            End If
                        Next
                        ' When no row matches, the loop leaves TiX at intCRLTMAX + 1 and row 1 is
                        ' used. With intCRLTMAX = 0 the loop does not run, TiX is 1, which is
                        ' greater than 0, so row 1 is taken as well.
                        If TiX > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                            TiX = 1
                        End If
                        ' Class, room and lesson come from the matched row, so a Sentaku lesson
                        ' spread over several rows reports the row that holds this teacher at this
                        ' entry.
                        TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(TiX).intC
                        TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(TiX).intR
                        TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(TiX).intL
                        TeDDD.sSJ = 2
                    End If
                    
                Else
                    ' Empty destination: there is no lesson (sJJ 0, sSJ 0), and the class and room
                    ' are taken from the source pick.
                    TeDDD.sJJ = 0
                    TeDDD.sCC = TeDDS.sCC
                    TeDDD.sRR = TeDDS.sRR
                    TeDDD.sLL = 0
                    TeDDD.sSJ = 0
                End If
                ' MOTO is the source lesson and SAKI the destination lesson, each paired with the
                ' intHOPT code of its cell; these four values feed the mask checks below. For an
                ' unplaced source (day and hour 0), the source code is read from the cell at index
                ' 0.
                intMOTO = TeDDS.sJJ
                intMOTOJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                intSAKI = TeDDD.sJJ
                intSAKIJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1)
            ElseIf _Option1_2.Checked = True Then
                '教室
                TeDDD.sTC = TeDDS.sTC
                ' intY3 is a row position, not a room number: vRoomNo(1, row) gives the room and
                ' vRoomNo(2, row) the slot read in that room's cells. Only the upper bound is
                ' tested here; the room number itself is range-checked after the lookup.
                intY3 = (1 - curOptLesyM - Ystart) * (curOptLesyM <> 0)

                If intY3 > gintRoom Then
                    sTeTCRTClear(TeDDD)
                    Pic1.Enabled = True

                    Exit Sub
                End If
                TeDDD.sRR = vRoomNo(1, intY3)
                TiXY = vRoomNo(2, intY3)
                If TeDDD.sRR < 1 Or TeDDD.sRR > gintRoom Then
                    sTeTCRTClear(TeDDD)
                    Pic1.Enabled = True
                    Exit Sub
                End If
                ' The occupancy test uses slot 0, as in the other views, but the lesson is read
                ' from the row's slot TiXY.
                If InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> 0 Then

                    If InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(TiXY) < 29 Then

                        TeDDD.sJJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(TiXY)
                        TeDDD.sjNUM = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(TiXY)
                        TeDDD.sKnum = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(TiXY)
                        TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                        TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                        ' In the room view the teacher comes from the lesson, not from the row.
                        TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                        TeDDD.sSJ = 1
                    Else
                        TeDDD.sJJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(TiXY)
                        TeDDD.sjNUM = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(TiXY)
                        TeDDD.sKnum = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(TiXY)
                        For TiX = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                            ' The jFlg position is the cell's intKnum(TiXY), the same value just
                            ' stored in sKnum.
                            If TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(TiX).intR And Mid(New String(Sentaku(TeDDD.sJJ).CRLT(TiX).jFlg), InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(TiXY), 1) = "○" Then
                                Exit For
                            End If
                        Next
                        If TiX > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                            TiX = 1
                        End If
                        TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(TiX).intC
                        TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(TiX).intL
                        TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(TiX).intT
                        TeDDD.sSJ = 2
                    End If
                Else
                    TeDDD.sJJ = 0
                    TeDDD.sCC = TeDDS.sCC
                    TeDDD.sLL = 0
                    ' For an empty cell, the class and teacher are taken from the source; the room
                    ' is the row's.
                    TeDDD.sTT = TeDDS.sTT
                    TeDDD.sSJ = 0
                End If
                intMOTO = TeDDS.sJJ
                ' Both the source and the destination codes are read through the row's slot TiXY.
                intMOTOJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TiXY)
                intSAKI = TeDDD.sJJ
                intSAKIJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(TiXY)

            Else
                'クラス
                TeDDD.sTC = TeDDS.sTC
                ' The row maps straight to a class number through the same formula; row 0 and rows
                ' past gintClass are refused.
                TeDDD.sCC = (1 - curOptLesyM - Ystart) * (curOptLesyM <> 0)
                '2004/02/09 クラスの配置先で教科がクラス未登録のとき、配置できない
                If TeDDD.sCC < 1 Or TeDDD.sCC > gintClass Then
                    sTeTCRTClear(TeDDD)
                    Pic1.Enabled = True
                    Exit Sub
                End If
                ' In the class view, the room and teacher come from the lesson found in the cell
                ' (CRLT(0) for JUGYO, the matching row for Sentaku).
                If InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> 0 Then

                    If InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) < 29 Then

                        TeDDD.sJJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                        TeDDD.sjNUM = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                        TeDDD.sKnum = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                        TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                        TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                        TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                        TeDDD.sSJ = 1
                    Else
                        TeDDD.sJJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                        TeDDD.sjNUM = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                        TeDDD.sKnum = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                        For TiX = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                            If TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(TiX).intC And Mid(New String(Sentaku(TeDDD.sJJ).CRLT(TiX).jFlg), InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1), 1) = "○" Then

                                Exit For
                            End If
                        Next TiX
                        If TiX > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                            TiX = 1
                        End If
                        TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(TiX).intR
                        TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(TiX).intL
                        TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(TiX).intT
                        TeDDD.sSJ = 2
                    End If
                Else
                    TeDDD.sJJ = 0
                    TeDDD.sRR = TeDDS.sRR
                    TeDDD.sLL = 0
                    TeDDD.sTT = TeDDS.sTT
                    TeDDD.sSJ = 0
                End If
                intMOTO = TeDDS.sJJ
                intMOTOJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                intSAKI = TeDDD.sJJ
                intSAKIJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1)
            End If
            ' Each of the three masks is tested only when its global switch is 1. Each refuses the
            ' drop if the source lesson or the destination lesson is masked, or if the
            ' destination's Teach, Class_Renamed or Lesson record has optMASK = 1. No data has
            ' changed yet, so leaving here only needs the pick cleared.
            If gintTeachMASK = 1 Then
                If fTeachMASKCheck(intMOTO, intMOTOJ, TeDDS.sKnum) > 0 Or fTeachMASKCheck(intSAKI, intSAKIJ, TeDDD.sKnum) > 0 Or Teach(TeDDD.sTT).optMASK = 1 Then
                    MsgBox("先生マスクされています", MsgBoxStyle.OKOnly, "理由表示")
                    TeDDD.sTT = 0
                    sTeTCRTClear(TeDDS)
                    Pic1.Enabled = True

                    Exit Sub
                End If
            End If
            If gintClassMASK = 1 Then
                If fClassMASKCheck(intMOTO, intMOTOJ, TeDDS.sKnum) > 0 Or fClassMASKCheck(intSAKI, intSAKIJ, TeDDD.sKnum) > 0 Or Class_Renamed(TeDDD.sCC).optMASK = 1 Then
                    MsgBox("クラスマスクされています", MsgBoxStyle.OKOnly, "理由表示")
                    TeDDD.sCC = 0
                    sTeTCRTClear(TeDDS)
                    Pic1.Enabled = True

                    Exit Sub
                End If
            End If
            If gintLessonMASK = 1 Then
                ' Lesson(TeDDD.sLL) is the destination's lesson record; for an empty cell, every
                ' view has set sLL to 0.
                If fLessonMASKCheck(intMOTO, intMOTOJ, TeDDS.sKnum) > 0 Or fLessonMASKCheck(intSAKI, intSAKIJ, TeDDD.sKnum) > 0 Or Lesson(TeDDD.sLL).optMASK = 1 Then
                    MsgBox("科目マスクされています", MsgBoxStyle.OKOnly, "理由表示")
                    TeDDD.sCC = 0
                    sTeTCRTClear(TeDDS)
                    Pic1.Enabled = True

                    Exit Sub
                End If
            End If
			' sLEN counts the entries of the destination lesson that share its sjNUM, which is the
			' length of the block it belongs to. With intJnum 1, 1, 2, 3, 3, 3 and sjNUM 3 it
			' becomes 3; an empty cell keeps 0.
			TeDDD.sLEN = 0
            If TeDDD.sJJ <> 0 Then
                If TeDDD.sSJ = 1 Then
                    For ii = 1 To JUGYO(TeDDD.sJJ).numMAX
                        If TeDDD.sjNUM = JUGYO(TeDDD.sJJ).intJnum(ii) Then
                            TeDDD.sLEN = TeDDD.sLEN + 1
                        End If
                    Next
                Else
                    For ii = 1 To Sentaku(TeDDD.sJJ).numMAX
                        If TeDDD.sjNUM = Sentaku(TeDDD.sJJ).intJnum(ii) Then
                            TeDDD.sLEN = TeDDD.sLEN + 1
                        End If
                    Next
                End If
            End If

			' A lesson dropped back on its own cell (same day, hour, lesson, block and entry)
			' changes nothing: the source pick is cleared and the grid repainted.
			If TeDDS.sDD = TeDDD.sDD And TeDDS.sHH = TeDDD.sHH And TeDDS.sJJ = TeDDD.sJJ And TeDDS.sjNUM = TeDDD.sjNUM And TeDDS.sKnum = TeDDD.sKnum Then
				sTeTCRTClear(TeDDS)
				sfrmPaintALL()
				Pic1.Enabled = True

				Exit Sub
			End If

			'2005/04/11　先生行（授業単位）の手直し（口径中）が有効
			If _Option1_0.Checked = True And TeDDS.sTC = TeDDD.sTC And TeDDS.sTT = TeDDD.sTT Then
				' Same row (same sTC and same teacher): TEACHTeNA is filled from the source pick
				' with no target (intDDD and intDHH 0) and handed to STeianGONext. The target day
				' and hour are set later, in the verdict, when TenaARI allows the move.
				TeachTeNaMode = 2
				' TEACHTeNA carries the source entry: the table kind, lesson number, block, entry,
				' block length and source day and hour.
				TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
				TEACHTeNA.intNum = TeDDS.sJJ
				TEACHTeNA.intJnum = TeDDS.sjNUM
				TEACHTeNA.intKnum = TeDDS.sKnum
				TEACHTeNA.intLEN = CShort(TeDDS.sLEN)
				TEACHTeNA.intSDD = CShort(TeDDS.sDD)
				TEACHTeNA.intSHH = CShort(TeDDS.sHH)
				TEACHTeNA.intDDD = 0
				TEACHTeNA.intDHH = 0
				gintKAKUmae = gintSIKO
				gintSIKO = 1
				' After the call, control goes on to the verdict at the end, which reads TenaARI
				' at the destination cell.
				STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
				gintSIKO = gintKAKUmae

			ElseIf _Option1_1.Checked = True And TeDDS.sTC = TeDDD.sTC And TeDDS.sCC = TeDDD.sCC Then
				' This branch covers the same class in the class view. _Option1_1 is tested by
				' name here, while the lookup above reached the class view as the default branch.
				TeachTeNaMode = 2
				TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
				TEACHTeNA.intNum = TeDDS.sJJ
				TEACHTeNA.intJnum = TeDDS.sjNUM
				TEACHTeNA.intKnum = TeDDS.sKnum
				TEACHTeNA.intLEN = CShort(TeDDS.sLEN)
				TEACHTeNA.intSDD = CShort(TeDDS.sDD)
				TEACHTeNA.intSHH = CShort(TeDDS.sHH)
				TEACHTeNA.intDDD = 0
				TEACHTeNA.intDHH = 0
				gintKAKUmae = gintSIKO
				gintSIKO = 1
				STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
				gintSIKO = gintKAKUmae

			ElseIf _Option1_2.Checked = True And TeDDS.sTC = TeDDD.sTC And TeDDS.sRR = TeDDD.sRR Then

				' This branch covers the same room in the room view. sRR is the room number from
				' vRoomNo, so two rows that map to the same room count as the same row.
				TeachTeNaMode = 2
				TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
				TEACHTeNA.intNum = TeDDS.sJJ
				TEACHTeNA.intJnum = TeDDS.sjNUM
				TEACHTeNA.intKnum = TeDDS.sKnum
				TEACHTeNA.intLEN = CShort(TeDDS.sLEN)
				TEACHTeNA.intSDD = CShort(TeDDS.sDD)
				TEACHTeNA.intSHH = CShort(TeDDS.sHH)
				TEACHTeNA.intDDD = 0
				TEACHTeNA.intDHH = 0
				gintKAKUmae = gintSIKO
				gintSIKO = 1
				STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
				gintSIKO = gintKAKUmae
            Else
                ' A drop on another row asks whether to change the lesson's teacher, class or
                ' room. Answering No clears both picks and repaints through frmTenav2_Paint.
                If MsgBox("授業の受け持ち先生や対象クラスまたは使用教室を変更しますか？", MsgBoxStyle.YesNo, "ＡＩ手直し") = MsgBoxResult.No Then
					sTeTCRTClear(TeDDS)
					sTeTCRTClear(TeDDD)
					Pic1.Enabled = True
					frmTenav2_Paint(Me)
					Exit Sub
				End If

                ' Teacher change. If the view and sTC values match none of the three branches,
                ' nothing is reassigned and control goes straight on to the verdict at the end.
                If _Option1_0.Checked = True And TeDDS.sTC = TeDDD.sTC And TeDDS.sTT <> TeDDD.sTT Then
                    '先生
                    If TeDDS.sSJ = 1 Then
                        ' The move counters go up, and sItteJ is called with the lesson before any
                        ' of its fields change.
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        sItteJ(TeDDS.sJJ)
                        ' An unplaced block (day 0) first gets the destination day, and each entry
                        ' gets an hour offset from the destination by intKnum - intJnum. With
                        ' sjNUM 4, sLEN 2 and destination hour 3, an entry with intKnum 5 and
                        ' intJnum 4 gets hour 4.
                        If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                            For ii = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                JUGYO(TeDDS.sJJ).intDnum(ii) = CShort(TeDDD.sDD)
                                JUGYO(TeDDS.sJJ).intHnum(ii) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(ii) - JUGYO(TeDDS.sJJ).intJnum(ii))
                            Next
                        End If
                        ' intDJ counts what else shares the assignment being changed, and it only
                        ' counts when the source pick matches CRLT(0) exactly. It adds one for
                        ' each entry of another block marked ○ in jFlg, plus one when the picked
                        ' entry's intHOPT is 11, 12 or 13.
                        intDJ = 0
                        If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                            For ii = 1 To JUGYO(TeDDS.sJJ).numMAX
                                If JUGYO(TeDDS.sJJ).intJnum(ii) <> TeDDS.sjNUM Then
                                    If Mid(New String(JUGYO(TeDDS.sJJ).CRLT(0).jFlg), ii, 1) = "○" Then
                                        intDJ = intDJ + 1
                                    End If
                                End If
                            Next
                            If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                intDJ = intDJ + 1
                            End If
                        End If
                        ' No split is made when gSPFlgS is 0, when there is no Shift pick, when
                        ' the teacher is the same, or when nothing else shares the assignment. In
                        ' those cases sJchange changes the whole lesson, with kind 4 for teacher
                        ' (the class branch passes 1 and the room branch 2). Otherwise the picked
                        ' part is split off first, by block through fJSplit when Shift = 1 or by
                        ' entry through fJSplit2, and then sJchange runs.
                        If gSPFlgS = 0 Or TeDDS.Shift = 0 Or TeDDS.sTT = TeDDD.sTT Or intDJ = 0 Then
                            sJchange(CShort(TeDDS.sJJ), 4, CShort(TeDDS.sTT), CShort(TeDDD.sTT))
                        Else
                            If TeDDS.Shift = 1 Then
                                fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                            Else
                                fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                            End If
                            sJchange(CShort(TeDDS.sJJ), 4, CShort(TeDDS.sTT), CShort(TeDDD.sTT))
                        End If
                    Else
                        ' For a Sentaku lesson, intSSS is the CRLT row the source was picked on
                        ' (TeDDS.JNO), and the sharing count is taken on that row's jFlg.
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        sItteS(TeDDS.sJJ)
                        If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                            For ii = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                Sentaku(TeDDS.sJJ).intDnum(ii) = CShort(TeDDD.sDD)
                                Sentaku(TeDDS.sJJ).intHnum(ii) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(ii) - Sentaku(TeDDS.sJJ).intJnum(ii))
                            Next
                        End If
                        intDJ = 0
                        intSSS = TeDDS.JNO
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(intSSS).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(intSSS).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(intSSS).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(intSSS).intT Then
                            For ii = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If Sentaku(TeDDS.sJJ).intJnum(ii) <> TeDDS.sjNUM Then
                                    If Mid(New String(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg), ii, 1) = "○" Then
                                        intDJ = intDJ + 1
                                    End If
                                End If
                            Next
                            ' For intHOPT 31 to 33, one more is added only when the row has more
                            ' than one ○ anywhere. A jFlg of ○, blank, ○ gives intC = 2 and adds
                            ' 1; a single ○ adds nothing.
                            If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                intC = 0
                                For ik = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Mid(New String(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg), ik, 1) = "○" Then
                                        intC = intC + 1
                                    End If
                                Next
                                If intC > 1 Then
                                    intDJ = intDJ + 1
                                End If
                            End If
                        End If
                        If gSPFlgS = 0 Or TeDDS.Shift = 0 Or TeDDS.sTT = TeDDD.sTT Or intDJ = 0 Then
                            ' Without a split, when a Shift pick found nothing else on the row,
                            ' only row intSSS is changed, and only if it holds the source teacher.
                            ' In every other case each row that holds the source teacher is passed
                            ' to sSchange.
                            If intDJ = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(intSSS).intT Then
                                    sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, intSSS)
                                End If

                            Else
                                For intSSS = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(intSSS).intT Then
                                        sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, intSSS)
                                    End If
                                Next

                            End If
                        Else
                            ' Split: a new CRLT row is appended as a clone of row intSSS with the
                            ' same JName, and the picked part moves to it. If row intSSS does not
                            ' hold the source teacher, nothing changes. A lesson has at most 50
                            ' rows: at 50 the user is told, intCRLTMAX is held at 50, and the
                            ' handler ends without a change.
                            If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(intSSS).intT Then
                                If Sentaku(TeDDS.sJJ).intCRLTMAX >= 50 Then
                                    MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                                    Sentaku(TeDDS.sJJ).intCRLTMAX = 50

                                    sTeTCRTClear(TeDDS)
                                    sTeTCRTClear(TeDDD)
                                    sJSSETALL(False)
                                    sfrmPaintALL()
                                    Pic1.Enabled = True

                                    Exit Sub
                                End If

                                ' The count is raised first, and intCRLTMAX is then used as the
                                ' index, so the new row is always the last one.
                                Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(intSSS).Clones
                                Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(intSSS)

                                ' Marks move position by position. Shift = 1 moves every entry of
                                ' the picked block; Shift > 1 moves only entries with the picked
                                ' intKnum. A moved position becomes a full-width space on the old
                                ' row and ○ on the new one, and all other positions of the new row
                                ' are blanked. With intJnum 1, 2, 2, sjNUM 2 and old row ○○○, the
                                ' old row keeps only its first ○ and the new row has ○ at
                                ' positions 2 and 3.
                                For ii = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If TeDDS.Shift = 1 Then
                                        If Sentaku(TeDDS.sJJ).intJnum(ii) = TeDDS.sjNUM Then
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg, ii, 1) = "　"
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "○"

                                        Else
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "　"
                                        End If
                                    ElseIf TeDDS.Shift > 1 Then
                                        If Sentaku(TeDDS.sJJ).intKnum(ii) = TeDDS.sKnum Then
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg, ii, 1) = "　"
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "○"

                                        Else
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "　"
                                        End If
                                    End If
                                Next ii
                                ' Only the new row gets the new teacher; the old row keeps the
                                ' entries that were not picked.
                                sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, Sentaku(TeDDS.sJJ).intCRLTMAX)

                            End If

                        End If
                    End If
                    ' A lesson that had no placement (0/0) goes to STeianGONext like a plain move and
                    ' then on to the verdict below. A placed lesson keeps its day and hour: the
                    ' destination cell is marked 99 and the handler ends here.
                    If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                        TeachTeNaMode = 2
                        TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
                        TEACHTeNA.intNum = TeDDS.sJJ
                        TEACHTeNA.intJnum = TeDDS.sjNUM
                        TEACHTeNA.intKnum = TeDDS.sKnum
                        TEACHTeNA.intLEN = CShort(TeDDS.sLEN)
                        TEACHTeNA.intSDD = CShort(TeDDS.sDD)
                        TEACHTeNA.intSHH = CShort(TeDDS.sHH)
                        TEACHTeNA.intDDD = 0
                        TEACHTeNA.intDHH = 0
                        gintKAKUmae = gintSIKO
                        gintSIKO = 1
                        STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                        gintSIKO = gintKAKUmae
                    Else
                        TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99

                        sTeTCRTClear(TeDDS)
                        sTeTCRTClear(TeDDD)
                        sJSSETALL(False)
                        sfrmPaintALL()
                        Pic1.Enabled = True

                        Exit Sub
                    End If
                ElseIf _Option1_1.Checked = True And TeDDS.sTC = TeDDD.sTC And TeDDS.sCC <> TeDDD.sCC Then
                    'クラス
                    If TeDDS.sSJ = 1 Then
                        ' Class change: the same steps as the teacher change, but comparing class
                        ' numbers and passing kind 1 to sJchange and sSchange.
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        sItteJ(TeDDS.sJJ)
                        If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                            For ii = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                JUGYO(TeDDS.sJJ).intDnum(ii) = CShort(TeDDD.sDD)
                                JUGYO(TeDDS.sJJ).intHnum(ii) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(ii) - JUGYO(TeDDS.sJJ).intJnum(ii))
                            Next
                        End If
                        intDJ = 0
                        If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                            For ii = 1 To JUGYO(TeDDS.sJJ).numMAX
                                If JUGYO(TeDDS.sJJ).intJnum(ii) <> TeDDS.sjNUM Then
                                    If Mid(New String(JUGYO(TeDDS.sJJ).CRLT(0).jFlg), ii, 1) = "○" Then
                                        intDJ = intDJ + 1
                                    End If
                                End If
                            Next
                            If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                intDJ = intDJ + 1
                            End If
                        End If
                        If gSPFlgS = 0 Or TeDDS.Shift = 0 Or TeDDS.sCC = TeDDD.sCC Or intDJ = 0 Then
                            sJchange(CShort(TeDDS.sJJ), 1, CShort(TeDDS.sCC), CShort(TeDDD.sCC))
                        Else
                            If TeDDS.Shift = 1 Then
                                fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                            Else
                                fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                            End If
                            sJchange(CShort(TeDDS.sJJ), 1, CShort(TeDDS.sCC), CShort(TeDDD.sCC))
                        End If
                    Else
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        sItteS(TeDDS.sJJ)
                        If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                            For ii = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                Sentaku(TeDDS.sJJ).intDnum(ii) = CShort(TeDDD.sDD)
                                Sentaku(TeDDS.sJJ).intHnum(ii) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(ii) - Sentaku(TeDDS.sJJ).intJnum(ii))
                            Next
                        End If
                        intDJ = 0
                        ' intSSS is set again from TeDDS.JNO for this branch.
                        intSSS = TeDDS.JNO
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(intSSS).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(intSSS).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(intSSS).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(intSSS).intT Then
                            For ii = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If Sentaku(TeDDS.sJJ).intJnum(ii) <> TeDDS.sjNUM Then
                                    If Mid(New String(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg), ii, 1) = "○" Then
                                        intDJ = intDJ + 1
                                    End If
                                End If
                            Next
                            If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                intC = 0
                                For ik = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Mid(New String(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg), ik, 1) = "○" Then
                                        intC = intC + 1
                                    End If
                                Next
                                If intC > 1 Then
                                    intDJ = intDJ + 1
                                End If
                            End If
                        End If
                        If gSPFlgS = 0 Or TeDDS.Shift = 0 Or TeDDS.sCC = TeDDD.sCC Or intDJ = 0 Then
                            If intDJ = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(intSSS).intC Then
                                    sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, intSSS)

                                End If

                            Else
                                For intSSS = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(intSSS).intC Then
                                        sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, intSSS)

                                    End If
                                Next

                            End If
                        Else
                            ' The class split follows the same rule, 50-row limit and mark moving
                            ' as the teacher split.
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(intSSS).intC Then
                                If Sentaku(TeDDS.sJJ).intCRLTMAX >= 50 Then
                                    MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                                    Sentaku(TeDDS.sJJ).intCRLTMAX = 50

                                    sTeTCRTClear(TeDDS)
                                    sTeTCRTClear(TeDDD)
                                    sJSSETALL(False)
                                    sfrmPaintALL()
                                    Pic1.Enabled = True

                                    Exit Sub
                                End If

                                Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(intSSS).Clones
                                Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(intSSS)

                                For ii = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If TeDDS.Shift = 1 Then
                                        If Sentaku(TeDDS.sJJ).intJnum(ii) = TeDDS.sjNUM Then
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg, ii, 1) = "　"
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "○"

                                        Else
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "　"
                                        End If
                                    ElseIf TeDDS.Shift > 1 Then
                                        If Sentaku(TeDDS.sJJ).intKnum(ii) = TeDDS.sKnum Then
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg, ii, 1) = "　"
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "○"

                                        Else
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "　"
                                        End If
                                    End If
                                Next ii
                                sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, Sentaku(TeDDS.sJJ).intCRLTMAX)

                            End If

                        End If
                    End If
                    If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                        TeachTeNaMode = 2
                        TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
                        TEACHTeNA.intNum = TeDDS.sJJ
                        TEACHTeNA.intJnum = TeDDS.sjNUM
                        TEACHTeNA.intKnum = TeDDS.sKnum
                        TEACHTeNA.intLEN = CShort(TeDDS.sLEN)
                        TEACHTeNA.intSDD = CShort(TeDDS.sDD)
                        TEACHTeNA.intSHH = CShort(TeDDS.sHH)
                        TEACHTeNA.intDDD = 0
                        TEACHTeNA.intDHH = 0
                        gintKAKUmae = gintSIKO
                        gintSIKO = 1
                        STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                        gintSIKO = gintKAKUmae
                    Else
                        TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                        sTeTCRTClear(TeDDS)
                        sTeTCRTClear(TeDDD)
                        sJSSETALL(False)
                        sfrmPaintALL()
                        Pic1.Enabled = True
                        Exit Sub
                    End If
                ElseIf _Option1_2.Checked = True And TeDDS.sTC = TeDDD.sTC And TeDDS.sRR <> TeDDD.sRR Then
                    '教室
                    If TeDDS.sSJ = 1 Then
                        ' Room change: the same steps again, matching rows on room number and
                        ' passing kind 2.
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        sItteJ(TeDDS.sJJ)
                        If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                            For ii = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                JUGYO(TeDDS.sJJ).intDnum(ii) = CShort(TeDDD.sDD)
                                JUGYO(TeDDS.sJJ).intHnum(ii) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(ii) - JUGYO(TeDDS.sJJ).intJnum(ii))
                            Next
                        End If
                        intDJ = 0
                        If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                            For ii = 1 To JUGYO(TeDDS.sJJ).numMAX
                                If JUGYO(TeDDS.sJJ).intJnum(ii) <> TeDDS.sjNUM Then
                                    If Mid(New String(JUGYO(TeDDS.sJJ).CRLT(0).jFlg), ii, 1) = "○" Then
                                        intDJ = intDJ + 1
                                    End If
                                End If
                            Next
                            If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                intDJ = intDJ + 1
                            End If
                        End If
                        If gSPFlgS = 0 Or TeDDS.Shift = 0 Or TeDDS.sRR = TeDDD.sRR Or intDJ = 0 Then
                            sJchange(CShort(TeDDS.sJJ), 2, CShort(TeDDS.sRR), CShort(TeDDD.sRR))
                        Else
                            If TeDDS.Shift = 1 Then
                                fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                            Else
                                fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                            End If
                            sJchange(CShort(TeDDS.sJJ), 2, CShort(TeDDS.sRR), CShort(TeDDD.sRR))
                        End If
                    Else
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        sItteS(TeDDS.sJJ)
                        If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                            For ii = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                Sentaku(TeDDS.sJJ).intDnum(ii) = CShort(TeDDD.sDD)
                                Sentaku(TeDDS.sJJ).intHnum(ii) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(ii) - Sentaku(TeDDS.sJJ).intJnum(ii))
                            Next
                        End If
                        intDJ = 0
                        ' intSSS is taken from the source pick again before the room rows are
                        ' examined.
                        intSSS = TeDDS.JNO
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(intSSS).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(intSSS).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(intSSS).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(intSSS).intT Then
                            For ii = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If Sentaku(TeDDS.sJJ).intJnum(ii) <> TeDDS.sjNUM Then
                                    If Mid(New String(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg), ii, 1) = "○" Then
                                        intDJ = intDJ + 1
                                    End If
                                End If
                            Next
                            If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                intC = 0
                                For ik = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Mid(New String(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg), ik, 1) = "○" Then
                                        intC = intC + 1
                                    End If
                                Next
                                If intC > 1 Then
                                    intDJ = intDJ + 1
                                End If
                            End If
                        End If
                        If gSPFlgS = 0 Or TeDDS.Shift = 0 Or TeDDS.sRR = TeDDD.sRR Or intDJ = 0 Then

                            If intDJ = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(intSSS).intR Then
                                    sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, intSSS)
                                End If

                            Else
                                For intSSS = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(intSSS).intR Then
                                        sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, intSSS)
                                    End If
                                Next

                            End If
                        Else
                            ' The room split follows the same 50-row limit and mark moving as the
                            ' teacher split.
                            If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(intSSS).intR And TeDDS.JNO = intSSS Then
                                If Sentaku(TeDDS.sJJ).intCRLTMAX >= 50 Then
                                    MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                                    Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                    sTeTCRTClear(TeDDS)
                                    sTeTCRTClear(TeDDD)
                                    sJSSETALL(False)
                                    sfrmPaintALL()
                                    Pic1.Enabled = True
                                    Exit Sub
                                End If
                                Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(intSSS).Clones
                                Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(intSSS)

                                For ii = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If TeDDS.Shift = 1 Then
                                        If Sentaku(TeDDS.sJJ).intJnum(ii) = TeDDS.sjNUM Then
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg, ii, 1) = "　"
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "○"

                                        Else
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "　"
                                        End If
                                    ElseIf TeDDS.Shift > 1 Then
                                        If Sentaku(TeDDS.sJJ).intKnum(ii) = TeDDS.sKnum Then
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(intSSS).jFlg, ii, 1) = "　"
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "○"

                                        Else
                                            Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, ii, 1) = "　"
                                        End If
                                    End If
                                Next ii
                                sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, Sentaku(TeDDS.sJJ).intCRLTMAX)

                            End If

                        End If
                    End If
                    If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                        TeachTeNaMode = 2
                        TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
                        TEACHTeNA.intNum = TeDDS.sJJ
                        TEACHTeNA.intJnum = TeDDS.sjNUM
                        TEACHTeNA.intKnum = TeDDS.sKnum
                        TEACHTeNA.intLEN = CShort(TeDDS.sLEN)
                        TEACHTeNA.intSDD = CShort(TeDDS.sDD)
                        TEACHTeNA.intSHH = CShort(TeDDS.sHH)
                        TEACHTeNA.intDDD = 0
                        TEACHTeNA.intDHH = 0
                        gintKAKUmae = gintSIKO
                        gintSIKO = 1
                        STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                        gintSIKO = gintKAKUmae
                    Else
                        TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99

                        sTeTCRTClear(TeDDS)
                        sTeTCRTClear(TeDDD)
                        sJSSETALL(False)
                        sfrmPaintALL()
                        Pic1.Enabled = True

                        Exit Sub
                    End If

                End If
            End If
            intSAKI = TeDDD.sDD
            intSAKIJ = TeDDD.sHH
            ' TenaARI.iNM holds a code for the destination cell. Codes 0, 20, 22, 24, 62 and 63
            ' carry the move out; 25 asks first and 27 depends on gintOSIDASI; the remaining
            ' listed codes only show a reason. A code not listed does nothing, and the refresh
            ' below runs in every case.
            Select Case TenaARI.iNM(TeDDD.sDD, TeDDD.sHH)
                Case 0, 20, 22, 24, 62, 63

                    ' The target day and hour go into TEACHTeNA only here, once the verdict allows
                    ' the move.
                    TEACHTeNA.intDDD = CShort(TeDDD.sDD)
                    TEACHTeNA.intDHH = CShort(TeDDD.sHH)
                    ' After sOsiMAKE, the TeOSI entries 1 to TeOSIMAX are applied from the last
                    ' entry back to the first. Each entry carries its table kind (intSJ), lesson,
                    ' block, entry, length, source day and hour (intSDD, intSHH) and target
                    ' (intDDD, intDHH).
                    sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                    ' The move counters are raised once for the whole drop, however many TeOSI
                    ' entries follow.
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    For KOKOMADE = TeOSIMAX To 1 Step -1
                        If TeOSI(KOKOMADE).intSDD > 0 And TeOSI(KOKOMADE).intSHH > 0 Then
                            ' Only an entry that is currently placed can be untied from its
                            ' elective group, and only when gintIdoSel is 1 and intRSel is above
                            ' 1.
                            If TeOSI(KOKOMADE).intRSel > 1 And gintIdoSel = 1 Then
                                '選択授業の括りをはずす
                                subRSel(KOKOMADE, TeDDD.sDD, TeDDD.sHH)
                            End If
                        End If
                        If TeOSI(KOKOMADE).intSJ = 1 Then
                            ' sItteJ, or sItteS for Sentaku, is called for each entry before its
                            ' data changes.
                            sItteJ(TeOSI(KOKOMADE).intNum)
                            If TeOSI(KOKOMADE).intSDD > 0 And TeOSI(KOKOMADE).intSHH > 0 Then
                                ' A placed block is taken out at its start hour, intSHH + intJnum
                                ' - intKnum. An entry picked at hour 4 with intJnum 3 and intKnum
                                ' 4 is removed from hour 3.
                                intY3 = TeOSI(KOKOMADE).intSHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                sJOutTujyo(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intSDD, intY3)
                            End If
                            ' Each entry of the block gets the target day and the hour intDHH +
                            ' intD - intKnum. With target hour 5 and intKnum 4, entry 3 lands at 4
                            ' and entry 4 at 5. A target day of 0 leaves the block unplaced,
                            ' because sJSetTujyo is then skipped.
                            For intD = TeOSI(KOKOMADE).intJnum To TeOSI(KOKOMADE).intJnum + TeOSI(KOKOMADE).intLEN - 1
                                JUGYO(TeOSI(KOKOMADE).intNum).intDnum(intD) = TeOSI(KOKOMADE).intDDD
                                JUGYO(TeOSI(KOKOMADE).intNum).intHnum(intD) = CShort(TeOSI(KOKOMADE).intDHH + intD - TeOSI(KOKOMADE).intKnum)
                            Next intD
                            If TeOSI(KOKOMADE).intDDD > 0 And TeOSI(KOKOMADE).intDHH > 0 Then
                                intY3 = TeOSI(KOKOMADE).intDHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                sJSetTujyo(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intDDD, intY3, TeOSI(KOKOMADE).intKnum)
                            End If

                        ElseIf TeOSI(KOKOMADE).intSJ = 2 Then
                            sItteS(TeOSI(KOKOMADE).intNum)

                            If TeOSI(KOKOMADE).intSDD > 0 And TeOSI(KOKOMADE).intSHH > 0 Then
                                intY3 = TeOSI(KOKOMADE).intSHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                ' sJOutTujyo2 and sJSetTujyo2 are passed the picked cell's hour,
                                ' intSHH or intDHH, as it stands.
                                sJOutTujyo2(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intSDD, TeOSI(KOKOMADE).intSHH)
                            End If
                            For intD = TeOSI(KOKOMADE).intJnum To TeOSI(KOKOMADE).intJnum + TeOSI(KOKOMADE).intLEN - 1
                                Sentaku(TeOSI(KOKOMADE).intNum).intDnum(intD) = TeOSI(KOKOMADE).intDDD
                                Sentaku(TeOSI(KOKOMADE).intNum).intHnum(intD) = CShort(TeOSI(KOKOMADE).intDHH + intD - TeOSI(KOKOMADE).intKnum)
                            Next intD
                            If TeOSI(KOKOMADE).intDDD > 0 And TeOSI(KOKOMADE).intDHH > 0 Then

                                intY3 = TeOSI(KOKOMADE).intDHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                sJSetTujyo2(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intDDD, TeOSI(KOKOMADE).intDHH)
                            End If

                        End If
                    Next

                ' These codes only explain a refusal, such as forbidden times, no free room or
                ' per-day limits; no data changes.
                Case 10
                    MsgBox("先生の禁制時間です", MsgBoxStyle.OKOnly, "理由表示")
                Case 11
                    MsgBox("科目の禁制時間です", MsgBoxStyle.OKOnly, "理由表示")
                Case 21
                    MsgBox("使用する教室に空きがありません", MsgBoxStyle.OKOnly, "理由表示")
                Case 25
                    ' Code 25 lets the user place the lesson on top of a confirmed lesson. Unlike
                    ' code 0, nothing is taken out of its old cell and intDnum and intHnum are not
                    ' rewritten here. Each entry that has a target is set through sSetKakutei or
                    ' sSetKakutei2 with a first argument of 2.
                    If MsgBox("確定授業があります。ここに確定授業として重複配置しますか？　確定授業として重複配置すると同時展開と同様に扱われます。", MsgBoxStyle.YesNo, "理由表示") = MsgBoxResult.Yes Then

                        TEACHTeNA.intDDD = CShort(TeDDD.sDD)
                        TEACHTeNA.intDHH = CShort(TeDDD.sHH)
                        sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        For KOKOMADE = TeOSIMAX To 1 Step -1
                            If TeOSI(KOKOMADE).intSJ = 1 Then
                                sItteJ(TeOSI(KOKOMADE).intNum)
                                ' Only entries with a positive target day and hour are set,
                                ' starting at the block's start hour.
                                If TeOSI(KOKOMADE).intDDD > 0 And TeOSI(KOKOMADE).intDHH > 0 Then
                                    intY3 = TeOSI(KOKOMADE).intDHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                    sSetKakutei(2, TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intDDD, intY3)
                                End If
                            ElseIf TeOSI(KOKOMADE).intSJ = 2 Then
                                sItteS(TeOSI(KOKOMADE).intNum)
                                If TeOSI(KOKOMADE).intDDD > 0 And TeOSI(KOKOMADE).intDHH > 0 Then
                                    intY3 = TeOSI(KOKOMADE).intDHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                    sSetKakutei2(2, TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intDDD, TeOSI(KOKOMADE).intDHH)
                                End If
                            End If
                        Next
                    End If

                Case 27
                    ' With gintOSIDASI at 0, this runs the same steps as code 0; otherwise the
                    ' user is only told that an elective lesson is in the way.
                    If gintOSIDASI = 0 Then
                        '同時展開を押し出し
                        TEACHTeNA.intDDD = CShort(TeDDD.sDD)
                        TEACHTeNA.intDHH = CShort(TeDDD.sHH)
                        sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        For KOKOMADE = TeOSIMAX To 1 Step -1
                            If TeOSI(KOKOMADE).intSDD > 0 And TeOSI(KOKOMADE).intSHH > 0 Then
                                If TeOSI(KOKOMADE).intRSel > 1 And gintIdoSel = 1 Then
                                    '選択授業の括りをはずす
                                    subRSel(KOKOMADE, TeDDD.sDD, TeDDD.sHH)
                                End If
                            End If
                            If TeOSI(KOKOMADE).intSJ = 1 Then
                                sItteJ(TeOSI(KOKOMADE).intNum)
                                If TeOSI(KOKOMADE).intSDD > 0 And TeOSI(KOKOMADE).intSHH > 0 Then
                                    intY3 = TeOSI(KOKOMADE).intSHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                    sJOutTujyo(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intSDD, intY3)
                                End If
                                For intD = TeOSI(KOKOMADE).intJnum To TeOSI(KOKOMADE).intJnum + TeOSI(KOKOMADE).intLEN - 1
                                    JUGYO(TeOSI(KOKOMADE).intNum).intDnum(intD) = TeOSI(KOKOMADE).intDDD
                                    JUGYO(TeOSI(KOKOMADE).intNum).intHnum(intD) = CShort(TeOSI(KOKOMADE).intDHH + intD - TeOSI(KOKOMADE).intKnum)
                                Next intD
                                If TeOSI(KOKOMADE).intDDD > 0 And TeOSI(KOKOMADE).intDHH > 0 Then
                                    intY3 = TeOSI(KOKOMADE).intDHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                    sJSetTujyo(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intDDD, intY3, TeOSI(KOKOMADE).intKnum)
                                End If
                            ElseIf TeOSI(KOKOMADE).intSJ = 2 Then
                                sItteS(TeOSI(KOKOMADE).intNum)
                                If TeOSI(KOKOMADE).intSDD > 0 And TeOSI(KOKOMADE).intSHH > 0 Then
                                    intY3 = TeOSI(KOKOMADE).intSHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                    sJOutTujyo2(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intSDD, TeOSI(KOKOMADE).intSHH)
                                End If
                                For intD = TeOSI(KOKOMADE).intJnum To TeOSI(KOKOMADE).intJnum + TeOSI(KOKOMADE).intLEN - 1
                                    Sentaku(TeOSI(KOKOMADE).intNum).intDnum(intD) = TeOSI(KOKOMADE).intDDD
                                    Sentaku(TeOSI(KOKOMADE).intNum).intHnum(intD) = CShort(TeOSI(KOKOMADE).intDHH + intD - TeOSI(KOKOMADE).intKnum)
                                Next intD
                                If TeOSI(KOKOMADE).intDDD > 0 And TeOSI(KOKOMADE).intDHH > 0 Then

                                    intY3 = TeOSI(KOKOMADE).intDHH + TeOSI(KOKOMADE).intJnum - TeOSI(KOKOMADE).intKnum
                                    sJSetTujyo2(TeOSI(KOKOMADE).intNum, TeOSI(KOKOMADE).intJnum, TeOSI(KOKOMADE).intLEN, TeOSI(KOKOMADE).intDDD, TeOSI(KOKOMADE).intDHH)
                                End If
                            End If
                        Next
                    Else
                        MsgBox("選択授業があります", MsgBoxStyle.OKOnly, "理由表示")
                    End If

                Case 30
                    MsgBox("すでに同じ授業がこの日にあります", MsgBoxStyle.OKOnly, "理由表示")
                Case 31
                    MsgBox("同じ日に授業できない科目があるで指定された科目があります", MsgBoxStyle.OKOnly, "理由表示")
                Case 32
                    MsgBox("指定された授業時数の制限を越えます", MsgBoxStyle.OKOnly, "理由表示")
                Case 33
                    MsgBox("指定された連続する授業時数の制限を越えます", MsgBoxStyle.OKOnly, "理由表示")
                Case 34
                    MsgBox("帯(スライド)指定の授業間隔が確保できません", MsgBoxStyle.OKOnly, "理由表示")
                Case 35
                    MsgBox("指定された１日の空き時間が確保できません", MsgBoxStyle.OKOnly, "理由表示")
                Case 38
                    MsgBox("同じクラスの授業が連続します", MsgBoxStyle.OKOnly, "理由表示")
                Case 39
                    MsgBox("同じクラスの授業がこの日にあります", MsgBoxStyle.OKOnly, "理由表示")
                Case 40
                    MsgBox("２単位のうち一つは午前に配置しなければなりません", MsgBoxStyle.OKOnly, "理由表示")
                Case 42
                    MsgBox("同じ教科が連続するのでこの時間には配置できません", MsgBoxStyle.OKOnly, "理由表示")
                Case 43
                    MsgBox("違う学年が連続するのでこの時間には配置できません", MsgBoxStyle.OKOnly, "理由表示")
                Case 52
                    MsgBox("先生マスクされています", MsgBoxStyle.OKOnly, "理由表示")
                Case 99
                    MsgBox("ここには授業が入りません", MsgBoxStyle.OKOnly, "理由表示")
            End Select
            ' After any verdict, subSDisp gets the destination class in the teacher view and the
            ' destination teacher in the other views. Both picks are then cleared,
            ' sJSSETALL(False) runs, and the grid is repainted before Pic1 is turned back on.
            If _Option1_0.Checked = True Then
                subSDisp(CShort(TeDDD.sCC))
            Else
                subSDisp(CShort(TeDDD.sTT))
            End If
            sTeTCRTClear(TeDDS)
            sTeTCRTClear(TeDDD)
            sJSSETALL(False)
            sfrmPaintALL()
            Pic1.Enabled = True
		End If
	End Sub
	
    ''' <summary>
    ''' Opens the detail windows of the lesson in the double-clicked cell, which _Pic1_0_MouseDown
    ''' has just put in TeMigi (sSJ stays 0 for a cell without a lesson). With gintRENDO = 1 the class,
    ''' room and teacher windows all follow; otherwise only the window of the row's own kind does
    ''' (sTC 0 teacher, 1 class, 2 room), as in frmTenav3.Pic1_DoubleClick. The first open window
    ''' of a kind is reused, and later ones that already show the same number are closed.
    ''' </summary>
    Private Sub Pic1_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseDoubleClick
        ' Static, so it keeps its value between calls. While it is True, a further double-click
        ' returns at once.
        Static busy As Boolean
        ' Only a left double-click opens windows.
        If eventArgs.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        If gintDAME > 0 Or TeMigi.sSJ = 0 Or busy Then Exit Sub
        busy = True

        ' The three numbers come from TeMigi. A number left at 0 skips that kind of window, both
        ' in the loop and in the creation steps below.
        Dim CC As Integer = TeMigi.sCC
        Dim RR As Integer = TeMigi.sRR
        Dim TT As Integer = TeMigi.sTT
        If gintRENDO <> 1 Then
            If TeMigi.sTC <> 1 Then CC = 0
            If TeMigi.sTC <> 2 Then RR = 0
            If TeMigi.sTC <> 0 Then TT = 0
        End If

        ' ch is an Object, so form members such as lblClass and frmClassS_Paint are reached by
        ' late binding, and a misspelt member fails only at run time.
        Dim ch As Object
        ' i, j and k start at 0 and turn to 1 once a class, room or teacher window has been
        ' reused.
        Dim i, j, k As Integer
        ' MdiChildren returns an array, so closing a child inside the loop does not disturb the
        ' enumeration.
        For Each ch In mdi2020.Instance.MdiChildren
            If ch.Name = "frmClassS" And CC > 0 Then
                If i = 0 Then
                    Class_Renamed(CC).iLock = 1
                    ch.Show()
                    ' 0 is FormWindowState.Normal, which restores a minimised or maximised window.
                    ch.WindowState = 0
                    ch.BringToFront()
                    ' The label is set to the new number before the window's paint routine is
                    ' called.
                    ch.lblClass.Text = CStr(CC)
                    ch.frmClassS_Paint(ch)
                    i = 1
                ElseIf Val(ch.lblClass.Text) = CC Then
                    ch.Close()
                End If
            ElseIf ch.Name = "frmRoomS" And RR > 0 Then
                If j = 0 Then
                    Room(RR).iLock = 1
                    ch.Show()
                    ch.WindowState = 0
                    ch.BringToFront()
                    ch.lblRoom.Text = CStr(RR)
                    ch.frmRoomS_Paint(ch)
                    j = 1
                ElseIf Val(ch.lblRoom.Text) = RR Then
                    ch.Close()
                End If
            ElseIf ch.Name = "frmTeachS" And TT > 0 Then
                If k = 0 Then
                    Teach(TT).iLock = 1
                    ch.Show()
                    ch.WindowState = 0
                    ch.BringToFront()
                    ch.LblTeach.Text = CStr(TT)
                    ch.frmTeachS_Paint(ch)
                    k = 1
                ElseIf Val(ch.LblTeach.Text) = TT Then
                    ch.Close()
                End If
            End If
        Next ch

        ' A new window reads its number from the global when it loads.
        If i = 0 And CC > 0 Then
            gintCNO = CC
            Class_Renamed(CC).iLock = 1
            ' A new window is made only when no window of its kind was reused in the loop.
            Dim fC As New frmClassS
            fC.Show()
            fC.BringToFront()
        End If
        If j = 0 And RR > 0 Then
            gintRNO = RR
            Room(RR).iLock = 1
            Dim fR As New frmRoomS
            fR.Show()
            fR.BringToFront()
        End If
        If k = 0 And TT > 0 Then
            gintTNO = TT
            Teach(TT).iLock = 1
            Dim fT As New frmTeachS
            fT.Show()
            fT.BringToFront()
        End If
        ' DoEvents then lets the windows just shown handle their queued messages before the
        ' handler returns.
        busy = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class

' Double-click handlers on the picture boxes of frmTenall2 open or refresh the class, room and
' teacher detail windows (frmClassS, frmRoomS, frmTeachS) for a chosen lesson or number, with
' small helpers for the NOKORI and iCTN arrays. Each handler scans the MDI children of
' mdi2020.Instance, reuses the first window of a kind, closes later ones that show the same
' number, and creates a window only when none was found. Before creating one, a handler writes the
' number to gintCNO, gintRNO or gintTNO. The Class_Renamed, Room and Teach iLock flags are set
' too, and busy flags stop re-entry while windows paint.
Option Strict Off
Option Explicit On

Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Pic3_DoubleClick can attach to it through a Handles clause.
    ''' </summary>
    Public WithEvents Pic3 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' True while Pic2_DoubleClick runs; Pic2_DoubleClick resets it in its Finally block.
    ''' </summary>
    Private Pic2DoubleClickBusy As Boolean
    ''' <summary>
    ''' True while Pic3_DoubleClick runs, so a second double-click during painting is ignored.
    ''' </summary>
    Private Pic3DoubleClickBusy As Boolean
    Private PaintBusy As Boolean

    ''' <summary>
    ''' Returns the index in 1..NOKORI(0).intNum of the entry with the largest intTesu, or 0 when
    ''' there are no entries or ItteCount is 0. Because the test is strict, the first of equal
    ''' maxima wins: intTesu values 2, 5, 5 give 2. If no entry is above 0, the result is 0.
    ''' </summary>
    Private Function NokoItte() As Integer
        Dim sy As Integer
        Dim si As Integer


        sy = 0
        If NOKORI(0).intNum = 0 Then

            NokoItte = 0
            Exit Function

        End If

        If ItteCount = 0 Then
            NokoItte = 0
            Exit Function
        End If


        ' Slot 0 serves as the running maximum, so after the loop NOKORI(0).intTesu holds the
        ' largest intTesu found, or 0. The caller's copy of that field is overwritten.
        NOKORI(0).intTesu = 0
        With NOKORI(0)
            For si = 1 To .intNum
                If NOKORI(0).intTesu < NOKORI(si).intTesu Then
                    NOKORI(0).intTesu = NOKORI(si).intTesu : sy = si
                End If
            Next si
        End With
        NokoItte = sy
    End Function
    ''' <summary>
    ''' Rewrites the code in place through ByRef, grouping codes by tens. For example, 10 becomes 2,
    ''' while 11 to 13 all become 58. Values not listed are left unchanged.
    ''' </summary>
    Private Sub GnumSort(ByRef gnum As Integer)
        Select Case gnum
            Case 0, 1, 2, 3
                gnum = 0
            Case 10
                gnum = 2
            Case 11, 12, 13
                gnum = 58
            Case 20
                gnum = 6
            Case 21, 22, 23
                gnum = 62
            Case 30
                gnum = 3
            Case 31, 32, 33
                gnum = 59
            Case 40
                gnum = 4
            Case 41, 42, 43
                gnum = 60
            Case 90, 91
                gnum = 41
            Case 99
                gnum = 49
        End Select
    End Sub

    ''' <summary>
    ''' Sets all seven counters to zero so that the next count starts fresh.
    ''' </summary>
    Public Sub siCRLTJSClear()
        iCC = 0
        iRR_Renamed = 0
        iLL = 0
        iTT = 0
        iJJ = 0
        iSS = 0
        iSJ = 0
    End Sub
    ''' <summary>
    ''' Moves j to the front of the most-recent list iCTN(1..8), using iCTN(0) as scratch space. If
    ''' j is zero, the list is not changed.
    ''' </summary>
    Private Sub subiCTNINC(ByRef j As Integer)
        Dim i, io As Integer

        If j = 0 Then
            Exit Sub
        End If

        iCTN(0) = j

        ' If j is already first, io stays 0 and the shift loop below does nothing. Otherwise io is
        ' j's old slot, searched from 8 downward. If j is not found, io is 8, so the last entry
        ' drops off.
        If iCTN(0) <> iCTN(1) Then

            io = 8
            For i = 8 To 1 Step -1
                If iCTN(0) = iCTN(i) Then
                    io = i
                    Exit For
                End If
            Next i
        End If


        ' Shifts slots io-1 down to 0 up by one, so j lands in slot 1. Example: iCTN(1..3) = 4, 7,
        ' 9 with j = 7 gives io = 2 and the result 7, 4, 9.
        For i = io To 1 Step -1
            iCTN(i) = iCTN(i - 1)
        Next i

    End Sub
    ''' <summary>
    ''' Opens the detail windows of the lesson in the double-clicked cell, which Pic1_MouseDown has
    ''' just put in TeMigi (sSJ stays 0 for a cell without a lesson). With gintRENDO = 1 the class,
    ''' room and teacher windows all follow; otherwise only the window of the row's own kind does
    ''' (sTC 0 teacher, 1 class, 2 room), as in frmTenav3.Pic1_DoubleClick. The first open window
    ''' of a kind is reused, and later ones that already show the same number are closed.
    ''' </summary>
    Private Sub Pic1_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseDoubleClick
        ' The Static flag is kept between calls and blocks re-entry while the windows below are
        ' shown and painted.
        Static busy As Boolean
        If eventArgs.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        If gintDAME > 0 Or TeMigi.sSJ = 0 Or busy Then Exit Sub
        busy = True

        Dim CC As Integer = TeMigi.sCC
        Dim RR As Integer = TeMigi.sRR
        Dim TT As Integer = TeMigi.sTT
        ' A number of 0 turns off its window kind in both the loop and the creation steps below.
        If gintRENDO <> 1 Then
            If TeMigi.sTC <> 1 Then CC = 0
            If TeMigi.sTC <> 2 Then RR = 0
            If TeMigi.sTC <> 0 Then TT = 0
        End If

        Dim ch As Object
        Dim i, j, k As Integer
        ' ch is typed Object, so lblClass, frmClassS_Paint and the other members are called
        ' late-bound under Option Strict Off. The flags i, j and k record whether a class, room or
        ' teacher window has been reused.
        For Each ch In mdi2020.Instance.MdiChildren
            If ch.Name = "frmClassS" And CC > 0 Then
                If i = 0 Then
                    Class_Renamed(CC).iLock = 1
                    ch.Show()
                    ch.WindowState = 0
                    ch.BringToFront()
                    ch.lblClass.Text = CStr(CC)
                    ' The window repaints straight away with the number just written to its label.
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
        ' The flag is cleared only at the end, after all three window kinds are handled. DoEvents
        ' then lets the new windows finish painting.
        busy = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Pic2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic2.DoubleClick
        Dim ch As Object
        Dim X, loNo, lCNo As Integer

        ' Pic2DoubleClickBusy blocks re-entry while windows are shown and painted. Both Pic2DoubleClickBusy and Pic2.Enabled are
        ' reset when the Try block ends, whether or not an error occurs.
        If Pic2DoubleClickBusy Then
            Exit Sub
        End If

        Pic2DoubleClickBusy = True
        Pic2.Enabled = False

        ' loNo is 0 before subSDisp and is read after it. If it is still 0, no window is opened or
        ' closed.
        loNo = 0
        Call subSDisp(loNo)


        lCNo = loNo

        Dim i, j As Integer
        i = 0 : j = 0 : X = 0

        Try

            With mdi2020.Instance
                For Each ch In .MdiChildren
                    If ch.Name = "frmClassS" Then
                        ' _Option1_0 selects the class view, while _Option1_1 or _Option1_2
                        ' selects the teacher view. A number is used only within 1..gintClass or
                        ' 1..gintTeach.
                        If _Option1_0.Checked = True Then
                            If lCNo > 0 Then
                                If lCNo <= gintClass Then
                                    If i = 0 Then
                                        ch.Show()

                                        ' Class windows opened from this handler get iLock 11,
                                        ' while teacher windows here and class windows in
                                        ' Pic1_MouseDoubleClick get 1.
                                        Class_Renamed(lCNo).iLock = 11
                                        ch.WindowState = 0

                                        ch.lblClass.Text = CStr(lCNo)
                                        ch.frmClassS_Paint(ch)
                                        i = 1
                                    Else
                                        If Val(ch.lblClass.Text) = lCNo Then
                                            ch.Close()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf ch.Name = "frmTeachS" Then
                        If _Option1_1.Checked = True OrElse _Option1_2.Checked = True Then
                            If loNo > 0 Then
                                If loNo <= gintTeach Then
                                    If X = 0 Then
                                        ch.Show()

                                        Teach(loNo).iLock = 1
                                        ch.WindowState = 0

                                        ch.LblTeach.Text = CStr(loNo)
                                        ch.frmTeachS_Paint(ch)
                                        X = 1
                                    Else
                                        If Val(ch.LblTeach.Text) = loNo Then
                                            ch.Close()
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                Next ch
                ' Both forms are built here, but only the one matching the selected option is
                ' shown, and only if no existing window was reused.
                Dim tt As New frmClassS()
                Dim hh As New frmTeachS()

                If _Option1_1.Checked = True OrElse _Option1_2.Checked = True Then
                    If X = 0 Then
                        If loNo > 0 Then
                            If loNo <= gintTeach Then
                                gintTNO = loNo
                                Teach(gintTNO).iLock = 1
                                hh.Show()

                            End If
                        End If
                    End If
                    ' After any new window is shown, every teacher window with this number is
                    ' brought to the front.
                    For Each ch In .MdiChildren
                        If ch.Name = "frmTeachS" Then
                            If Val(ch.LblTeach.Text) = loNo Then
                                ch.BringToFront()
                            End If
                        End If
                    Next ch
                Else
                    ' This branch runs whenever neither teacher option is checked, including when
                    ' _Option1_0 is not checked either.
                    If i = 0 Then
                        If lCNo > 0 Then
                            If lCNo <= gintClass Then
                                gintCNO = lCNo
                                Class_Renamed(gintCNO).iLock = 11
                                tt.Show()
                            End If
                        End If
                    End If
                    For Each ch In .MdiChildren
                        If ch.Name = "frmClassS" Then
                            If Val(ch.lblClass.Text) = lCNo Then
                                ch.BringToFront()
                            End If
                        End If
                    Next ch
                End If

            End With
            Pic2DoubleClickBusy = False
            Pic2.Enabled = True
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' In Visual Basic, error 7 means out of memory. In that case a message box reports the
            ' shortage and a garbage collection is forced. Any other error is passed over without
            ' a message.
            Select Case Err().Number

                Case 7

                    MsgBox("メモリが不足しています", 0, "システムリソース不足")
                    System.GC.Collect()
                    Err().Clear()
                    System.Windows.Forms.Application.DoEvents()

                Case Else

                    System.Windows.Forms.Application.DoEvents()

            End Select
        Finally
            Pic2DoubleClickBusy = False
            Pic2.Enabled = True
        End Try


    End Sub

    Private Sub Pic2_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

		' Zeroes the class and teacher numbers held in TENAOSI.TeDDS.
		TENAOSI.TeDDS.sCC = 0
        TENAOSI.TeDDS.sTT = 0


        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub Pic2_KeyPress(ByRef KeyAscii As Integer)
        ' Pressing Esc (key code 27) while gintDAME is 1 sets gintCHUDAN to 1.
        If KeyAscii = 27 Then
            If gintDAME = 1 Then
                gintCHUDAN = 1
            End If
		End If

	End Sub
    Private Sub Pic3_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic3.MouseDoubleClick

        Dim Fno As Integer

        If eventArgs.Button <> System.Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

		If gintDAME > 0 Then
			Exit Sub
		End If

		If gintNOKORI = 0 Then
			Exit Sub
		End If

		' Fno = curOptLesxN + Nstart indexes NOKORI and must fall within 1..NOKORI(0).intNum. For
		' example, curOptLesxN 2 plus Nstart 10 selects entry 12, if at least 12 entries exist.
		If curOptLesxN + Nstart < 1 OrElse curOptLesxN + Nstart > NOKORI(0).intNum Then
			Exit Sub
		End If

		If Pic3DoubleClickBusy = True Then
			Exit Sub
		End If


		Fno = curOptLesxN + Nstart

		Pic3DoubleClickBusy = True

		Dim i, j, k As Integer
		Dim wch As Object
		i = 0 : j = 0 : k = 0

		' All three forms are built up front, but each is shown only if no existing window of its
		' kind was reused.
		Dim hh As New frmTeachS()
		Dim rr As New frmRoomS()
		Dim tt As New frmClassS()
		' With gintRENDO = 1, the class, room and teacher windows all follow the entry. Otherwise
		' only teacher windows are touched.
		If gintRENDO = 1 Then
			With mdi2020.Instance
				For Each wch In .MdiChildren
					' frmJyugyo, frmSJyugyo and frmLessonS windows are skipped through the label
					' at the end of the loop body.
					If "frmJyugyo" = wch.Name Then GoTo ConT1
					If "frmSJyugyo" = wch.Name Then GoTo ConT1
					If wch.Name = "frmClassS" Then
						If i = 0 Then

							' The global is set before the existing window is reused, not only
							' when a new one is created.
							gintCNO = NOKORI(Fno).intC
							wch.Show()
							wch.WindowState = 0
							wch.BringToFront()

							wch.lblClass.Text = CStr(NOKORI(Fno).intC)
							wch.frmClassS_Paint(wch)
							i = 1
						Else
							If Val(wch.lblClass.Text) = NOKORI(Fno).intC Then
								wch.Close()
							End If
						End If
					ElseIf wch.Name = "frmRoomS" Then
						If j = 0 Then

							gintRNO = NOKORI(Fno).intR
							wch.Show()
							wch.WindowState = 0
							wch.BringToFront()

							wch.lblRoom.Text = CStr(NOKORI(Fno).intR)
							wch.frmRoomS_Paint(wch)
							j = 1

						Else
							If Val(wch.lblRoom.Text) = NOKORI(Fno).intR Then
								wch.Close()
							End If
						End If

					Else
						If wch.Name = "frmLessonS" Then GoTo ConT1
						If wch.Name = "frmTeachS" Then
							If k = 0 Then

								gintTNO = NOKORI(Fno).intT
								wch.Show()
								Teach(NOKORI(Fno).intT).iLock = 1
								wch.WindowState = 0
								wch.BringToFront()

								wch.LblTeach.Text = CStr(NOKORI(Fno).intT)
								wch.frmTeachS_Paint(wch)
								k = 1

							Else
								If Val(wch.LblTeach.Text) = NOKORI(Fno).intT Then
									wch.Close()
								End If
							End If
						End If
					End If


ConT1:

				Next wch
				If i = 0 Then
					gintCNO = NOKORI(Fno).intC
					tt.Show()

					tt.BringToFront()
				End If
				If j = 0 Then
					gintRNO = NOKORI(Fno).intR
					rr.Show()

					rr.BringToFront()
				End If
				If k = 0 Then
					gintTNO = NOKORI(Fno).intT
					Teach(gintTNO).iLock = 1
					hh.Show()
					hh.BringToFront()
				End If
			End With
		Else
			With mdi2020.Instance
				For Each wch In .MdiChildren
					If "frmJyugyo" = wch.Name Then GoTo ConT2
					If "frmSJyugyo" = wch.Name Then GoTo ConT2
					If wch.Name = "frmClassS" Then GoTo ConT2
					If wch.Name = "frmRoomS" Then GoTo ConT2
					If wch.Name = "frmLessonS" Then GoTo ConT2
					If wch.Name = "frmTeachS" Then
						If k = 0 Then
							gintTNO = NOKORI(Fno).intT
							wch.Show()
							Teach(NOKORI(Fno).intT).iLock = 1
							wch.WindowState = 0
							wch.BringToFront()

							wch.LblTeach.Text = CStr(NOKORI(Fno).intT)
							wch.frmTeachS_Paint(wch)
							k = 1
						Else
							If Val(wch.LblTeach.Text) = NOKORI(Fno).intT Then
								wch.Close()
							End If
						End If
					End If
ConT2:


				Next wch
				If k = 0 Then
					gintTNO = NOKORI(Fno).intT
					Teach(gintTNO).iLock = 1
					hh.Show()
					hh.BringToFront()
				End If
			End With
		End If
		' This final pass brings the teacher window for the entry to the front, so it ends above
		' any class or room windows opened earlier.
		With mdi2020.Instance
			For Each wch In .MdiChildren
				If wch.Name = "frmTeachS" Then
					If Val(wch.LblTeach.Text) = NOKORI(Fno).intT Then
						wch.BringToFront()
					End If
				End If
			Next wch

		End With
		' The busy flag is cleared only once all window work is done.
		Pic3DoubleClickBusy = False
		Pic3.Enabled = True

	End Sub

    Private Sub Pic3_KeyPress(ByRef KeyAscii As Integer)
        ' Esc (27) works the same way as in Pic2_KeyPress: while gintDAME is 1, it sets gintCHUDAN
        ' to 1.
        If KeyAscii = 27 And gintDAME = 1 Then
            gintCHUDAN = 1
        End If

    End Sub


End Class

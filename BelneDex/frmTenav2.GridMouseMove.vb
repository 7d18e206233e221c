' Tracks the mouse over the timetable grid drawn in Pic1. It converts the pointer position into a
' grid cell, highlights that cell's column and row headers, and scrolls the grid when a
' left-button drag nears an edge. A left-button move away from a held lesson becomes a drag that
' redraws the source rows and picks a drag cursor; otherwise a tooltip describes the lesson under
' the pointer. HeaderOfGx and HeaderOFGy hold the highlighted header, and LocationPointerDeltete
' resets them when the pointer leaves. Pic1MouseMoveBusy keeps DoEvents calls inside MouseMove
' from starting a nested run.
Option Strict Off
Option Explicit On

Partial Public Class frmTenav2
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナによって生成されたコード "
#End Region

    ''' <summary>
    ''' True while a MouseMove run is in progress. It is set just after the enabled check and
    ''' cleared on every later exit path, including the drag exit and the room-view early exit.
    ''' </summary>
    Private Pic1MouseMoveBusy As Boolean

    ''' <summary>
    ''' Removes the header highlight. The stored column and row are copied and the fields zeroed
    ''' first, then header cells (column, 0) and (0, row) are redrawn, the same zero-then-redraw
    ''' order MouseMove uses. Nothing is drawn when neither field is set.
    ''' </summary>
    Private Sub LocationPointerDeltete()
        Using g As Graphics = Graphics.FromImage(Me.Pic1.Image)
            If HeaderOfGx > 0 OrElse HeaderOFGy > 0 Then
                Dim iK As Integer = HeaderOfGx
                Dim iL As Integer = HeaderOFGy
                HeaderOfGx = 0 : HeaderOFGy = 0
                Disp1(iK, 0, 0, g)
                Disp1(0, iL, 0, g)
                Me.Pic1.Refresh()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Leaving the picture clears the highlighted headers so no stale column or row marker remains.
    ''' </summary>
    Private Sub Pic1_MouseLeave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Pic1.MouseLeave
        LocationPointerDeltete()
    End Sub
    Private Sub Pic1_MouseEnter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Pic1.MouseEnter
        ' Capturing keeps MouseMove events arriving while the pointer is outside Pic1. MouseMove
        ' releases the capture once the pointer is outside the client rectangle.
        Pic1.Capture = True
    End Sub

    Private Sub _Pic1_0_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseMove
        ' MouseButtons.Left is &H100000, so integer division gives 1 for left, 2 for right
        ' (&H200000) and 4 for middle. Button = 1 later means the left button alone.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' A True comparison converts to -1 in VB, so Abs turns it into 1. Shift is 1 while the
        ' Shift key is held, else 0.
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim bol As Graphics
        Dim ii As Integer
        Dim iR1, iJ, iSS As Integer
        ' Checked before the busy guard, so this exit needs no reset of Pic1MouseMoveBusy.
        If Not Me.Pic1.ClientRectangle.Contains(eventArgs.Location) Then
            Me.Pic1.Capture = False
            Exit Sub
        End If
        If Not Me.Enabled Then Exit Sub
        Dim Lastxm, Lastym As Single
        Dim Lastjj As Integer
        ' Re-entry guard: DoEvents further down can dispatch another MouseMove while this one is
        ' running. Every exit after this point must set Pic1MouseMoveBusy back to False.
        If Pic1MouseMoveBusy Then Exit Sub
        Pic1MouseMoveBusy = True

        ' Errors skip the failing statement and carry on, so the final reset of Pic1MouseMoveBusy and the restore
        ' of gintSIKO are still reached.
        On Error Resume Next
        TENAOSI.TeDDS.Shift = Shift
        Lastxm = curOptLesxM : Lastym = curOptLesyM
        Lastjj = 1

        ' Pixel position divided by the cell size and truncated gives the cell, e.g. X = 130 with
        ' Xdiff = 40 gives column 3. Column or row 0 is the header strip.
        curOptLesxM = Int(X / Xdiff)
        If curOptLesxM < 0 Then curOptLesxM = 0
        curOptLesyM = Int(Y / Ydiff)
        ' ClsP is called when Pic1 has no image, ahead of Graphics.FromImage, which needs one. bol
        ' is disposed both on the drag exit and on the normal path.
        If Pic1.Image Is Nothing Then ClsP(Pic1)
        bol = Graphics.FromImage(Me.Pic1.Image)
        'カーソルの自動スクロール·········
        If gintJyugyo <> 0 Or gintSJyugyo <> 0 Then
            ' Vertical auto-scroll on a left-button drag. The bottom test equals Y > Pic1.Height -
            ' 0.6 * Ydiff, since Bottom - Top is the height; the top test catches the header row
            ' plus 0.6 of a row. Qualifying moves raise IntDRAGMOVE until it exceeds 2, so every
            ' fourth one scrolls by one row and resets the counter. Value + LargeChange <= Maximum
            ' keeps Value + 1 within the range the scroll bar can reach.
            If IntDRAGMOVE > 2 AndAlso eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso Y + Ydiff * 0.6F + Pic1.Top > Pic1.Bottom AndAlso (Me.Vbar.Value + Me.Vbar.LargeChange) <= Me.Vbar.Maximum Then
                Me.Vbar.Value += 1
                subYDisp(Me.Vbar.Value)
                Pic1.Refresh()
                ' DoEvents lets the repaint run now. It can also dispatch another MouseMove, which
                ' the busy flag turns away.
                My.Application.DoEvents()
                IntDRAGMOVE = 0
            ElseIf IntDRAGMOVE > 2 AndAlso eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso Y < Ydiff * 1.6F AndAlso (Me.Vbar.Value - 1) >= Me.Vbar.Minimum Then
                Me.Vbar.Value -= 1
                subYDisp(Me.Vbar.Value)
                Pic1.Refresh()
                My.Application.DoEvents()
                IntDRAGMOVE = 0
            ElseIf (eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso Y + Ydiff * 0.6F + Pic1.Top > Pic1.Bottom AndAlso (Me.Vbar.Value + Me.Vbar.LargeChange) <= Me.Vbar.Maximum) OrElse (eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso Y < Ydiff * 1.6F AndAlso (Me.Vbar.Value - 1) >= Me.Vbar.Minimum) Then
                IntDRAGMOVE += 1
            End If
        End If

        If gintJyugyo <> 0 Or gintSJyugyo <> 0 Then
            ' Horizontal auto-scroll uses the same edge margins and shares IntDRAGMOVE with the
            ' vertical test. Near a corner one move can raise the counter twice, and a scroll on
            ' either axis resets it for both.
            If IntDRAGMOVE > 2 AndAlso eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso X + Xdiff * 0.6F + Pic1.Left > Pic1.Right AndAlso (Me.Hbar.Value + Me.Hbar.LargeChange) <= Me.Hbar.Maximum Then
                Me.Hbar.Value += 1
                subXDisp()
                Pic1.Refresh()
                Application.DoEvents()
                IntDRAGMOVE = 0
            ElseIf IntDRAGMOVE > 2 AndAlso eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso X < Xdiff * 1.6F AndAlso (Me.Hbar.Value - 1) >= Me.Hbar.Minimum Then
                Me.Hbar.Value -= 1
                subXDisp()
                Pic1.Refresh()
                Application.DoEvents()
                IntDRAGMOVE = 0
            ElseIf (eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso X + Xdiff * 0.6F + Pic1.Left > Pic1.Right AndAlso (Me.Hbar.Value + Me.Hbar.LargeChange) <= Me.Hbar.Maximum) OrElse (eventArgs.Button = System.Windows.Forms.MouseButtons.Left AndAlso X < Xdiff * 1.6F AndAlso (Me.Hbar.Value - 1) >= Me.Hbar.Minimum) Then
                IntDRAGMOVE += 1
            End If
        End If
        'カーソルの中身の表示·········
        If curOptLesxM > 0 AndAlso curOptLesyM > 0 Then
            Dim bounFLG As Boolean = False
            '前のマスと違うマスに来れば、前のマスの情報を消す。
            If HeaderOfGx > 0 AndAlso HeaderOfGx <> curOptLesxM Then
                Dim j As Integer = HeaderOfGx : HeaderOfGx = 0
                Disp1(j, 0, 0, bol)
                bounFLG = True
            End If
            If HeaderOFGy > 0 AndAlso HeaderOFGy <> curOptLesyM Then
                Dim j As Integer = HeaderOFGy : HeaderOFGy = 0
                Disp1(0, j, 0, bol)
                bounFLG = True
            End If
            '前のマスと違うマスに来 て、新しいマスに先生、クラスを表示
            If HeaderOfGx = 0 Then : HeaderOfGx = curOptLesxM : Disp1(HeaderOfGx, 0, 0, bol) : bounFLG = True
            End If
            If HeaderOFGy = 0 Then : HeaderOFGy = curOptLesyM : Disp1(0, HeaderOFGy, 0, bol) : bounFLG = True
            End If
            ' With a button down no refresh happens here; the drag branch below does its own
            ' Refresh when it runs.
            If eventArgs.Button = 0 AndAlso bounFLG Then Me.Pic1.Refresh()
        End If

        'ドラッグならセル移動
        If TENAOSI.TeDDS.sCC <> 0 And TENAOSI.TeDDS.sLL <> 0 And (Button = 1) Then
            ' Any one of these is enough: a cell different from curOptLesxMS/curOptLesyMS, a
            ' position within Xdiff/1.2 or Ydiff/1.2 of the right or bottom edge, or a Manhattan
            ' distance above 10 pixels from (Xon, Yon). For example, moving from (100,100) to
            ' (106,105) is 11 and counts.
            If curOptLesxM <> curOptLesxMS Or curOptLesyM <> curOptLesyMS Or _
                X > Pic1.Width - Xdiff / 1.2 Or Y > Pic1.Height - Ydiff / 1.2 Or _
                Math.Abs(Me.Xon - X) + Math.Abs(Me.Yon - Y) > 10 Then
                ' Builds the request for STeianGONext from the dragged lesson's subject, number,
                ' day and hour fields; the destination day and hour stay 0.
                TeachTeNaMode = 2
                TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
                TEACHTeNA.intNum = TeDDS.sJJ
                TEACHTeNA.intJnum = TeDDS.sjNUM
                TEACHTeNA.intKnum = TeDDS.sKnum
                TEACHTeNA.intLEN = TeDDS.sLEN
                TEACHTeNA.intSDD = CShort(TeDDS.sDD)
                TEACHTeNA.intSHH = CShort(TeDDS.sHH)
                TEACHTeNA.intDDD = 0
                TEACHTeNA.intDHH = 0
                ' gintSIKO is forced to 1 for the STeianGONext call only, then restored.
                Dim gintSIKO As Integer = Define.gintSIKO
                Define.gintSIKO = 1
                STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                Define.gintSIKO = gintSIKO


                '前のマスの先生、クラス消去
                For iX = 0 To XMAX
                    If _Option1_0.Checked Then
                        Disp1(iX, TeDDS.sTT - Ystart + 1, 0, bol)
                        If TeDDS.sSJ = 2 Then
                            For ij = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                Disp1(iX, Sentaku(TeDDS.sJJ).CRLT(ij).intT - Ystart + 1, 0, bol)
                            Next
                        End If
                    ElseIf _Option1_1.Checked Then
                        Disp1(iX, TeDDS.sCC - Ystart + 1, 0, bol)
                        If TeDDS.sSJ = 2 Then
                            For ij = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                Disp1(iX, Sentaku(TeDDS.sJJ).CRLT(ij).intC - Ystart + 1, 0, bol)
                            Next
                        End If
                    ElseIf _Option1_2.Checked Then
                        For iY = 1 To vRoomNo(0, 0)
                            If TeDDS.sRR = vRoomNo(1, iY) Then
                                Disp1(iX, iY - Ystart + 1, 0, bol)
                            End If
                        Next
                        If TeDDS.sSJ = 2 Then
                            For ij = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                ' For CRLT rooms only the first matching row is redrawn, while the
                                ' sRR loop above redraws every matching row.
                                For iY = 1 To vRoomNo(0, 0)
                                    If Sentaku(TeDDS.sJJ).CRLT(ij).intR = vRoomNo(1, iY) Then
                                        Disp1(iX, iY - Ystart + 1, 0, bol)
                                        Exit For
                                    End If
                                Next
                            Next
                        End If

                        ' With gSPFlgDG = 5 in room view, every row of the column is redrawn with
                        ' the value fRGuide gives for that cell and lesson.
                        If gSPFlgDG = 5 Then
                            For iY = 1 To YMAX
                                Disp1(iX, iY, fRGuide(iX, iY, TeDDS.sSJ, TeDDS.sJJ), bol)
                            Next
                        End If


                    End If
                Next

                '１行ドラッグし 時の前の行の対策
                Dim iiTT = (1 - curOptLesyM - Ystart) * CInt(curOptLesyM <> 0)
                Dim iiCC = iiTT
                ' In room view ii becomes the room of the hovered row; rows out of range leave ii
                ' unchanged.
                If _Option1_2.Checked AndAlso iiTT >= 1 AndAlso iiTT <= vRoomNo(0, 0) Then ii = vRoomNo(1, iiTT)
                ' PictIcnDrg2 marks a hovered row whose teacher, class or room differs from the
                ' dragged lesson, first in the dimension chosen by sTC and then in the dimension
                ' of the view shown. PictIcnDrg is used when they match or when sTC has another
                ' value.
                If (TeDDS.sTC = 0 And TeDDS.sTT <> iiTT) Or (TeDDS.sTC = 1 And TeDDS.sCC <> iiCC) Or (TeDDS.sTC = 2 And TeDDS.sRR <> ii) Then
                    Cursor.Current = PictIcnDrg2
                ElseIf (TeDDS.sTC = 1 Or TeDDS.sTC = 0) Then
                    If (_Option1_0.Checked And (TeDDS.sTT <> iiTT)) Or (_Option1_1.Checked And (TeDDS.sCC <> iiCC)) Then
                        Cursor.Current = PictIcnDrg2
                    Else
                        Cursor.Current = PictIcnDrg
                    End If
                ElseIf TeDDS.sTC = 2 Then
                    If (Me._Option1_2.Checked And (TeDDS.sRR <> ii)) Or (_Option1_1.Checked And (TeDDS.sCC <> iiCC)) Or (_Option1_0.Checked And (TeDDS.sTT <> iiTT)) Then
                        Cursor.Current = PictIcnDrg2
                    Else
                        Cursor.Current = PictIcnDrg
                    End If
                ElseIf TeDDS.sTC = 9 Then
                    If _Option1_0.Checked And (TeDDS.sTT <> iiTT) Or (_Option1_1.Checked And (TeDDS.sCC <> iiCC)) Or (Me._Option1_2.Checked And (TeDDS.sRR <> ii)) Then
                        Cursor.Current = PictIcnDrg2
                    Else
                        Cursor.Current = PictIcnDrg
                    End If
                Else
                    Cursor.Current = PictIcnDrg
                End If
                ' Refresh and DoEvents show the redrawn rows and the new cursor before returning.
                Me.Pic1.Refresh()
                My.Application.DoEvents()



                ' The drag branch returns before the tooltip code and must clear Pic1MouseMoveBusy itself.
                bol.Dispose()
                Pic1MouseMoveBusy = False : Exit Sub
            End If
        Else
            If TeDDS.sCC = 0 And TeDDS.sTT = 0 Or TeDDS.sTC = 2 Then
            End If
        End If
        bol.Dispose()

        ' (1 - col - Xstart) * CShort(True) equals col + Xstart - 1, and intNarabiD and intNarabiH
        ' turn it into the two DDHH indexes iOP1 and iList. The header column gives index 0.
        Dim iOP1 As Integer = intNarabiD((1 - curOptLesxM - Xstart) * CShort(curOptLesxM <> 0))
        Dim iList As Integer = intNarabiH((1 - curOptLesxM - Xstart) * CShort(curOptLesxM <> 0))
        Dim iTT As Integer

        Dim iCC As Integer, iL As Integer
        ' Rows below 1 become 1, so the header row shows the data of entry 1. iCC reuses the same
        ' index for the class view.
        iTT = (1 - curOptLesyM - Ystart) * CShort(curOptLesyM <> 0)
        If iTT < 1 Then iTT = 1
        iCC = iTT

        Dim K As String
        Dim iRR As Integer
        Dim [iN] As Integer

        If Me._Option1_0.Checked Then
            If iTT <= gintTeach Then
                ' When a cell holds more than one entry, the suffix counts the rest, e.g.
                ' intNum(0) = 3 gives "、ほか2".
                If InTeach2020(iTT).DDHH(iOP1)(iList).intNum(0) > 1 Then
                    K = "、ほか" & InTeach2020(iTT).DDHH(iOP1)(iList).intNum(0) - 1
                Else
                    K = ""
                End If
                ' intHOPT(1) picks the case. 0 is an empty cell: option text when iOP1 is 0, a
                ' teacher-prohibited note when iNM is 90. Below 29 is a normal lesson described
                ' from iR1; 29 or more is a selection described from Sentaku(iJ).
                If InTeach2020(iTT).DDHH(iOP1)(iList).intHOPT(1) = 0 Then
                    ToolTip1.SetToolTip(Pic1, "")
                    If iOP1 = 0 Then
                        ToolTip1.SetToolTip(Pic1, fstrTTOpt(iTT))
                    ElseIf Teach(iTT).iOPT.iNM(iOP1, iList) = 90 Then
                        ToolTip1.SetToolTip(Pic1, "先生禁制")
                    End If

                ElseIf InTeach2020(iTT).DDHH(iOP1)(iList).intHOPT(1) < 29 Then
                    ' The tooltip reads iCC, ii, iL, iTT, iR1 and iJ as set by subiCTNSet with iSS
                    ' = 1; iR1 > 0 means a lesson was found.
                    iSS = 1 : subiCTNSet(InTeach2020(iTT).DDHH(iOP1)(iList), InTeach2020(iTT).DDHH(iOP1)(iList), iSS, iCC, ii, iL, iTT, iR1, iJ)
                    If iR1 > 0 Then
                        ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(iTT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(iCC).strName) & "、科目:" & Trim(Lesson(iL).strName) & "、教室:" & Trim(Room(ii).strName) & K)
                    Else
                        ToolTip1.SetToolTip(Pic1, "")
                    End If
                Else
                    iSS = 1
                    subiCTNSet(InTeach2020(iTT).DDHH(iOP1)(iList), InTeach2020(iTT).DDHH(iOP1)(iList), iSS, iCC, ii, iL, iTT, iR1, iJ)
                    If iJ > 0 Then 'CRLT番号あれば
                        ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(iTT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(iCC).strName) & "、科目:" & Trim(Sentaku(iJ).strName) & "(" & Trim(Lesson(iL).strName) & ")、教室:" & Trim(Room(ii).strName) & K)
                    Else
                        ToolTip1.SetToolTip(Pic1, "")
                    End If
                End If
            Else
                ToolTip1.SetToolTip(Pic1, "")
            End If
        ElseIf Me._Option1_1.Checked Then
            ' The class view mirrors the teacher view with iSS = 3; an empty cell whose iNM is 0
            ' shows a no-lessons note.
            If iCC <= gintClass Then
                If InClass2020(iCC).DDHH(iOP1)(iList).intNum(0) > 1 Then
                    K = "、ほか" & InClass2020(iCC).DDHH(iOP1)(iList).intNum(0) - 1
                Else
                    K = ""
                End If
                If InClass2020(iCC).DDHH(iOP1)(iList).intHOPT(1) = 0 Then
                    ToolTip1.SetToolTip(Pic1, "")
                    If iOP1 = 0 Then
                        ToolTip1.SetToolTip(Pic1, fstrCCOpt(iCC))
                    ElseIf Class_Renamed(iCC).iOPT.iNM(iOP1, iList) = 0 Then
                        ToolTip1.SetToolTip(Pic1, "授業なし")
                    End If

                ElseIf InClass2020(iCC).DDHH(iOP1)(iList).intHOPT(1) < 29 Then
                    iSS = 3
                    subiCTNSet(InClass2020(iCC).DDHH(iOP1)(iList), InClass2020(iCC).DDHH(iOP1)(iList), iSS, iCC, ii, iL, iTT, iR1, iJ)
                    If iR1 > 0 Then
                        ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(iTT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(iCC).strName) & "、科目:" & Trim(Lesson(iL).strName) & "、教室:" & Trim(Room(ii).strName) & K)
                    Else
                        ToolTip1.SetToolTip(Pic1, "")
                    End If
                Else
                    iSS = 3
                    subiCTNSet(InClass2020(iCC).DDHH(iOP1)(iList), InClass2020(iCC).DDHH(iOP1)(iList), iSS, iCC, ii, iL, iTT, iR1, iJ)
                    If iJ > 0 Then 'CRLT番号あれば
                        ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(iTT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(iCC).strName) & "、科目:" & Trim(Sentaku(iJ).strName) & "(" & Trim(Lesson(iL).strName) & ")、教室:" & Trim(Room(ii).strName) & K)
                    Else
                        ToolTip1.SetToolTip(Pic1, "")
                    End If
                End If
            Else
                ToolTip1.SetToolTip(Pic1, "")
            End If
        Else
            ' Rows past gintRoom leave early, clearing Pic1MouseMoveBusy. vRoomNo(2, row) gives the entry
            ' position iRR inside the room's slot.
            If iTT > gintRoom Then Pic1MouseMoveBusy = False : Exit Sub
            ii = vRoomNo(1, iTT) : iRR = vRoomNo(2, iTT)
            If ii <= gintRoom Then
                If InRoom2020(ii).DDHH(iOP1)(iList).intNum(0) > 1 Then
                    K = "、ほか" & InRoom2020(ii).DDHH(iOP1)(iList).intNum(0) - 1
                Else
                    K = ""
                End If
                iSS = 4
                ' The room lookup uses iSS = 4, but both branches below then overwrite the lesson
                ' fields from position iRR of the cell.
                subiCTNSet(InRoom2020(ii).DDHH(iOP1)(iList), InRoom2020(ii).DDHH(iOP1)(iList), iSS, iCC, ii, iL, iTT, iR1, iJ)
                ' Below 29 is a normal lesson, described from JUGYO(iR1).CRLT(0); subSDisp then
                ' runs with its teacher when that index is positive.
                If InRoom2020(ii).DDHH(iOP1)(iList).intHOPT(iRR) < 29 Then

                    iR1 = InRoom2020(ii).DDHH(iOP1)(iList).intNum(iRR)
                    iCC = JUGYO(iR1).CRLT(0).intC : ii = JUGYO(iR1).CRLT(0).intR : iL = JUGYO(iR1).CRLT(0).intL
                    iTT = JUGYO(iR1).CRLT(0).intT : iJ = 0

                    If iR1 > 0 Then
                        ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(iTT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(iCC).strName) & "、科目:" & Trim(Lesson(iL).strName) & "、教室:" & Trim(Room(ii).strName) & K)
                    Else
                        ToolTip1.SetToolTip(Pic1, "")
                    End If
                    If Not iTT <= 0 Then

                        subSDisp(iTT)

                    End If

                Else
                    ' Selection lesson: iJ is its Sentaku index. ICNT counts positions 1..iRR
                    ' holding another index, so wID - ICNT is how many of them belong to iJ.
                    iJ = InRoom2020(ii).DDHH(iOP1)(iList).intNum(iRR)
                    Dim wID As Integer = iRR : Dim ICNT As Integer = 0
                    For ij = 1 To iRR
                        If InRoom2020(ii).DDHH(iOP1)(iList).intNum(ij) <> iJ Then
                            ICNT += 1
                        End If
                    Next
                    ' Picks the CRLT entry to show. While more than one own position remains and
                    ' iRR shares intJnum with iRR - 1, wID drops. Otherwise the first entry whose
                    ' room is ii and whose jFlg has "○" at position intKnum(iRR) ends the search.
                    For [iN] = 1 To Sentaku(iJ).intCRLTMAX
                        If wID - ICNT > 1 Then
                            If InRoom2020(ii).DDHH(iOP1)(iList).intJnum(iRR) = _
                             InRoom2020(ii).DDHH(iOP1)(iList).intJnum(iRR - 1) Then
                                wID -= 1
                            Else
                                If ii = Sentaku(iJ).CRLT([iN]).intR And
                                    Mid(CStr(Sentaku(iJ).CRLT([iN]).jFlg), InRoom2020(ii).DDHH(iOP1)(iList).intKnum(iRR), 1) = "○" Then
                                    Exit For
                                End If
                            End If

                        Else
                            If ii = Sentaku(iJ).CRLT([iN]).intR And
                                    Mid(CStr(Sentaku(iJ).CRLT([iN]).jFlg), InRoom2020(ii).DDHH(iOP1)(iList).intKnum(iRR), 1) = "○" Then
                                Exit For
                            End If
                        End If

                    Next
                    ' A For loop that finds nothing ends with iN one past intCRLTMAX, so it is
                    ' pulled back to the last entry.
                    If [iN] > Sentaku(iJ).intCRLTMAX Then [iN] = Sentaku(iJ).intCRLTMAX
                    iCC = Sentaku(iJ).CRLT([iN]).intC : ii = Sentaku(iJ).CRLT([iN]).intR
                    iL = Sentaku(iJ).CRLT([iN]).intL : iTT = Sentaku(iJ).CRLT([iN]).intT
                    iR1 = 0

                    If iJ > 0 Then 'CRLT番号あれば
                        ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(iTT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(iCC).strName) & "、科目:" & Trim(Sentaku(iJ).strName) & "(" & Trim(Lesson(iL).strName) & ")、教室:" & Trim(Room(ii).strName) & K)
                    Else
                        ToolTip1.SetToolTip(Pic1, "")
                    End If
                    If Not iTT <= 0 Then

                        subSDisp(iTT)

                    End If


                End If


            Else
                ToolTip1.SetToolTip(Pic1, "")
            End If
        End If
        ' And binds tighter than Or, so this runs when no source lesson is held or sTC is 2, and
        ' only while gintOBIFLG <= 0.
        If TeDDS.sCC = 0 And TeDDS.sTT = 0 Or TeDDS.sTC = 2 Then
            If gintOBIFLG <= 0 Then
                Application.DoEvents()
            End If
        End If
        ' The normal end of the run releases the re-entry guard.
        Pic1MouseMoveBusy = False
    End Sub
End Class

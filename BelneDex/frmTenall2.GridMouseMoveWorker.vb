' Handles a mouse move over the Pic1 timetable grid of a frmTenall2 form, with the event arguments
' and owning form set on a Pic1MoveWork instance. HandleMove first sets mouse capture and scrolls
' the grid when a left-button drag lingers near an edge. It then maps the pointer to a grid cell
' and moves the row and column header highlight there. While a left-button drag of a lesson is
' under way, it passes the dragged lesson to STeianGONext, redraws the affected rows and picks a
' drag cursor. With no button held, it instead builds a tooltip for the cell under the pointer,
' for the teacher, class or room view chosen by the _Option1 buttons.
Option Explicit On
Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form
    '
    '
    Partial Friend NotInheritable Class Pic1MoveWork
        ''' <summary>
        ''' Both fields must be set before HandleMove runs; every grid, scroll bar and flag that
        ''' HandleMove reads or writes is reached through OwnerForm.
        ''' </summary>
        Public MouseArgs As MouseEventArgs, OwnerForm As frmTenall2
        ''' <summary>
        ''' Clears OwnerForm.Pic1MouseMoveBusy on each path that leaves it, so the caller can use
        ''' that flag to skip moves that arrive while one is still being handled.
        ''' </summary>
        Friend Sub HandleMove()
            '
            Dim Button As Integer = Control.MouseButtons \ &H100000
            ' The Boolean test converts to -1 when Shift is held, so Abs turns it into 1, or 0
            ' when Shift is up.
            Dim Shift As Integer = Math.Abs(CInt((Control.ModifierKeys And Keys.Shift) = Keys.Shift))
            Dim x As Integer = MouseArgs.X
            Dim y As Integer = MouseArgs.Y
            '
            If MouseArgs.Button = Windows.Forms.MouseButtons.Left And OwnerForm Is mdi2020.Instance.ActiveMdiChild Then
                ' Pic1 keeps capture only while the left button is held on the active MDI child,
                ' the form is enabled and the pointer lies strictly inside Pic1; any other case
                ' releases it.
                If OwnerForm.Enabled = False Then
                    OwnerForm.Pic1.Capture = False
                ElseIf x > 0 And x < OwnerForm.Pic1.Width Then
                    If y > 0 And y < OwnerForm.Pic1.Height Then
                        OwnerForm.Pic1.Capture = True
                    Else
                        OwnerForm.Pic1.Capture = False
                    End If
                Else
                    OwnerForm.Pic1.Capture = False
                End If
            Else
                OwnerForm.Pic1.Capture = False
            End If
            ' Runs after Pic1's capture is set, so a visible popITIRAN takes the capture in the
            ' end.
            If mdi2020.Instance.popITIRAN.Visible = True Then mdi2020.Instance.popITIRAN.Capture = True
            Dim DP As Boolean
            Dim intGX As Integer
            Dim intHx As Integer, intHy As Integer
            Dim j As Integer, i1 As Integer, i2 As Integer, i3 As Integer, i7 As Integer
            Dim j3 As Integer, k2 As Integer
            Dim n2 As Integer, m2 As Integer
            Dim str1 As String
            Dim x2 As Integer
            Dim intj As Integer, intk As Integer, intl As Integer
            Dim cR As Integer
            Dim intm As Integer, intn As Integer
            '
            If Not (gintJyugyo = 0 And gintSJyugyo = 0) Then
                ' Edge auto-scroll only works when gintJyugyo and gintSJyugyo are not both zero.
                ' The bottom zone is y > Pic1.Height - 0.6*Ydiff (Ydiff = 20, Height = 400 gives y
                ' > 388), and the scroll stops once Value + LargeChange reaches Maximum.
                If OwnerForm.IntDRAGMOVE > 2 AndAlso MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso y + OwnerForm.Ydiff * 0.6F + OwnerForm.Pic1.Top > OwnerForm.Pic1.Bottom AndAlso OwnerForm.Vbar.Value + OwnerForm.Vbar.LargeChange <= OwnerForm.Vbar.Maximum Then
                    OwnerForm.Vbar.Value += 1
                    OwnerForm.subYDisp() : OwnerForm.Pic1.Refresh() : Application.DoEvents()
                    OwnerForm.IntDRAGMOVE = 0
                ElseIf OwnerForm.IntDRAGMOVE > 2 AndAlso MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso y < OwnerForm.Ydiff * 1.6F AndAlso OwnerForm.Vbar.Value - 1 >= OwnerForm.Vbar.Minimum Then
                    OwnerForm.Vbar.Value -= 1
                    OwnerForm.subYDisp()
                    OwnerForm.Pic1.Refresh()
                    Application.DoEvents()
                    OwnerForm.IntDRAGMOVE = 0
                ElseIf (MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso y + OwnerForm.Ydiff * 0.6F + OwnerForm.Pic1.Top > OwnerForm.Pic1.Bottom AndAlso OwnerForm.Vbar.Value + OwnerForm.Vbar.LargeChange <= OwnerForm.Vbar.Maximum) OrElse (MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso y < OwnerForm.Ydiff * 1.6F AndAlso OwnerForm.Vbar.Value - 1 >= OwnerForm.Vbar.Minimum) Then
                    ' IntDRAGMOVE counts moves inside an edge zone: moves 1 to 3 raise it to 3 and
                    ' the fourth one scrolls a single step and resets it to 0, which slows the
                    ' scrolling.
                    OwnerForm.IntDRAGMOVE += 1S
                End If
            End If
            If Not (gintJyugyo = 0 And gintSJyugyo = 0) Then
                ' Same scheme for the horizontal bar using Xdiff and Pic1's width. It shares
                ' IntDRAGMOVE with the vertical block, so a vertical scroll in this call has
                ' already reset the count.
                If OwnerForm.IntDRAGMOVE > 2 AndAlso MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso x + OwnerForm.Xdiff * 0.6F + OwnerForm.Pic1.Left > OwnerForm.Pic1.Right AndAlso OwnerForm.Hbar.Value + OwnerForm.Hbar.LargeChange <= OwnerForm.Hbar.Maximum Then
                    OwnerForm.Hbar.Value += 1
                    OwnerForm.subXDisp() : OwnerForm.Pic1.Refresh() : Application.DoEvents()
                    OwnerForm.IntDRAGMOVE = 0
                ElseIf OwnerForm.IntDRAGMOVE > 2 AndAlso MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso x < OwnerForm.Xdiff * 1.6F AndAlso OwnerForm.Hbar.Value - 1 >= OwnerForm.Hbar.Minimum Then
                    OwnerForm.Hbar.Value -= 1 : OwnerForm.subXDisp() : OwnerForm.Pic1.Refresh() : Application.DoEvents()
                    OwnerForm.IntDRAGMOVE = 0
                ElseIf (MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso x + OwnerForm.Xdiff * 0.6F + OwnerForm.Pic1.Left > OwnerForm.Pic1.Right AndAlso OwnerForm.Hbar.Value + OwnerForm.Hbar.LargeChange <= OwnerForm.Hbar.Maximum) OrElse (MouseArgs.Button = Windows.Forms.MouseButtons.Left AndAlso x < OwnerForm.Xdiff * 1.6F AndAlso OwnerForm.Hbar.Value - 1 >= OwnerForm.Hbar.Minimum) Then
                    OwnerForm.IntDRAGMOVE += 1S
                End If
            End If
            ' TeDDS.Shift gets 1 or 0 on every move, whatever branch is taken later.
            TeDDS.Shift = Shift
            '
            intl = 1
            ' Int floors the quotient, so a pointer left of Pic1 (x = -5) gives -1 and is clamped
            ' to column 0; the row is not clamped.
            OwnerForm.curOptLesxM = CInt(Int(x / OwnerForm.Xdiff))
            If OwnerForm.curOptLesxM < 0 Then OwnerForm.curOptLesxM = 0
            OwnerForm.curOptLesyM = CInt(Int(y / OwnerForm.Ydiff))
            ' In VB a True comparison is -1, so the index is curOptLesxM + Xstart - 1 for a data
            ' column (column 3 with Xstart 2 gives 4) and 0 for column 0. j and j3 then index
            ' DDHH(j)(j3) in the tooltip code.
            j = intNarabiD((1 - OwnerForm.curOptLesxM - OwnerForm.Xstart) * (OwnerForm.curOptLesxM <> 0))
            j3 = intNarabiH((1 - OwnerForm.curOptLesxM - OwnerForm.Xstart) * (OwnerForm.curOptLesxM <> 0))

            ' Header highlighting is only updated when the pointer is past both the header column
            ' and the header row.
            If OwnerForm.curOptLesxM > 0 And OwnerForm.curOptLesyM > 0 Then
                DP = False
                Using g As Graphics = Graphics.FromImage(OwnerForm.Pic1.Image)
                    ' The stored header field is zeroed before Disp1 redraws the old column, so at
                    ' that point Disp1 no longer sees it as the current header.
                    If OwnerForm.HeaderOfGx > 0 Then
                        If OwnerForm.HeaderOfGx <> OwnerForm.curOptLesxM Then
                            intHx = OwnerForm.HeaderOfGx
                            OwnerForm.HeaderOfGx = 0
                            OwnerForm.Disp1(intHx, 0, 0, g)
                            DP = True
                        End If
                    End If
                    If OwnerForm.HeaderOFGy > 0 Then
                        If OwnerForm.HeaderOFGy <> OwnerForm.curOptLesyM Then
                            intHy = OwnerForm.HeaderOFGy
                            OwnerForm.HeaderOFGy = 0
                            OwnerForm.Disp1(0, intHy, 0, g)
                            DP = True
                        End If
                    End If
                    ' Also reached on the first move, when no header is stored yet; DP notes that
                    ' the image changed.
                    If OwnerForm.HeaderOfGx = 0 Then
                        OwnerForm.HeaderOfGx = OwnerForm.curOptLesxM
                        OwnerForm.Disp1(OwnerForm.HeaderOfGx, 0, 0, g)
                        DP = True
                    End If
                    If OwnerForm.HeaderOFGy = 0 Then
                        OwnerForm.HeaderOFGy = OwnerForm.curOptLesyM
                        OwnerForm.Disp1(0, OwnerForm.HeaderOFGy, 0, g)
                        DP = True
                    End If
                End Using
                ' During a drag the drag branch refreshes Pic1 itself, so this refresh is only
                ' done when no button is held.
                If MouseArgs.Button = 0 Then
                    If DP = True Then OwnerForm.Pic1.Refresh()
                End If
            End If

            ' A drag is under way when TeDDS holds a source lesson (sCC and sLL nonzero) and only
            ' the left button is down.
            If TeDDS.sCC <> 0 And TeDDS.sLL <> 0 And Button = 1 Then
                ' The drag counts as moved when the pointer leaves the start cell (curOptLesxMS,
                ' curOptLesyMS), enters the right or bottom margin of Xdiff/1.2 or Ydiff/1.2, or
                ' moves more than 10 pixels from (Xon, Yon): from (100, 50) to (106, 56) gives 12.
                If (OwnerForm.curOptLesxM = OwnerForm.curOptLesxMS And OwnerForm.curOptLesyM = OwnerForm.curOptLesyMS And x <= OwnerForm.Pic1.Width - OwnerForm.Xdiff / 1.2 And y <= OwnerForm.Pic1.Height - OwnerForm.Ydiff / 1.2) = False Or Math.Abs(OwnerForm.Xon - x) + Math.Abs(OwnerForm.Yon - y) > 10 Then
                    ' TEACHTeNA is filled from the source fields of TeDDS before it is passed to
                    ' STeianGONext.
                    TeachTeNaMode = 2
                    TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
                    TEACHTeNA.intNum = CShort(TeDDS.sJJ)
                    TEACHTeNA.intJnum = CShort(TeDDS.sjNUM)
                    TEACHTeNA.intKnum = CShort(TeDDS.sKnum)
                    TEACHTeNA.intLEN = TeDDS.sLEN
                    '
                    TEACHTeNA.intSDD = CShort(TeDDS.sDD)
                    TEACHTeNA.intSHH = CShort(TeDDS.sHH)
                    ' The destination day and hour are zero for this call to STeianGONext.
                    TEACHTeNA.intDDD = 0
                    TEACHTeNA.intDHH = 0
                    ' gintSIKO is forced to 1 only around STeianGONext and is then put back.
                    intGX = gintSIKO
                    gintSIKO = 1
                    STeianGONext(TEACHTeNA, TenaARI, OwnerForm.AnnNo, OwnerForm.AnnNo2)
                    gintSIKO = intGX
                    Using g2 As Graphics = Graphics.FromImage(OwnerForm.Pic1.Image)
                        ' Each column 0..XMAX is redrawn on the source lesson's row in the current
                        ' view: teacher sTT, class sCC, or in the room view the rows whose
                        ' vRoomNo(1, row) equals sRR, all shifted by Ystart.
                        For x2 = 0 To OwnerForm.XMAX
                            If OwnerForm._Option1_0.Checked = True Then
                                OwnerForm.Disp1(x2, TeDDS.sTT - OwnerForm.Ystart + 1, 0, g2)
                                If TeDDS.sSJ = 2 Then
                                    ' When sSJ is 2, the rows of every CRLT entry of Sentaku(sJJ)
                                    ' are redrawn as well.
                                    For n2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        OwnerForm.Disp1(x2, Sentaku(TeDDS.sJJ).CRLT(n2).intT - OwnerForm.Ystart + 1, 0, g2)
                                    Next
                                End If
                            ElseIf OwnerForm._Option1_1.Checked = True Then
                                OwnerForm.Disp1(x2, TeDDS.sCC - OwnerForm.Ystart + 1, 0, g2)
                                If TeDDS.sSJ = 2 Then
                                    For n2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        OwnerForm.Disp1(x2, Sentaku(TeDDS.sJJ).CRLT(n2).intC - OwnerForm.Ystart + 1, 0, g2)
                                    Next
                                End If
                            ElseIf OwnerForm._Option1_2.Checked = True Then
                                ' vRoomNo(0, 0) holds the number of room rows and vRoomNo(1, row)
                                ' the room number shown on that row.
                                For intl = 1 To OwnerForm.vRoomNo(0, 0)
                                    If TeDDS.sRR = OwnerForm.vRoomNo(1, intl) Then
                                        OwnerForm.Disp1(x2, intl - OwnerForm.Ystart + 1, 0, g2)
                                    End If
                                Next
                                If TeDDS.sSJ = 2 Then
                                    For n2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        For intl = 1 To OwnerForm.vRoomNo(0, 0)
                                            If Sentaku(TeDDS.sJJ).CRLT(n2).intR = OwnerForm.vRoomNo(1, intl) Then
                                                OwnerForm.Disp1(x2, intl - OwnerForm.Ystart + 1, 0, g2)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                                ' With gSPFlgDG equal to 5, every row of the room view is redrawn
                                ' with the value from fRGuide as Disp1's third argument.
                                If gSPFlgDG = 5 Then
                                    For m2 = 1 To OwnerForm.YMAX
                                        OwnerForm.Disp1(x2, m2, OwnerForm.fRGuide(x2, m2, TeDDS.sSJ, TeDDS.sJJ), g2)
                                    Next
                                End If
                            End If
                        Next
                        ' Same row index as in the tooltip code (curOptLesyM + Ystart - 1, or 0 on
                        ' the header row) but not clamped to 1.
                        i1 = (1 - OwnerForm.curOptLesyM - OwnerForm.Ystart) * CInt(OwnerForm.curOptLesyM <> 0)
                        i2 = i1
                        ' i3 keeps its value unless the room view is active and i1 is a valid room
                        ' row, so the sRR tests below only compare properly in that view.
                        If OwnerForm._Option1_2.Checked AndAlso i1 >= 1 AndAlso i1 <= OwnerForm.vRoomNo(0, 0) Then i3 = OwnerForm.vRoomNo(1, i1)
                        ' PictIcnDrg2 is shown when the pointer row differs from the source row in
                        ' the view given by sTC, or, for sTC 0, 1, 2 and 9, in the view that is
                        ' currently checked; PictIcnDrg otherwise.
                        If (TeDDS.sTC = 0 And TeDDS.sTT <> i1) Or (TeDDS.sTC = 1 And TeDDS.sCC <> i2) Or (TeDDS.sTC = 2 And TeDDS.sRR <> i3) Then
                            Cursor.Current = PictIcnDrg2
                        ElseIf TeDDS.sTC = 1 Or TeDDS.sTC = 0 Then
                            If (OwnerForm._Option1_0.Checked = True And TeDDS.sTT <> i1) Or (OwnerForm._Option1_1.Checked = True And TeDDS.sCC <> i2) Then
                                Cursor.Current = PictIcnDrg2
                            Else
                                Cursor.Current = PictIcnDrg
                            End If
                        Else
                            If TeDDS.sTC = 2 Then
                                If (OwnerForm._Option1_2.Checked = True And TeDDS.sRR <> i3) Or (OwnerForm._Option1_1.Checked = True And TeDDS.sCC <> i2) Or (OwnerForm._Option1_0.Checked = True And TeDDS.sTT <> i1) Then
                                    Cursor.Current = PictIcnDrg2
                                Else
                                    Cursor.Current = PictIcnDrg
                                End If
                            ElseIf TeDDS.sTC = 9 Then
                                If (OwnerForm._Option1_0.Checked = True And TeDDS.sTT <> i1) Or (OwnerForm._Option1_1.Checked = True And TeDDS.sCC <> i2) Or (OwnerForm._Option1_2.Checked = True And TeDDS.sRR <> i3) Then
                                    Cursor.Current = PictIcnDrg2
                                Else
                                    Cursor.Current = PictIcnDrg
                                End If
                            Else
                                Cursor.Current = PictIcnDrg
                            End If
                        End If

                        ' The method returns here, so a drag move never reaches the tooltip code
                        ' below.
                        OwnerForm.Pic1.Refresh()
                        Application.DoEvents()
                        ' Pic1MouseMoveBusy is cleared on each path that leaves this method.
                        OwnerForm.Pic1MouseMoveBusy = False
                    End Using


                    Exit Sub
                End If
            ElseIf TeDDS.sCC = 0 And TeDDS.sTT = 0 Then
                Application.DoEvents()
            Else
                If TeDDS.sTC = 2 Then
                    Application.DoEvents()
                End If
            End If


            ' Same row mapping as for columns, clamped to at least 1 so the header row maps to the
            ' first data row.
            i1 = (1 - OwnerForm.curOptLesyM - OwnerForm.Ystart) * (OwnerForm.curOptLesyM <> 0)
            If i1 < 1 Then i1 = 1
            i2 = i1
            i7 = i1

            ' Tooltips are only built when no mouse button is held.
            If MouseArgs.Button = 0 Then
                '
                '先生表
                '
                If OwnerForm._Option1_0.Checked = True Then
                    If i1 <= gintTeach Then
                        '
                        If InTeach2020(i1).DDHH(j)(j3).intNum(0) > 1 Then
                            ' intNum(0) counts the lessons in the cell; above 1 the tooltip gets a
                            ' suffix giving the number of extra ones (3 lessons add 2).
                            str1 = "、ほか" & CStr(InTeach2020(i1).DDHH(j)(j3).intNum(0) - 1)
                        Else
                            str1 = ""
                        End If
                        ' intHOPT(1) of 0 is an empty cell: column 0 shows fstrTTOpt for the row,
                        ' and an iNM value of 90 shows a fixed text instead of a lesson.
                        If InTeach2020(i1).DDHH(j)(j3).intHOPT(1) = 0 Then
                            OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            If j = 0 Then
                                OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, fstrTTOpt(i1))  '担当時限
                            ElseIf Teach(i1).iOPT.iNM(j, j3) = 90 Then
                                OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生禁制")  '禁止
                            End If
                        ElseIf InTeach2020(i1).DDHH(j)(j3).intHOPT(1) < 29 Then
                            ' For intHOPT(1) below 29 the tooltip is built from i2, i3, intj, intk
                            ' and k2 after subiCTNSet, and shows a single lesson when intk is
                            ' positive.
                            OwnerForm.subiCTNSet(InTeach2020(i1).DDHH(j)(j3), InTeach2020(i1).DDHH(j)(j3), 1, i2, i3, intj, i1, intk, k2, i7)
                            If intk > 0 Then OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Lesson(intj).strName) & "、教室:" & Trim(Room(i3).strName) & str1) Else OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                        Else
                            OwnerForm.subiCTNSet(InTeach2020(i1).DDHH(j)(j3), InTeach2020(i1).DDHH(j)(j3), 1, i2, i3, intj, i1, intk, k2, i7)
                            ' For intHOPT(1) of 29 and above the cell names a Sentaku entry k2,
                            ' shown with its Lesson name in brackets; a k2 of 0 clears the
                            ' tooltip.
                            If k2 > 0 Then OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Sentaku(k2).strName) & "(" & Trim(Lesson(intj).strName) & ")、教室:" & Trim(Room(i3).strName) & str1) Else OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                        End If
                    Else
                        OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                    End If
                    '
                    'クラス表
                    '
                ElseIf OwnerForm._Option1_1.Checked = True Then
                    ' Class rows use i2 (equal to i1 here) to index InClass2020; an iNM value of 0
                    ' in an empty cell shows a fixed text.
                    If i1 <= gintClass Then
                        If InClass2020(i2).DDHH(j)(j3).intNum(0) > 1 Then
                            str1 = "、ほか" & CStr(InClass2020(i2).DDHH(j)(j3).intNum(0) - 1)
                        Else
                            str1 = ""
                        End If
                        If InClass2020(i2).DDHH(j)(j3).intHOPT(1) = 0 Then
                            OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            If j = 0 Then
                                OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, fstrCCOpt(i2))
                            ElseIf Class_Renamed(i2).iOPT.iNM(j, j3) = 0 Then
                                OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "授業なし")
                            End If
                        ElseIf InClass2020(i2).DDHH(j)(j3).intHOPT(1) < 29 Then
                            OwnerForm.subiCTNSet(InClass2020(i2).DDHH(j)(j3), InClass2020(i2).DDHH(j)(j3), 3, i2, i3, intj, i1, intk, k2, i7)
                            If intk > 0 Then OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Lesson(intj).strName) & "、教室:" & Trim(Room(i3).strName) & str1) Else OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            ' After the tooltip, subSDisp gets the teacher index from the lesson
                            ' under the pointer.
                            If i1 > 0 Then OwnerForm.subSDisp(i1)
                        Else
                            OwnerForm.subiCTNSet(InClass2020(i2).DDHH(j)(j3), InClass2020(i2).DDHH(j)(j3), 3, i2, i3, intj, i1, intk, k2, i7)
                            If k2 > 0 Then OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Sentaku(k2).strName) & "(" & Trim(Lesson(intj).strName) & ")、教室:" & Trim(Room(i3).strName) & str1) Else OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            If i1 > 0 Then OwnerForm.subSDisp(i1)
                        End If
                    Else
                        OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                    End If
                    '
                Else
                    ' Rows past the last room row are ignored; the busy flag must be cleared
                    ' before this early exit.
                    If i1 > OwnerForm.vRoomNo(0, 0) Then OwnerForm.Pic1MouseMoveBusy = False : Exit Sub '
                    ' vRoomNo(2, row) gives the slot within the cell that this row shows, and it
                    ' indexes intHOPT, intNum, intJnum and intKnum below.
                    i3 = OwnerForm.vRoomNo(1, i1) : intl = OwnerForm.vRoomNo(2, i1)
                    '
                    '教室表
                    '
                    If i3 <= gintRoom Then
                        If InRoom2020(i3).DDHH(j)(j3).intNum(0) > 1 Then
                            str1 = "、ほか" & CStr(InRoom2020(i3).DDHH(j)(j3).intNum(0) - 1)
                        Else
                            str1 = ""
                        End If
                        ' Called before the intHOPT test, so both lesson branches overwrite the
                        ' indexes it sets with values read straight from JUGYO or Sentaku.
                        OwnerForm.subiCTNSet(InRoom2020(i3).DDHH(j)(j3), InRoom2020(i3).DDHH(j)(j3), 4, i2, i3, intj, i1, intk, k2, i7)
                        If InRoom2020(i3).DDHH(j)(j3).intHOPT(1) = 0 Then
                            OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            If j = 0 Then
                                OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, fstrRROpt(i3))
                            ElseIf Room(i3).iOPT.iNM(j, j3) = 0 Then
                                OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "授業なし")
                            End If
                        ElseIf InRoom2020(i3).DDHH(j)(j3).intHOPT(intl) < 29 Then
                            '確定
                            intk = InRoom2020(i3).DDHH(j)(j3).intNum(intl)
                            ' A single lesson comes from JUGYO(intk).CRLT(0); clearing k2 keeps
                            ' only the single-lesson fields in use.
                            i2 = JUGYO(intk).CRLT(0).intC : i3 = JUGYO(intk).CRLT(0).intR : intj = JUGYO(intk).CRLT(0).intL : i1 = JUGYO(intk).CRLT(0).intT : k2 = 0
                            If intk > 0 Then OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Lesson(intj).strName) & "、教室:" & Trim(Room(i3).strName) & str1) Else OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            If i1 > 0 Then OwnerForm.subSDisp(i1)
                        Else
                            '
                            k2 = InRoom2020(i3).DDHH(j)(j3).intNum(intl)
                            ' intn counts slots 1..intl that belong to another lesson, so intm -
                            ' intn counts the earlier slots of this Sentaku entry, up to intl.
                            intm = intl : intn = 0
                            ' The loop variable cR is reused as a slot index here and as a CRLT
                            ' index in the next loop.
                            For cR = 1 To intl
                                If InRoom2020(i3).DDHH(j)(j3).intNum(cR) <> k2 Then intn += 1
                            Next
                            ' Picks the first CRLT entry whose room is i3 and whose jFlg has "○"
                            ' at position intKnum(intl).
                            For cR = 1 To Sentaku(k2).intCRLTMAX
                                ' When slot intl has the same intJnum as slot intl-1, the first
                                ' intl - intn - 1 entries are skipped: with intl = 3 and intn = 0,
                                ' entries 1 and 2 are passed over and matching starts at entry 3.
                                If intm - intn > 1 Then
                                    If InRoom2020(i3).DDHH(j)(j3).intJnum(intl) = InRoom2020(i3).DDHH(j)(j3).intJnum(intl - 1) Then
                                        intm -= 1  '次の小時限使用
                                    Else
                                        If i3 = Sentaku(k2).CRLT(cR).intR Then
                                            If Mid$(Sentaku(k2).CRLT(cR).jFlg, InRoom2020(i3).DDHH(j)(j3).intKnum(intl), 1) = "○" Then Exit For
                                        End If
                                    End If
                                Else
                                    If i3 = Sentaku(k2).CRLT(cR).intR Then
                                        If Mid$(Sentaku(k2).CRLT(cR).jFlg, InRoom2020(i3).DDHH(j)(j3).intKnum(intl), 1) = "○" Then Exit For
                                    End If
                                End If
                            Next
                            ' With no match the For loop leaves cR at intCRLTMAX + 1, so it falls
                            ' back to the last entry.
                            If cR > Sentaku(k2).intCRLTMAX Then cR = Sentaku(k2).intCRLTMAX
                            ' Clearing intk keeps only the Sentaku fields in use for the tooltip.
                            i2 = Sentaku(k2).CRLT(cR).intC : i3 = Sentaku(k2).CRLT(cR).intR : intj = Sentaku(k2).CRLT(cR).intL : i1 = Sentaku(k2).CRLT(cR).intT : intk = 0
                            If k2 > 0 Then OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Sentaku(k2).strName) & "(" & Trim(Lesson(intj).strName) & ")、教室:" & Trim(Room(i3).strName) & str1) Else OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                            If i1 > 0 Then OwnerForm.subSDisp(i1)
                        End If
                    Else
                        OwnerForm.ToolTip1.SetToolTip(OwnerForm.Pic1, "")
                    End If
                End If
            End If

            ' Normal end of the non-drag path, which releases the busy flag for the next move.
            OwnerForm.Pic1MouseMoveBusy = False

        End Sub
    End Class
End Class

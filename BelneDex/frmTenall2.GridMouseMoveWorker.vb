Option Explicit On
Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form
    '
    '
    Partial Friend NotInheritable Class ep
        Public bes As MouseEventArgs, bet As frmTenall2
        ''' <summary>
        ''' Handles one mouse move over Pic1 in the order autoscroll, header highlight, drag
        ''' preview, then hover tooltip. The drag preview ends the call early, so no tooltip is set
        ''' while a lesson is dragged.
        ''' </summary>
        Friend Sub bew()
            '
            Dim Button As Integer = Control.MouseButtons \ &H100000
            ' CInt(True) is -1 in VB, so Abs turns the Shift test into 0 or 1.
            Dim Shift As Integer = Math.Abs(CInt((Control.ModifierKeys And Keys.Shift) = Keys.Shift))
            Dim x As Integer = bes.X
            Dim y As Integer = bes.Y
            '
            If bes.Button = Windows.Forms.MouseButtons.Left And bet Is mdi2020.Instance.ActiveMdiChild Then
                If bet.Enabled = False Then
                    bet.Pic1.Capture = False
                ElseIf x > 0 And x < bet.Pic1.Width Then
                    If y > 0 And y < bet.Pic1.Height Then
                        bet.Pic1.Capture = True
                    Else
                        bet.Pic1.Capture = False
                    End If
                Else
                    bet.Pic1.Capture = False
                End If
            Else
                bet.Pic1.Capture = False
            End If
            ' A visible popITIRAN takes capture back, so that menu keeps receiving the mouse.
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
                ' Scrolls down when y is within 0.6 row of the bottom edge, because Bottom - Top
                ' equals Height. With Height 400 and Ydiff 20, that means y > 388. The third
                ' branch counts moves in the band, so a step happens only on the fourth qualifying
                ' move, which throttles the scroll speed. Value + LargeChange <= Maximum is the
                ' highest value a user can reach on a ScrollBar.
                If bet.IntDRAGMOVE > 2 AndAlso bes.Button = Windows.Forms.MouseButtons.Left AndAlso y + bet.Ydiff * 0.6F + bet.Pic1.Top > bet.Pic1.Bottom AndAlso bet.Vbar.Value + bet.Vbar.LargeChange <= bet.Vbar.Maximum Then
                    bet.Vbar.Value += 1
                    ' The view is redrawn and pumped at once so the new rows appear before this
                    ' move finishes.
                    bet.subYDisp() : bet.Pic1.Refresh() : Application.DoEvents()
                    bet.IntDRAGMOVE = 0
                ElseIf bet.IntDRAGMOVE > 2 AndAlso bes.Button = Windows.Forms.MouseButtons.Left AndAlso y < bet.Ydiff * 1.6F AndAlso bet.Vbar.Value - 1 >= bet.Vbar.Minimum Then
                    bet.Vbar.Value -= 1
                    bet.subYDisp()
                    bet.Pic1.Refresh()
                    Application.DoEvents()
                    bet.IntDRAGMOVE = 0
                ElseIf (bes.Button = Windows.Forms.MouseButtons.Left AndAlso y + bet.Ydiff * 0.6F + bet.Pic1.Top > bet.Pic1.Bottom AndAlso bet.Vbar.Value + bet.Vbar.LargeChange <= bet.Vbar.Maximum) OrElse (bes.Button = Windows.Forms.MouseButtons.Left AndAlso y < bet.Ydiff * 1.6F AndAlso bet.Vbar.Value - 1 >= bet.Vbar.Minimum) Then
                    bet.IntDRAGMOVE += 1S
                End If
            End If
            If Not (gintJyugyo = 0 And gintSJyugyo = 0) Then
                ' Same throttled autoscroll sideways, using Xdiff and Hbar.
                If bet.IntDRAGMOVE > 2 AndAlso bes.Button = Windows.Forms.MouseButtons.Left AndAlso x + bet.Xdiff * 0.6F + bet.Pic1.Left > bet.Pic1.Right AndAlso bet.Hbar.Value + bet.Hbar.LargeChange <= bet.Hbar.Maximum Then
                    bet.Hbar.Value += 1
                    bet.subXDisp() : bet.Pic1.Refresh() : Application.DoEvents()
                    bet.IntDRAGMOVE = 0
                ElseIf bet.IntDRAGMOVE > 2 AndAlso bes.Button = Windows.Forms.MouseButtons.Left AndAlso x < bet.Xdiff * 1.6F AndAlso bet.Hbar.Value - 1 >= bet.Hbar.Minimum Then
                    bet.Hbar.Value -= 1 : bet.subXDisp() : bet.Pic1.Refresh() : Application.DoEvents()
                    bet.IntDRAGMOVE = 0
                ElseIf (bes.Button = Windows.Forms.MouseButtons.Left AndAlso x + bet.Xdiff * 0.6F + bet.Pic1.Left > bet.Pic1.Right AndAlso bet.Hbar.Value + bet.Hbar.LargeChange <= bet.Hbar.Maximum) OrElse (bes.Button = Windows.Forms.MouseButtons.Left AndAlso x < bet.Xdiff * 1.6F AndAlso bet.Hbar.Value - 1 >= bet.Hbar.Minimum) Then
                    bet.IntDRAGMOVE += 1S
                End If
            End If
            TeDDS.Shift = Shift
            '
            intl = 1
            ' Int floors, so x = -5 gives -1, which is clamped to column 0. With x = 130 and Xdiff
            ' = 40 the column is 3. y is not clamped, and -1 is possible.
            bet.curOptLesxM = CInt(Int(x / bet.Xdiff))
            If bet.curOptLesxM < 0 Then bet.curOptLesxM = 0
            bet.curOptLesyM = CInt(Int(y / bet.Ydiff))
            ' (col <> 0) is -1 when true, so the index is col + Xstart - 1. Column 3 with Xstart 5
            ' gives 7, and the header column gives 0.
            j = intNarabiD((1 - bet.curOptLesxM - bet.Xstart) * (bet.curOptLesxM <> 0))
            j3 = intNarabiH((1 - bet.curOptLesxM - bet.Xstart) * (bet.curOptLesxM <> 0))

            ' Headers are highlighted only over a data cell, never over the header row or header
            ' column.
            If bet.curOptLesxM > 0 And bet.curOptLesyM > 0 Then
                DP = False
                Using g As Graphics = Graphics.FromImage(bet.Pic1.Image)
                    ' Zero means no column header is highlighted. A stale highlight is cleared
                    ' before the new column gets one.
                    If bet.HeaderOfGx > 0 Then
                        If bet.HeaderOfGx <> bet.curOptLesxM Then
                            intHx = bet.HeaderOfGx
                            bet.HeaderOfGx = 0
                            bet.Disp1(intHx, 0, 0, g)
                            DP = True
                        End If
                    End If
                    If bet.HeaderOFGy > 0 Then
                        If bet.HeaderOFGy <> bet.curOptLesyM Then
                            intHy = bet.HeaderOFGy
                            bet.HeaderOFGy = 0
                            bet.Disp1(0, intHy, 0, g)
                            DP = True
                        End If
                    End If
                    If bet.HeaderOfGx = 0 Then
                        bet.HeaderOfGx = bet.curOptLesxM
                        bet.Disp1(bet.HeaderOfGx, 0, 0, g)
                        DP = True
                    End If
                    If bet.HeaderOFGy = 0 Then
                        bet.HeaderOFGy = bet.curOptLesyM
                        bet.Disp1(0, bet.HeaderOFGy, 0, g)
                        DP = True
                    End If
                End Using
                ' While a button is held, the drag path does the repaint.
                If bes.Button = 0 Then
                    If DP = True Then bet.Pic1.Refresh()
                End If
            End If

            ' The preview needs a source lesson (sCC and sLL nonzero) and the left button alone.
            If TeDDS.sCC <> 0 And TeDDS.sLL <> 0 And Button = 1 Then
                ' The preview starts once the pointer leaves the pressed cell, comes within
                ' Xdiff/1.2 or Ydiff/1.2 of the right or bottom edge, or moves more than 10 px in
                ' Manhattan distance from (Xon, Yon). From (100,50) to (106,55) counts 11, which
                ' is enough.
                If (bet.curOptLesxM = bet.curOptLesxMS And bet.curOptLesyM = bet.curOptLesyMS And x <= bet.Pic1.Width - bet.Xdiff / 1.2 And y <= bet.Pic1.Height - bet.Ydiff / 1.2) = False Or Math.Abs(bet.Xon - x) + Math.Abs(bet.Yon - y) > 10 Then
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
                    STeianGONext(TEACHTeNA, TenaARI, bet.AnnNo, bet.AnnNo2)
                    gintSIKO = intGX
                    Using g2 As Graphics = Graphics.FromImage(bet.Pic1.Image)
                        ' Every column from 0 to XMAX is redrawn for the source row and, when sSJ
                        ' = 2, for each linked row in Sentaku. The display row is id - Ystart + 1.
                        For x2 = 0 To bet.XMAX
                            If bet._Option1_0.Checked = True Then
                                bet.Disp1(x2, TeDDS.sTT - bet.Ystart + 1, 0, g2)
                                If TeDDS.sSJ = 2 Then
                                    For n2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        bet.Disp1(x2, Sentaku(TeDDS.sJJ).CRLT(n2).intT - bet.Ystart + 1, 0, g2)
                                    Next
                                End If
                            ElseIf bet._Option1_1.Checked = True Then
                                bet.Disp1(x2, TeDDS.sCC - bet.Ystart + 1, 0, g2)
                                If TeDDS.sSJ = 2 Then
                                    For n2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        bet.Disp1(x2, Sentaku(TeDDS.sJJ).CRLT(n2).intC - bet.Ystart + 1, 0, g2)
                                    Next
                                End If
                            ElseIf bet._Option1_2.Checked = True Then
                                ' vRoomNo(0,0) holds the row count and vRoomNo(1,row) the room on
                                ' that row. The source room redraws every matching row, while
                                ' linked rooms redraw only the first match.
                                For intl = 1 To bet.vRoomNo(0, 0)
                                    If TeDDS.sRR = bet.vRoomNo(1, intl) Then
                                        bet.Disp1(x2, intl - bet.Ystart + 1, 0, g2)
                                    End If
                                Next
                                If TeDDS.sSJ = 2 Then
                                    For n2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        For intl = 1 To bet.vRoomNo(0, 0)
                                            If Sentaku(TeDDS.sJJ).CRLT(n2).intR = bet.vRoomNo(1, intl) Then
                                                bet.Disp1(x2, intl - bet.Ystart + 1, 0, g2)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                                ' With gSPFlgDG = 5, every row gets the fRGuide value as its third
                                ' Disp1 argument.
                                If gSPFlgDG = 5 Then
                                    For m2 = 1 To bet.YMAX
                                        bet.Disp1(x2, m2, bet.fRGuide(x2, m2, TeDDS.sSJ, TeDDS.sJJ), g2)
                                    Next
                                End If
                            End If
                        Next
                        ' Same mapping as for columns: row 2 with Ystart 4 gives 5.
                        i1 = (1 - bet.curOptLesyM - bet.Ystart) * CInt(bet.curOptLesyM <> 0)
                        i2 = i1
                        If bet._Option1_2.Checked AndAlso i1 >= 1 AndAlso i1 <= bet.vRoomNo(0, 0) Then i3 = bet.vRoomNo(1, i1)
                        ' PictIcnDrg2 is shown when the hovered row is not the dragged lesson's
                        ' own row for its sTC kind and the selected view. PictIcnDrg is shown
                        ' otherwise.
                        If (TeDDS.sTC = 0 And TeDDS.sTT <> i1) Or (TeDDS.sTC = 1 And TeDDS.sCC <> i2) Or (TeDDS.sTC = 2 And TeDDS.sRR <> i3) Then
                            Cursor.Current = PictIcnDrg2
                        ElseIf TeDDS.sTC = 1 Or TeDDS.sTC = 0 Then
                            If (bet._Option1_0.Checked = True And TeDDS.sTT <> i1) Or (bet._Option1_1.Checked = True And TeDDS.sCC <> i2) Then
                                Cursor.Current = PictIcnDrg2
                            Else
                                Cursor.Current = PictIcnDrg
                            End If
                        Else
                            If TeDDS.sTC = 2 Then
                                If (bet._Option1_2.Checked = True And TeDDS.sRR <> i3) Or (bet._Option1_1.Checked = True And TeDDS.sCC <> i2) Or (bet._Option1_0.Checked = True And TeDDS.sTT <> i1) Then
                                    Cursor.Current = PictIcnDrg2
                                Else
                                    Cursor.Current = PictIcnDrg
                                End If
                            ElseIf TeDDS.sTC = 9 Then
                                If (bet._Option1_0.Checked = True And TeDDS.sTT <> i1) Or (bet._Option1_1.Checked = True And TeDDS.sCC <> i2) Or (bet._Option1_2.Checked = True And TeDDS.sRR <> i3) Then
                                    Cursor.Current = PictIcnDrg2
                                Else
                                    Cursor.Current = PictIcnDrg
                                End If
                            Else
                                Cursor.Current = PictIcnDrg
                            End If
                        End If

                        bet.Pic1.Refresh()
                        Application.DoEvents()
                        ' un is cleared on each path that leaves this method.
                        bet.un = False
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


            ' The header row or any row above it is treated as the first entry.
            i1 = (1 - bet.curOptLesyM - bet.Ystart) * (bet.curOptLesyM <> 0)
            If i1 < 1 Then i1 = 1
            i2 = i1
            i7 = i1

            ' Tooltips are set only while no button is pressed.
            If bes.Button = 0 Then
                '
                '先生表
                '
                If bet._Option1_0.Checked = True Then
                    If i1 <= gintTeach Then
                        '
                        If InTeach2020(i1).DDHH(j)(j3).intNum(0) > 1 Then
                            ' intNum(0) is the lesson count in the cell. A count of 3 adds "、ほか2".
                            str1 = "、ほか" & CStr(InTeach2020(i1).DDHH(j)(j3).intNum(0) - 1)
                        Else
                            str1 = ""
                        End If
                        ' intHOPT(1) = 0 is an empty cell. The tooltip is blanked first, then only
                        ' the j = 0 column or an iNM value of 90 replaces that blank.
                        If InTeach2020(i1).DDHH(j)(j3).intHOPT(1) = 0 Then
                            bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If j = 0 Then
                                bet.ToolTip1.SetToolTip(bet.Pic1, fstrTTOpt(i1))  '担当時限
                            ElseIf Teach(i1).iOPT.iNM(j, j3) = 90 Then
                                bet.ToolTip1.SetToolTip(bet.Pic1, "先生禁制")  '禁止
                            End If
                        ElseIf InTeach2020(i1).DDHH(j)(j3).intHOPT(1) < 29 Then
                            bet.subiCTNSet(InTeach2020(i1).DDHH(j)(j3), InTeach2020(i1).DDHH(j)(j3), 1, i2, i3, intj, i1, intk, k2, i7)
                            ' intk > 0 after subiCTNSet selects the full tooltip. Otherwise it is
                            ' blanked.
                            If intk > 0 Then bet.ToolTip1.SetToolTip(bet.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Lesson(intj).strName) & "、教室:" & Trim(Room(i3).strName) & str1) Else bet.ToolTip1.SetToolTip(bet.Pic1, "")
                        Else
                            bet.subiCTNSet(InTeach2020(i1).DDHH(j)(j3), InTeach2020(i1).DDHH(j)(j3), 1, i2, i3, intj, i1, intk, k2, i7)
                            If k2 > 0 Then bet.ToolTip1.SetToolTip(bet.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Sentaku(k2).strName) & "(" & Trim(Lesson(intj).strName) & ")、教室:" & Trim(Room(i3).strName) & str1) Else bet.ToolTip1.SetToolTip(bet.Pic1, "")
                        End If
                    Else
                        bet.ToolTip1.SetToolTip(bet.Pic1, "")
                    End If
                    '
                    'クラス表
                    '
                ElseIf bet._Option1_1.Checked = True Then
                    If i1 <= gintClass Then
                        If InClass2020(i2).DDHH(j)(j3).intNum(0) > 1 Then
                            str1 = "、ほか" & CStr(InClass2020(i2).DDHH(j)(j3).intNum(0) - 1)
                        Else
                            str1 = ""
                        End If
                        If InClass2020(i2).DDHH(j)(j3).intHOPT(1) = 0 Then
                            bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If j = 0 Then
                                bet.ToolTip1.SetToolTip(bet.Pic1, fstrCCOpt(i2))
                            ElseIf Class_Renamed(i2).iOPT.iNM(j, j3) = 0 Then
                                bet.ToolTip1.SetToolTip(bet.Pic1, "授業なし")
                            End If
                        ElseIf InClass2020(i2).DDHH(j)(j3).intHOPT(1) < 29 Then
                            bet.subiCTNSet(InClass2020(i2).DDHH(j)(j3), InClass2020(i2).DDHH(j)(j3), 3, i2, i3, intj, i1, intk, k2, i7)
                            If intk > 0 Then bet.ToolTip1.SetToolTip(bet.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Lesson(intj).strName) & "、教室:" & Trim(Room(i3).strName) & str1) Else bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If i1 > 0 Then bet.subSDisp(i1)
                        Else
                            bet.subiCTNSet(InClass2020(i2).DDHH(j)(j3), InClass2020(i2).DDHH(j)(j3), 3, i2, i3, intj, i1, intk, k2, i7)
                            If k2 > 0 Then bet.ToolTip1.SetToolTip(bet.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Sentaku(k2).strName) & "(" & Trim(Lesson(intj).strName) & ")、教室:" & Trim(Room(i3).strName) & str1) Else bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If i1 > 0 Then bet.subSDisp(i1)
                        End If
                    Else
                        bet.ToolTip1.SetToolTip(bet.Pic1, "")
                    End If
                    '
                Else
                    ' Rows past the room count end the call here.
                    If i1 > bet.vRoomNo(0, 0) Then bet.un = False : Exit Sub '
                    ' vRoomNo(2,row) is the slot inside the cell that this row shows, so one room
                    ' can span several rows.
                    i3 = bet.vRoomNo(1, i1) : intl = bet.vRoomNo(2, i1)
                    '
                    '教室表
                    '
                    If i3 <= gintRoom Then
                        If InRoom2020(i3).DDHH(j)(j3).intNum(0) > 1 Then
                            str1 = "、ほか" & CStr(InRoom2020(i3).DDHH(j)(j3).intNum(0) - 1)
                        Else
                            str1 = ""
                        End If
                        ' Unlike the teacher and class views, subiCTNSet runs here before the cell
                        ' is classified.
                        bet.subiCTNSet(InRoom2020(i3).DDHH(j)(j3), InRoom2020(i3).DDHH(j)(j3), 4, i2, i3, intj, i1, intk, k2, i7)
                        If InRoom2020(i3).DDHH(j)(j3).intHOPT(1) = 0 Then
                            bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If j = 0 Then
                                bet.ToolTip1.SetToolTip(bet.Pic1, fstrRROpt(i3))
                            ElseIf Room(i3).iOPT.iNM(j, j3) = 0 Then
                                bet.ToolTip1.SetToolTip(bet.Pic1, "授業なし")
                            End If
                        ElseIf InRoom2020(i3).DDHH(j)(j3).intHOPT(intl) < 29 Then
                            '確定
                            intk = InRoom2020(i3).DDHH(j)(j3).intNum(intl)
                            ' Every name shown comes from JUGYO(intk).CRLT(0), and k2 is cleared
                            ' so only intk is used.
                            i2 = JUGYO(intk).CRLT(0).intC : i3 = JUGYO(intk).CRLT(0).intR : intj = JUGYO(intk).CRLT(0).intL : i1 = JUGYO(intk).CRLT(0).intT : k2 = 0
                            If intk > 0 Then bet.ToolTip1.SetToolTip(bet.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Lesson(intj).strName) & "、教室:" & Trim(Room(i3).strName) & str1) Else bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If i1 > 0 Then bet.subSDisp(i1)
                        Else
                            '
                            k2 = InRoom2020(i3).DDHH(j)(j3).intNum(intl)
                            ' intn counts the slots 1..intl that belong to another lesson, so intm
                            ' - intn is how many belong to k2. With intl 3, slots [5,7,7] and k2
                            ' 7, that is 1 and 2.
                            intm = intl : intn = 0
                            For cR = 1 To intl
                                If InRoom2020(i3).DDHH(j)(j3).intNum(cR) <> k2 Then intn += 1
                            Next
                            ' Looks for the Sentaku entry for this room whose jFlg has "○" at
                            ' position intKnum(intl).
                            For cR = 1 To Sentaku(k2).intCRLTMAX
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
                            ' A For loop that ends without Exit For leaves cR at intCRLTMAX + 1,
                            ' so the last entry is used instead.
                            If cR > Sentaku(k2).intCRLTMAX Then cR = Sentaku(k2).intCRLTMAX
                            i2 = Sentaku(k2).CRLT(cR).intC : i3 = Sentaku(k2).CRLT(cR).intR : intj = Sentaku(k2).CRLT(cR).intL : i1 = Sentaku(k2).CRLT(cR).intT : intk = 0
                            If k2 > 0 Then bet.ToolTip1.SetToolTip(bet.Pic1, "先生:" & Trim(Teach(i1).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(i2).strName) & "、科目:" & Trim(Sentaku(k2).strName) & "(" & Trim(Lesson(intj).strName) & ")、教室:" & Trim(Room(i3).strName) & str1) Else bet.ToolTip1.SetToolTip(bet.Pic1, "")
                            If i1 > 0 Then bet.subSDisp(i1)
                        End If
                    Else
                        bet.ToolTip1.SetToolTip(bet.Pic1, "")
                    End If
                End If
            End If

            bet.un = False

        End Sub
    End Class
End Class

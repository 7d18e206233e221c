' Handles mouse input on the lesson grid grdJyu and on the timetable picture Picture1. A
' right-button release over a row opens the lesson popup menu for the selected row range, clamped
' to 1..gintJyugyo. A left-button release stores the clicked cell in COLSEL/ROWSEL and runs
' GrdRen. GrdRen compares that cell with COLI/ROWI, which this code reads but does not set; for a
' drag across period columns it takes an undo step, calls komaCHK.sRenTan, redraws the cell
' symbols and refreshes the teacher and class labels. Picture1_MouseMove turns the pointer into a
' day and hour, layers the lesson, class, room, subject and teacher checks into one code, and sets
' the matching tooltip.
Partial Public Class frmJyugyo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GrdRen sets RenTeach, RenClass and RenNumMax from the first CRLT entry and numMAX of the
    ''' clamped row; RenTeach and RenClass then choose the label texts and the fTJcheck/fCJcheck
    ''' counts.
    ''' </summary>
    Private RenTeach As Integer
    Private RenClass As Integer
    Private RenNumMax As Integer
    Private Picture1MouseMoveBusy As Boolean

    Private Sub grdJyu_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseUp
        Dim pX, pY As Single
        pX = e.X : pY = e.Y
        ' A point at or before the cell's top-left edge is ignored before any grid offset is
        ' added.
        If pX <= 0 Or pY <= 0 Then Exit Sub
        pX = pX + grdJyu.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Left
        pY = pY + grdJyu.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Top
        ' A failing statement after this is skipped and the next one runs.
        On Error Resume Next
        MouseFlg = 0
        ' RowIndex > 0 leaves row 0 and the header row (-1) without a popup.
        If e.Button = MouseButtons.Right And e.RowIndex > 0 Then
            ' Popup　Menu for ①ROW ② COL ③FULL
            GrdFlg = 11 : GrdFlg = 0
            ' The lower of the first and last selected rows becomes MultiJINDEXf; for example, a
            ' selection from row 8 up to row 3 gives f = 3 and t = 8.
            If grdJyu.SelectedCells.Count = 0 Then
                popupDEF1.MultiJINDEXf = e.RowIndex : popupDEF1.MultiJINDEXt = e.RowIndex
            ElseIf grdJyu.SelectedCells(0).RowIndex > grdJyu.SelectedCells(grdJyu.SelectedCells.Count - 1).RowIndex Then
                popupDEF1.MultiJINDEXf = grdJyu.SelectedCells(grdJyu.SelectedCells.Count - 1).RowIndex
                popupDEF1.MultiJINDEXt = grdJyu.SelectedCells(0).RowIndex
            Else
                popupDEF1.MultiJINDEXt = grdJyu.SelectedCells(grdJyu.SelectedCells.Count - 1).RowIndex
                popupDEF1.MultiJINDEXf = grdJyu.SelectedCells(0).RowIndex
            End If
            If popupDEF1.MultiJINDEXt > gintJyugyo Then popupDEF1.MultiJINDEXt = gintJyugyo
            If popupDEF1.MultiJINDEXf <= 0 Then popupDEF1.MultiJINDEXf = 1
            popupDEF1.popJINDEX = popupDEF1.MultiJINDEXf
            grdJyu.Item(e.ColumnIndex, e.RowIndex).Selected = True
            frmJyugyo_Paint(Me, False)
            mdi2020.Instance.popupJyugyo.Show(sender, pX, pY) : mdi2020.Instance.popupJyugyo.BringToFront()
        ElseIf e.Button = MouseButtons.Left Then
            COLSEL = e.ColumnIndex
            ROWSEL = e.RowIndex
            GrdRen()

        End If
        ' Runs after either button, so the hint about dragging "○" to set a run is set again on
        ' every mouse-up.
        Call ToolTip1.SetToolTip(grdJyu, "「○」をドラッグすると「＜＞」連続授業の設定")

    End Sub

    Private Sub GrdRen()
        Dim i, j, rt, KOMA1, KOMA2, KOMA3, KOMA4 As Integer
        Dim ps1, ts1, cs1, ks1 As Integer
        Dim ps2, ts2, cs2, ks2 As Integer
        ' Grid column 6 + j shows period j, so both the anchor column COLI and the clicked column
        ' COLSEL must be period columns.
        If grdJyu.SelectedCells.Count > 0 And COLI > 6 And COLSEL > 6 Then
            rt = ROWI : JCNO = COLI
            If rt > gintJyugyo Then rt = gintJyugyo
            ' A run is set only when the selection's first and last cells are in different period
            ' columns; a single-column selection just refreshes the labels below.
            If (grdJyu.SelectedCells(grdJyu.SelectedCells.Count - 1).ColumnIndex > 6 And grdJyu.SelectedCells(0).ColumnIndex > 6) And grdJyu.SelectedCells(grdJyu.SelectedCells.Count - 1).ColumnIndex <> grdJyu.SelectedCells(0).ColumnIndex Then
                '+++　一個単位　+++
                ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                gintUpdateFlg = 1
                Call ItteModosi.sItteJ(rt)
                ' Columns become period numbers in ascending order; for example, COLI = 9 and
                ' COLSEL = 7 give KOMA1 = 1 and KOMA2 = 3.
                If COLI > COLSEL Then
                    KOMA2 = COLI - 6
                    KOMA1 = COLSEL - 6
                Else
                    KOMA1 = COLI - 6
                    KOMA2 = COLSEL - 6
                End If
                If ROWI > ROWSEL Then
                    KOMA3 = ROWSEL
                    KOMA4 = ROWI
                Else
                    KOMA3 = ROWI
                    KOMA4 = ROWSEL
                End If
                ' Row 0 or the header row ends the method here, after the undo step has already
                ' been taken.
                If KOMA3 <= 0 Then Exit Sub
                For i = KOMA3 To KOMA4
                    ' Each row in KOMA3..KOMA4 gets the same period range, with mode 2.
                    Call komaCHK.sRenTan(i, KOMA1, KOMA2, 2)
                Next i
                ' sJSSETNOKORI runs once, after every row has been changed and before the cells
                ' are redrawn.
                Call sJSSETNOKORI()
                For i = KOMA3 To KOMA4
                    For j = KOMA1 To KOMA2
                        ' The ones digit chooses among four shapes (0 "○"/"確", 1 "＜"/"≪", 2
                        ' "－"/"＝", 3 "＞"/"≫"). Tens 1 or 3 give the single form and tens 2 or 4
                        ' the doubled one. Ones digits 4 to 9 and unlisted values leave the cell
                        ' text as it is.
                        Select Case JUGYO(i).intHOPT(j)
                            Case 14, 15, 16, 17, 18, 19
                            Case 34, 35, 36, 37, 38, 39
                                'Nothing
                            Case 0
                                grdJyu.Item(6 + j, i).Value = ""
                            Case 10, 30
                                grdJyu.Item(6 + j, i).Value = "○"
                            Case 20, 40
                                grdJyu.Item(6 + j, i).Value = "確"
                            Case 11, 31
                                grdJyu.Item(6 + j, i).Value = "＜"
                            Case 21, 41
                                grdJyu.Item(6 + j, i).Value = "≪"
                            Case 12, 32
                                grdJyu.Item(6 + j, i).Value = "－"
                            Case 22, 42
                                grdJyu.Item(6 + j, i).Value = "＝"
                            Case 13, 33
                                grdJyu.Item(6 + j, i).Value = "＞"
                            Case 23, 43
                                grdJyu.Item(6 + j, i).Value = "≫"
                            Case Else
                        End Select
                    Next j
                Next i
                ' Column 0 of the anchor row is cleared once the run is drawn.
                grdJyu.Item(0, ROWI).Value = ""
            End If
            If rt > gintJyugyo Then
                grdJyu.Enabled = True : Exit Sub
            End If
            RenClass = JUGYO(rt).CRLT(0).intC
            RenTeach = JUGYO(rt).CRLT(0).intT
            RenNumMax = JUGYO(rt).numMAX
            ' When fTJcheck returns a positive value the teacher label turns red (OLE &HFF);
            ' otherwise it uses the system text color. ts1 and ts2 feed the count label.
            If fTJcheck(RenTeach, ts1, cs1, ts2, cs2) > 0 Then
                lblT(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            Else
                lblT(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            End If
            ' The range check keeps Teach from being indexed with 0 or with a number above
            ' gintTeach.
            If RenTeach <= gintTeach And RenTeach > 0 Then
                lblT(0).Text = Trim(Teach(RenTeach).strName) & "先生の授業"
            Else
                lblT(0).Text = ""
            End If
            lblT(1).Text = CStr(ts1) & " / " & CStr(ts2)
            If fCJcheck(RenClass, ks1, ps1, ks2, ps2) > 0 Then
                lblC(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            Else
                lblC(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            End If
            ' Same guard for Class_Renamed, using gintClass.
            If RenClass <= gintClass And RenClass > 0 Then
                lblC(0).Text = Trim(Class_Renamed(RenClass).strName) & " の授業"
            Else
                lblC(0).Text = ""
            End If
            lblC(1).Text = CStr(ks1) & " / " & CStr(ks2)
            ' All forms are repainted first, then this form with True.
            Call sfrmPaintALLnMe(Me)
            Call frmJyugyo_Paint(Me, True)
        End If

    End Sub

    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        ' MouseButtons.Left is &H100000, so integer division maps Left to 1, Right to 2 and Middle
        ' to 4.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' DwnFlg is the only state this handler changes.
        DwnFlg = 1
    End Sub

    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' A zero pXX or pYY would divide by zero at the day/hour step, so it exits before the busy
        ' flag is taken.
        If X < 0 Or Y < 0 Or pXX = 0 Or pYY = 0 Then Exit Sub
        ' Picture1MouseMoveBusy blocks re-entry while DoEvents below runs, so every exit after this point must reset
        ' Picture1MouseMoveBusy to False.
        If Picture1MouseMoveBusy = True Then Exit Sub
        Picture1MouseMoveBusy = True
        ' A failing index from here on skips only that statement, so the end of the handler still
        ' resets Picture1MouseMoveBusy.
        On Error Resume Next

        Dim mm, Nn, kk, aa, bb, cc As Integer
        ' The lesson shown is the row of the first selected grid cell; with nothing selected the
        ' flag is released and the handler exits.
        If grdJyu.SelectedCells.Count > 0 Then
            cc = grdJyu.SelectedCells(0).RowIndex
        Else
            Picture1MouseMoveBusy = False : Exit Sub
        End If
        bb = cc
        ' Pixel position maps to 1-based day and hour; for example, pXX = 40 and X = 95 give
        ' Int(2.375) + 1 = 3.
        aa = Int(X / pXX) + 1
        Nn = Int(Y / pYY) + 1
        If aa > gintDay OrElse Nn > gintHour Then
            Picture1MouseMoveBusy = False
            Exit Sub
        End If
        ' kk starts as the raw option value, so values not matched below stay as kk and are what
        ' the later placement loops compare with 1, 9, 30 and 33.
        kk = JUGYO(bb).iOPT(aa, Nn)

        Select Case JUGYO(bb).iOPT(aa, Nn) '授業ＯＰＴ（優先度等）

            Case 10
                kk = 2
                ToolTip1.SetToolTip(Picture1, "授業が配置されています")
            Case 11, 12, 13
                kk = 58
                ToolTip1.SetToolTip(Picture1, "授業が配置されています")
            Case 20
                kk = 6 '内容表示
                ToolTip1.SetToolTip(Picture1, "確定授業として配置されています")
            Case 21, 22, 23
                kk = 62
                ToolTip1.SetToolTip(Picture1, "確定授業として配置されています")
            Case 40
                kk = 4
                ToolTip1.SetToolTip(Picture1, "確定選択授業として配置されています")
            Case 41, 42, 43
                kk = 60 '内容表示
                ToolTip1.SetToolTip(Picture1, "確定選択授業として配置されています")
            Case 90, 91
                kk = 41
                ToolTip1.SetToolTip(Picture1, "科目の禁制時間です")
            Case 99
                kk = 49
                ToolTip1.SetToolTip(Picture1, "先生の禁制時間です")
            Case Else
        End Select

        ' A class option of 0, 90 or 99 overrides everything above with 100.
        Select Case Class_Renamed(JUGYO(bb).CRLT(0).intC).iOPT.iNM(aa, Nn) 'クラスのインデックス
            Case 0, 90, 99
                kk = 100
                ToolTip1.SetToolTip(Picture1, "ここには授業が配置できません")
            Case Else
        End Select
        ' intNum(0) holds how many placements the class has in this slot; entries 1..intNum(0) of
        ' intHOPT are examined.
        If InClass2020(JUGYO(bb).CRLT(0).intC).DDHH(aa)(Nn).intNum(0) > 0 Then
            For mm = 1 To InClass2020(JUGYO(bb).CRLT(0).intC).DDHH(aa)(Nn).intNum(0)
                Select Case InClass2020(JUGYO(bb).CRLT(0).intC).DDHH(aa)(Nn).intHOPT(mm)
                    Case 20 To 23 'クラス（確定）
                        If kk = 1 Or kk = 9 Then
                            kk = 30 '内容表示
                            ToolTip1.SetToolTip(Picture1, "クラスに他の確定授業が配置されています")
                        End If
                    Case 30 To 33 'クラス（連続）
                        If kk = 1 Or kk = 9 Or kk = 30 Then
                            kk = 27 '内容表示
                            ToolTip1.SetToolTip(Picture1, "クラスに他の選択授業が配置されています")
                        End If
                    Case 40 To 43 'クラス（確定）
                        If kk = 1 Or kk = 9 Or kk = 30 Then
                            kk = 31 '内容表示
                            ToolTip1.SetToolTip(Picture1, "クラスに他の確定の選択授業が配置されています")
                        End If
                    Case Else
                End Select
            Next
        End If

        ' Room, subject and teacher checks build on each other: a blocked class (100) plus a
        ' blocked room gives 210, while a blocked room alone gives 200.
        Select Case Room(JUGYO(bb).CRLT(0).intR).iOPT.iNM(aa, Nn)
            Case 0, 90, 99
                If kk = 100 Then
                    kk = 210 : ToolTip1.SetToolTip(Picture1, "ここには授業が配置できません")
                Else
                    kk = 200 : ToolTip1.SetToolTip(Picture1, "指定された教室が使用できません")
                End If
            Case Else
        End Select
        ' Subject codes keep the earlier result: 100 → 410, 210 → 430, 200 → 420, and anything
        ' else becomes 400.
        Select Case Lesson(JUGYO(bb).CRLT(0).intL).iOPT.iNM(aa, Nn)
            Case 0, 90, 99
                If kk = 100 Then
                    kk = 410 : ToolTip1.SetToolTip(Picture1, "ここには授業が配置できません")
                ElseIf kk = 210 Then
                    kk = 430 : ToolTip1.SetToolTip(Picture1, "ここには授業が配置できません")
                ElseIf kk = 200 Then
                    kk = 420 : ToolTip1.SetToolTip(Picture1, "指定された教室が使用できません")
                Else
                    kk = 400 : ToolTip1.SetToolTip(Picture1, "科目の禁制時間です")
                End If
            Case Else
        End Select
        ' Teacher codes combine with earlier blocks; for example, 210 becomes 1010 through the +=
        ' 800 branch, and 400 becomes 840. Any other value, 420 included, becomes 800.
        Select Case Teach(JUGYO(bb).CRLT(0).intT).iOPT.iNM(aa, Nn)
            Case 0, 90, 99
                If kk = 100 Then
                    kk = 810 : ToolTip1.SetToolTip(Picture1, "ここには授業が配置できません")
                ElseIf kk = 210 Or kk = 410 Or kk = 430 Then
                    kk += 800 : ToolTip1.SetToolTip(Picture1, "ここには授業が配置できません")
                ElseIf kk = 200 Then
                    kk = 820 : ToolTip1.SetToolTip(Picture1, "指定された教室が使用できません")
                ElseIf kk = 400 Then
                    kk = 840 : ToolTip1.SetToolTip(Picture1, "先生と科目の禁制時間です")
                Else
                    kk = 800 : ToolTip1.SetToolTip(Picture1, "先生の禁制時間です")
                End If
            Case Else
        End Select
        ' Teacher placements in the slot are checked the same way as the class ones, but only
        ' while kk is still 1, 9, 30 or 33.
        If InTeach2020(JUGYO(bb).CRLT(0).intT).DDHH(aa)(Nn).intNum(0) > 0 Then
            For mm = 1 To InTeach2020(JUGYO(bb).CRLT(0).intT).DDHH(aa)(Nn).intNum(0)
                Select Case InTeach2020(JUGYO(bb).CRLT(0).intT).DDHH(aa)(Nn).intHOPT(mm)
                    Case 20 To 23 '先生（確定）
                        If kk = 1 Or kk = 9 Or kk = 33 Then
                            kk = 26 '内容表示
                            ToolTip1.SetToolTip(Picture1, "先生に他の確定授業が配置されています")
                        End If
                    Case 30 To 33 '先生（連続）
                        If kk = 1 Or kk = 9 Or kk = 30 Or kk = 33 Then
                            kk = 27 '内容表示
                            ToolTip1.SetToolTip(Picture1, "先生に他の選択授業が配置されています")
                        End If
                    Case 40 To 43 '先生（確定）
                        If kk = 1 Or kk = 9 Or kk = 30 Or kk = 33 Then
                            kk = 28 '内容表示
                            ToolTip1.SetToolTip(Picture1, "先生に他の選択の確定授業が配置されています")
                        End If
                    Case Else
                End Select
            Next
        End If

        ' Lets the tooltip repaint; a MouseMove raised during this call returns at the Picture1MouseMoveBusy check.
        System.Windows.Forms.Application.DoEvents()

        ' Releasing the flag here lets the next MouseMove run the checks again.
        Picture1MouseMoveBusy = False
    End Sub

End Class

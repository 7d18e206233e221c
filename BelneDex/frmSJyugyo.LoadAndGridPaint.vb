' Shows and edits one group of combined lesson rows at a time, taken from Sentaku(SNo). Each grid
' row below the hidden header row is one CRLT entry: its teacher, lesson, class and room names, a
' count, and 32 numbered columns (grid columns 8 to 39) marked from its jFlg string. Load sets up
' the captions, combo lists and window size, and selects group 1 when any group exists. It then
' calls frmSJyugyo_Paint and replays a cell click on row 1. Paint refreshes the shared lists and
' labels and passes the rows to GridRenew, which rewrites a row only when its hidden column 0 does
' not already hold the row number. sFin is False while Paint runs, and Resize does nothing until
' it is True again.
Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form stays disabled until the last step, so user input cannot reach the handlers while
    ''' the grid is only partly built.
    ''' </summary>
    Private Sub frmSJyugyo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Integer

        Me.Enabled = False
        ' Each flag starts at -1 and is passed, with its combo, to the matching CHG call here and
        ' again on every Paint.
        CCHGFlg0 = -1
        RCHGFlg0 = -1
        LCHGFlg0 = -1
        TCHGFlg0 = -1
        MouseFlg = 0
        SentakuCHG()
        ClassCHG(comboC, CCHGFlg0)
        RoomCHG(comboR, RCHGFlg0)
        LessonCHG(comboL, LCHGFlg0)
        TeachCHG(comboT, TCHGFlg0)
        ' Row 0 holds the column captions and is hidden later by Paint and GridRenew; the entry
        ' rows are added below it once a group is chosen.
        grdSJyu.RowCount = 1
        DGVRowH(grdSJyu, 16)
        grdSJyu.Columns(0).Visible = False
        grdSJyu.Item(1, 0).Value = "授業ID"
        grdSJyu.Item(2, 0).Value = "先生"
        grdSJyu.Item(3, 0).Value = "科目"
        grdSJyu.Item(4, 0).Value = "クラス"
        grdSJyu.Item(5, 0).Value = "教室"
        grdSJyu.Item(6, 0).Value = "時数"
        ToolTip1.SetToolTip(grdSJyu, "選択科目ごとに授業の組み合わせを設定します")
        ComboN.Enabled = False
        ComboN.Items.Clear()
        ComboN.Items.Insert(0, "未設定")
        ' Column i is captioned i - 7, so column 8 shows "1" and column 39 shows "32". ComboN gets
        ' the same numbers after "未設定" at index 0, so an index equals the number it shows.
        For i = 8 To 39
            grdSJyu.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grdSJyu.Columns.Item(i).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            grdSJyu.Item(i, 0).Value = CStr(i - 7)
            ComboN.Items.Insert(i - 7, CStr(i - 7))
        Next i
        Me.Width = 527
        ' Resize stores fifteen times the height, and multiplying by 1/15 gives it back: a window
        ' left 400 high stores 6000, and the next Load sets 6000 × 0.0667 = 400. With no stored
        ' size, 380 is divided by the system font ratio.
        If SentakYSize > 0 Then
            Me.Height = CInt(0.06666666666666667 * SentakYSize)
        Else
            Me.Height = CInt(380 / GSngSysFntHRatio)
        End If
        ComboN.Visible = True
        ComboN.Enabled = True
        ' The grid gets the header row, intCRLTMAX entry rows and one spare blank row, so 5
        ' entries give 7 rows. SNo = -1 makes Paint return early.
        If gintSJyugyo > 0 Then
            SNo = 1
            grdSJyu.RowCount = Sentaku(SNo).intCRLTMAX + 2
            _Command3_0.Enabled = True
            ComboS.SelectedIndex = 1
            ' Because an index equals its number, numMAX selects the item showing that number, or
            ' "未設定" when it is 0.
            ComboN.SelectedIndex = Sentaku(SNo).numMAX
        Else
            _Command3_0.Enabled = False
            SNo = -1
        End If
        Call sGetRegS()

        ' PreventDoublePainted stays True through the Paint call and the replayed click below, and
        ' is cleared straight after them.
        PreventDoublePainted = True
        Call frmSJyugyo_Paint(Me)

        ' Replays a left press and release on column 8, row 1, so the handlers of a real click run
        ' once for the first entry; CellMouseDown records COLI = 8 and ROWI = 1.
        If grdSJyu.RowCount > 1 Then
            If grdSJyu.ColumnCount > 7 Then
                grdSJyu.ClearSelection()
                grdSJyu.Item(1, 1).Selected = True
                grdSJyu_CellMouseDown(grdSJyu, New DataGridViewCellMouseEventArgs(8, 1, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
                grdSJyu_CellMouseUp(grdSJyu, New DataGridViewCellMouseEventArgs(8, 1, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            End If
        End If
        PreventDoublePainted = False
        sFin = True


        ' The guide text opens only while MESfrmSJyugyo is 0; setting it to 1 keeps later loads
        ' from showing it again.
        If MESfrmSJyugyo = 0 Then
            gstrGuideMES(1) = "選択・合同・展開・ＴＴ授業の登録や修正、削除などを行います。" + vbCr + vbCr _
                + "一度に表示される明細の組み合わせが一緒に授業される授業になります、○印のありなしで授業のありなしとなります。" + vbCr + vbCr _
                + "「確定授業設定ウインドウ」をクリックして確定授業として配置したり、確定を解除したり、残り駒に戻したりできます。" + vbCr + vbCr _
                + "他の選択授業を表示するには、「選択授業Jump」や「次へ」「前へ」ボタンをクリックして下さい"
            gintGuideFLG = 1 : frmAutoReport.Instance.Visible = True : gintGuideNum = 0
            MESfrmSJyugyo = 1
        End If

        Me.Enabled = True

    End Sub

    Private Sub frmSJyugyo_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        ' MouseFlg holds the mouse state: 1 after a press, 2 while moving, 0 after release. The
        ' grid's CellMouseDown also sets it to 1.
        MouseFlg = 1

    End Sub

    Private Sub frmSJyugyo_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        MouseFlg = 2

    End Sub

    Private Sub frmSJyugyo_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        MouseFlg = 0
    End Sub

    ''' <summary>
    ''' Brings the form back in step after groups were added, removed or reordered elsewhere, as the
    ''' repaint of every window does (FrmTHREAD); SentakuCHG2 keeps SNo within the groups.
    ''' </summary>
    Private Sub frmSJyugyo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.DoubleClick
        ' SentakuCHG2 runs first, so SNo is already in range when grdSJyu_ALL and Paint index
        ' Sentaku(SNo).
        SentakuCHG2()
        grdSJyu_ALL()
        frmSJyugyo_Paint(Me)
    End Sub

    ''' <summary>
    ''' Called from Load, the double click and other handlers. Each call reruns the five list
    ''' refreshes before reading Sentaku(SNo), and on success it ends with a layout resume and a
    ''' Refresh.
    ''' </summary>
    Public Sub frmSJyugyo_Paint(ByVal eventSender As System.Object)
        Dim RowI, I, ST, ED, KAKU As Integer
        Dim CK, TK As Integer
        Dim CF, CE, TF, TE, CT, CR, RF, RE As Integer
        ' Any exception is swallowed, after the layout is resumed and sFin is set again, so Resize
        ' keeps working.
        Try
            sFin = False
            Me.SuspendLayout()
            SentakuCHG()
            ClassCHG(comboC, CCHGFlg0)
            RoomCHG(comboR, RCHGFlg0)
            LessonCHG(comboL, LCHGFlg0)
            TeachCHG(comboT, TCHGFlg0)
            ' With no group (SNo -1) or no rows, only the header row is hidden; the labels and
            ' buttons keep whatever they showed before.
            If grdSJyu.RowCount < 1 Or SNo < 0 Then
                Me.ResumeLayout()
                grdSJyu.Rows(0).Visible = False
                sFin = True
                Exit Sub
            End If
            ' SNo 0 passes the check above but leaves _Command3_0 disabled.
            If SNo > 0 Then
                _Command3_0.Enabled = True
            Else
                _Command3_0.Enabled = False
            End If
            ' A JCNO of 7 or less is moved to 8, the first numbered column, so the highlight never
            ' lands on a text column.
            If JCNO <= 7 Then JCNO = 8
            If ComboN.SelectedIndex <> Sentaku(SNo).numMAX Then
                ComboN.Enabled = False
                ComboN.SelectedIndex = Sentaku(SNo).numMAX
                ComboN.Enabled = True
            End If
            TextRY1.Text = Sentaku(SNo).strName1
            TextRY2.Text = Sentaku(SNo).strName2
            If gintSColorFlg > 0 Then
                Command9.Enabled = True
                If Sentaku(SNo).lngColor = 0 Then
                    ComboS.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
                Else
                    ComboS.ForeColor = System.Drawing.ColorTranslator.FromOle(Sentaku(SNo).lngColor)
                End If
            Else
                Command9.Enabled = False
                ComboS.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
            End If
            ' FindStringExact gives -1 for no match. Requiring more than 0 also leaves the
            ' selection alone when the name matches item 0.
            If ComboZ.FindStringExact(Sentaku(SNo).JName(0)) > 0 Then ComboZ.SelectedIndex = ComboZ.FindStringExact(Sentaku(SNo).JName(0))
            ' Every row from 1 to the last, spare row included, is handed over; GridRenew skips
            ' the rows whose marker is already current.
            ST = 1 : ED = grdSJyu.RowCount - 1
            Call GridRenew(ST, ED)
            If grdSJyu.RowCount > 0 Then grdSJyu.Rows(0).Visible = False
            ' KAKU chooses the entry whose class and teacher drive the labels: the first selected
            ' cell's row, or row 1 when nothing is selected or the selection is on the header row.
            If grdSJyu.SelectedCells.Count > 0 Then
                KAKU = grdSJyu.SelectedCells(0).RowIndex
                If KAKU <= 0 And grdSJyu.RowCount > 1 Then KAKU = 1
            Else
                KAKU = 1
            End If
            CK = Sentaku(SNo).CRLT(KAKU).intC
            TK = Sentaku(SNo).CRLT(KAKU).intT
            RowI = Sentaku(SNo).numMAX
            ' A positive result from fTJcheck turns the teacher label red. _lblT_1 then shows CE
            ' and TF as they stand after this call; fCJcheck likewise feeds CR and RF to _lblC_1.
            If fTJcheck(TK, CF, CE, TF, TE) > 0 Then
                _lblT_0.ForeColor = System.Drawing.ColorTranslator.FromOle(vbRed)
            Else
                _lblT_0.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            End If
            ' A name is shown only for an index from 1 to gintTeach; 0 or a larger index blanks
            ' the label. Classes follow the same rule with gintClass.
            If TK <= gintTeach And TK > 0 Then
                _lblT_0.Text = Trim(Teach(TK).strName) & "先生の授業"
            Else
                _lblT_0.Text = ""
            End If
            _lblT_1.Text = CE & " / " & TF
            If fCJcheck(CK, CT, CR, RF, RE) > 0 Then
                _lblC_0.ForeColor = System.Drawing.ColorTranslator.FromOle(vbRed)
            Else
                _lblC_0.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            End If
            If CK <= gintClass And CK > 0 Then
                _lblC_0.Text = Trim(Class_Renamed(CK).strName) & " の授業"
            Else
                _lblC_0.Text = ""
            End If
            _lblC_1.Text = CR & " / " & RF
            _lblK_1.Text = CStr(gintSJyugyo)
            Call Picture1_Paint(Picture1)
            ' Command6 needs ItteCount above 0. Command7 is off when ItteCountMAX is 0 or
            ' ItteCount has reached it.
            If ItteCount > 0 Then
                Command6.Enabled = True
            Else
                Command6.Enabled = False
            End If
            If ItteCountMAX = 0 Or ItteCount = ItteCountMAX Then
                Command7.Enabled = False
            Else
                Command7.Enabled = True
            End If
            ' The captions and number-column styles are set again on every Paint, with the same
            ' values as in Load.
            grdSJyu.Item(1, 0).Value = "授業ID"
            grdSJyu.Item(2, 0).Value = "先生"
            grdSJyu.Item(3, 0).Value = "科目"
            grdSJyu.Item(4, 0).Value = "クラス"
            grdSJyu.Item(5, 0).Value = "教室"
            grdSJyu.Item(6, 0).Value = "時数"
            For I = 8 To 39
                grdSJyu.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grdSJyu.Columns.Item(I).DefaultCellStyle.WrapMode = DataGridViewTriState.True

                grdSJyu.Item(I, 0).Value = CStr(I - 7)
            Next I

            ' sFin turns True before SenPrepare runs, so Resize events raised from this point on
            ' are handled.
            sFin = True
            Call SenPrepare()
            ' A non-empty DisabledJnums gives ComboN a highlight background; Nothing or an empty
            ' list gives white.
            If Sentaku(SNo).DisabledJnums IsNot Nothing AndAlso Sentaku(SNo).DisabledJnums.Count > 0 Then
                ComboN.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFBFFF)
            Else
                ComboN.BackColor = System.Drawing.Color.White
            End If
            Me.ResumeLayout(True)
            Me.Refresh()

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.ToString())
            Me.ResumeLayout(True)
            sFin = True
        End Try
    End Sub

    ''' <summary>
    ''' Rows 1 to intCRLTMAX are filled from CRLT(I), and rows beyond that are blanked. Column 0 is
    ''' a marker: a row is rewritten only when it does not already hold CStr(I), so clearing column
    ''' 0 forces a refill. Every row in range gets the JCNO highlight set again, in every branch.
    ''' </summary>
    Private Sub GridRenew(ByVal igrdST As Integer, ByVal igrdED As Integer)
        Dim I, II, IJ As Integer
        Dim N As Short
        Dim igrdS As Integer
        Dim igrdE As Integer
        igrdS = igrdST
        igrdE = igrdED

        ' The group checkbox and the JyuGroup panel follow bolGroupEnabled of the shown group.
        If Sentaku(SNo).bolGroupEnabled Then
            ChkGroup.Checked = True
            JyuGroup.Visible = True
        Else
            ChkGroup.Checked = False
            JyuGroup.Visible = False
        End If

        For I = igrdS To igrdE

            ' A row already marked with its number keeps its text and goes to the last branch,
            ' which only resets the highlight.
            If grdSJyu.Item(0, I).Value <> CStr(I) And I <= Sentaku(SNo).intCRLTMAX Then

                grdSJyu.Item(0, I).Value = CStr(I)
                grdSJyu.Item(1, I).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                grdSJyu.Item(1, I).Value = Trim(Sentaku(SNo).JName(I))
                Select Case gintJColorFlg
                    Case 0
                        grdSJyu.Item(1, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
                    Case 1
                        grdSJyu.Item(1, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Sentaku(SNo).CRLT(I).intC).lngColor)
                    Case 2
                        grdSJyu.Item(1, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Room(Sentaku(SNo).CRLT(I).intR).lngColor)
                    Case 3
                        grdSJyu.Item(1, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Sentaku(SNo).CRLT(I).intL).lngColor)
                    Case 4
                        grdSJyu.Item(1, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(SNo).CRLT(I).intT).lngColor)
                End Select
                ' An index of 0 or above gintTeach is written back into Sentaku as 0, so the
                ' stored data is changed, not just the display. The cell gets the highlight
                ' background, and the name and colour come from Teach(0). Lesson, class and room
                ' follow the same rule.
                If Sentaku(SNo).CRLT(I).intT = 0 Or Sentaku(SNo).CRLT(I).intT > gintTeach Then
                    grdSJyu.Item(2, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFBFFF)
                    Sentaku(SNo).CRLT(I).intT = 0
                Else
                    grdSJyu.Item(2, I).Style.BackColor = System.Drawing.SystemColors.Window
                End If
                If gintTColorFlg > 0 Then
                    grdSJyu.Item(2, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(SNo).CRLT(I).intT).lngColor)
                Else
                    grdSJyu.Item(2, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
                End If
                grdSJyu.Item(2, I).Value = Trim(Teach(Sentaku(SNo).CRLT(I).intT).strName)
                If Sentaku(SNo).CRLT(I).intL = 0 Or Sentaku(SNo).CRLT(I).intL > gintLesson Then
                    grdSJyu.Item(3, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFBFFF)
                    Sentaku(SNo).CRLT(I).intL = 0
                Else
                    grdSJyu.Item(3, I).Style.BackColor = System.Drawing.SystemColors.Window
                End If
                If gintLColorFlg > 0 Then
                    grdSJyu.Item(3, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Sentaku(SNo).CRLT(I).intL).lngColor)
                Else
                    grdSJyu.Item(3, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
                End If

                grdSJyu.Item(3, I).Value = Trim(Lesson(Sentaku(SNo).CRLT(I).intL).strName)
                If Sentaku(SNo).CRLT(I).intC = 0 Or Sentaku(SNo).CRLT(I).intC > gintClass Then
                    grdSJyu.Item(4, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFBFFF)
                    Sentaku(SNo).CRLT(I).intC = 0
                Else
                    grdSJyu.Item(4, I).Style.BackColor = System.Drawing.SystemColors.Window
                End If
                If gintCColorFlg > 0 Then
                    grdSJyu.Item(4, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Sentaku(SNo).CRLT(I).intC).lngColor)
                Else
                    grdSJyu.Item(4, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
                End If
                grdSJyu.Item(4, I).Value = Trim(Class_Renamed(Sentaku(SNo).CRLT(I).intC).strName)
                If Sentaku(SNo).CRLT(I).intR = 0 Or Sentaku(SNo).CRLT(I).intR > gintRoom Then
                    grdSJyu.Item(5, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFBFFF)
                    Sentaku(SNo).CRLT(I).intR = 0
                Else
                    grdSJyu.Item(5, I).Style.BackColor = System.Drawing.SystemColors.Window
                End If
                If gintRColorFlg > 0 Then
                    grdSJyu.Item(5, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(Room(Sentaku(SNo).CRLT(I).intR).lngColor)
                Else
                    grdSJyu.Item(5, I).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(vbBlack)
                End If
                grdSJyu.Item(5, I).Value = Trim(Room(Sentaku(SNo).CRLT(I).intR).strName)
                II = 0
                grdSJyu.Item(7, I).Value = CStr(Sentaku(SNo).CRLT(I).intG)
                II = 0
                For IJ = 1 To 32
                    ' JCNO is highlighted on rows before the last grid row, and on the last row
                    ' only when it is the last entry. With 5 entries and 7 rows, I < 6 covers rows
                    ' 1 to 5, so spare row 6 stays plain.
                    If JCNO = 7 + IJ And I > 0 And (I < grdSJyu.RowCount - 1 Or I = Sentaku(SNo).intCRLTMAX) Then
                        grdSJyu(7 + IJ, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                    Else
                        grdSJyu(7 + IJ, I).Style.BackColor = System.Drawing.SystemColors.Window
                    End If

                    ' Character IJ of jFlg being "○" selects a mark from intHOPT(IJ). Pairs such
                    ' as 10 and 30 give the same mark, and a value not listed leaves the cell's
                    ' old text in place.
                    If Mid(Sentaku(SNo).CRLT(I).jFlg, IJ, 1) = "○" Then
                        N = Sentaku(SNo).intHOPT(IJ)

                        Select Case N
                            Case 0, 1
                                grdSJyu(7 + IJ, I).Value = ""
                            Case 10, 30
                                grdSJyu(7 + IJ, I).Value = "○"
                            Case 20, 40
                                grdSJyu(7 + IJ, I).Value = "確"
                            Case 21, 41
                                grdSJyu(7 + IJ, I).Value = "≪"
                            Case 23, 43
                                grdSJyu(7 + IJ, I).Value = "≫"
                            Case 12, 32
                                grdSJyu(7 + IJ, I).Value = "－"
                            Case 22, 42
                                grdSJyu(7 + IJ, I).Value = "＝"
                            Case 11, 31
                                grdSJyu(7 + IJ, I).Value = "＜"
                            Case 13, 33
                                grdSJyu(7 + IJ, I).Value = "＞"
                        End Select

                        ' II counts every "○", including those whose intHOPT is 0 or 1 and whose
                        ' cell shows blank, so the count can exceed the marks shown.
                        II = II + 1
                    Else
                        grdSJyu(7 + IJ, I).Value = ""
                    End If
                Next IJ

                ' A jFlg with "○" at positions 1, 4 and 9 gives "3" here.
                grdSJyu.Item(6, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                grdSJyu.Item(6, I).Value = CStr(II)
            Else
                ' A row beyond intCRLTMAX, such as the spare row or a row left from a larger
                ' group, is blanked once and then marked so it is not blanked again.
                If grdSJyu.Item(0, I).Value <> CStr(I) And I > Sentaku(SNo).intCRLTMAX Then
                    grdSJyu.Item(0, I).Value = CStr(I)
                    grdSJyu.Item(1, I).Value = ""
                    grdSJyu.Item(2, I).Value = ""
                    grdSJyu.Item(3, I).Value = ""
                    grdSJyu.Item(4, I).Value = ""
                    grdSJyu.Item(5, I).Value = ""
                    grdSJyu.Item(6, I).Value = ""
                    grdSJyu.Item(7, I).Value = ""
                    For IJ = 1 To 32
                        grdSJyu(7 + IJ, I).Value = ""
                        If JCNO = 7 + IJ And I > 0 And (I < grdSJyu.RowCount - 1 Or I = Sentaku(SNo).intCRLTMAX) Then
                            grdSJyu(7 + IJ, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                        Else
                            grdSJyu(7 + IJ, I).Style.BackColor = System.Drawing.SystemColors.Window
                        End If
                    Next
                Else
                    For IJ = 1 To 32
                        If JCNO = 7 + IJ And I > 0 And (I < grdSJyu.RowCount - 1 Or I = Sentaku(SNo).intCRLTMAX) Then
                            grdSJyu(7 + IJ, I).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                        Else
                            grdSJyu(7 + IJ, I).Style.BackColor = System.Drawing.SystemColors.Window
                        End If
                    Next
                End If
            End If
        Next I
        DGVHead(grdSJyu)
        ' The header row is hidden again after DGVHead.
        grdSJyu.Rows(0).Visible = False
    End Sub


    ''' <summary>
    ''' Ignored while Paint runs (sFin False) and when fifteen times the height is under 2100 or
    ''' fifteen times the width is under 3000, that is, a height under 140 or a width under 200.
    ''' </summary>
    Public Sub frmSJyugyo_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        If Not sFin Then Exit Sub
        If 15 * Me.Height < 2100 Then Exit Sub
        If 15 * Me.Width < 3000 Then Exit Sub

        Try
            ' Estimates the rows that fit: a grid 300 high with a 9 point font gives 15 × 300 / 9
            ' / 22 ≈ 22.7, Int gives 22, less 1 gives 21.
            iJYUCount = Int(15 * grdSJyu.Height / grdSJyu.Font.SizeInPoints / 22!) - 1

            ' Stored before the Visible check, so a resize while hidden still updates the size
            ' that Load reads back.
            Define.SentakYSize = 15 * Me.Height
            If Not Visible Then Exit Sub
            PictY_Paint(PicY)
            PictJ_Paint(PicJ)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub frmSJyugyo_FormClosing(eventSender As Object, eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Any error while saving is swallowed, so the form still closes.
            Call sSaveRegS()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grdSJyu_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdSJyu.CellMouseDown
        MouseFlg = 1
        ' MouseFlg is set for any press, but COLI and ROWI change only for cells outside the
        ' header row and column 0.
        If e.RowIndex > 0 And e.ColumnIndex > 0 Then
            COLI = e.ColumnIndex : ROWI = e.RowIndex
        End If
    End Sub

    Private Sub grdSJyu_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdSJyu.CellMouseDoubleClick
        ' Double clicks on the header row are dropped; the column index is passed on unchanged,
        ' column 0 included.
        If e.RowIndex <= 0 Then Exit Sub
        Call grdSJyu_DblClick(e.ColumnIndex, e.RowIndex)
    End Sub

End Class

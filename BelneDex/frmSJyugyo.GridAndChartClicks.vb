' Handles input on a grid of elective rows and pieces and on a day-by-period picture. A
' double-click, Enter or F2 on grdSJyu either opens an in-place editor over a row's name, teacher,
' subject, class, room or group cell, or toggles a piece cell. A click past the last row appends
' rows. A grid mouse-up shows the row popup on a right click; on a left click it applies a range
' of pieces and refreshes the teacher and class tally labels. Clicks on Picture1 place, release or
' unfix a block of pieces at a day and period. Each change to Sentaku(SNo) first calls sItteS(SNo)
' and bumps TesuCNT and ItteCount, and the redraws are guarded by PreventDoublePainted.
Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called by the key handlers too, with the first selected cell. Colin 1 to 7 opens an editor
    ''' over the cell, and Colin 8 to 39 is piece Colin - 7.
    ''' </summary>
    Private Sub grdSJyu_DblClick(ByVal Colin As Integer, ByVal Rowin As Integer)

        Dim KYC As Integer
        Dim i, j, pyc As Integer
        Dim mono As Integer '強制的に固定した科目番号
        Dim Jcnt As Integer

        If Rowin = 0 Then Exit Sub

        Try
            ' GrdFlg is 1 only while the Leave handlers below run.
            GrdFlg = 1
            Jcnt = 0
            grdSJyu.CausedByMouse = True
            ' Editors still showing from an earlier cell are passed through their Leave handlers
            ' before a new one is placed, since the same six controls serve every row.
            If comboC.Visible = True Then comboC_Leave(comboC, New System.EventArgs())
            If comboL.Visible = True Then ComboL_Leave(comboL, New System.EventArgs())
            If comboR.Visible = True Then comboR_Leave(comboR, New System.EventArgs())
            If comboT.Visible = True Then comboT_Leave(comboT, New System.EventArgs())
            If TextName.Visible = True Then TextName_Leave(TextName, New System.EventArgs())
            If TxtintG.Visible = True Then TxtintG_Leave(TxtintG, New System.EventArgs())

            JNO = Rowin
            ' Column 8 is piece 1 and column 9 is piece 2. For columns 1 to 7, mono is zero or
            ' negative and so passes the numMAX check below.
            mono = Colin - 7
            GrdFlg = 0

            If SNo <= 0 Then
                MsgBox("[新規]ボタンをクリックして、選択科目を登録して下さい", MsgBoxStyle.OkOnly, "選択科目が存在しません")
                Exit Sub
            End If

            If mono > Sentaku(SNo).numMAX Then
                MsgBox("指定した単位数を超えています", MsgBoxStyle.Critical, "警告")
                Exit Sub
            End If


            ' A row past the last defined one grows the list. For example, with intCRLTMAX 5, a
            ' double-click on row 6 makes it 6; a click further down defines every row in between
            ' as well.
            If JNO > Sentaku(SNo).intCRLTMAX Then

                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1
                ItteModosi.sItteS(SNo)

                If JNO > 50 Then JNO = 50 'フレックスの行数を超えないように！
                Sentaku(SNo).intCRLTMAX = JNO
                ' Every row's jFlg, not only the new one, is reset: ○ for pieces 1 to numMAX and a
                ' full-width space for the rest up to 32. Earlier piece choices are therefore
                ' overwritten.
                For pyc = 1 To Sentaku(SNo).intCRLTMAX
                    For i = 1 To 32
                        If i <= Sentaku(SNo).numMAX Then
                            Mid$(Sentaku(SNo).CRLT(pyc).jFlg, i, 1) = "○"
                        Else
                            Mid$(Sentaku(SNo).CRLT(pyc).jFlg, i, 1) = "　"
                        End If
                    Next i
                Next pyc
                ' Day and period of all 32 pieces are cleared. intKnum and intJnum start at the
                ' piece's own number only where intKnum is still 0, so existing values are kept.
                For j = 1 To 32
                    Sentaku(SNo).intDnum(j) = 0
                    Sentaku(SNo).intHnum(j) = 0
                    If Sentaku(SNo).intKnum(j) = 0 Then
                        Sentaku(SNo).intKnum(j) = j
                        Sentaku(SNo).intJnum(j) = j
                    End If
                Next j
                '　TESTVDELでは、自動で次行が繰り上がることはないが念の為指定
                Call komaCHK.sOutS(SNo, 0)
                Call sJSSETALL(False)
                KYC = Colin
                grdSJyu(0, Rowin).Value = ""
                ' This leaves room for the header row plus one blank row for appending. For
                ' example, JNO 12 gives 14 rows.
                grdSJyu.RowCount = JNO + 2
            Else
                ' For an existing row, Jcnt records whether any piece has intHOPT above 39, the
                ' 40s that Picture1_MouseUp treats as fixed.
                For i = 1 To Sentaku(SNo).numMAX
                    If Sentaku(SNo).intHOPT(i) > 39 Then
                        Jcnt = 1
                        Exit For
                    End If
                Next i
            End If
            ' Editing teacher, subject, class or room (columns 2 to 5) while such a piece exists
            ' shows a warning first, unless gintGuideMSG is nonzero. The editor still opens after
            ' OK.
            If Colin > 1 And Colin < 6 And Jcnt = 1 And gintGuideMSG = 0 Then
                MsgBox("この変更を行うと配置済みの確定授業が外れる場合があります。" & vbCr &
                       "外れた場合は、変更後に確定授業としてもう一度配置し直しててください。" & vbCr & vbCr &
                       "表示＆その他オプションの「ガイドメッセージを表示しない」にチェックを付けるとメッセージ表示を省略できます",
                MsgBoxStyle.OkOnly, "イデアのＡＩ時間割 2021 Pro 体験版　")
            End If

            Select Case Colin
                Case 0
                Case 1
                    ' An empty name cell is prefilled with the previous row's trimmed name; row 1
                    ' has none to copy.
                    If grdSJyu(Colin, Rowin).Value = "" Then
                        If JNO > 1 And Trim$(Sentaku(SNo).JName(JNO - 1)) <> "" Then
                            TextName.Text = Trim$(Sentaku(SNo).JName(JNO - 1))
                        End If
                    Else
                        TextName.Text = grdSJyu(Colin, Rowin).Value
                    End If

                    ' The editor sits over the cell by adding the cell's display rectangle to the
                    ' grid's own position on the form.
                    TextName.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    TextName.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left


                    If 15 * TextName.Width < grdSJyu.Columns(1).Width Then
                        TextName.Width = grdSJyu.Columns(1).Width + 6
                    End If
                    TextName.Visible = True
                    Call Text_Sel(TextName)
                Case 2
                    ' TeachCHG fills comboT. When the list then holds no more than gintTeach
                    ' items, TCHGFlg0 is set to -1 and TeachCHG runs again. Subjects, classes and
                    ' rooms below follow the same pattern.
                    Call TeachCHG(comboT, TCHGFlg0)
                    comboT.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboT.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboT.Items.Count <= gintTeach Then
                        TCHGFlg0 = -1
                        Call TeachCHG(comboT, TCHGFlg0)
                    End If
                    If 15 * comboT.Width < grdSJyu.Columns(2).Width Then
                        comboT.Width = grdSJyu.Columns(2).Width + 6
                    End If
                    comboT.Visible = True
                    ' The stored teacher number is used directly as the list index; when it is 0
                    ' the previous selection stays.
                    If Sentaku(SNo).CRLT(JNO).intT > 0 Then comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO).intT
                    comboT.Focus()
                Case 3
                    Call LessonCHG(comboL, LCHGFlg0)
                    comboL.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboL.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboL.Items.Count <= gintLesson Then
                        LCHGFlg0 = -1
                        Call LessonCHG(comboL, LCHGFlg0)
                    End If
                    If 15 * comboL.Width < grdSJyu.Columns(3).Width Then
                        comboL.Width = grdSJyu.Columns(3).Width + 6
                    End If
                    comboL.Visible = True
                    If Sentaku(SNo).CRLT(JNO).intL > 0 Then comboL.SelectedIndex = Sentaku(SNo).CRLT(JNO).intL
                    comboL.Focus()
                Case 4
                    Call ClassCHG(comboC, CCHGFlg0)
                    comboC.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboC.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboC.Items.Count <= gintClass Then
                        CCHGFlg0 = -1
                        Call ClassCHG(comboC, CCHGFlg0)
                    End If
                    If 15 * comboC.Width < grdSJyu.Columns(4).Width Then
                        comboC.Width = grdSJyu.Columns(4).Width + 6
                    End If
                    comboC.Visible = True
                    If Sentaku(SNo).CRLT(JNO).intC > 0 Then comboC.SelectedIndex = Sentaku(SNo).CRLT(JNO).intC
                    comboC.Focus()
                Case 5
                    Call RoomCHG(comboR, RCHGFlg0)
                    comboR.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    comboR.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If comboR.Items.Count <= gintRoom Then
                        RCHGFlg0 = -1
                        Call RoomCHG(comboR, RCHGFlg0)
                    End If
                    If 15 * comboR.Width < grdSJyu.Columns(5).Width Then
                        comboR.Width = grdSJyu.Columns(5).Width + 6
                    End If
                    comboR.Visible = True
                    If Sentaku(SNo).CRLT(JNO).intR > 0 Then comboR.SelectedIndex = Sentaku(SNo).CRLT(JNO).intR
                    comboR.Focus()
                Case 7
                    TxtintG.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Top
                    TxtintG.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(Colin, Rowin, False).Left
                    If 15 * TxtintG.Width < grdSJyu.Columns(7).Width Then
                        TxtintG.Width = grdSJyu.Columns(7).Width + 6
                    End If
                    TxtintG.Visible = True
                    ' TxtintG shows intG only when it is positive; otherwise its earlier text
                    ' stays.
                    If Sentaku(SNo).CRLT(JNO).intG > 0 Then TxtintG.Text = Sentaku(SNo).CRLT(JNO).intG
                    TxtintG.Focus()
                ' Columns 0 and 6 do nothing on a double-click.
                Case 6
                Case 8 To 39

                    ' A piece cell. Whether this row takes part in the piece is toggled in jFlg
                    ' between ○ and the full-width space.
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    ItteModosi.sItteS(SNo)

                    KYC = Colin - 7
                    If KYC > Sentaku(SNo).numMAX Then
                        KYC = Sentaku(SNo).numMAX
                        JNO = KYC
                        Exit Sub
                    End If
                    If Mid(Sentaku(SNo).CRLT(JNO).jFlg, mono, 1) = "○" Then
                        Mid$(Sentaku(SNo).CRLT(JNO).jFlg, mono, 1) = "　"
                    Else
                        Mid$(Sentaku(SNo).CRLT(JNO).jFlg, mono, 1) = "○"
                    End If

                    ' The same piece is passed as both ends of the range, so sJOutSen handles only
                    ' the toggled piece.
                    Call komaCHK.sJOutSen(SNo, KYC, KYC, 2)

                    grdSJyu(0, Rowin).Value = ""
                    ' The cell shows the piece's state from intHOPT. Tens digit 1 or 3 gives the
                    ' single marks and 2 or 4 the double ones. Units digit 0 gives ○/確, 1 gives
                    ' ＜/≪, 2 gives －/＝ and 3 gives ＞/≫. So 32 shows － and 42 shows ＝; 0 and 1
                    ' blank the cell, and other values leave it as it was.
                    Select Case Sentaku(SNo).intHOPT(mono)
                        Case Is = 0, 1
                            grdSJyu(mono + 7, Rowin).Value = ""
                        Case Is = 10, 30
                            grdSJyu(mono + 7, Rowin).Value = "○"
                        Case Is = 20, 40
                            grdSJyu(mono + 7, Rowin).Value = "確"
                        Case Is = 11, 31
                            grdSJyu(mono + 7, Rowin).Value = "＜"
                        Case Is = 21, 41
                            grdSJyu(mono + 7, Rowin).Value = "≪"
                        Case Is = 12, 32
                            grdSJyu(mono + 7, Rowin).Value = "－"
                        Case Is = 22, 42
                            grdSJyu(mono + 7, Rowin).Value = "＝"
                        Case Is = 13, 33
                            grdSJyu(mono + 7, Rowin).Value = "＞"
                        Case Is = 23, 43
                            grdSJyu(mono + 7, Rowin).Value = "≫"
                        Case Else
                    End Select
            End Select
            ' Column 0 of every row is blanked before GridRenew redraws rows 1 to RowCount - 1.
            For j = 1 To grdSJyu.RowCount - 1
                grdSJyu(0, j).Value = ""
            Next j
            GridRenew(1, grdSJyu.RowCount - 1)

            ' While the flag is set, a paint started from inside this block won't start another
            ' full repaint.
            If PreventDoublePainted = False Then
                PreventDoublePainted = True
                Call sfrmPaintALLnMe(Me)
                frmSJyugyo_Paint(Me)
                PreventDoublePainted = False
            End If
        Catch ex As Exception 'グリッドをダブルクリックされた時、TextNameのDBクリックと同時に実行されることがあるため(?)
        End Try
    End Sub
    ''' <summary>
    ''' Enter acts like a double-click on the first selected cell. Keys.Return is 13, the
    ''' carriage-return character code.
    ''' </summary>
    Private Sub grdSJyu_KeyPress(sender As Object, e As KeyPressEventArgs) Handles grdSJyu.KeyPress
        If grdSJyu.SelectedCells.Count > 0 Then
            Dim ri, ci As Integer
            ri = grdSJyu.SelectedCells(0).RowIndex
            ci = grdSJyu.SelectedCells(0).ColumnIndex
            If Asc(e.KeyChar) = Keys.Return Then
                Call grdSJyu_DblClick(ci, ri)
            End If
        End If
    End Sub

    ''' <summary>
    ''' F2 also opens the editor for the first selected cell. Any key-up with a selection, and any
    ''' arrow key, clears CausedByMouse, which the double-click path sets to True.
    ''' </summary>
    Private Sub grdSJyu_KeyUp(sender As Object, e As KeyEventArgs) Handles grdSJyu.KeyUp
        If grdSJyu.SelectedCells.Count > 0 Then
            Dim ri, ci As Integer
            ri = grdSJyu.SelectedCells(0).RowIndex
            ci = grdSJyu.SelectedCells(0).ColumnIndex
            Select Case e.KeyCode
                Case = Keys.F2
                    Call grdSJyu_DblClick(ci, ri)
                Case Else
            End Select
            grdSJyu.CausedByMouse = False
        End If
        If e.KeyData = Keys.Right OrElse e.KeyData = Keys.Left OrElse e.KeyData = Keys.Up OrElse e.KeyData = Keys.Down Then
            grdSJyu.CausedByMouse = False
        End If
    End Sub

    Private Sub grdSJyu_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdSJyu.CellMouseUp
        Dim Xd, Yd As Single
        Dim tempY As Single
        Dim i As Integer

        Xd = e.X
        Yd = e.Y

        Dim KYCT, MTno, SUM, TNO, LNO, CNO, RNO, SUMG, SUMT, tm, jm, jmm, rm, kc, TeachNo, ClassNo As Integer
        Try
            If e.Button = MouseButtons.Right AndAlso e.RowIndex > 0 Then
                grdSJyu.Focus()
                tempY = e.Y '高さ
                If tempY <= 0 Or SNo <= 0 Then Exit Sub
                Dim re2 As Integer
                re2 = e.RowIndex '高さ
                ' e.Y is measured from the cell's top, so the loop normally runs once. For
                ' example, e.Y 5 with rows 20 high gives tempY -15 and re2 RowIndex + 1; the step
                ' back then leaves re2 on the clicked row.
                While tempY > 0 And re2 < grdSJyu.RowCount
                    tempY = tempY - grdSJyu.Rows(e.RowIndex).Height
                    re2 = re2 + 1
                End While
                re2 = re2 - 1
                ' Only defined rows and the one blank row after them get the popup.
                If re2 > (Sentaku(SNo).intCRLTMAX + 1) Then Exit Sub
                popupDEF1.popSINDEX = re2
                popupDEF1.popSENNO = SNo

                ' The first and last selected cells are compared so that MultiJINDEXf is the
                ' smaller row and MultiJINDEXt the larger. Both are then clamped to 1 through
                ' intCRLTMAX.
                If grdSJyu.SelectedCells(0).RowIndex > grdSJyu.SelectedCells(grdSJyu.SelectedCells.Count - 1).RowIndex Then
                    popupDEF1.MultiJINDEXf = grdSJyu.SelectedCells(grdSJyu.SelectedCells.Count - 1).RowIndex
                    popupDEF1.MultiJINDEXt = grdSJyu.SelectedCells(0).RowIndex
                Else
                    popupDEF1.MultiJINDEXt = grdSJyu.SelectedCells(grdSJyu.SelectedCells.Count - 1).RowIndex
                    popupDEF1.MultiJINDEXf = grdSJyu.SelectedCells(0).RowIndex
                End If
                If popupDEF1.MultiJINDEXt > Sentaku(SNo).intCRLTMAX Then popupDEF1.MultiJINDEXt = Sentaku(SNo).intCRLTMAX
                If popupDEF1.MultiJINDEXf <= 0 Then popupDEF1.MultiJINDEXf = 1

                ' The popup opens at the cursor, converted into grid coordinates.
                mdi2020.Instance.popupSJyugyo.Show(grdSJyu, grdSJyu.PointToClient(Cursor.Position))

            ElseIf e.Button = MouseButtons.Left AndAlso e.RowIndex > 0 Then
                If grdSJyu.SelectedCells.Count > 0 Then
                    ROWSEL = e.RowIndex
                    COLSEL = e.ColumnIndex
                    If SNo <= 0 Then Exit Sub
                    'クラス選択、縮小モード時、正常に行選択する！
                    KYCT = ROWSEL
                    JCNO = COLSEL
                    ' On a defined row, a click right of the last piece column counts as a click
                    ' on that column. For example, numMAX 4 turns column 14 into 11.
                    If KYCT <= Sentaku(SNo).intCRLTMAX Then
                        If COLSEL - 7 > Sentaku(SNo).numMAX Then
                            COLSEL = 7 + Sentaku(SNo).numMAX
                        End If
                    End If
                    ' COLI and ROWI serve as the other end of the range below; a column still
                    ' beyond numMAX pieces ends the handling here.
                    If COLI - 7 > Sentaku(SNo).numMAX Or COLSEL - 7 > Sentaku(SNo).numMAX Then
                        Exit Sub
                    End If

                    ' Spanning different piece columns applies sRenSen to pieces TNO to LNO in
                    ' ascending order. For example, COLI 12 and COLSEL 9 give pieces 2 to 5.
                    If COLI > 7 And COLSEL > 7 And COLI <> COLSEL Then '科目コマを範囲選択
                        If COLI > COLSEL Then
                            TNO = COLSEL - 7
                            LNO = COLI - 7
                        Else
                            TNO = COLI - 7
                            LNO = COLSEL - 7
                        End If
                        If ROWI > ROWSEL Then
                            CNO = ROWSEL
                            RNO = ROWI
                        Else
                            CNO = ROWI
                            RNO = ROWSEL
                        End If

                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        gintUpdateFlg = 1
                        ItteModosi.sItteS(SNo)

                        Call komaCHK.sRenSen(SNo, TNO, LNO, 2)
                        For i = 1 To Sentaku(SNo).intCRLTMAX
                            grdSJyu(0, i).Value = ""
                        Next i

                    End If
                    ' JCNO is set to COLI; Picture1_MouseUp uses it when no piece sits at the
                    ' clicked day and period.
                    JCNO = COLI
                    If KYCT > Sentaku(SNo).intCRLTMAX Then
                        Exit Sub
                    End If

                    ' The labels describe the clicked row's teacher and class. A positive result
                    ' from fTJcheck or fCJcheck paints the name red, and the totals are shown as
                    ' they stand after those calls.
                    ClassNo = Sentaku(SNo).CRLT(KYCT).intC
                    TeachNo = Sentaku(SNo).CRLT(KYCT).intT
                    MTno = Sentaku(SNo).numMAX
                    ' vbRed (&HFF) is red as an OLE color. &H80000012 is the system button-text color.
                    If fTJcheck(TeachNo, tm, SUMT, SUM, rm) > 0 Then
                        _lblT_0.ForeColor = ColorTranslator.FromOle(vbRed)
                    Else
                        _lblT_0.ForeColor = ColorTranslator.FromOle(&H80000012)
                    End If

                    ' A name is shown only for a number within 1 to gintTeach (or gintClass
                    ' below); 0 or an out-of-range number clears the label.
                    If TeachNo > 0 And TeachNo <= gintTeach Then
                        _lblT_0.Text = Trim$(Teach(TeachNo).strName) & "先生の授業"
                    Else
                        _lblT_0.Text = ""
                    End If
                    _lblT_1.Text = SUMT & " / " & SUM
                    If fCJcheck(ClassNo, jmm, SUMG, jm, kc) > 0 Then
                        _lblC_0.ForeColor = ColorTranslator.FromOle(vbRed)
                    Else
                        _lblC_0.ForeColor = ColorTranslator.FromOle(&H80000012)
                    End If

                    If ClassNo > 0 And ClassNo <= gintClass Then
                        _lblC_0.Text = Trim$(Class_Renamed(ClassNo).strName) & " の授業"
                    Else
                        _lblC_0.Text = ""
                    End If
                    _lblC_1.Text = SUMG & " / " & jm
                    If PreventDoublePainted = False Then
                        PreventDoublePainted = True
                        ' TNO and LNO are above 0 only after a range change. Only then do
                        ' sJSSETALL and the full repaint run; a plain click repaints this form
                        ' alone.
                        If TNO > 0 AndAlso LNO > 0 Then
                            Call sJSSETALL(True)
                            Call sfrmPaintALLnMe(Me)
                        End If
                        frmSJyugyo_Paint(Me)
                        PreventDoublePainted = False
                    End If
                End If
            End If
        Catch ex As Exception 'グリッドをダブルクリックされた時、TextNameのDBクリックと同時に実行されることがあるため(?)
        End Try

    End Sub

    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim Xs As Single = eventArgs.X
        Dim Ys As Single = eventArgs.Y
        ' Only DwnFlg is used, so that MouseUp acts only after a press on Picture1 itself.
        DwnFlg = 1
    End Sub

    ''' <summary>
    ''' Places the clicked day and period as a fixed elective, or releases it, as the lesson window's
    ''' Picture1_MouseUp does for a lesson. The piece is the one already there, or else the selected
    ''' period column (8 is piece 1); pieces sharing its intJnum go as one block.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim XX, yy, k, TmpS, TmpJ, NumS, Res As Integer

        If DwnFlg = 0 Then Exit Sub
        ' Cleared here so that each press places or releases at most once.
        DwnFlg = 0
        ' pXX and pYY are the divisors below, so a 0 for either ends here.
        If SNo < 1 OrElse pXX = 0 OrElse pYY = 0 Then Exit Sub
        If Sentaku(SNo).numMAX <= 0 Then Exit Sub
        ' The pitch Picture1_Paint stored turns the point into a 1-based day and period.
        XX = Int(eventArgs.X / pXX) + 1
        yy = Int(eventArgs.Y / pYY) + 1
        ' Clicks outside gintDay days and gintHour periods are ignored.
        If XX < 1 OrElse XX > gintDay OrElse yy < 1 OrElse yy > gintHour Then Exit Sub

        TmpS = 0
        ' A piece already placed at this day and period is the one acted on.
        For k = 1 To Sentaku(SNo).numMAX
            If Sentaku(SNo).intDnum(k) = XX And Sentaku(SNo).intHnum(k) = yy Then
                TmpS = k
                Exit For
            End If
        Next k
        If TmpS = 0 Then
            ' Otherwise the piece comes from JCNO, and anything outside 1 to numMAX falls back to
            ' piece 1.
            TmpS = JCNO - 7
            If TmpS < 1 Or TmpS > Sentaku(SNo).numMAX Then TmpS = 1
        End If
        NumS = 0
        TmpJ = Sentaku(SNo).intJnum(TmpS)
        ' TmpS moves to the first piece with the same intJnum, and NumS counts those pieces. For
        ' example, intJnum 1,1,3,4 with piece 2 clicked gives TmpS 1 and NumS 2.
        For k = 1 To Sentaku(SNo).numMAX
            If Sentaku(SNo).intJnum(k) = TmpJ Then
                If NumS = 0 Then TmpS = k
                NumS += 1
            End If
        Next k
        ' Every row taking part needs its class and subject, its room (unless gSPFlg2 >= 5) and its
        ' teacher (unless gSPFlg >= 5).
        For k = 1 To Sentaku(SNo).intCRLTMAX
            With Sentaku(SNo).CRLT(k)
                If Mid(.jFlg, TmpS, 1) = "○" And (.intC = 0 Or (.intR = 0 And gSPFlg2 < 5) Or .intL = 0 Or (.intT = 0 And gSPFlg < 5)) Then
                    MsgBox("授業を駒入れするために必要な設定項目が不足しています。設定を確認してください。", MsgBoxStyle.OkOnly, "確定授業")
                    Exit Sub
                End If
            End With
        Next k

        ' 1, 9 and 57 (the homeroom period) are free; 30s are placed and 40s fixed.
        Select Case Sentaku(SNo).iOPT(XX, yy)
            Case 1, 9, 57
                ' In the homeroom period, every row taking part must have a subject whose trimmed
                ' name is in the fixed list or equals GSTRLHRname.
                If Sentaku(SNo).iOPT(XX, yy) = 57 Then
                    For k = 1 To Sentaku(SNo).intCRLTMAX
                        If Mid(Sentaku(SNo).CRLT(k).jFlg, TmpS, 1) = "○" AndAlso Array.IndexOf({"LHR", "ＬＨＲ", "学活", "がっかつ", GSTRLHRname}, Trim(Lesson(Sentaku(SNo).CRLT(k).intL).strName)) < 0 Then
                            MsgBox("ＬＨＲの時間に他の授業を配置することはできません", MsgBoxStyle.OkOnly, "確定授業の配置エラー")
                            Exit Sub
                        End If
                    Next k
                End If
                ' fschkCRLT2 rates the block at this slot. Codes 0 to 9 and 55 to 59 allow
                ' placing. Codes 10, 20, 30 and 40 only show their message: a teacher's barred
                ' time, a subject's barred start, running past class or room hours, or another
                ' fixed lesson. Any other code does nothing.
                Res = fschkCRLT2(SNo, TmpS, NumS, XX, yy)
                Select Case Res
                    Case 0 To 9, 55 To 59
                        ' 55 and up: a class or room already has a fixed lesson at this time.
                        If Res >= 55 Then
                            If MsgBox("確定授業がすでに配置されています。同じ時間に重複して授業を配置してよろしいですか？", MsgBoxStyle.OkCancel, "確定授業の重複配置") = MsgBoxResult.Cancel Then Exit Sub
                        End If
                        TesuCNT += 1
                        ItteCount += 1
                        sItteS(SNo)
                        ' The first piece and the count go together, so the whole block is set
                        ' from this day and period. For example, TmpS 1 and NumS 2 with numMAX 4
                        ' leave JCNO 10 (piece 3); with numMAX 2, JCNO goes back to 8.
                        sSetKakutei2(2, SNo, TmpS, NumS, XX, yy)
                        ' The next click places the piece after this block, back to piece 1 after the
                        ' last.
                        If TmpS + NumS <= Sentaku(SNo).numMAX Then JCNO = TmpS + NumS + 7 Else JCNO = 8
                    Case 10
                        MsgBox("先生の禁制時間があるので確定授業を配置できません", MsgBoxStyle.Exclamation, "確定授業")
                    Case 20
                        MsgBox("科目の禁制時間から始まる確定授業を配置できません", MsgBoxStyle.Exclamation, "確定授業")
                    Case 30
                        MsgBox("クラスや教室の授業時間からはみ出します", MsgBoxStyle.Exclamation, "確定授業")
                    Case 40
                        MsgBox("他の確定授業が配置されています", MsgBoxStyle.Exclamation, "確定授業")
                End Select
            Case 30, 31, 32, 33
                ' A placed block goes back to the remaining pieces.
                TesuCNT += 1
                ItteCount += 1
                sItteS(SNo)
                sOutKakutei2(2, SNo, TmpS, NumS, XX, yy)
            Case 40, 41, 42, 43
                ' A fixed block stays where it is but is no longer fixed: 40s become 30s.
                TesuCNT += 1
                ItteCount += 1
                sItteS(SNo)
                For k = TmpS To TmpS + NumS - 1
                    ' The slot in iOPT and each piece's intHOPT both drop by 10, for example 42 to
                    ' 32, so the grid marks and this picture stay in step.
                    Sentaku(SNo).iOPT(Sentaku(SNo).intDnum(k), Sentaku(SNo).intHnum(k)) -= 10
                    Sentaku(SNo).intHOPT(k) -= 10
                Next k
            Case 17
                ' Code 17 marks a transfer target, which takes no fixed lesson.
                MsgBox("振替先に授業を配置することはできません", MsgBoxStyle.OkOnly, "確定授業の配置エラー")
        End Select
        ' Every path that reaches here, the refused codes included, rebuilds with sJSSETALL and
        ' repaints through sfrmPaintALL.
        sJSSETALL(True)
        sfrmPaintALL()
    End Sub

End Class

' Handles the grid, editor and button events of the form that edits one elective lesson group,
' Sentaku(SNo), in the grid grdSJyu. Most edits follow one order: TesuCNT and ItteCount go up,
' gintUpdateFlg becomes 1, sItteS(SNo) is called, and only then is Sentaku(SNo) changed, rebuilt
' through sJSSETALL or SenPrepare, and repainted. JNO and JCNO hold the current grid row and
' column for the in-place editors, and intCRLTMAX is the last row in use. sFin is False while a
' paste is being applied, so selection changes do not repaint. PreventDoublePainted wraps each
' repaint pair, so a paint started while another is running is skipped.
Imports BelneDex.Define

Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row of the previous selection in grdSJyu_SelectionChanged; when the new row differs, JCNO is
    ''' set back to 8.
    ''' </summary>
    Private LastJNO As Integer

    ''' <summary>
    ''' Runs after the grid has put clipboard text into its cells and copies each selected cell into
    ''' Sentaku(SNo) by column: 1 is the name, 2 to 5 are looked up in comboT, comboL, comboC and
    ''' comboR, and 7 is the group number. Text that cannot be taken is cleared from its cell and
    ''' sets a flag for the message shown after the loop.
    ''' </summary>
    Private Sub grdSJyu_Pasted() Handles grdSJyu.Pasted
        Dim ErrComboC, ErrComboR, ErrComboL, ErrComboT, ErrTEXTG, ErrTensuu, ErrOver50 As Boolean
        Dim ErrMsg As String
        ' The whole paste counts as a single step, whatever the number of cells.
        TesuCNT += 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteS(SNo)
        sOutS(SNo, 0)
        ' Kept False until the grid is rebuilt, so grdSJyu_SelectionChanged does not repaint
        ' halfway through the paste.
        sFin = False
        ' The grid keeps row 0 and one empty row after the data, so more than 52 rows means more
        ' than 50 data rows. Example: a paste that makes 60 rows is cut to 51, dropping rows 51 to
        ' 59, and then one empty row 51 is added back to make 52.
        If grdSJyu.RowCount > 50 + 2 Then
            ErrOver50 = True
            grdSJyu.RowCount = 50 + 1
            grdSJyu.RowCount = 52

        End If
        If grdSJyu.SelectedCells IsNot Nothing AndAlso grdSJyu.SelectedCells.Count > 0 Then
            Dim idxC As DataGridViewCell
            Dim i As Integer
            Dim hControl, R1, R2, C1, C2 As Integer
            For Each idxC In grdSJyu.SelectedCells
                hControl = idxC.ColumnIndex
                JNO = idxC.RowIndex
                ' Rows past the old maximum up to the new one get a circle in every position from
                ' 1 to numMAX. For example, with a maximum of 3 and a paste at row 5, rows 4 and 5
                ' are marked.
                If JNO > Sentaku(SNo).intCRLTMAX AndAlso Sentaku(SNo).CRLT.Length > JNO Then   'CL数が増えた場合
                    R1 = Sentaku(SNo).intCRLTMAX
                    Sentaku(SNo).intCRLTMAX = JNO
                    For R2 = R1 + 1 To Sentaku(SNo).intCRLTMAX
                        For i = 1 To Sentaku(SNo).numMAX
                            Mid(Sentaku(SNo).CRLT(R2).jFlg, i, 1) = "○"
                        Next
                    Next
                End If
                ' Rows beyond the CRLT array are skipped without an error, and their cells keep
                ' the pasted text.
                If Sentaku(SNo).CRLT.Length > JNO Then
                    Select Case hControl
                        Case 1
                            ' Trim and then LSet pads or cuts the text to 16 characters. Example:
                            ' "  数学A " becomes "数学A" followed by 13 spaces, and the same value
                            ' goes into all three name fields.
                            Sentaku(SNo).JName(JNO) = LSet(Trim(grdSJyu.Item(hControl, JNO).Value), 16)
                            Sentaku(SNo).JName1(JNO) = LSet(Trim(grdSJyu.Item(hControl, JNO).Value), 16)
                            Sentaku(SNo).JName2(JNO) = LSet(Trim(grdSJyu.Item(hControl, JNO).Value), 16)
                        Case 2
                            ' Only an exact match with a list item is accepted, and the item's
                            ' index is what is stored. The same rule applies to columns 3 to 5
                            ' with their own combo boxes.
                            If comboT.Items.Contains(CStr(grdSJyu.Item(hControl, JNO).Value)) Then
                                 comboT.SelectedIndex = comboT.Items.IndexOf(CStr(grdSJyu.Item(hControl, JNO).Value))
                                Sentaku(SNo).CRLT(JNO).intT = comboT.SelectedIndex
                            Else
                                ErrComboT = True
                                grdSJyu.Item(hControl, JNO).Value = ""
                            End If


                        Case 3
                            If comboL.Items.Contains(CStr(grdSJyu.Item(hControl, JNO).Value)) Then
                                comboL.SelectedIndex = comboL.Items.IndexOf(CStr(grdSJyu.Item(hControl, JNO).Value))
                                Sentaku(SNo).CRLT(JNO).intL = comboL.SelectedIndex
                            Else
                                ErrComboL = True
                                grdSJyu.Item(hControl, JNO).Value = ""
                            End If
                        Case 4
                            If comboC.Items.Contains(CStr(grdSJyu.Item(hControl, JNO).Value)) Then

                                comboC.SelectedIndex = comboC.Items.IndexOf(CStr(grdSJyu.Item(hControl, JNO).Value))
                                Sentaku(SNo).CRLT(JNO).intC = comboC.SelectedIndex
                            Else
                                ErrComboC = True
                                grdSJyu.Item(hControl, JNO).Value = ""
                            End If
                        Case 5
                            If comboR.Items.Contains(CStr(grdSJyu.Item(hControl, JNO).Value)) Then
                                comboR.SelectedIndex = comboR.Items.IndexOf(CStr(grdSJyu.Item(hControl, JNO).Value))
                                Sentaku(SNo).CRLT(JNO).intR = comboR.SelectedIndex

                            Else
                                ErrComboR = True
                                grdSJyu.Item(hControl, JNO).Value = ""
                            End If
                        Case 7
                            ' TryParse writes straight into intG, so text that is not a number
                            ' leaves intG at 0 and the cell cleared. intGroupMax can only grow
                            ' here.
                            If Integer.TryParse(grdSJyu.Item(hControl, JNO).Value, Sentaku(SNo).CRLT(JNO).intG) Then
                                If Sentaku(SNo).intGroupMax < Sentaku(SNo).CRLT(JNO).intG Then Sentaku(SNo).intGroupMax = Sentaku(SNo).CRLT(JNO).intG
                            Else
                                ErrTEXTG = True
                                grdSJyu.Item(hControl, JNO).Value = ""
                            End If
                        ' Column 6 is left as pasted, and text in any column from 8 up is removed.
                        Case 6
                        Case Is >= 8
                            grdSJyu.Item(hControl, JNO).Value = ""
                    End Select
                End If
            Next
            ' Each failing kind adds its word and a "・", and Remove drops the last "・". Example:
            ' class and teacher errors give "クラス・先生・", which is cut to "クラス・先生".
            If ErrComboC Or ErrComboR Or ErrComboL Or ErrComboT Or ErrTensuu Or ErrTEXTG Then
                ErrMsg = "クリップボードの中に、現在の設定にはない　"
                If ErrComboC Then ErrMsg &= "クラス・"
                If ErrComboR Then ErrMsg &= "教室・"
                If ErrComboL Then ErrMsg &= "科目・"
                If ErrComboT Then ErrMsg &= "先生・"
                If ErrTensuu Then ErrMsg &= "単位数・"
                If ErrTEXTG Then ErrMsg &= "グループ・"
                ErrMsg = ErrMsg.Remove(ErrMsg.Length - 1, 1) & "　がありました。" & vbNewLine &
                    "一部の貼り付けが反映されませんでした。"
                MsgBox(ErrMsg, MsgBoxStyle.OkOnly, "コピー＆ペーストの失敗")
            End If
            If ErrOver50 Then
                ErrMsg = "貼り付け元のデータが大きすぎます。50項目を超えるデータは選択授業に登録できません。" & vbNewLine &
                    "50項目を超えるデータは反映されませんでした。"
                MsgBox(ErrMsg, MsgBoxStyle.OkOnly, "ミライのＡＩ時間割 2021 Pro 体験版　")
            End If

            With grdSJyu
                ' A paste whose first row lies past the last data row but within 50 sets the
                ' maximum to that row. Otherwise the maximum is the number of data rows, RowCount
                ' minus row 0 and the trailing empty row.
                If grdSJyu.SColRowRange(C1, C2, R1, R2) AndAlso R1 > .RowCount - 2 AndAlso R1 <= 50 Then
                    Sentaku(SNo).intCRLTMAX = R1
                Else

                    Sentaku(SNo).intCRLTMAX = .RowCount - 2
                End If
            End With

            ' The group is rebuilt and the grid refilled from the updated Sentaku data, and only
            ' after that is sFin set True again.
            sJSSETALL(False)
            grdSJyu_ALL()
            sFin = True
            If Not PreventDoublePainted Then
                PreventDoublePainted = True
                sfrmPaintALLnMe(Me)
                frmSJyugyo_Paint(Me)
                PreventDoublePainted = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints the form and its two picture boxes once the form first appears.
    ''' </summary>
    Private Sub frmSJyugyo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        frmSJyugyo_Paint(Me)
        CntMake.PictJ_Paint(Me.PicJ)
        CntMake.PictY_Paint(Me.PicY)
    End Sub

    ''' <summary>
    ''' Calls the Leave handler of each visible in-place editor, so a value still in a combo box or
    ''' text box is stored when focus leaves the form. SuspendLayout and ResumeLayout batch the
    ''' layout work of hiding the editors.
    ''' </summary>
    Private Sub frmSJyugyo_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        If Not Me.Visible Then Exit Sub
        Me.SuspendLayout()
        If comboC.Visible Then comboC_Leave(comboC, New System.EventArgs)
        If comboR.Visible Then comboR_Leave(comboR, New System.EventArgs)
        If Me.comboL.Visible Then ComboL_Leave(comboL, New System.EventArgs)
        If comboT.Visible Then comboT_Leave(comboT, New System.EventArgs)
        If TextName.Visible Then TextName_Leave(TextName, New System.EventArgs)
        If TxtintG.Visible Then TxtintG_Leave(TxtintG, New System.EventArgs)
        Me.ResumeLayout(True)

    End Sub

    ''' <summary>
    ''' Tracks the selected row in JNO for rows 1 to intCRLTMAX + 2, so with a maximum of 3, rows 1
    ''' to 5 are taken and row 0 is ignored. JCNO follows the column only for a non-empty cell in a
    ''' column above 7.
    ''' </summary>
    Private Sub grdSJyu_SelectionChanged(sender As Object, e As EventArgs) Handles grdSJyu.SelectionChanged
        If grdSJyu.SelectedCells.Count > 0 Then
            If grdSJyu.Pasting Then Exit Sub    ':JCNO, JNO, GrdFlg, SNo にerrしない様に
            If grdSJyu.SelectedCells(0).RowIndex > 0 Then
                If grdSJyu.SelectedCells(0).RowIndex <= Sentaku(SNo).intCRLTMAX + 2 Then
                JNO = grdSJyu.SelectedCells(0).RowIndex
                If grdSJyu.SelectedCells(0).Value <> "" Then
                    If JCNO <> grdSJyu.SelectedCells(0).ColumnIndex Then
                        If Not grdSJyu.SelectedCells(0).ColumnIndex <= 7 Then
                            JCNO = grdSJyu.SelectedCells(0).ColumnIndex
                        End If
                    End If
                End If
                If LastJNO <> JNO Then   'comboや、textが入っている時に他のセルにマウス移動した時はlostfocusになっても変化無しだとcomboが消えない時がある為
                    JCNO = 8
                End If
                LastJNO = JNO
                ' Repaints only after a paste has finished, and only for rows below 51.
                If sFin Then
                    If JNO < 51 Then
                        If Not PreventDoublePainted Then
                            PreventDoublePainted = True
                            frmSJyugyo_Paint(Me)
                            PreventDoublePainted = False
                        End If

                    End If
                End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides JyuGroup at once. A step is recorded only while sFin is True and the box
    ''' differs from bolGroupEnabled, so a Checked value equal to the stored one changes nothing.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles ChkGroup.CheckedChanged
        Me.JyuGroup.Visible = ChkGroup.Checked
        If sFin Then
            If Sentaku(SNo).bolGroupEnabled <> ChkGroup.Checked Then
                TesuCNT += 1
                ItteCount += 1
                gintUpdateFlg = 1
                sItteS(SNo)
                Sentaku(SNo).bolGroupEnabled = ChkGroup.Checked
                SenPrepare()
                If Not PreventDoublePainted Then
                    PreventDoublePainted = True
                    sfrmPaintALLnMe(Me)
                    frmSJyugyo_Paint(Me)
                    PreventDoublePainted = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls sJOutSen over positions 1 to numMAX before DeleteCircle changes the group, and then
    ''' refills the grid and repaints.
    ''' </summary>
    Private Sub ButtonDeleteCircle_Click(sender As Object, e As EventArgs) Handles ButtonDeleteCircle.Click
        TesuCNT += 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteS(SNo)
        sJOutSen(SNo, 1, Sentaku(SNo).numMAX, 2)
        Sentaku(SNo).DeleteCircle()
        grdSJyu_ALL()
        frmSJyugyo_Paint(Me)
    End Sub

    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub Command3_Click(sender As Object, e As EventArgs) Handles _Command3_0.Click, _Command3_1.Click, _Command3_2.Click, _Command3_3.Click, _Command3_4.Click, _Command3_5.Click
        ' Each of the six buttons carries its index in Tag, and the late-bound sender.Tag is
        ' converted to Integer here.
        Dim Index As Integer = sender.Tag
        Dim tmpNum, wno As Integer
        Select Case Index
            Case 0 '変更
                ' The cases that act on the shown group stop when SNo is below 1.
                If SNo < 1 Then Exit Sub
                ' frmSName takes back this step when it is cancelled.
                TesuCNT += 1
                ItteCount += 1
                gintUpdateFlg = 1
                sItteS(SNo)
                gstrSNAME = Trim(Sentaku(SNo).strName)
                gstrSNAME1 = Trim(Sentaku(SNo).strName1)
                gstrSNAME2 = Trim(Sentaku(SNo).strName2)
                ' The dialog is prepared through globals: the group's trimmed names, its numMAX
                ' and its index.
                gintSTANI = Sentaku(SNo).numMAX
                gintSNameSS = SNo
                ' 1: 登録済の選択･合同授業の変更
                gintSNameSFlg = 1
                frmSName.Instance.ShowDialog(mdi2020.Instance)
                sfrmPaintALL()
            Case 1 '追加登録
                ' The elective list window's 追加 registers a new group and opens it here.
                frmSentakuA.Instance.Command2_Click(sender, e)
            Case 2 '選択授業削除
                ' The group shown here starts ticked. ReNumSJyugyo gets the count from before the
                ' dialog.
                SelSentaku = SNo
                wno = gintSJyugyo
                FrmSDelNew.Instance.ShowDialog(mdi2020.Instance)
                ReNumSJyugyo(wno)
                sfrmPaintALL()
            Case 3 '全複写
                If SNo < 1 Then Exit Sub
                ' Held in wkSENTAKU until 全貼付 uses it, possibly for another group.
                wkSENTAKU = Sentaku(SNo).Clones
                ' 全貼付 starts disabled and has something to paste from here on.
                _Command3_4.Enabled = True
            Case 4 '全貼付
                If SNo < 1 Then Exit Sub
                TesuCNT += 1
                ItteCount += 1
                gintUpdateFlg = 1
                sItteS(SNo)
                ' The group keeps its own number, as a pasted copy does in the elective list.
                tmpNum = Sentaku(SNo).intNum
                ' The pasted group is rebuilt with sJSSETALL(True) and every form is repainted.
                Sentaku(SNo) = wkSENTAKU.Clones
                Sentaku(SNo).intNum = tmpNum
                sJSSETALL(True)
                sfrmPaintALL()
            Case 5 '選択授業Jump
                ' frmSSelect sets ComboS to the group chosen there.
                frmSSelect.Instance.ShowDialog(mdi2020.Instance)
        End Select
    End Sub

    Private Sub Command4_Click(sender As Object, e As EventArgs) Handles _Command4_0.Click, _Command4_1.Click
        Dim Index As Integer = sender.Tag
        Dim k As Integer
        ' With no groups there is nothing to move to. Example: with 5 groups, 次へ from 5 gives 6,
        ' which wraps to 1, and 前へ from 1 gives 0, which wraps to 5.
        If gintSJyugyo < 1 Then Exit Sub
        ' 0 次へ, 1 前へ, wrapping round the groups. ComboS_SelectedIndexChanged shows the group.
        If Index = 0 Then k = SNo + 1 Else k = SNo - 1
        If k > gintSJyugyo Then k = 1
        If k < 1 Then k = gintSJyugyo
        ComboS.SelectedIndex = k
    End Sub

    Private Sub Command5_Click(sender As Object, e As EventArgs) Handles Command5.Click
        frmMark.Instance.Show()
        frmMark.Instance.BringToFront()
    End Sub

    Private Sub Command6_Click(sender As Object, e As EventArgs) Handles Command6.Click
        ' The Static flag blocks a second call while sItteModosi is still running, and gintDAME
        ' above 0 blocks the button as well. Command7 keeps its own separate flag.
        Static geOnFlg As Boolean
        If geOnFlg Then Exit Sub
        If gintDAME > 0 Then Exit Sub
        geOnFlg = True
        ItteModosi.sItteModosi()
        geOnFlg = False
    End Sub

    Private Sub Command7_Click(sender As Object, e As EventArgs) Handles Command7.Click
        ' The same guard applies as on Command6.
        Static geOnFlg As Boolean
        If geOnFlg Then Exit Sub
        If gintDAME > 0 Then Exit Sub
        geOnFlg = True
        ItteModosi.sItteModosiUndo()
        geOnFlg = False
    End Sub

    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        frmSSort.Instance.ShowDialog(mdi2020.Instance)
        ' SNo follows its group to the new place. intNum still holds the numbers from before the
        ' sort until ReNumSJyugyo runs.
        For kw As Integer = 1 To gintSJyugyo
            If Sentaku(kw).intNum = SNo Then
                SNo = kw
                Exit For
            End If
        Next
        ' Renumbering goes over every group, because the sort can move any of them.
        ReNumSJyugyo(gintSJyugyo)
        sJSSETALL(False)
        sfrmPaintALL()
    End Sub

    Private Sub Command9_Click(sender As Object, e As EventArgs) Handles Command9.Click
        If SNo < 1 Then Exit Sub
        Dim lngC As Integer = Sentaku(SNo).lngColor
        ' lngC stays as it was when the colour dialog is cancelled.
        comColorSetl(lngC)
        ' A step is recorded only when the chosen colour differs from the stored one.
        If lngC <> Sentaku(SNo).lngColor Then
            TesuCNT += 1
            ItteCount += 1
            gintUpdateFlg = 1
            sItteS(SNo)
            Sentaku(SNo).lngColor = lngC
            sfrmPaintALL()
        End If
    End Sub

    Private Sub Command10_Click(sender As Object, e As EventArgs) Handles Command10.Click
        Dim i, k, r As Integer
        ' From the group after the current one, wrapping round, the first group with a row that has
        ' no class, room, subject or teacher (the test of sJSoutALL) is shown.
        For i = 1 To gintSJyugyo
            ' The search starts after the shown group and wraps round, so the shown group comes
            ' last. Example: with 4 groups and SNo 3, k runs 4, 1, 2, 3. With SNo 0 it runs 1 to
            ' 4, and with no groups the loop is skipped and the message is shown.
            k = (Math.Max(SNo, 0) + i - 1) Mod gintSJyugyo + 1
            For r = 1 To Sentaku(k).intCRLTMAX
                If Sentaku(k).CRLT(r).intC = 0 Or Sentaku(k).CRLT(r).intR = 0 Or Sentaku(k).CRLT(r).intL = 0 Or Sentaku(k).CRLT(r).intT = 0 Then
                    ComboS.SelectedIndex = k
                    Exit Sub
                End If
            Next r
        Next i
        MsgBox("未設定の項目がある選択授業はありません", MsgBoxStyle.Information, "未設定チェック")
    End Sub

    Private Sub Command11_Click(sender As Object, e As EventArgs) Handles Command11.Click
        ' 1 sets the IDs of the elective groups; giJIDSS offers the shown group on its own.
        giJIDJS = 1
        ' Math.Max turns a missing group, SNo 0 or below, into 0.
        giJIDSS = Math.Max(SNo, 0)
        frmJID.Instance.ShowDialog(mdi2020.Instance)
    End Sub

    Private Sub Command12_Click(sender As Object, e As EventArgs) Handles Command12.Click
        ' The sizes sGetRegS starts from, in its 15-per-pixel units, saved at once.
        Dim ColW() As Integer = {0, 980, 1080, 1080, 900, 900, 460}
        Me.Width = 527
        Me.Height = 380 / GSngSysFntHRatio
        For i As Integer = 1 To 6
            ' Example: at a font ratio of 1, 980 / 15 gives 65.33, and column 1 becomes 65 pixels
            ' wide. Column 7 keeps its width, and columns 8 to 39 become 23 pixels each.
            grdSJyu.Columns(i).Width = ColW(i) / 15 / GSngSysFntHRatio
        Next i
        For i As Integer = 8 To 39
            grdSJyu.Columns(i).Width = 23 / GSngSysFntHRatio
        Next i
        sSaveRegS()
    End Sub


    ''' <summary>
    ''' Closes any open editor through its Leave handler before the cells move under it, in the same
    ''' way as frmSJyugyo_LostFocus.
    ''' </summary>
    Private Sub grdSJyu_Scroll(sender As Object, e As ScrollEventArgs) Handles grdSJyu.Scroll
        If Not Me.Visible Then Exit Sub
        If comboC.Visible Then comboC_Leave(comboC, New System.EventArgs)
        If comboR.Visible Then comboR_Leave(comboR, New System.EventArgs)
        If Me.comboL.Visible Then ComboL_Leave(comboL, New System.EventArgs)
        If comboT.Visible Then comboT_Leave(comboT, New System.EventArgs)
        If TextName.Visible Then TextName_Leave(TextName, New System.EventArgs)

        If TxtintG.Visible Then TxtintG_Leave(TxtintG, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' After cells are deleted, column 0 is cleared in every row from 1 to the last, and the form
    ''' is repainted.
    ''' </summary>
    Private Sub grdSJyu_Deleted() Handles grdSJyu.Deleted
        For i As Integer = 1 To grdSJyu.RowCount - 1
            grdSJyu.Item(0, i).Value = ""
        Next
        frmSJyugyo_Paint(Me)
    End Sub

    ''' <summary>
    ''' Arrow keys, Enter and F2 set grdSJyu.CausedByMouse, and every other key leaves it unchanged.
    ''' </summary>
    Private Sub grdSJyu_KeyDown(sender As Object, e As KeyEventArgs) Handles grdSJyu.KeyDown
        If e.KeyData = Keys.Right Or
            e.KeyData = Keys.Left Or
            e.KeyData = Keys.Up Or
            e.KeyData = Keys.Down Or
            e.KeyData = Keys.Enter Then

            grdSJyu.CausedByMouse = True
        ElseIf e.KeyData = Keys.F2 Then
            grdSJyu.CausedByMouse = True
        End If
    End Sub

    ''' <summary>
    ''' Handles both Leave and LostFocus, and the box is emptied before anything else. When the
    ''' second event arrives, str is therefore "" and the box is only hidden. Text that is not a
    ''' whole number is dropped with no step recorded.
    ''' </summary>
    Private Sub TxtintG_Leave(sender As Object, e As System.EventArgs) Handles TxtintG.Leave, TxtintG.LostFocus
        Dim str As String = TxtintG.Text
        TxtintG.Text = ""
        Dim R1, R2 As Integer
        Dim hScount As Integer
        Dim intNameLimit As Integer     '数値化確認用
        Dim MaxGroupNo As Integer

        If str <> "" Then
            If Integer.TryParse(str, intNameLimit) Then
                TesuCNT += 1
                ItteCount += 1
                hScount = 1
                gintUpdateFlg = 1
                sItteS(SNo)
                ' A number typed in a row past the last one in use makes that row the maximum and
                ' circles the new rows, as a paste does.
                If JNO > Sentaku(SNo).intCRLTMAX Then   'CL数が増えた場合
                    If JNO > Sentaku(SNo).intCRLTMAX Then   'CL数が増えた場合
                        R1 = Sentaku(SNo).intCRLTMAX
                        Sentaku(SNo).intCRLTMAX = JNO
                        For R2 = R1 + 1 To Sentaku(SNo).intCRLTMAX
                            For i As Integer = 1 To Sentaku(SNo).numMAX
                                Mid(Sentaku(SNo).CRLT(R2).jFlg, i, 1) = "○"
                            Next
                        Next
                    End If
                End If
                Sentaku(SNo).CRLT(JNO).intG = intNameLimit
                ' The cell gets the parsed number back, so "007" is shown as "7".
                grdSJyu.Item(7, JNO).Value = CStr(intNameLimit)

                ' The highest group number over all rows can only raise intGroupMax. Lowering a
                ' row's group never reduces it.
                For i As Integer = 1 To Sentaku(SNo).intCRLTMAX
                    If Sentaku(SNo).CRLT(i).intG > MaxGroupNo Then MaxGroupNo = Sentaku(SNo).CRLT(i).intG
                Next
                If Sentaku(SNo).intGroupMax < MaxGroupNo Then Sentaku(SNo).intGroupMax = MaxGroupNo
                If GrdFlg = 0 Then
                    grdSJyu.Focus()
                End If
                SenPrepare()
                If Not PreventDoublePainted Then
                    PreventDoublePainted = True
                    sfrmPaintALLnMe(Me)
                    frmSJyugyo_Paint(Me)
                    PreventDoublePainted = False
                End If

            End If
        End If
        TxtintG.Visible = False
    End Sub

    Private Sub TxtintG_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtintG.KeyUp
        Dim Kc As Integer = e.KeyValue
        ' Enter commits the value through TxtintG_Leave, and e.Handled stops the key from going
        ' further.
        If Kc = 13 Then
            Kc = 0
            TxtintG_Leave(TxtintG, New System.EventArgs)
        ElseIf Kc = 27 Then         'Escapeは
            ' The stored number is put back first, so the Leave call that follows keeps the group
            ' number as it was.
            TxtintG.Text = Sentaku(SNo).CRLT(JNO).intG
            TxtintG_Leave(TextName, New System.EventArgs)
        ElseIf Kc = 34 Then   'PUP
            Kc = 39
        ElseIf Kc = -32408 Then
            Kc = -32410    'シフトタブはタブに
        End If
        If Kc = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Calls sJSSETALL(True) and then AI2020.StackClear. Any exception from either is caught here,
    ''' and the caller carries on to repaint.
    ''' </summary>
    Private Sub SenPrepare()
        '先に呼んでおかないと、授業変更へ移動出来ない所があったため
        Try
            sJSSETALL(True)
            AI2020.StackClear()
        Catch ex As Exception

        End Try

    End Sub

End Class

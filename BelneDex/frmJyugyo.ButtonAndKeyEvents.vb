' Handles the lesson-list form's mouse, key and button events: finding a teacher's lessons,
' committing the in-place name editor, pasting blocks into grdJyu, sorting, undo and redo, and
' saving or restoring window and column sizes in the registry. Grid rows 1 to gintJyugyo show
' JUGYO(1) to JUGYO(gintJyugyo), and the row after them is a blank row for adding a lesson. JNO
' holds the current lesson row and is set by grdJyu_SelectionChanged; the search, the name editor
' and the unset check read it, and iSerch holds the teacher picked on Picture3. Each edit first
' raises TesuCNT and ItteCount, sets gintUpdateFlg to 1 and records an undo step through sItteJ,
' and only then changes JUGYO and refreshes the grid and the paint.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Partial Public Class frmJyugyo
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
#End Region 
	
Private Sub Picture3_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture3.MouseUp
	
    
	' MouseButtons.Left is &H100000, so integer division turns Left into 1, Right into 2 and
	' Middle into 4.
	Dim Button As Integer = eventArgs.Button \ &H100000
	Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
	Dim X As Single = eventArgs.X
	Dim Y As Single = eventArgs.Y
    Dim iX, iY As Integer
    ' This hit test mirrors the layout of Picture3_Paint. With TxSize 80, TySize 20 and TxX 5, a
    ' click at (170, 45) gives iX = Int(163.4 / 80 + 1) = 3 and iY = Int(46 / 20) = 2, so iTeach =
    ' 3 + 2 * 5 = 13.
    iX = Int((X - 6.6!) / TxSize + 1.0!)
    iY = Int((Y + 1.0!) / TySize)
    Dim iTeach As Integer
    iTeach = iX + iY * TxX
    ' A click in the left margin gives 0 or less, and a click past the last name gives more than
    ' gintTeach. Both clear iSerch and disable Next and Previous.
    If iTeach > 0 And iTeach <= gintTeach Then
        iSerch = iTeach
    Else
        MsgBox("先生の名前をクリックして下さい", MsgBoxStyle.Exclamation, "授業のサーチ")
        iSerch = 0
    End If

    Picture3.Visible = False
    grdJyu.visible = True
    If iSerch > 0 Then
        ' Index is read from the sender's Tag, so passing Command4(1) runs the "next" search at
        ' once and jumps to the teacher's first lesson after JNO.
        Call Command4_Click(Command4(1), New System.EventArgs())
        Command4(1).Enabled = True
        Command4(2).Enabled = True
    Else
        Command4(1).Enabled = False
        Command4(2).Enabled = False
    End If

End Sub
Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command4_0.Click, _Command4_1.Click, _Command4_2.Click
    Dim Index As Integer = eventSender.Tag
    Dim i, k As Integer
    Select Case Index
        Case 0 '先生サーチ
            ' The teacher list takes the grid's place; Picture3_MouseUp sets iSerch and brings the
            ' grid back.
            Picture3.Visible = True
            Call Picture3_GotFocus(Picture3, New System.EventArgs())
        Case 1, 2 '次へ・前へ
            ' Steps from the current lesson to the next (1) or previous (2) lesson of teacher
            ' iSerch, wrapping round the list.
            For i = 1 To gintJyugyo
                If Index = 1 Then
                    ' With gintJyugyo 10 and JNO 4, i = 1 gives k = 5, i = 6 gives 10, i = 7 wraps
                    ' to 1, and i = 10 comes back to 4. A JNO of 0 starts the search at 1.
                    k = (Math.Max(JNO, 0) + i - 1) Mod gintJyugyo + 1
                Else
                    ' With gintJyugyo 10 and JNO 4, i = 1 gives k = 3, i = 3 gives 1 and i = 4
                    ' wraps to 10. A JNO of 0 counts as 1, so the first step lands on the last
                    ' lesson.
                    k = (Math.Max(JNO, 1) - 1 - i + gintJyugyo) Mod gintJyugyo + 1
                End If
                ' Only the first CRLT entry's teacher is compared.
                If JUGYO(k).CRLT(0).intT = iSerch Then
                    grdJyu.ClearSelection()
                    ' Column 2 holds the teacher. Moving the current cell changes the selection,
                    ' which grdJyu_SelectionChanged turns into the new JNO.
                    grdJyu.CurrentCell = grdJyu(2, k)
                    grdJyu(2, k).Selected = True
                    Exit Sub
                End If
            Next i
            ' The message is shown only after every lesson has been checked, the current one
            ' included. With no lessons the loop does not run, so Mod 0 is never evaluated.
            MsgBox("この先生の授業は登録されていません", MsgBoxStyle.Exclamation, "授業のサーチ")
    End Select
End Sub

''' <summary>
''' Names go into Picture3.Image in a grid TxX wide and TyY deep, cell n at ((x-1) * TxSize + 6.66,
''' (y-1) * TySize), each cut to 6 characters. Exit For leaves only the X loop, and later rows draw
''' nothing because their indices are larger still.
''' </summary>
Private Sub Picture3_Paint(ByVal eventSender As System.Object)
    Call ClsP(Picture3)
	Dim X As Integer
	Dim Y As Integer
    Dim iX, iY As Single
    Dim G As Graphics
    G = Graphics.FromImage(Picture3.Image)

    '文字を描く
    Picture3.Font = CFontSize(Picture3.Font, CSng(Picture3.Width / 7.0# / TxX * 0.75))

    For Y = 1 To TyY
        iY = (Y - 1) * TySize
        For X = 1 To TxX
            If X + (Y - 1) * TxX <= gintTeach Then
                iX = (X - 1) * TxSize + 6.66!
                Call PSTRMaker(iX, iY, Picture3.Font, Picture3.ForeColor, G, Trim(VB.Left(Teach(X + (Y - 1) * TxX).strName, 6)))
            Else
                Exit For
            End If
        Next X
    Next Y
    G.Dispose()

End Sub
Private Sub TextName_KeyPress(ByVal sender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextName.KeyPress
	' Enter (character 13) commits the name just as leaving the box does.
	If Asc(eventArgs.KeyChar) = 13 Then
        Call TextName_Leave(TextName, New System.EventArgs())
	End If
End Sub
Private Sub TextName_KeyUp(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextName.KeyUp
    Dim KeyValue As Integer

    KeyValue = eventArgs.KeyValue
    '書き込みは KeyPress
    '上下とカーソルキーが時々使えないのは →みたい
    Select Case KeyValue
        Case System.Windows.Forms.Keys.Enter
        Case System.Windows.Forms.Keys.Escape
            '中止
            TextName.Text = JUGYO(JNO).strName
            KeyValue = 0
            Call TextName_Leave(TextName, New System.EventArgs())

        Case System.Windows.Forms.Keys.PageDown
            KeyValue = 39   '右
        Case -32408
            KeyValue = -32410   '左

    End Select

End Sub
Private Sub TextName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextName.Leave
	
    Dim bADD As Integer
    ' A failing step is skipped and the lines after it still run, so Leave always reaches the part
    ' that hides the editor.
    On Error Resume Next

    bADD = 0


    ' JNO past gintJyugyo means the editor was opened on the blank row, and leaving it appends a
    ' lesson. The undo step is taken with the index the new lesson will have, before gintJyugyo
    ' grows. ReDim Preserve keeps one spare slot past the last lesson for the next blank row, and
    ' bADD stops a second undo step below.
    If JNO > gintJyugyo Then
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        bADD = 1
        gintUpdateFlg = 1
        Call sItteJ(gintJyugyo + 1)
        gintJyugyo = gintJyugyo + 1
        ReDim Preserve JUGYO(gintJyugyo + 1)
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""
        Call grdjyu_INS() ' 行　追加

        JUGYO(gintJyugyo) = New TblAllJYUGYO(True)
        ' The defaults are cloned, so each lesson gets its own iOPT array rather than sharing
        ' gintKihon.iNM.
        JUGYO(gintJyugyo).iOPT = gintKihon.iNM.Clone()

        JUGYO(gintJyugyo).strName = ""
        JUGYO(gintJyugyo).strName1 = ""
        JUGYO(gintJyugyo).strName2 = ""
        JUGYO(gintJyugyo).numMAX = 0
        Mid(JUGYO(gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
        JUGYO(gintJyugyo).CRLT(0).intC = 0
        JUGYO(gintJyugyo).CRLT(0).intR = 0
        JUGYO(gintJyugyo).CRLT(0).intL = 0
        JUGYO(gintJyugyo).CRLT(0).intT = 0

        ' These are the same starting values that grdJyu_Pasted gives to new lessons.
        JUGYO(gintJyugyo).intJnum(1) = 1
        JUGYO(gintJyugyo).intKnum(1) = 1
        JUGYO(gintJyugyo).intHOPT(1) = 10


    End If

    ' Both sides are trimmed, so changing only the surrounding spaces records nothing. strName and
    ' the grid cell get the trimmed text, while strName1 and strName2 keep the spaces.
    If Trim(TextName.Text) <> Trim(JUGYO(JNO).strName) Then
        If bADD = 0 Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            Call sItteJ(JNO)
        End If

        JUGYO(JNO).strName = Trim(fstrCRcut(TextName.Text, 0))
        JUGYO(JNO).strName1 = fstrCRcut(TextName.Text, 0)
        JUGYO(JNO).strName2 = fstrCRcut(TextName.Text, 0)

        grdJyu(1, JNO).Value = Trim(fstrCRcut(TextName.Text, 0))

    End If
    TextName.visible = False


    ' When the edited lesson has no teacher, GrdFlg is 0 and JNO equals bakR, the previous
    ' lesson's teacher, if it has one, is preselected in comboT. Otherwise, with GrdFlg 0, focus
    ' goes back to the grid.
    If JUGYO(JNO).CRLT(0).intT = 0 And GrdFlg = 0 And JNO = bakR Then

        If JNO > 1 Then
            If JUGYO(JNO - 1).CRLT(0).intT > 0 Then
                comboT.SelectedIndex = JUGYO(JNO - 1).CRLT(0).intT
            End If
        Else
            If JUGYO(JNO).CRLT(0).intT > 0 Then
                comboT.SelectedIndex = JUGYO(JNO).CRLT(0).intT
            End If
        End If
    Else
        If GrdFlg = 0 Then
            grdJyu.enabled = True
            grdJyu.Focus()
        End If
    End If

End Sub
''' <summary>
''' Sizes are stored as 15 times the pixel size times GSngSysFntHRatio. At ratio 1, a 65-pixel
''' column is saved as 975. sGetRegJ reverses this with 1/15 (0.0666…) and a division by the ratio.
''' Column 0 is always saved as "0", and columns 7 to 38 use the names COLW07 to COLW38.
''' </summary>
Private Sub sSaveRegJ()
    Call SaveSetting("belneDexT", "JSIZE", "MeW", 15 * (Me.Width * GSngSysFntHRatio))
    Call SaveSetting("belneDexT", "JSIZE", "MeH", 15 * (Me.Height * GSngSysFntHRatio))
    Call SaveSetting("belneDexT", "JSIZE", "COLW00", "0")
    Call SaveSetting("belneDexT", "JSIZE", "COLW01", CStr(15 * (grdJyu.Columns(1).Width * GSngSysFntHRatio)))
    Call SaveSetting("belneDexT", "JSIZE", "COLW02", CStr(15 * (grdJyu.Columns(2).Width * GSngSysFntHRatio)))
    Call SaveSetting("belneDexT", "JSIZE", "COLW03", CStr(15 * (grdJyu.Columns(3).Width * GSngSysFntHRatio)))
    Call SaveSetting("belneDexT", "JSIZE", "COLW04", CStr(15 * (grdJyu.Columns(4).Width * GSngSysFntHRatio)))
    Call SaveSetting("belneDexT", "JSIZE", "COLW05", CStr(15 * (grdJyu.Columns(5).Width * GSngSysFntHRatio)))
    Call SaveSetting("belneDexT", "JSIZE", "COLW06", CStr(15 * (grdJyu.Columns(6).Width * GSngSysFntHRatio)))
    Dim iI As Integer
    For iI = 7 To 38
        Call SaveSetting("belneDexT", "JSIZE", "COLW" & (String.Format("{0:00}", (iI))), CStr(15 * (grdJyu.Columns(iI).Width * GSngSysFntHRatio)))
    Next iI
End Sub
Private Sub sGetRegJ()

    Me.Width = 0.06666666666666667 * CSng(GetSetting("belneDexT", "JSIZE", "MeW", "7900")) / GSngSysFntHRatio
    ' Width has a floor of 603 pixels whatever the ratio, while Command12 resets it to 603 /
    ' GSngSysFntHRatio.
    If Me.Width < 603 Then Me.Width = 603
    Me.Height = 0.06666666666666667 * CSng(GetSetting("belneDexT", "JSIZE", "MeH", CStr(15 * Me.Height))) / GSngSysFntHRatio
    ' A stored height under 4000 / 15, about 267 pixels, is replaced by 370. If nothing is stored,
    ' the default is the current height, which is kept unless it is that small.
    If 15 * Me.Height < 4000 Then Me.Height = 370


    ' GetSetting returns a string, and Option Strict Off lets it enter the arithmetic directly.
    ' The default 980 gives about 65 pixels at ratio 1.
    grdJyu.Columns(1).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW01", "980") / GSngSysFntHRatio
    grdJyu.Columns(2).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW02", "1080") / GSngSysFntHRatio
    grdJyu.Columns(3).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW03", "1080") / GSngSysFntHRatio
    grdJyu.Columns(4).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW04", "900") / GSngSysFntHRatio
    grdJyu.Columns(5).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW05", "900") / GSngSysFntHRatio
    grdJyu.Columns(6).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW06", "560") / GSngSysFntHRatio
    Dim iI As Integer
    For iI = 7 To 38

        ' These columns are capped at 22/GSngSysFntHRatio. At ratio 1 the default 330 gives 22,
        ' the width Command12 restores.
        grdJyu.Columns(iI).Width = 0.06666666666666667 * GetSetting("belneDexT", "JSIZE", "COLW" & (String.Format("{0:00}", (iI))), "330") / GSngSysFntHRatio
        If grdJyu.Columns(iI).Width > 22 / GSngSysFntHRatio Then grdJyu.Columns(iI).Width = CInt(22 / GSngSysFntHRatio)
    Next iI


End Sub
Private Sub grdJyu_KeyPress(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grdJyu.KeyPress
    Dim i As Integer
    If grdJyu.SelectedCells.Count = 0 Then Exit Sub
    If grdJyu.SelectedCells.Count = 1 Then
        Dim iC As Integer
        iC = grdJyu.SelectedCells(0).ColumnIndex
        i = grdJyu.SelectedCells(0).RowIndex
        ' Enter opens the editor only when exactly one cell is selected and it is in an editable
        ' column, below 7. Slot columns and multiple selections are ignored.
        If Asc(eventArgs.KeyChar) = 13 Then
            If iC < 7 Then Call grdJyu_DblClick(iC, i) ' 編集可とき
        End If
    End If
End Sub
Private Sub grdJyu_KeyUp(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles grdJyu.KeyUp
    Dim i As Integer
    If grdJyu.SelectedCells.Count = 0 Then Exit Sub
    If grdJyu.SelectedCells.Count = 1 Then
        Dim iC As Integer
        iC = grdJyu.SelectedCells(0).ColumnIndex
        i = grdJyu.SelectedCells(0).RowIndex
        If iC < 7 Then '編集可
            ' F2 and Space open the editor through the same double-click path as Enter in
            ' grdJyu_KeyPress.
            Select Case eventArgs.KeyValue
                Case Keys.F2
                    Call grdJyu_DblClick(iC, i)
                Case Keys.Space
                    Call grdJyu_DblClick(iC, i)

            End Select
        End If
    End If

End Sub
Private Sub grdJyu_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdJyu.SelectionChanged
    If grdJyu.SelectedCells.Count > 0 Then
        ' Row 0 and the blank add row past gintJyugyo leave JNO unchanged.
        If grdJyu.SelectedCells(0).RowIndex > 0 Then
            If grdJyu.SelectedCells(0).RowIndex <= gintJyugyo Then
                JNO = grdJyu.SelectedCells(0).RowIndex
                If grdJyu.SelectedCells(0).Value <> "" Then
                    ' JCNO moves only to a non-empty slot cell in column 7 or above. Moving to a
                    ' different lesson then resets it to 7, even when the clicked cell was a later
                    ' slot.
                    If JCNO <> grdJyu.SelectedCells(0).ColumnIndex Then
                        If grdJyu.SelectedCells(0).ColumnIndex >= 7 Then JCNO = grdJyu.SelectedCells(0).ColumnIndex
                    End If
                End If
                If LastJNO <> JNO Then JCNO = 7
                LastJNO = JNO
                Call frmJyugyo_Paint(Me, False)
            End If

        End If
    End If
End Sub
Private Sub frmJyugyo_LostFocus(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
    ' Whichever in-place editor is open gets its Leave handler run, so its value is committed
    ' before focus moves away.
    If comboC.Visible Then Call comboC_Leave(comboC, New System.EventArgs())
    If comboR.Visible Then Call comboR_Leave(comboR, New System.EventArgs())
    If comboL.Visible Then Call ComboL_Leave(comboL, New System.EventArgs())
    If comboT.Visible Then Call comboT_Leave(comboT, New System.EventArgs())
    If ComboN.Visible Then Call ComboN_Leave(ComboN, New System.EventArgs())
    If TextName.Visible Then Call TextName_Leave(TextName, New System.EventArgs())
End Sub
Private Sub grdJyu_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles grdJyu.Scroll
    ' Scrolling commits any open editor in the same way as losing focus does.
    If comboC.Visible Then Call comboC_Leave(comboC, New System.EventArgs())
    If comboR.Visible Then Call comboR_Leave(comboR, New System.EventArgs())
    If comboL.Visible Then Call ComboL_Leave(comboL, New System.EventArgs())
    If comboT.Visible Then Call comboT_Leave(comboT, New System.EventArgs())
    If ComboN.Visible Then Call ComboN_Leave(ComboN, New System.EventArgs())
    If TextName.Visible Then Call TextName_Leave(TextName, New System.EventArgs())
End Sub
Private Sub grdJyu_Deleted() Handles grdJyu.Deleted
    Dim i As Integer
    ' Column 0 is cleared in every row from 1 before the full repaint.
    For i = 1 To grdJyu.RowCount - 1
        grdJyu.Item(0, i).Value = ""
    Next i
    Call frmJyugyo_Paint(Me, True)

End Sub
Private Sub grdJyu_Pasted() Handles grdJyu.Pasted
    Dim ErrComboC, ErrComboR, ErrComboL, ErrComboT, ErrTensuu As Boolean
    Dim ErrMsg, V As String
    Dim C1, C2, R1, R2, iR, iC, U As Integer
    ' The pasted block is what the grid leaves selected.
    If Not grdJyu.SColRowRange(C1, C2, R1, R2) Then Exit Sub
    ' Row 0 is excluded, so a block that starts there is trimmed to begin at the first lesson.
    If R1 < 1 Then R1 = 1
    ' One undo step for the whole paste, taken before any lesson changes.
    TesuCNT += 1
    ItteCount += 1
    gintUpdateFlg = 1
    sItteJ(0)
    ' Rows past the last lesson become new lessons, set up as the blank row's double-click does.
    Do While gintJyugyo < R2
        sItteJ(gintJyugyo + 1)
        gintJyugyo = gintJyugyo + 1
        ReDim Preserve JUGYO(gintJyugyo + 1)
        JUGYO(gintJyugyo + 1).Initialize()
        JUGYO(gintJyugyo) = New TblAllJYUGYO(True)
        JUGYO(gintJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
        JUGYO(gintJyugyo).strName = ""
        JUGYO(gintJyugyo).strName1 = ""
        JUGYO(gintJyugyo).strName2 = ""
        Mid(JUGYO(gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
        JUGYO(gintJyugyo).intJnum(1) = 1
        JUGYO(gintJyugyo).intKnum(1) = 1
        JUGYO(gintJyugyo).intHOPT(1) = 10
    Loop
    For iR = R1 To R2
        ' A lesson whose teacher, subject, class, room or slot count is pasted loses its placed
        ' pieces first, as a pasted elective group does (sOutS). A name alone keeps them.
        If C1 <= 6 And C2 >= 2 Then sOutJ(iR)
        For iC = C1 To C2
            ' An empty cell gives Nothing, which CStr turns into "".
            V = Trim(CStr(grdJyu(iC, iR).Value))
            ' A name must match a list entry exactly; its position in the list is the stored
            ' number. Unmatched values are left out and reported.
            Select Case iC
                Case 1
                    JUGYO(iR).strName = V
                    JUGYO(iR).strName1 = V
                    JUGYO(iR).strName2 = V
                Case 2
                    If comboT.Items.Contains(V) Then JUGYO(iR).CRLT(0).intT = comboT.Items.IndexOf(V) Else ErrComboT = True
                Case 3
                    If comboL.Items.Contains(V) Then JUGYO(iR).CRLT(0).intL = comboL.Items.IndexOf(V) Else ErrComboL = True
                Case 4
                    If comboC.Items.Contains(V) Then JUGYO(iR).CRLT(0).intC = comboC.Items.IndexOf(V) Else ErrComboC = True
                Case 5
                    If comboR.Items.Contains(V) Then JUGYO(iR).CRLT(0).intR = comboR.Items.IndexOf(V) Else ErrComboR = True
                Case 6
                    ' StrConv with Narrow turns full-width digits into ASCII, so "１２" is read as
                    ' 12. Only 0 to 32 is accepted.
                    If Integer.TryParse(StrConv(V, VbStrConv.Narrow), U) AndAlso U >= 0 AndAlso U <= 32 Then sJNumMAX(iR, U) Else ErrTensuu = True
                Case Is >= 7
                    ' The slot marks come from the lesson, so pasted text there is dropped.
                    grdJyu(iC, iR).Value = ""
            End Select
        Next iC
    Next iR
    ' Each failing kind is named once, joined by ・, and the last ・ is removed before the closing
    ' text.
    If ErrComboC Or ErrComboR Or ErrComboL Or ErrComboT Or ErrTensuu Then
        ErrMsg = "クリップボードの中に、現在の設定にはない　"
        If ErrComboC Then ErrMsg &= "クラス・"
        If ErrComboR Then ErrMsg &= "教室・"
        If ErrComboL Then ErrMsg &= "科目・"
        If ErrComboT Then ErrMsg &= "先生・"
        If ErrTensuu Then ErrMsg &= "単位数・"
        ErrMsg = ErrMsg.Remove(ErrMsg.Length - 1, 1) & "　がありました。" & vbNewLine &
            "一部の貼り付けが反映されませんでした。"
        MsgBox(ErrMsg, MsgBoxStyle.OkOnly, "コピー＆ペーストの失敗")
    End If
    ' After the values are stored, the lessons are recomputed, the grid is rebuilt, and this form
    ' and the other windows are repainted.
    Call sJSSETALL(False)
    grdJyu_ALL()
    Call frmJyugyo_Paint(Me, True)
    Call sfrmPaintALLnMe(Me)
End Sub
Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
    Me.Close()
End Sub
Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
    ' The guide is one PDF, so no page is named.
    subHELPOpen("")
End Sub
Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command3_1.Click, _Command3_3.Click, _Command3_4.Click
    Dim Index As Integer = eventSender.Tag
    ' As with a paste, a single undo step is recorded with 0 before any lesson moves.
    TesuCNT = TesuCNT + 1
    ItteCount = ItteCount + 1
    gintUpdateFlg = 1
    Call sItteJ(0)
    ' 1 クラス順, 3 科目順, 4 先生順. OrderBy is stable, so lessons with the same key keep their
    ' order.
    Dim srt() As TblAllJYUGYO = JUGYO.Skip(1).Take(gintJyugyo).OrderBy(Function(jy) If(Index = 1, jy.CRLT(0).intC, If(Index = 3, jy.CRLT(0).intL, jy.CRLT(0).intT))).ToArray()
    Array.Copy(srt, 0, JUGYO, 1, gintJyugyo)
    ' intNum still holds the old numbers, which ReNumJyugyo maps onto the new rows in the placed
    ' pieces.
    Call ReNumJyugyo()
    Call sJSSETALL(True)
    Call sfrmPaintALL()
End Sub
Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
    frmMark.Instance.Show()
    frmMark.Instance.BringToFront()
End Sub
Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
    ' The Static flag keeps its value between clicks, so a click that arrives while an undo is
    ' still running is dropped. The same happens while gintDAME is above 0.
    Static geOnFlg As Boolean
    If geOnFlg = True Then Exit Sub
    If gintDAME > 0 Then Exit Sub
    geOnFlg = True
    ItteModosi.sItteModosi()
    geOnFlg = False
End Sub
Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
    ' The dialogs that follow (subject, class, room) add the lessons, refresh this grid and enable
    ' the main window again.
    mdi2020.Instance.Enabled = False
    frmJTeachSEL.Instance.ShowDialog(mdi2020.Instance)
End Sub
Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
    ' As with Command7, the main window is disabled before this dialog opens modally over it.
    mdi2020.Instance.Enabled = False
    frmJTeachDSEL.Instance.ShowDialog(mdi2020.Instance)
End Sub
Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
    ' The same guard applies as on Command6.
    Static geOnFlg As Boolean
    If geOnFlg = True Then Exit Sub
    If gintDAME > 0 Then Exit Sub
    geOnFlg = True
    ItteModosi.sItteModosiUndo()
    geOnFlg = False
End Sub
Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
    Dim i, k As Integer
    ' From the lesson after the current one, wrapping round, the first lesson with no class, room,
    ' subject or teacher (the test of sJSoutALL) is selected.
    For i = 1 To gintJyugyo
        k = (Math.Max(JNO, 0) + i - 1) Mod gintJyugyo + 1
        If JUGYO(k).CRLT(0).intC = 0 Or JUGYO(k).CRLT(0).intR = 0 Or JUGYO(k).CRLT(0).intL = 0 Or JUGYO(k).CRLT(0).intT = 0 Then
            grdJyu.ClearSelection()
            ' The unset lesson is selected in its name column, column 1. With no lessons the loop
            ' does not run, and the message is shown.
            grdJyu.CurrentCell = grdJyu(1, k)
            grdJyu(1, k).Selected = True
            Exit Sub
        End If
    Next i
    MsgBox("未設定の項目がある授業はありません", MsgBoxStyle.Information, "未設定チェック")
End Sub
Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
    ' 0 sets the IDs of the lessons (1 is the elective groups).
    giJIDJS = 0
    frmJID.Instance.ShowDialog(mdi2020.Instance)
End Sub
Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
    ' The sizes sGetRegJ starts from, in its 15-per-pixel units, saved at once.
    Dim ColW() As Integer = {0, 980, 1080, 1080, 900, 900, 560}
    Dim iI As Integer
    ' Width and height are divided by GSngSysFntHRatio. The height 445 lies above the 370 that
    ' sGetRegJ falls back to.
    Me.Width = CInt(603 / GSngSysFntHRatio)
    Me.Height = CInt(445 / GSngSysFntHRatio)
    For iI = 1 To 38
        ' Column 0 is not touched. Columns 1 to 6 get 980 / 15 ≈ 65 pixels and so on at ratio 1,
        ' and the slot columns get the 22-pixel cap of sGetRegJ.
        If iI <= 6 Then grdJyu.Columns(iI).Width = ColW(iI) / 15 / GSngSysFntHRatio Else grdJyu.Columns(iI).Width = CInt(22 / GSngSysFntHRatio)
    Next iI
    ' The reset sizes are saved at once, so the next sGetRegJ restores them rather than the old
    ' ones.
    sSaveRegJ()
End Sub
''' <summary>
''' Brings the form back in step after lessons were added, removed or reordered elsewhere: the
''' grid is rebuilt, the lists are refilled and JNO stays within the lessons.
''' </summary>
Public Sub frmJyugyo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.DoubleClick
    ' JNO is pulled back to the last lesson when lessons were removed, so it does not point past
    ' the end.
    If JNO > gintJyugyo Then JNO = gintJyugyo
    CCHGFlg0 = -1
    RCHGFlg0 = -1
    LCHGFlg0 = -1
    TCHGFlg0 = -1
    grdJyu_ALL()
    Call frmJyugyo_Paint(Me, True)
End Sub
#Region " ninnzuu load "
    ''' <summary>
    ''' LastJNO is the lesson row last handled by grdJyu_SelectionChanged. A change of row resets
    ''' JCNO to 7.
    ''' </summary>
    Dim LastJNO As Integer
#End Region
End Class

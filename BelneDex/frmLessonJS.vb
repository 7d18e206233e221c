' Lists, for one lesson, every class record in JUGYO and every elective entry in Sentaku that uses
' it in the grid grdJyu, and lets the teacher, class, room and hour count be edited in place. Each
' repaint reads the lesson index back from lblLesson and calls prnLsnJYUGYO, which writes one row
' per entry and stores the record indexes in hidden columns 6 and 7. A double-click, or Enter or
' Space, on a cell runs grdJyu_DblClick, which reads those hidden indexes into SNo and JNO and
' lays a combo box over the cell. The combo's Leave handler writes the choice into the shared
' arrays, increases TesuCNT and ItteCount, and has MainAndSub redraw all windows. Window size and
' column widths are kept in the registry under belneDexT/LSIZE.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmLessonJS
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reset to 0 by grdJyu_DblClick; TextName_Leave opens the teacher combo or refocuses the grid
    ''' only while it is 0.
    ''' </summary>
    Dim GrdFlg As Integer
    ''' <summary>
    ''' cNO is the lesson shown. SNo and JNO locate the entry being edited: SNo = 0 means JNO
    ''' indexes JUGYO, otherwise JNO is the CRLT entry within Sentaku(SNo). rNO is the last grid row
    ''' clicked with the mouse.
    ''' </summary>
    Dim cNO As Integer, SNo As Integer, JNO As Integer, rNO As Integer
    Dim fonSZ As Single, fonSZW As Single
    Dim DwnFlg As Integer
    Dim pX As Single, pY As Single
    Dim pXX As Single, pYY As Single
    Dim optGflg As Integer
    ''' <summary>
    ''' Passed to modShell.RoomCHG, ClassCHG and TeachCHG each time comboR, comboC or comboT is
    ''' refilled; Load starts all three at -1.
    ''' </summary>
    Dim RCHGFlg0 As Integer, CCHGFlg0 As Integer, TCHGFlg0 As Integer
    ''' <summary>
    ''' SJyugyo is the row count prin.subLsnJyuPRN reports for the lesson and presizes the grid.
    ''' sfin stays False until Load has finished, so Resize, TextName_Leave and sSaveRegL do nothing
    ''' while the form is being set up.
    ''' </summary>
    Dim SJyugyo As Integer, sfin As Boolean = False

    ''' <summary>
    ''' Fills grdJyu from row 1 down for lesson cNO: elective entries first, then plain class
    ''' records. A row is added whenever r reaches RowCount, so the presize from subLsnJyuPRN is
    ''' only a starting point. Column 5 gets the hour count, column 6 the entry or record index and
    ''' column 7 the elective index, left empty for class records; grdJyu_DblClick relies on this
    ''' layout. With On Error Resume Next a failing statement is skipped and the fill carries on.
    ''' </summary>
    Public Sub prnLsnJYUGYO()
        On Error Resume Next
        Dim i As Integer, j As Integer
        Dim r As Integer = 0
        Me.Text = "科目の詳細（" & Trim(Lesson(cNO).strName) & ")"
        Dim s As Integer, x As Integer, y As Integer, jj As Integer
        Dim oldJ As Integer, totalH As Integer, cntJ As Integer, cntH As Integer, errS As Integer
        SJyugyo = prin.subLsnJyuPRN(CShort(cNO))
        s = SJyugyo
        grdJyu.RowCount = SJyugyo + 1
        For j = 1 To gintSJyugyo
            ' Validation pass: errS becomes j if any entry of this elective has a class, room,
            ' lesson or teacher index of 0 or above the count of that kind. Such an elective gets
            ' the &HFFC0FF colour in column 1 of each of its rows instead of &HC0FFFF.
            errS = 0
            For x = 1 To Sentaku(j).intCRLTMAX
                If Sentaku(j).CRLT(x).intC = 0 Or Sentaku(j).CRLT(x).intC > gintClass Then
                    errS = j
                    Exit For
                End If
                If Sentaku(j).CRLT(x).intR = 0 Or Sentaku(j).CRLT(x).intR > gintRoom Then
                    errS = j
                    Exit For
                End If
                If Sentaku(j).CRLT(x).intL = 0 Or Sentaku(j).CRLT(x).intL > gintLesson Then
                    errS = j
                    Exit For
                End If
                If Sentaku(j).CRLT(x).intT = 0 Or Sentaku(j).CRLT(x).intT > gintTeach Then
                    errS = j
                    Exit For
                End If
            Next
            ' Only entries whose lesson is cNO start a row. With SViewFLG = 0 each such entry
            ' gives one row. Otherwise the first match lists every entry of the elective,
            ' including entries for other lessons, and Exit For stops further matches so the
            ' elective is not listed twice.
            For i = 1 To Sentaku(j).intCRLTMAX
                If Sentaku(j).CRLT(i).intL = cNO Then
                    If SViewFLG = 0 Then
                        r = r + 1
                        If grdJyu.RowCount = r Then
                            grdJyu.RowCount = r + 1
                        End If
                        grdJyu.Item(0, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        grdJyu.Item(0, r).Value = Trim(Sentaku(j).JName(i))
                        If errS = j Then
                            grdJyu.Item(1, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                        Else
                            grdJyu.Item(1, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        End If
                        grdJyu.Item(1, r).Value = Trim(Sentaku(j).strName)
                        grdJyu.Item(2, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        grdJyu.Item(2, r).Value = Trim(Teach(Sentaku(j).CRLT(i).intT).strName)
                        grdJyu.Item(3, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        grdJyu.Item(3, r).Value = Trim(Class_Renamed(Sentaku(j).CRLT(i).intC).strName)
                        grdJyu.Item(4, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        grdJyu.Item(4, r).Value = Trim(Room(Sentaku(j).CRLT(i).intR).strName)
                        cntJ = 0
                        oldJ = 0
                        cntH = 0
                        ' Hour count: one for each position 1 to numMAX whose character in the
                        ' entry's jFlg is ○. For example, with numMAX = 4 and marks at positions
                        ' 1, 3 and 4, column 5 shows 3.
                        If Sentaku(j).numMAX > 0 Then
                            For x = 1 To Sentaku(j).numMAX
                                If Mid(Sentaku(j).CRLT(i).jFlg, x, 1) = "○" Then
                                    cntH = cntH + 1
                                    If Sentaku(j).intJnum(x) <> oldJ Then
                                        cntJ = cntJ + 1
                                        oldJ = Sentaku(j).intJnum(x)
                                    End If
                                End If
                            Next
                        End If
                        grdJyu.Item(5, r).Value = CStr(cntH)
                        totalH = totalH + cntH
                        grdJyu.Item(6, r).Value = CStr(i)
                        grdJyu.Item(7, r).Value = CStr(j)
                    Else
                        ' Every entry y of the elective gets a row here. Unlike the one-row
                        ' branch, each teacher, class and room index is range-checked per cell,
                        ' and an index out of range is shown as 未設定 in the &HFFC0FF colour instead
                        ' of being looked up.
                        For y = 1 To Sentaku(j).intCRLTMAX
                            r = r + 1
                            If grdJyu.RowCount = r Then
                                grdJyu.RowCount = r + 1
                            End If
                            grdJyu.Item(0, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                            grdJyu.Item(0, r).Value = Trim(Sentaku(j).JName(y))
                            If errS = j Then
                                grdJyu.Item(1, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                            Else
                                grdJyu.Item(1, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                            End If
                            grdJyu.Item(1, r).Value = Trim(Sentaku(j).strName)
                            If Sentaku(j).CRLT(y).intT <= 0 Or Sentaku(j).CRLT(y).intT > gintTeach Then
                                grdJyu.Item(2, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                                grdJyu.Item(2, r).Value = "未設定"
                            Else
                                grdJyu.Item(2, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                                grdJyu.Item(2, r).Value = Trim(Teach(Sentaku(j).CRLT(y).intT).strName)
                            End If
                            If Sentaku(j).CRLT(y).intC <= 0 Or Sentaku(j).CRLT(y).intC > gintClass Then
                                grdJyu.Item(3, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                                grdJyu.Item(3, r).Value = "未設定"
                            Else
                                grdJyu.Item(3, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                                grdJyu.Item(3, r).Value = Trim(Class_Renamed(Sentaku(j).CRLT(y).intC).strName)
                            End If
                            If Sentaku(j).CRLT(y).intR <= 0 Or Sentaku(j).CRLT(y).intR > gintRoom Then
                                grdJyu.Item(4, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                                grdJyu.Item(4, r).Value = "未設定"
                            Else
                                grdJyu.Item(4, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                                grdJyu.Item(4, r).Value = Trim(Room(Sentaku(j).CRLT(y).intR).strName)
                            End If
                            cntJ = 0
                            oldJ = 0
                            cntH = 0
                            If Sentaku(j).numMAX > 0 Then
                                For x = 1 To Sentaku(j).numMAX
                                    If Mid(Sentaku(j).CRLT(y).jFlg, x, 1) = "○" Then
                                        cntH = cntH + 1
                                        If Sentaku(j).intJnum(x) <> oldJ Then
                                            cntJ = cntJ + 1
                                            oldJ = Sentaku(j).intJnum(x)
                                        End If
                                    End If
                                Next
                            End If
                            grdJyu.Item(5, r).Value = CStr(cntH)
                            totalH = totalH + cntH
                            grdJyu.Item(6, r).Value = CStr(y)
                            grdJyu.Item(7, r).Value = CStr(j)
                        Next
                        Exit For
                    End If
                End If
            Next
        Next
        ' Class records match on CRLT(0).intL and take their single assignment from CRLT(0).
        ' Column 1 stays blank and column 7 empty, which is how grdJyu_DblClick tells these rows
        ' from elective rows.
        For jj = 1 To gintJyugyo
            If JUGYO(jj).CRLT(0).intL = cNO Then
                r = r + 1
                If grdJyu.RowCount = r Then
                    grdJyu.RowCount = r + 1
                End If
                grdJyu.Item(0, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                grdJyu.Item(0, r).Value = Trim(JUGYO(jj).strName)
                grdJyu.Item(1, r).Style.BackColor = System.Drawing.SystemColors.Window
                grdJyu.Item(1, r).Value = ""
                If JUGYO(jj).CRLT(0).intT <= 0 Or JUGYO(jj).CRLT(0).intT > gintTeach Then
                    grdJyu.Item(2, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    grdJyu.Item(2, r).Value = "未設定"
                Else
                    grdJyu.Item(2, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    grdJyu.Item(2, r).Value = Trim(Teach(JUGYO(jj).CRLT(0).intT).strName)
                End If
                If JUGYO(jj).CRLT(0).intC <= 0 Or JUGYO(jj).CRLT(0).intC > gintClass Then
                    grdJyu.Item(3, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    grdJyu.Item(3, r).Value = "未設定"
                Else
                    grdJyu.Item(3, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    grdJyu.Item(3, r).Value = Trim(Class_Renamed(JUGYO(jj).CRLT(0).intC).strName)
                End If
                If JUGYO(jj).CRLT(0).intR <= 0 Or JUGYO(jj).CRLT(0).intR > gintRoom Then
                    grdJyu.Item(4, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    grdJyu.Item(4, r).Value = "未設定"
                Else
                    grdJyu.Item(4, r).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    grdJyu.Item(4, r).Value = Trim(Room(JUGYO(jj).CRLT(0).intR).strName)
                End If
                cntJ = 0
                oldJ = 0
                If JUGYO(jj).numMAX > 0 Then
                    For x = 1 To JUGYO(jj).numMAX
                        If JUGYO(jj).intJnum(x) <> oldJ Then
                            cntJ = cntJ + 1
                            oldJ = JUGYO(jj).intJnum(x)
                        End If
                    Next
                End If
                ' A class record's hour count is its numMAX itself, not a count of marks in jFlg.
                grdJyu.Item(5, r).Value = CStr(JUGYO(jj).numMAX)
                totalH = totalH + JUGYO(jj).numMAX
                grdJyu.Item(6, r).Value = CStr(jj)
                grdJyu.Item(7, r).Value = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switches between one row per matching entry (unchecked, SViewFLG = 0) and whole electives
    ''' (checked, 1), stores the choice and rebuilds the grid at once.
    ''' </summary>
    Private Sub CheckSS_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles CheckSS.CheckStateChanged
        If Me.CheckSS.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            SViewFLG = 0
        Else
            SViewFLG = 1
        End If
        ' The view choice is kept in the registry under belneDexT/OPTION.
        VB.SaveSetting("belneDexT", "OPTION", "SVIEWFLG", CStr(SViewFLG))
        Call frmLessonJS_Paint(Me)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Enter commits through comboC_Leave. Escape first puts back the stored class index, so the
    ''' commit finds no change and only hides the combo. A KeyAscii of 0 marks the key as handled so
    ''' the combo does not act on it.
    ''' </summary>
    Private Sub comboC_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles comboC.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call comboC_Leave(comboC, New EventArgs())
        ElseIf KeyAscii = 27 Then
            If SNo = 0 Then
                comboC.SelectedIndex = JUGYO(JNO).CRLT(0).intC
            Else
                comboC.SelectedIndex = Sentaku(SNo).CRLT(JNO).intC
            End If
            KeyAscii = 0
            Call comboC_Leave(comboC, New EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Commits a class choice for the entry selected by SNo and JNO. Index 0 is never written, so
    ''' choosing the first item only closes the combo. sItteJ or sItteS and the TENAOSI change call
    ''' run before the stored index is overwritten, so they see the old value. MainAndSub.sJSSETALL
    ''' and sfrmPaintALL then redraw the windows. The combo is hidden in every case.
    ''' </summary>
    Private Sub comboC_Leave(eventSender As Object, eventArgs As EventArgs) Handles comboC.Leave
        On Error Resume Next

        If comboC.SelectedIndex > 0 Then
            Dim i As Integer
            Dim j As Integer
            If SNo = 0 Then
                If comboC.SelectedIndex <> JUGYO(JNO).CRLT(0).intC Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteJ(JNO)
                    ' Kind code 1 is passed for a class change; the room and teacher handlers pass
                    ' 2 and 4.
                    Call TENAOSI.sJchange(JNO, 1, JUGYO(JNO).CRLT(0).intC, comboC.SelectedIndex)
                    If comboC.SelectedIndex > 0 Then
                        JUGYO(JNO).CRLT(0).intC = comboC.SelectedIndex
                        ' Only this class-record branch writes the grid cell itself, into row rNO.
                        grdJyu.Item(3, rNO).Value = Trim(FenteRio.CMBGetItemString(comboC, comboC.SelectedIndex))
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                End If
            Else
                If comboC.SelectedIndex <> Sentaku(SNo).CRLT(JNO).intC Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteS(SNo)

                    Call TENAOSI.sSchange(SNo, 1, Sentaku(SNo).CRLT(JNO).intC, comboC.SelectedIndex, JNO)
                    ' An entry index above intCRLTMAX widens the elective to JNO and marks that
                    ' entry's jFlg with ○ from the old intCRLTMAX + 1 through numMAX. For example,
                    ' intCRLTMAX = 2, JNO = 3 and numMAX = 5 marks positions 3 to 5.
                    If JNO > Sentaku(SNo).intCRLTMAX Then
                        j = Sentaku(SNo).intCRLTMAX
                        Sentaku(SNo).intCRLTMAX = JNO
                        For i = j + 1 To Sentaku(SNo).numMAX
                            Mid(Sentaku(SNo).CRLT(JNO).jFlg, i, 1) = "○"
                        Next i
                    End If
                    If comboC.SelectedIndex > 0 Then
                        Sentaku(SNo).CRLT(JNO).intC = comboC.SelectedIndex
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                End If
            End If
        End If
        comboC.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same key handling as comboC_KeyPress. Escape restores the stored hour count, which is also
    ''' the item index because item n reads n.
    ''' </summary>
    Private Sub ComboN_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles ComboN.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call ComboN_Leave(ComboN, New EventArgs())
        ElseIf KeyAscii = 27 Then
            ComboN.SelectedIndex = JUGYO(JNO).numMAX
            KeyAscii = 0
            Call ComboN_Leave(ComboN, New EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Changes the number of hours of class record JNO; elective rows only get a message. The whole
    ''' rebuild runs only when the selection differs from the stored numMAX.
    ''' </summary>
    Private Sub ComboN_Leave(eventSender As Object, eventArgs As EventArgs) Handles ComboN.Leave
        On Error Resume Next
        If SNo = 0 Then
            If ComboN.SelectedIndex <> JUGYO(JNO).numMAX Then
                Dim i As Integer
                Dim j As Integer
                Dim k As Integer
                ' With nothing selected, the typed text is used. Full-width digits are narrowed by
                ' StrConv and the value is clamped to 1..32, so typing 40 gives 32 and 0 gives 1.
                If ComboN.SelectedIndex = -1 And ComboN.Text <> "" Then
                    j = Val(StrConv(ComboN.Text, vbNarrow))
                    If j <= 0 Then j = 1
                    If j > 32 Then j = 32
                    k = j
                Else
                    ' Otherwise k is the selected index, which equals the hour count; item 0 (未設定)
                    ' gives k = 0. With no selection and empty text, k falls back to 1.
                    If ComboN.SelectedIndex >= 0 Then
                        k = ComboN.SelectedIndex
                    Else
                        k = 1
                    End If
                End If
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1
                Call sItteJ(JNO)
                ' Hours dropped from the end give back their slot. The intDnum and intHnum values
                ' of each removed position pick the iOPT cell, which is reset to the gintKihon.iNM
                ' value.
                If JUGYO(JNO).numMAX > k Then
                    Dim M As Integer
                    Dim L As Integer
                    For j = k + 1 To JUGYO(JNO).numMAX
                        L = JUGYO(JNO).intDnum(j)
                        M = JUGYO(JNO).intHnum(j)
                        JUGYO(JNO).iOPT(L, M) = gintKihon.iNM(L, M)
                    Next
                End If
                JUGYO(JNO).numMAX = k
                ' Rebuilds all 32 positions. (j <= k) is -1 when True and 0 when False, so -x * (j
                ' <= k) keeps x inside the new count and gives 0 beyond it. For k = 3, positions 1
                ' to 3 keep intDnum and intHnum, intJnum and intKnum become 1, 2 and 3, an intHOPT
                ' of 0 becomes 10, and jFlg shows ○. Positions 4 to 32 get 0 and a full-width
                ' blank.
                For j = 1 To 32
                    If j <= k And JUGYO(JNO).intHOPT(j) = 0 Then
                        JUGYO(JNO).intHOPT(j) = 10
                    Else
                        JUGYO(JNO).intHOPT(j) = -JUGYO(JNO).intHOPT(j) * (j <= k)
                    End If
                    If j <= k Then
                        Mid(JUGYO(JNO).CRLT(0).jFlg, j, 1) = "○"
                    Else
                        Mid(JUGYO(JNO).CRLT(0).jFlg, j, 1) = "　"
                    End If
                    JUGYO(JNO).intDnum(j) = -JUGYO(JNO).intDnum(j) * (j <= k)
                    JUGYO(JNO).intHnum(j) = -JUGYO(JNO).intHnum(j) * (j <= k)
                    JUGYO(JNO).intJnum(j) = -j * (j <= k)
                    JUGYO(JNO).intKnum(j) = -j * (j <= k)
                Next
                Call MainAndSub.sJSSETALL(False)
                Call MainAndSub.sfrmPaintALL()
            End If
        Else
            ' Elective hour counts are not changed from this form; the message points to the
            ' elective settings.
            MsgBox("ここからは変更できません。選択授業の設定を使って変更して下さい", MsgBoxStyle.OkOnly, "注意!!")
        End If
        ComboN.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same key handling as comboC_KeyPress, for the room index.
    ''' </summary>
    Private Sub comboR_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles comboR.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call comboR_Leave(comboR, New EventArgs())
        ElseIf KeyAscii = 27 Then
            If SNo = 0 Then
                comboR.SelectedIndex = JUGYO(JNO).CRLT(0).intR
            Else
                comboR.SelectedIndex = Sentaku(SNo).CRLT(JNO).intR
            End If
            KeyAscii = 0
            Call comboR_Leave(comboR, New EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same commit sequence as comboC_Leave for the room index, with kind code 2. It does not write
    ''' into the grid cell itself.
    ''' </summary>
    Private Sub comboR_Leave(eventSender As Object, eventArgs As EventArgs) Handles comboR.Leave
        On Error Resume Next

        If comboR.SelectedIndex > 0 Then
            Dim i As Integer
            Dim j As Integer
            If SNo = 0 Then
                If comboR.SelectedIndex <> JUGYO(JNO).CRLT(0).intR Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteJ(JNO)
                    Call TENAOSI.sJchange(JNO, 2, JUGYO(JNO).CRLT(0).intR, comboR.SelectedIndex)
                    If comboR.SelectedIndex > 0 Then
                        JUGYO(JNO).CRLT(0).intR = comboR.SelectedIndex
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                End If
            Else
                If comboR.SelectedIndex <> Sentaku(SNo).CRLT(JNO).intR Then

                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteS(SNo)

                    Call TENAOSI.sSchange(SNo, 2, Sentaku(SNo).CRLT(JNO).intR, comboR.SelectedIndex, JNO)
                    ' Same widening of the elective as in comboC_Leave.
                    If JNO > Sentaku(SNo).intCRLTMAX Then
                        j = Sentaku(SNo).intCRLTMAX
                        Sentaku(SNo).intCRLTMAX = JNO
                        For i = j + 1 To Sentaku(SNo).numMAX
                            Mid(Sentaku(SNo).CRLT(JNO).jFlg, i, 1) = "○"
                        Next i
                    End If
                    If comboR.SelectedIndex > 0 Then
                        Sentaku(SNo).CRLT(JNO).intR = comboR.SelectedIndex
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                End If
            End If
        End If
        comboR.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same key handling as comboC_KeyPress, for the teacher index.
    ''' </summary>
    Private Sub comboT_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles comboT.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call comboT_Leave(comboT, New EventArgs())
        ElseIf KeyAscii = 27 Then
            If SNo = 0 Then
                comboT.SelectedIndex = JUGYO(JNO).CRLT(0).intT
            Else
                comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO).intT
            End If
            KeyAscii = 0
            Call comboT_Leave(comboT, New EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same commit sequence as comboC_Leave for the teacher index, with kind code 4, and it does
    ''' not write into the grid cell itself.
    ''' </summary>
    Private Sub comboT_Leave(eventSender As Object, eventArgs As EventArgs) Handles comboT.Leave
        On Error Resume Next

        If comboT.SelectedIndex > 0 Then
            Dim i As Integer
            Dim j As Integer
            If SNo = 0 Then
                If comboT.SelectedIndex <> JUGYO(JNO).CRLT(0).intT Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteJ(JNO)
                    Call TENAOSI.sJchange(JNO, 4, JUGYO(JNO).CRLT(0).intT, comboT.SelectedIndex)
                    If comboT.SelectedIndex > 0 Then
                        JUGYO(JNO).CRLT(0).intT = comboT.SelectedIndex
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                End If
            Else
                If comboT.SelectedIndex <> Sentaku(SNo).CRLT(JNO).intT Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteS(SNo)

                    Call TENAOSI.sSchange(SNo, 4, Sentaku(SNo).CRLT(JNO).intT, comboT.SelectedIndex, JNO)
                    ' Same widening of the elective as in comboC_Leave.
                    If JNO > Sentaku(SNo).intCRLTMAX Then
                        j = Sentaku(SNo).intCRLTMAX
                        Sentaku(SNo).intCRLTMAX = JNO
                        For i = j + 1 To Sentaku(SNo).numMAX
                            Mid(Sentaku(SNo).CRLT(JNO).jFlg, i, 1) = "○"
                        Next i
                    End If
                    If comboT.SelectedIndex > 0 Then
                        Sentaku(SNo).CRLT(JNO).intT = comboT.SelectedIndex
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                End If
            End If
        End If
        comboT.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restores the default layout: the form at 443 by 352 and columns 0 to 5 at 60, each divided
    ''' by GSngSysFntHRatio, with the index columns 6 to 8 kept hidden. At a ratio of 1.25 the form
    ''' becomes 354 by 282 (CInt rounds 281.6) and each column 48.
    ''' </summary>
    Private Sub Command12_Click(eventSender As Object, eventArgs As EventArgs) Handles Command12.Click
        Me.Width = CInt(443 / GSngSysFntHRatio)
        Me.Height = CInt(352 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(0).Width = CInt(60 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(1).Width = CInt(60 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(2).Width = CInt(60 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(3).Width = CInt(60 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(4).Width = CInt(60 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(5).Width = CInt(60 / GSngSysFntHRatio)
        Me.grdJyu.Columns.Item(6).Visible = False
        Me.grdJyu.Columns.Item(7).Visible = False
        Me.grdJyu.Columns.Item(8).Visible = False
    End Sub

    ''' <summary>
    ''' Steps to the next lesson, wrapping from gintLesson back to 1. If an frmLessonJS child of
    ''' mdi2020 already shows that lesson in its lblLesson, that window is brought forward and this
    ''' one closes. Otherwise this form relabels itself and repaints. The loop uses late binding
    ''' through Object, which Option Strict Off allows.
    ''' </summary>
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        cNO = cNO + 1
        Me.WindowState = FormWindowState.Normal
        If cNO > gintLesson Then cNO = 1

        Dim w As Object
        ' This form's own lblLesson still holds the old number during the search, because it is
        ' updated only after the loop.
        For Each w In mdi2020.Instance.MdiChildren
            If "frmLessonJS" = w.Name Then
                If Val(w.lblLesson.Text) = cNO Then
                    w.Show()
                    w.WindowState = FormWindowState.Normal
                    w.BringToFront()
                    Me.Close()
                    Exit Sub
                End If
            End If
        Next
        lblLesson.Text = CStr(cNO)
        Call frmLessonJS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Steps to the previous lesson, wrapping from 1 to gintLesson, with the same search for a
    ''' window already on that lesson. Here On Error Resume Next skips a failing late-bound access.
    ''' </summary>
    Private Sub Command5_Click(eventSender As Object, eventArgs As EventArgs) Handles Command5.Click
        cNO = cNO - 1
        Me.WindowState = FormWindowState.Normal
        If cNO <= 0 Then cNO = gintLesson

        On Error Resume Next
        Dim w As Object
        For Each w In mdi2020.Instance.MdiChildren
            If "frmLessonJS" = w.Name Then
                If Val(w.lblLesson.Text) = cNO Then
                    w.Show()
                    w.WindowState = FormWindowState.Normal
                    w.BringToFront()
                    Me.Close()
                    Exit Sub
                End If
            End If
        Next
        lblLesson.Text = CStr(cNO)

        Call frmLessonJS_Paint(Me)
    End Sub

    ''' <summary>
    ''' The static flag ignores clicks while sItteModosi is still running, and nothing happens while
    ''' gintDAME is above 0. Paint enables this button only while ItteCount &gt; 0.
    ''' </summary>
    Private Sub Command9_Click(eventSender As Object, eventArgs As EventArgs) Handles Command9.Click
        Static cmb As Boolean
        If cmb = True Then Exit Sub
        If gintDAME > 0 Then Exit Sub
        cmb = True
        Call sItteModosi()
        cmb = False
    End Sub

    ''' <summary>
    ''' Guarded like Command9. Paint enables it unless ItteCountMAX is 0 or ItteCount has reached
    ''' ItteCountMAX.
    ''' </summary>
    Private Sub Command10_Click(eventSender As Object, eventArgs As EventArgs) Handles Command10.Click
        Static cmb As Boolean
        If cmb = True Then Exit Sub
        If gintDAME > 0 Then Exit Sub
        cmb = True
        Call sItteModosiUndo()
        cmb = False
    End Sub

    ''' <summary>
    ''' Rereads the lesson from lblLesson and closes the form when it is 0 or above gintLesson; Val
    ''' of non-numeric text gives 0.
    ''' </summary>
    Public Sub frmLessonJS_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles Me.DoubleClick
        cNO = Val(lblLesson.Text)
        If cNO = 0 Or cNO > gintLesson Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the form for lesson gintLNO, and the order matters. The combos are filled and the
    ''' header row written before the first paint. sGetRegL restores the saved sizes while sfin is
    ''' still False, so the resizes it causes are not saved back. Only then is sfin set and the
    ''' Resize handler run.
    ''' </summary>
    Private Sub frmLessonJS_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        gintUpdateFlg = 1
        RCHGFlg0 = -1
        CCHGFlg0 = -1
        TCHGFlg0 = -1

        cNO = gintLNO
        lblLesson.Text = CStr(cNO)
        optGflg = 0

        Me.Width = CInt(404.0 / GSngSysFntHRatio)
        Me.Height = CInt(352 / GSngSysFntHRatio)
        Me.Text = "科目の詳細（" & Trim(Lesson(cNO).strName) & ")"

        SJyugyo = prin.subLsnJyuPRN(CShort(cNO))

        Call modShell.RoomCHG(comboR, RCHGFlg0)
        Call modShell.ClassCHG(comboC, CCHGFlg0)
        Call modShell.TeachCHG(comboT, TCHGFlg0)

        ' The grid stays disabled while it is built, so the user cannot click into a half-filled
        ' grid.
        grdJyu.Enabled = False

        ' Row 0 holds the headers and data rows start at 1. Columns 6 and 7 hold the record and
        ' elective indexes and are hidden, as is the blank column 8.
        Me.grdJyu.ColumnCount = 9
        Me.grdJyu.RowCount = 1 + SJyugyo

        Me.grdJyu.Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.grdJyu.Item(0, 0).Value = "授業ID"
        Me.grdJyu.Item(1, 0).Value = "選択授業"
        Me.grdJyu.Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.grdJyu.Item(2, 0).Value = "先生"
        Me.grdJyu.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.grdJyu.Item(3, 0).Value = "クラス"
        Me.grdJyu.Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.grdJyu.Item(4, 0).Value = "教室"
        Me.grdJyu.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.grdJyu.Item(5, 0).Value = "単位数"
        Me.grdJyu.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.grdJyu.Item(6, 0).Value = "JJ"
        Me.grdJyu.Columns.Item(6).Visible = False
        Me.grdJyu.Item(7, 0).Value = "SS"
        Me.grdJyu.Columns.Item(7).Visible = False
        Me.grdJyu.Item(8, 0).Value = ""
        Me.grdJyu.Columns.Item(8).Visible = False

        ComboN.Enabled = False
        Me.ComboN.Items.Clear()
        Me.ComboN.Items.Insert(0, "未設定")
        Dim j As Integer
        ' Item 0 is 未設定 and items 1 to 32 read 1 to 32, so an item's index equals its hour count;
        ' ComboN_Leave and grdJyu_DblClick rely on this.
        For j = 7 To 38
            Me.ComboN.Items.Insert(j - 6, CStr(j - 6))
        Next

        Call sGetRegL()
        Me.ComboN.Visible = False
        ComboN.Enabled = True
        Call frmLessonJS_Paint(Me)

        Call FenteRio.DGVHead(Me.grdJyu)
        Call FenteRio.DGVRowH(Me.grdJyu, 16)

        Me.sfin = True
        Me.OnResize(New EventArgs())
        grdJyu.Enabled = True

        ' The guide text goes to frmAutoReport only while MESfrmLessonJS is 0, which is then set
        ' to 1.
        If MESfrmLessonJS = 0 Then
            gstrGuideMES(1) = "科目の授業や選択・合同・展開・ＴＴ授業に登録されている時数の明細を表示します。" & vbCr _
        & vbCr & "明細行をダブルクリックしてコンボボックスから修正したり、授業や選択・合同・展開・ＴＴ授業のウインドウを開いて明細を確認し編集できます"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmLessonJS = 1
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds everything for the lesson in lblLesson: title, check box, total label and grid,
    ''' then whether Command9 and Command10 are enabled. The static cmb flag makes nested calls
    ''' return at once.
    ''' </summary>
    Public Sub frmLessonJS_Paint(eventSender As Object)
        Static cmb As Boolean
        If cmb = True Then Exit Sub
        Dim i As Integer, j As Integer, k As Integer
        Dim ciTT As Integer, ciSS As Integer
        Dim RowNO As Integer, ColNO As Integer

        cmb = True

        cNO = Val(lblLesson.Text)
        If cNO = 0 Or cNO > gintLesson Then
            Me.Close()
        Else

            Me.Text = "科目の詳細（" & Trim(Lesson(cNO).strName) & ")"

            ' Setting CheckState raises CheckSS_CheckStateChanged, which calls this method again;
            ' the cmb flag turns that nested call into a no-op. Option Strict Off lets the Integer
            ' SViewFLG be assigned, with 0 giving Unchecked and 1 Checked.
            CheckSS.Enabled = False
            CheckSS.CheckState = SViewFLG
            CheckSS.Enabled = True

            ' Label1 shows the value held in j after the fLJcheck call.
            i = fLJcheck(cNO, ciTT, ciSS, j, k)
            Label1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Label1.Text = "合計 " & j & " 時間"

            Call prnLsnJYUGYO()

            If RowNO >= grdJyu.RowCount Or ColNO >= grdJyu.ColumnCount Then
                RowNO = 0
                ColNO = 1
            End If

            If ItteCount > 0 Then
                Command9.Enabled = True
            Else
                Command9.Enabled = False
            End If

            If ItteCountMAX = 0 Or ItteCount = ItteCountMAX Then
                Command10.Enabled = False
            Else
                Command10.Enabled = True
            End If
            cmb = False
        End If
    End Sub

    ''' <summary>
    ''' Runs only after Load has finished, while the form is visible and not minimized. Precedence
    ''' makes the new grid width Width - (30 / ratio), so at a ratio of 1 a 443-wide form gives a
    ''' 413-wide grid. The 15 * size tests compare in the scale used for the registry. Every resize
    ''' saves the sizes.
    ''' </summary>
    Private Sub frmLessonJS_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
        If sfin = False Then Exit Sub
        If Me.Visible = False Then Exit Sub
        If WindowState <> FormWindowState.Minimized Then
            If 15 * Me.Width > 500 Then grdJyu.Width = CInt(Me.Width - 30 / GSngSysFntHRatio)
            If 15 * Me.Height > 1400 Then grdJyu.Height = CInt(Me.Height - 90 / GSngSysFntHRatio)
        End If
        Call sSaveRegL()
    End Sub

    ''' <summary>
    ''' Saves the sizes once more as the form closes.
    ''' </summary>
    Private Sub frmLessonJS_FormClosing(eventSender As Object, eventArgs As FormClosingEventArgs) Handles Me.FormClosing
        Call sSaveRegL()
    End Sub

    ''' <summary>
    ''' Opens an editor for one grid cell. Any editor still open is committed first through its
    ''' Leave handler, so only one is active at a time. An empty column 7 means a class record
    ''' indexed by column 6; otherwise column 7 is the elective and column 6 the entry. The matching
    ''' window, frmJyugyo or frmSJyugyo, is shown on that record. The combo for column 2, 3, 4 or 5
    ''' is then laid over the cell.
    ''' </summary>
    Private Sub grdJyu_DblClick(Rowin As Integer, Colin As Integer)
        If grdJyu.RowCount <= 1 Then Exit Sub
        ' Row 0 is the header row.
        If Rowin <= 0 Then Exit Sub

        Dim rt As Rectangle

        Dim selJNO As Integer
        Dim selSNo As Integer
        Call System.Windows.Forms.Application.DoEvents()
        If comboC.Visible Then Call comboC_Leave(comboC, New EventArgs())
        If comboR.Visible Then Call comboR_Leave(comboR, New EventArgs())
        If comboT.Visible Then Call comboT_Leave(comboT, New EventArgs())
        If ComboN.Visible Then Call ComboN_Leave(ComboN, New EventArgs())
        If TextName.Visible Then Call TextName_Leave(TextName, New EventArgs())
        Call System.Windows.Forms.Application.DoEvents()
        GrdFlg = 0

        If grdJyu.Item(7, Rowin).Value <> "" Then
            selSNo = CShort(grdJyu.Item(7, Rowin).Value)
        Else
            selSNo = 0
        End If
        If grdJyu.Item(6, Rowin).Value <> "" Then
            selJNO = CShort(grdJyu.Item(6, Rowin).Value)
        Else
            selJNO = 0
        End If

        ' The rectangle is relative to the grid, so grdJyu.Top and Left are added to place the
        ' combo in the form's coordinates.
        rt = grdJyu.GetCellDisplayRectangle(Colin, Rowin, False)

        If selSNo = 0 Then
            JNO = selJNO
            SNo = 0
            ' A record index above gintJyugyo gives JNO = 0, and no editor opens for it.
            If JNO <= gintJyugyo Then
                frmJyugyo.Instance.Show()
                Me.BringToFront()

                System.Windows.Forms.Application.DoEvents()
                If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                    ' Scrolls frmJyugyo so that record JNO is the first row shown, then selects
                    ' its column 1.
                    frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = JNO
                End If
                frmJyugyo.Instance.Activate()
                Call frmJyugyo.Instance.grdJyu.ClearSelection()
                frmJyugyo.Instance.grdJyu.Item(1, JNO).Selected = True
            Else
                JNO = 0
            End If
            If selJNO > 0 Then

                Select Case Colin
                    Case 0
                    Case 1

                    Case 2  '先生
                        If JNO > 0 Then
                            ' The combo is refilled before each use and preset to the stored
                            ' teacher when one is set; the class and room cases below follow the
                            ' same pattern.
                            Call modShell.TeachCHG(comboT, TCHGFlg0)

                            comboT.Top = grdJyu.Top + rt.Top
                            comboT.Left = grdJyu.Left + rt.Left
                            comboT.Visible = True
                            comboT.Width = rt.Width
                            If JUGYO(JNO).CRLT(0).intT > 0 Then
                                comboT.SelectedIndex = JUGYO(JNO).CRLT(0).intT
                            End If
                            comboT.Focus()
                        End If
                    Case 3  'クラス
                        If JNO > 0 Then
                            Call modShell.ClassCHG(comboC, CCHGFlg0)
                            comboC.Top = grdJyu.Top + rt.Top
                            comboC.Left = grdJyu.Left + rt.Left
                            comboC.Visible = True
                            comboC.Width = rt.Width
                            If JUGYO(JNO).CRLT(0).intC > 0 Then
                                comboC.SelectedIndex = JUGYO(JNO).CRLT(0).intC
                            End If
                            comboC.Focus()
                        End If
                    Case 4  '教室
                        If JNO > 0 Then
                            Call modShell.RoomCHG(comboR, RCHGFlg0)
                            comboR.Top = grdJyu.Top + rt.Top
                            comboR.Left = grdJyu.Left + rt.Left
                            comboR.Visible = True
                            comboR.Width = rt.Width

                            If JUGYO(JNO).CRLT(0).intR > 0 Then
                                comboR.SelectedIndex = JUGYO(JNO).CRLT(0).intR
                            End If
                            comboR.Focus()
                        End If
                    Case 5  '単位数
                        If JNO > 0 Then
                            ComboN.Top = grdJyu.Top + rt.Top
                            ComboN.Left = grdJyu.Left + rt.Left
                            ComboN.Visible = True
                            ComboN.Width = rt.Width

                            If JUGYO(JNO).numMAX > 0 Then
                                ComboN.SelectedIndex = JUGYO(JNO).numMAX
                            End If
                            ComboN.Focus()
                        End If
                End Select
            End If

        Else
            SNo = selSNo
            JNO = selJNO
            ' An elective index above gintSJyugyo falls back to SNo = 0 and JNO = 0, so the range
            ' check below opens no editor.
            If SNo <= gintSJyugyo Then
                frmSJyugyo.Instance.Show()
                System.Windows.Forms.Application.DoEvents()
                Me.BringToFront()
                frmSJyugyo.Instance.ComboS.SelectedIndex = selSNo
            Else
                SNo = 0
                JNO = 0
            End If


            ' Only entries within the elective's intCRLTMAX get an editor. The hour count of an
            ' elective entry cannot be changed here.
            If JNO <= Sentaku(SNo).intCRLTMAX And JNO > 0 Then
                Select Case Colin
                    Case 0
                    Case 1

                    Case 2  '先生
                        Call modShell.TeachCHG(comboT, TCHGFlg0)
                        comboT.Top = grdJyu.Top + rt.Top
                        comboT.Left = grdJyu.Left + rt.Left
                        comboT.Visible = True
                        comboT.Width = rt.Width
                        If Sentaku(SNo).CRLT(JNO).intT > 0 Then
                            comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO).intT
                        End If
                        comboT.Focus()
                    Case 3  'クラス
                        Call modShell.ClassCHG(comboC, CCHGFlg0)
                        comboC.Top = grdJyu.Top + rt.Top
                        comboC.Left = grdJyu.Left + rt.Left
                        comboC.Visible = True
                        comboC.Width = rt.Width
                        If Sentaku(SNo).CRLT(JNO).intC > 0 Then
                            comboC.SelectedIndex = Sentaku(SNo).CRLT(JNO).intC
                        End If
                        comboC.Focus()
                    Case 4  '教室
                        Call modShell.RoomCHG(comboR, RCHGFlg0)
                        comboR.Top = grdJyu.Top + rt.Top
                        comboR.Left = grdJyu.Left + rt.Left
                        comboR.Visible = True
                        comboR.Width = rt.Width
                        If Sentaku(SNo).CRLT(JNO).intR > 0 Then
                            comboR.SelectedIndex = Sentaku(SNo).CRLT(JNO).intR
                        End If
                        comboR.Focus()
                    Case 5  '単位数
                        MsgBox("ここからは変更できません。選択授業の設定を使って変更して下さい", MsgBoxStyle.OkOnly, "注意")
                End Select
            End If
        End If
        Me.BringToFront()
    End Sub

    Private Sub grdJyu_Enter(eventSender As Object, eventArgs As EventArgs)
    End Sub

    ' The grid moves on to the next row as Enter goes down, so the row Enter was pressed on is
    ' kept here for the key-up.
    Private KeyRow As Integer
    Private Sub grdJyu_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdJyu.KeyDown
        If grdJyu.SelectedCells.Count > 0 Then KeyRow = grdJyu.SelectedCells(0).RowIndex
    End Sub
    Private Sub grdJyu_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdJyu.KeyUp
        Dim s As Integer, c As Integer
        ' Enter or Space on a single selected cell acts like a double-click, Enter on the row it
        ' was pressed on.
        If grdJyu.SelectedCells.Count <> 1 Then Exit Sub
        s = grdJyu.SelectedCells(0).RowIndex
        c = grdJyu.SelectedCells(0).ColumnIndex
        Select Case e.KeyValue
            Case Keys.Enter
                Call grdJyu_DblClick(KeyRow, c)
            Case Keys.Space
                Call grdJyu_DblClick(s, c)
        End Select
    End Sub

    ''' <summary>
    ''' Saves the sizes when the grid loses focus, once Load has finished.
    ''' </summary>
    Private Sub grdJyu_Leave(eventSender As Object, eventArgs As EventArgs)
        If sfin = False Then Exit Sub
        Call sSaveRegL()
    End Sub

    Private Sub grdJyu_CellMouseUp(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseUp
        ' rNO takes the clicked row index. comboC_Leave writes into that row.
        rNO = e.RowIndex
        Dim NY As Single = e.Y
        NY -= grdJyu.Rows(0).Height
        If NY <= 0 Or grdJyu.RowCount <= 1 Then Exit Sub
        Dim i As Integer
        i = grdJyu.FirstDisplayedScrollingRowIndex
        Do While NY > 0 And i < grdJyu.RowCount
            NY -= grdJyu.Rows(e.RowIndex).Height
            i = i + 1
        Loop
        i = i - 1
        If i > gintJyugyo + 1 Then Exit Sub

    End Sub

    ''' <summary>
    ''' Hides every open editor without calling its Leave handler, so a pending choice is dropped,
    ''' not committed.
    ''' </summary>
    Private Sub grdJyu_Scroll(eventSender As Object, eventArgs As EventArgs)
        Static cmb As Boolean

        cmb = True

        If comboT.Visible = True Then comboT.Visible = False
        If comboC.Visible = True Then comboC.Visible = False
        If comboR.Visible = True Then comboR.Visible = False
        If ComboN.Visible = True Then ComboN.Visible = False
        If TextName.Visible = True Then TextName.Visible = False

        cmb = False
    End Sub

    ''' <summary>
    ''' Enter commits through TextName_Leave. Escape first restores JUGYO(JNO).strName, so no rename
    ''' is recorded.
    ''' </summary>
    Private Sub TextName_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles TextName.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call TextName_Leave(TextName, New EventArgs())
        ElseIf KeyAscii = 27 Then
            TextName.Text = JUGYO(JNO).strName
            KeyAscii = 0
            Call TextName_Leave(TextName, New EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Commits a name typed into TextName for class record JNO. When JNO is above gintJyugyo, a new
    ''' record is appended first. Nothing happens before Load has finished or when no grid cell is
    ''' selected.
    ''' </summary>
    Private Sub TextName_Leave(eventSender As Object, eventArgs As EventArgs) Handles TextName.Leave
        If sfin = False Then Exit Sub
        If grdJyu.SelectedCells.Count = 0 Then Exit Sub
        Dim GNo As Integer
        Dim ColInx As Integer
        Dim rowInx As Integer
        ColInx = grdJyu.SelectedCells(0).ColumnIndex
        rowInx = grdJyu.SelectedCells(0).RowIndex
        GNo = 0
        ' To append, sItteJ gets the new index, gintJyugyo grows by one, and the array is resized
        ' to keep one spare slot past the last record, which is initialised. frmJyugyo then
        ' inserts its row. GNo = 1 stops the rename below from counting a second step.
        If JNO > gintJyugyo Then
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            GNo = 1
            gintUpdateFlg = 1
            Call sItteJ(gintJyugyo + 1)
            gintJyugyo = gintJyugyo + 1
            ReDim Preserve JUGYO(gintJyugyo + 1)
            JUGYO(gintJyugyo + 1).Initialize()
            JUGYO(0).strName = ""
            JUGYO(0).strName1 = ""
            JUGYO(0).strName2 = ""

            Call frmJyugyo.Instance.grdjyu_INS()

            ' The new record starts with no class, room, lesson or teacher and zero hours. Its
            ' iOPT is a Clone of gintKihon.iNM, so later edits to the record leave the template
            ' unchanged. Position 1 is prepared in jFlg, intJnum, intKnum and intHOPT.
            JUGYO(gintJyugyo) = New TblAllJYUGYO(True)
            JUGYO(gintJyugyo).iOPT = gintKihon.iNM.Clone
            JUGYO(gintJyugyo).strName = ""
            JUGYO(gintJyugyo).strName1 = ""
            JUGYO(gintJyugyo).strName2 = ""
            JUGYO(gintJyugyo).numMAX = 0
            Mid(JUGYO(gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
            JUGYO(gintJyugyo).CRLT(0).intC = 0
            JUGYO(gintJyugyo).CRLT(0).intR = 0
            JUGYO(gintJyugyo).CRLT(0).intL = 0
            JUGYO(gintJyugyo).CRLT(0).intT = 0
            JUGYO(gintJyugyo).intJnum(1) = 1
            JUGYO(gintJyugyo).intKnum(1) = 1
            JUGYO(gintJyugyo).intHOPT(1) = 10
            System.Windows.Forms.Application.DoEvents()
        End If

        ' Names are compared trimmed, so a change in leading or trailing blanks alone is not
        ' recorded. The stored name keeps the text as typed, and the grid row written is JNO
        ' itself.
        If Trim(TextName.Text) <> Trim(JUGYO(JNO).strName) Then
            If GNo = 0 Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1
                Call sItteJ(JNO)
            End If
            JUGYO(JNO).strName = TextName.Text
            grdJyu.Item(1, JNO).Value = Trim(TextName.Text)
        End If


        TextName.Visible = False
        ' When the record still has no teacher, GrdFlg is 0 and JNO is the selected row, the
        ' teacher combo opens over column 2 of that row. It is preset to the previous record's
        ' teacher when JNO > 1. Otherwise the grid is enabled and focused again.
        If JUGYO(JNO).CRLT(0).intT = 0 And GrdFlg = 0 And JNO = rowInx Then
            comboT.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(2, rowInx, False).Top
            comboT.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(2, rowInx, False).Left
            comboT.Visible = True
            If JNO > 1 Then
                If JUGYO(JNO - 1).CRLT(0).intT > 0 Then
                    comboT.SelectedIndex = JUGYO(JNO - 1).CRLT(0).intT
                End If
            Else
                If JUGYO(JNO).CRLT(0).intT > 0 Then
                    comboT.SelectedIndex = JUGYO(JNO).CRLT(0).intT
                End If
            End If
            comboT.Focus()
        Else
            If GrdFlg = 0 Then
                grdJyu.Enabled = True
                grdJyu.Focus()
            End If
        End If
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Stores the form size and the widths of columns 0 to 5 under belneDexT/LSIZE, each multiplied
    ''' by 15; sGetRegL divides by 15 again. For example, a 443-pixel width is saved as 6645. Does
    ''' nothing until Load has finished.
    ''' </summary>
    Private Sub sSaveRegL()
        If sfin = False Then Exit Sub
        VB.SaveSetting("belneDexT", "LSIZE", "MeW", CStr(15 * Me.Width))
        VB.SaveSetting("belneDexT", "LSIZE", "MeH", CStr(15 * Me.Height))

        VB.SaveSetting("belneDexT", "LSIZE", "COLW00", CStr(15 * grdJyu.Columns(0).Width))
        VB.SaveSetting("belneDexT", "LSIZE", "COLW01", CStr(15 * grdJyu.Columns(1).Width))
        VB.SaveSetting("belneDexT", "LSIZE", "COLW02", CStr(15 * grdJyu.Columns(2).Width))
        VB.SaveSetting("belneDexT", "LSIZE", "COLW03", CStr(15 * grdJyu.Columns(3).Width))
        VB.SaveSetting("belneDexT", "LSIZE", "COLW04", CStr(15 * grdJyu.Columns(4).Width))
        VB.SaveSetting("belneDexT", "LSIZE", "COLW05", CStr(15 * grdJyu.Columns(5).Width))

    End Sub

    ''' <summary>
    ''' Restores what sSaveRegL stored. A missing width defaults to 5860, about 391 pixels. A width
    ''' whose scaled value is below 5860 / GSngSysFntHRatio is replaced by 443 / ratio. A missing
    ''' height keeps the current height, and one below 4000 / ratio becomes 352 / ratio. Column
    ''' widths default to 900, which is 60 pixels. Option Strict Off converts the setting strings
    ''' for the divisions.
    ''' </summary>
    Private Sub sGetRegL()
        Me.Width = CSng(VB.GetSetting("belneDexT", "LSIZE", "MeW", "5860")) / 15
        If 15 * Me.Width < 5860 / GSngSysFntHRatio Then Me.Width = CInt(443 / GSngSysFntHRatio)

        Me.Height = CSng(VB.GetSetting("belneDexT", "LSIZE", "MeH", CStr(15 * Me.Height))) / 15
        If 15 * Me.Height < 4000 / GSngSysFntHRatio Then Me.Height = CInt(352 / GSngSysFntHRatio)

        Me.grdJyu.Columns.Item(0).Width = VB.GetSetting("belneDexT", "LSIZE", "COLW00", "900") / 15
        Me.grdJyu.Columns.Item(1).Width = VB.GetSetting("belneDexT", "LSIZE", "COLW01", "900") / 15
        Me.grdJyu.Columns.Item(2).Width = VB.GetSetting("belneDexT", "LSIZE", "COLW02", "900") / 15
        Me.grdJyu.Columns.Item(3).Width = VB.GetSetting("belneDexT", "LSIZE", "COLW03", "900") / 15
        Me.grdJyu.Columns.Item(4).Width = VB.GetSetting("belneDexT", "LSIZE", "COLW04", "900") / 15
        Me.grdJyu.Columns.Item(5).Width = VB.GetSetting("belneDexT", "LSIZE", "COLW05", "900") / 15


    End Sub

    ''' <summary>
    ''' Passes the clicked cell straight to grdJyu_DblClick, which ignores header and row-0 clicks.
    ''' </summary>
    Private Sub grdJyu_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDoubleClick
        Call grdJyu_DblClick(e.RowIndex, e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Saves every column resize. During Load the save is skipped because sfin is still False.
    ''' </summary>
    Private Sub grdJyu_ColumnWidthChanged(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdJyu.ColumnWidthChanged
        Call sSaveRegL()
    End Sub
End Class

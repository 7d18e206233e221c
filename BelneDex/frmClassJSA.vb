Option Strict Off
Option Explicit On
Public Class frmClassJSA

    Inherits System.Windows.Forms.Form

    Private GrdFlg As Integer
    Private SNo As Integer
    ''' <summary>
    ''' lNO and cNO serve as loop counters in frmClassJSA_Paint. prnClsJYUGYO matches entries
    ''' against the field cNO, not its own argument, so it must run only while cNO holds the class
    ''' of row RIn, as it does inside Paint's class loop.
    ''' </summary>
    Private lNO As Integer, cNO As Integer
    Private JNO As Integer
    Private rNO As Integer
    Private fonSZ As Single
    Private fonSZW As Single
    Private DwnFlg As Integer
    Private pX As Single, pY As Single, pXX As Single, pYY As Single
    ''' <summary>
    ''' sFin stays False until the form is first shown, which keeps the Resize handler from sizing
    ''' the grid before then.
    ''' </summary>
    Private sFin As Boolean = False
    Private Shared _instance As frmClassJSA

    ''' <summary>
    ''' Returns one shared form. A new one is built when none exists yet or the last one was closed
    ''' and disposed, so callers never receive a disposed form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmClassJSA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmClassJSA
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Fills row RIn's lesson columns for class cNO. Electives (Sentaku) are written first. Regular
    ''' classes (JUGYO) are then added on top of whatever the elective pass left in each cell.
    ''' </summary>
    Public Sub prnClsJYUGYO(RIn As Integer) 'クラス別の授業
        Dim TC As Integer
        ' Any runtime error, such as an index outside SENSU or the grid, skips to the next
        ' statement, so a bad entry leaves a cell unchanged instead of stopping the row.
        On Error Resume Next
        Dim SENSU() As Integer, SENME() As String
        Dim i As Integer, JJ As Integer
        Dim i0 As Integer = 0
        ' SENSU and SENME collect, per lesson, the elective count and a space-led list of elective
        ' names; index 0 is unused.
        ReDim SENSU(Gintlesson + 1), SENME(Gintlesson + 1)
        Dim j As Integer, jjj As Integer, kk As Integer
        Dim p As Object
        Dim SS As String
        Dim ii As Integer, IC As Integer, JC As Integer, SJC As Integer, EC As Integer, SC As Integer
        Dim S As String

        For i = 1 To gintSJyugyo
            EC = 0
            For j = 1 To Sentaku(i).intCRLTMAX
                With Sentaku(i)
                    If .CRLT(j).intC = 0 Or .CRLT(j).intC > GINTCLASS Then
                        EC = i : Exit For
                    End If
                    If .CRLT(j).intR = 0 Or .CRLT(j).intR > GINTROOM Then
                        EC = i : Exit For
                    End If
                    If .CRLT(j).intL = 0 Or .CRLT(j).intL > Gintlesson Then
                        EC = i : Exit For
                    End If
                    If .CRLT(j).intT = 0 Or .CRLT(j).intT > Gintteach Then
                        EC = i : Exit For
                    End If
                End With
            Next j
            SC = 0
            S = ""
            Dim iTe() As Integer = Nothing, sTe() As String = Nothing
            ' iTe and sTe are reset for each elective, so one elective adds at most once to each
            ' lesson, however many of its entries name this class.
            ReDim iTe(Gintlesson + 1), sTe(Gintlesson + 1)

            For JJ = 1 To Sentaku(i).intCRLTMAX
                ' For each entry of the elective that belongs to class cNO, every entry of that
                ' elective (for any class) is painted on this row. Painting stops at the first
                ' entry whose teacher, lesson or room is out of range.
                If Sentaku(i).CRLT(JJ).intC = cNO Then
                    SC = 0
                    For jjj = 1 To Sentaku(i).intCRLTMAX
                        If Sentaku(i).CRLT(jjj).intT <= 0 Or Sentaku(i).CRLT(jjj).intT > Gintteach Then Exit For
                        If Sentaku(i).CRLT(jjj).intL <= 0 Or Sentaku(i).CRLT(jjj).intL > Gintlesson Then Exit For
                        If Sentaku(i).CRLT(jjj).intR <= 0 Or Sentaku(i).CRLT(jjj).intR > GINTROOM Then Exit For
                        grdJyu.Item(1 + Sentaku(i).CRLT(jjj).intL, RIn).Style.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        grdJyu.Item(1 + Sentaku(i).CRLT(jjj).intL, RIn).Value = Trim(Sentaku(i).strName)
                        JC = 0 : IC = 0 : SJC = 0
                        If Sentaku(i).numMAX > 0 Then
                            ' SJC counts the "○" marks among the first numMAX characters of the
                            ' entry's jFlg. An entry with no marks still shows the elective name
                            ' but adds nothing to the count.
                            For j = 1 To Sentaku(i).numMAX
                                If Mid(Sentaku(i).CRLT(jjj).jFlg, j, 1) = "○" Then
                                    SJC = SJC + 1
                                    If Sentaku(i).intJnum(j) <> IC Then
                                        JC = JC + 1 : IC = Sentaku(i).intJnum(j)
                                    End If
                                End If
                            Next j
                        End If
                        If SJC > 0 Then
                            grdJyu.Columns(1 + Sentaku(i).CRLT(jjj).intL).Width = 45 / GSngSysFntHRatio
                            ' Keeping only the largest SJC per lesson means repeated matches for
                            ' the class do not count the same lesson twice.
                            sTe(Sentaku(i).CRLT(jjj).intL) = Trim(Sentaku(i).strName) : If SJC > iTe(Sentaku(i).CRLT(jjj).intL) Then iTe(Sentaku(i).CRLT(jjj).intL) = SJC
                        End If
                    Next jjj
                    TC = TC + Sentaku(i).numMAX
                End If
            Next JJ
            For ii = 1 To Gintlesson
                ' Names are appended with a leading space. Electives A (2) and B (1) on lesson 3
                ' give SENSU(3)=3 and SENME(3)=" A B".
                If iTe(ii) > 0 Then SENSU(ii) = SENSU(ii) + iTe(ii) : SENME(ii) = SENME(ii) + " " + sTe(ii)
            Next ii
        Next i
        For ii = 1 To Gintlesson
            If SENSU(ii) > 0 Then
                ' That example is shown as "3 ( A B)", the form the regular-class pass below
                ' parses.
                grdJyu.Item(ii + 1, RIn).Value = SENSU(ii) & " (" & SENME(ii) & ")"
            End If
        Next ii
        For kk = 1 To Gintjyugyo
            ' Only entry 0 of a regular class is read. It must belong to cNO and have teacher,
            ' lesson and room in range, otherwise the class is skipped.
            If JUGYO(kk).CRLT(0).intC = cNO Then
                If JUGYO(kk).CRLT(0).intT <= 0 Or JUGYO(kk).CRLT(0).intT > Gintteach Then GoTo Lbl_NXT
                If JUGYO(kk).CRLT(0).intL <= 0 Or JUGYO(kk).CRLT(0).intL > Gintlesson Then GoTo Lbl_NXT
                If JUGYO(kk).CRLT(0).intR <= 0 Or JUGYO(kk).CRLT(0).intR > GINTROOM Then GoTo Lbl_NXT
                JC = 0 : IC = 0
                ' A class with numMAX 0 leaves the cell as it is.
                If JUGYO(kk).numMAX > 0 Then
                    For j = 1 To JUGYO(kk).numMAX
                        If JUGYO(kk).intJnum(j) <> IC Then
                            JC = JC + 1 : IC = JUGYO(kk).intJnum(j)
                        End If
                    Next j

                    grdJyu.Columns(1 + JUGYO(kk).CRLT(0).intL).Width = 45 / GSngSysFntHRatio
                    j = 0 : SS = ""

                    ' The count already in the cell is the text before " (" ("2 ( A)" gives 2). If
                    ' that doesn't parse, j is 0 and the old text is replaced by the regular count
                    ' alone.
                    If grdJyu.Item(1 + JUGYO(kk).CRLT(0).intL, RIn).Value <> "" Then
                        If Integer.TryParse(Split(grdJyu.Item(1 + JUGYO(kk).CRLT(0).intL, RIn).Value, " (")(0), j) Then
                            p = Split(grdJyu.Item(1 + JUGYO(kk).CRLT(0).intL, RIn).Value, " (")
                            ' When the cell carries an elective list, p(1) keeps its leading space
                            ' and closing bracket, so "2 ( A)" plus numMAX 3 becomes "5 (3 +  A)".
                            ' A bare number such as "3" from an earlier regular class has no " ("
                            ' part, so the counts simply add: 3 plus 2 gives "5".
                            If UBound(p) > 0 Then
                                SS = " (" & JUGYO(kk).numMAX & " + " + p(1)
                            End If
                        End If
                    End If
                    grdJyu.Item(1 + JUGYO(kk).CRLT(0).intL, RIn).Value = CStr(j + JUGYO(kk).numMAX) & SS
                    TC = TC + JUGYO(kk).numMAX
                End If
            End If
Lbl_NXT:
        Next kk
        grdJyu.Enabled = True : grdJyu.Visible = True
    End Sub
    Private Sub Command1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds the whole grid from the current data.
    ''' </summary>
    Private Sub Command2_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command2.Click
        frmClassJSA_Paint(Me)
    End Sub

    ''' <summary>
    ''' Handles Shown rather than Load. It sizes the form by the system font ratio and builds the
    ''' grid. The guide message appears only the first time, with MESfrmClassJSA as the once-only
    ''' flag.
    ''' </summary>
    Private Sub frmClassJSA_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Shown
        sFin = True
        grdJyu.IsReadOnly = True
        Me.Width = 800.0 / GSngSysFntHRatio
        Me.Height = 360.0 / GSngSysFntHRatio
        frmClassJSA_Paint(Me)
        If MESfrmClassJSA = 0 Then
            gstrGuideMES(1) = "登録されている授業や選択・合同・展開・ＴＴ授業の時数を全クラス一覧出来ます。過不足の表示はありません。" + vbCr + vbCr +
                            "ダブルクリックしてクラスの詳細ウインドウを開き内訳の明細を確認し編集を行います"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmClassJSA = 1
        End If
    End Sub
    Private PaintBusy As Boolean
    Public Sub frmClassJSA_Paint(eventSender As Object)
        ' PaintBusy blocks re-entry while the grid is being rebuilt. Errors after On Error resume on the
        ' next line, so a failing step does not leave PaintBusy set.
        If PaintBusy Then Exit Sub
        PaintBusy = True
        Me.SuspendLayout()
        Dim i As Integer, j As Integer
        Dim JusW As Integer
        Dim k As Integer, S As Integer
        Dim SC As Integer
        Dim SNum As Integer
        On Error Resume Next
        ' Shrinking to one column and one row first discards the earlier columns and rows. This
        ' keeps widths and cell colours set by an earlier prnClsJYUGYO out of the rebuilt grid.
        grdJyu.ColumnCount = 1
        grdJyu.RowCount = 1
        grdJyu.ColumnCount = 2 + Gintlesson
        ' Row 0 holds the headings and row n holds class n. Column 0 is the class name, column 1
        ' the total, and column 1+L lesson L.
        grdJyu.RowCount = 1 + GINTCLASS
        DGVRowH(grdJyu, 16)
        DGVHead(grdJyu)
        DGVWrap(grdJyu)

        ' Widths are divided by GSngSysFntHRatio so they scale with the system font.
        grdJyu.Columns(0).Width = 53 / GSngSysFntHRatio
        grdJyu.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        grdJyu.Columns(0).DefaultCellStyle.BackColor = SystemColors.Control
        grdJyu.Columns(1).DefaultCellStyle.BackColor = SystemColors.Control
        ' Freezing the name and total columns keeps them in view while the lesson columns scroll.
        grdJyu.Columns(0).Frozen = True
        grdJyu.Columns(1).Frozen = True
        grdJyu.Item(0, 0).Value = "クラス名"
        grdJyu.Item(1, 0).Value = "合計"

        grdJyu.Columns(1).Width = 33 / GSngSysFntHRatio
        For lNO = 1 To Gintlesson
            grdJyu.Item(1 + lNO, 0).Value = Trim(Lesson(lNO).strName)
            grdJyu.Columns(1 + lNO).Width = 45 / GSngSysFntHRatio
        Next lNO

        For cNO = 1 To GINTCLASS
            grdJyu.Item(0, cNO).Value = Trim(Class_Renamed(cNO).strName)

            ' The sign of fCJcheck's result sets the total cell's colour: positive red, negative
            ' blue, zero the system text colour. JusW, as left by that call, is the number shown.
            k = fCJcheck(cNO, S, SNum, JusW, SC)

            If k > 0 Then
                grdJyu.Item(1, cNO).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf k < 0 Then
                grdJyu.Item(1, cNO).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            Else
                grdJyu.Item(1, cNO).Style.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            End If

            grdJyu.Item(1, cNO).Value = CStr(JusW)

            ' prnClsJYUGYO reads cNO, which this loop has just set, so the row and the class
            ' agree.
            Call prnClsJYUGYO(cNO)
        Next cNO
        If i >= grdJyu.RowCount Or j >= grdJyu.ColumnCount Then i = 0 : j = 1
        PaintBusy = False
        Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Row 0 is the heading row and is ignored. gintCNO is set to the clicked row's class number
    ''' before a class window is reused or opened.
    ''' </summary>
    Private Sub grdJyu_DblClick(Colin As Integer, Rowin As Integer)
        Dim bfrmF As Object
        If Rowin <= 0 Then Exit Sub
        gintCNO = Rowin
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        ' An open frmClassJS whose lblClass shows this class number is brought forward instead of
        ' opening a second one. lblClass is reached through late binding, which Option Strict Off
        ' allows, and only on children with that name.
        For Each bfrmF In mdi2020.Instance.MdiChildren
            If "frmClassJS" = bfrmF.Name Then
                If Microsoft.VisualBasic.Val(bfrmF.lblClass.Text) = gintCNO Then
                    bfrmF.Show()
                    bfrmF.WindowState = System.Windows.Forms.FormWindowState.Normal
                    bfrmF.BringToFront()
                    Exit Sub
                End If
            End If
        Next bfrmF
        ' Otherwise a new frmClassJS is opened, after gintCNO has already been set.
        Dim p As New frmClassJS
        p.Show()
        p.BringToFront()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub grdJyu_Enter(eventSender As Object, eventArgs As System.EventArgs)
    End Sub
    Private Sub frmClassJSA_Resize(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Resize
        If sFin = False Then Exit Sub
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

        ' The grid follows the form's size less a margin scaled by GSngSysFntHRatio. A minimized
        ' form is skipped before this point, so its size never reaches the grid.
        If 15 * Me.Width > 500 Then grdJyu.Width = Me.Width - 20 / GSngSysFntHRatio
        If 15 * Me.Height > 1300 / GSngSysFntHRatio Then grdJyu.Height = Me.Height - 70 / GSngSysFntHRatio
    End Sub
    Private Sub frmClassJSA_FormClosing(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ' The grid moves on to the next row as Enter goes down, so the row Enter was pressed on is
    ' kept here for the key-up.
    Private KeyRow As Integer
    Private Sub grdJyu_KeyDown(sender As Object, e As KeyEventArgs) Handles grdJyu.KeyDown
        If grdJyu.SelectedCells.Count > 0 Then KeyRow = grdJyu.SelectedCells(0).RowIndex
    End Sub
    Private Sub grdJyu_KeyUp(sender As Object, e As KeyEventArgs) Handles grdJyu.KeyUp
        Dim iX As Integer, iY As Integer
        If grdJyu.SelectedCells.Count > 0 Then
            iX = grdJyu.SelectedCells(0).ColumnIndex
            iY = grdJyu.SelectedCells(0).RowIndex
            Select Case e.KeyValue
                ' Enter and Space act like a double-click on the first selected cell, Enter on the
                ' row it was pressed on.
                Case Is = 13
                    grdJyu_DblClick(iX, KeyRow)
                Case Is = 32
                    grdJyu_DblClick(iX, iY)
            End Select
        End If
    End Sub

    Private Sub grdJyu_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseUp
        Dim y As Single
        y = e.Y
        y = y - grdJyu.Rows(0).Height
        ' The release is ignored on the heading row or when the grid has no class rows.
        If y <= 0 Or grdJyu.RowCount <= 1 Then Exit Sub
        Dim i As Integer
        i = grdJyu.FirstDisplayedScrollingRowIndex
        rNO = i
        Do While y > 0 And i < grdJyu.RowCount
            y = y - grdJyu.Rows(e.RowIndex).Height
            i = i + 1
            If i < grdJyu.RowCount Then

            End If

        Loop
        i = i - 1
        If i > Gintjyugyo + 1 Then Exit Sub

    End Sub

    ''' <summary>
    ''' Column-header clicks give RowIndex -1, and row 0 holds the headings, so grdJyu_DblClick's
    ''' Rowin check drops both.
    ''' </summary>
    Private Sub grdJyu_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDoubleClick
        grdJyu_DblClick(e.ColumnIndex, e.RowIndex)

    End Sub

End Class

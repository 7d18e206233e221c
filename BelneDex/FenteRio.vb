''' <summary>
''' Shared WinForms helpers: blank-bitmap resets for picture boxes and controls, single-line input
''' boxes, DataGridView styling and sizing, clipboard paste into grids, and drawing a day-by-period
''' timetable with small GDI+ wrappers. Clipboard text flows through DGVClipPrepare, which splits it
''' into rows, into DGVPaste or DGVPasteT, which map each tab-separated field onto a column.
''' ClassPicture1_Paint first resets the picture box image with ClsP, draws into that bitmap, and
''' relies on the PRcaMaker, POLNMaker, PRLNMaker, PRFLMaker and PSTRMaker wrappers and on
''' CFontSize. Row, column and font sizes are all divided or multiplied by the global
''' GSngSysFntHRatio, so the grid and drawing helpers share that scale.
''' </summary>
Module FenteRio
    Public CURico As Icon
    Public CurBring As Cursor
    ''' <summary>
    ''' Returns False and leaves the image alone when either side is zero, because a Bitmap cannot
    ''' be built with a zero width or height.
    ''' </summary>
    Function ClsP(ByVal PicBox As PictureBox) As Boolean
        '初期化
        If PicBox.Width > 0 AndAlso PicBox.Height > 0 Then
            ' The old image is disposed before it is replaced so its GDI+ resources are released
            ' at once rather than at collection.
            If Not PicBox.Image Is Nothing Then PicBox.Image.Dispose()
            ' A new Bitmap defaults to 32-bit ARGB with every pixel transparent, so the box shows
            ' only its background until something is drawn.
            PicBox.Image = New Bitmap(PicBox.Width, PicBox.Height)

            Return True
        Else
            Return False

        End If
    End Function


    Public Function InhInputBox(prompt As String, Optional title As String = "", Optional defaultResponse As String = "", Optional XPos As Integer = -1, Optional YPos As Integer = -1) As String
        ' XPos and YPos of -1 keep InputBox's default placement; Cancel gives an empty string,
        ' which passes through unchanged.
        Dim str = InputBox(prompt, title, defaultResponse, XPos, YPos)
        ' CR, LF and double quotes are stripped so the answer is one line without quotes; for
        ' example a"b, newline, c becomes abc.
        Return str.Replace(vbCr, "").Replace(vbLf, "").Replace(Chr(34), "")

    End Function

    ''' <summary>
    ''' Only indexes 1 to Sentaku.Length - 1 are accepted, so entry 0 is never used; any other index
    ''' falls to the empty Else, and the function returns Nothing.
    ''' </summary>
    Public Function SentakuStrings(ByVal Sno As Integer) As String
        If Sno > 0 AndAlso Sentaku.Length > 1 AndAlso Sno <= Sentaku.Length - 1 Then
            Dim str = ""
            ' The lambda appends to the captured str in CRLT array order with no separator between
            ' names.
            Array.ForEach(Sentaku(Sno).CRLT, Sub(tbCRLT) str &= Class_Renamed(tbCRLT.intC).strName)
            Return str
        Else

        End If
    End Function
    ''' <summary>
    ''' Makes two cursors from the top-left cursor-sized part of DIcn, one plain and one with red
    ''' arrows drawn over it, then disposes DIcn, so the caller must not use that bitmap afterwards.
    ''' </summary>
    Public Sub IcnMakeT2(ByRef NIcn As Icon, ByRef DIcn As Bitmap, ByVal Frm As Form)
        ' The plain snapshot is taken before any drawing, so NIcn never shows the arrows; DIcn
        ' must be at least the system cursor size, or Clone throws.
        NIcn = Icon.FromHandle(DIcn.Clone(New Rectangle(0, 0, SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Height), Imaging.PixelFormat.DontCare).GetHicon)

        Dim GPC = Graphics.FromImage(DIcn)
        ' The pen is a tenth of the cursor width, plus 2 when that tenth is not positive, since
        ' CInt(True) is -1 and its absolute value times 2 is 2; a 32-pixel cursor gives 3.2, a
        ' zero width gives 2.
        Dim PenRed As New Pen(Brushes.Red, SystemInformation.CursorSize.Width / 10! + Math.Abs(CInt(SystemInformation.CursorSize.Width / 10! <= 0)) * 2)

        ' Only the end of each curve gets an arrow head, so the direction of the points decides
        ' where the arrow points.
        PenRed.SetLineCap(System.Drawing.Drawing2D.LineCap.NoAnchor, System.Drawing.Drawing2D.LineCap.ArrowAnchor, System.Drawing.Drawing2D.DashCap.Round)
        ' The cursor is divided into a 20 by 20 grid; for a 32-pixel cursor each step is 1.6
        ' pixels.
        Dim pointX = SystemInformation.CursorSize.Width / 20!
        Dim pointY = SystemInformation.CursorSize.Height / 20!
        ' Left curve from (6.4, 25.6) through (4.8, 16) to (6.4, 6.4) on a 32-pixel cursor: it
        ' bows left and its arrow points up.
        GPC.DrawCurve(PenRed, New PointF() {New PointF(pointX * 4, pointY * 16), New PointF(pointX * 3, pointY * 10), New PointF(pointX * 4, pointY * 4)})
        ' Right curve from (25.6, 6.4) through (27.2, 16) to (25.6, 25.6): it bows right and its
        ' arrow points down.
        GPC.DrawCurve(PenRed, New PointF() {New PointF(pointX * 16, pointY * 4), New PointF(pointX * 17, pointY * 10), New PointF(pointX * 16, pointY * 16)})

        Dim ICnT As Icon
        ' The second snapshot is taken after drawing, so this icon carries both arrows.
        ICnT = Icon.FromHandle(DIcn.Clone(New Rectangle(0, 0, SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Height), Imaging.PixelFormat.DontCare).GetHicon)
        ' PictIcnDrg2 is built from the arrowed icon and PictIcnDrg from the plain one.
        PictIcnDrg2 = New Cursor(ICnT.Handle)
        PictIcnDrg = New Cursor(NIcn.Handle)

        DIcn.Dispose()
    End Sub
    Public Function CMBGetItemString(ByVal cntComb As ComboBox, ByVal Index As Integer) As String
        ' GetItemText applies the combo box's DisplayMember and formatting; an index outside Items
        ' throws.
        Return cntComb.GetItemText(cntComb.Items(Index))
    End Function

    ''' <summary>
    ''' Clears every selected cell; an empty or missing selection does nothing.
    ''' </summary>
    Public Sub DGV_DeleteAll(ByRef cntDGV As DBDataGridView)
        If Not cntDGV.SelectedCells Is Nothing AndAlso cntDGV.SelectedCells.Count > 0 Then
            For Each dgvC As DataGridViewCell In cntDGV.SelectedCells
                dgvC.Value = Nothing
            Next
            ' EndEdit commits the cleared values so a cell still in edit mode does not keep its
            ' old text.
            cntDGV.EndEdit()
        End If
    End Sub

    '======================================================================
    ' オーバーロードメソッド１：ClsP
    '
    ' 機能   ：指定されたコントロールに対してClsPを実行する
    '          
    ' 返り値 ：なし
    ' 引数   ：cnt  - 対象となるコントロール
    '
    ' 備考   ：特になし
    '
    '======================================================================
    Public Sub ClsP(ByVal Cnt As Control)
        Cnt.BackgroundImage = Nothing
        ' Unlike the PictureBox overload there is no size check, so a control with zero width or
        ' height makes the Bitmap constructor throw.
        Cnt.BackgroundImage = New Bitmap(Cnt.Width, Cnt.Height)
    End Sub

    ''' <summary>
    ''' Sets every row of checkbox column CinD from row 0's value: a Boolean there gives its
    ''' negation to all rows, a String gives True only when it equals the column header text, and
    ''' any other value leaves enaT False. Row 0 is overwritten too; a non-checkbox column is left
    ''' alone.
    ''' </summary>
    Public Sub DGVconvertALL(ByRef cntDGV As DBDataGridView, ByVal CinD As Integer)

        If cntDGV.RowCount > 0 And cntDGV.ColumnCount > 0 Then
            Dim enaT As Boolean
            If TypeOf cntDGV.Item(CinD, 0) Is DataGridViewCheckBoxCell Then

                If TypeOf cntDGV.Item(CinD, 0).Value Is String Then
                    enaT = cntDGV.Item(CinD, 0).Value = cntDGV.Columns(CinD).HeaderText
                ElseIf TypeOf cntDGV.Item(CinD, 0).Value Is Boolean Then
                    enaT = Not cntDGV.Item(CinD, 0).Value
                End If
                For I = 0 To cntDGV.RowCount - 1
                    ' Example: row 0 holds True, so every row including row 0 becomes False.
                    cntDGV.Item(CinD, I).Value = enaT
                Next I

            End If
        End If

    End Sub
    '============================================================================
    ' 項目名　 : DGVSTRconvRow
    ' 機能     : 指定された行の値をString出力
    '============================================================================
    Public Function DGVSTRconvRow(ByVal rowDGV As DataGridViewRow) As String
        ' Joins the row's cells with commas, one field per column: plain cells give their value
        ' with commas removed so a field never splits, and checkbox cells give the header text
        ' when checked or nothing otherwise; cells 1,000, a checked box headed X and an unchecked
        ' box give 1000,X, with the last field empty.
        Dim Tm As String = ""
        For I = 0 To rowDGV.Cells.Count - 1
            If Not TypeOf rowDGV.Cells(I) Is DataGridViewCheckBoxCell Then
                Tm &= Replace(rowDGV.Cells(I).Value, ",", "")
            Else
                If TypeOf rowDGV.Cells(I) Is DataGridViewCheckBoxCell Then
                    If TypeOf rowDGV.Cells(I).Value Is Boolean Then
                        If rowDGV.Cells(I).Value = True Then
                            ' The header text stands for a checked box; DGVPasteT looks for the
                            ' header text inside a field to check the box again.
                            Tm &= rowDGV.Cells(I).DataGridView.Columns(I).HeaderText
                        End If
                    ElseIf TypeOf rowDGV.Cells(I).Value Is String Then
                        ' A string value counts as checked only when it equals the header text
                        ' exactly.
                        If rowDGV.Cells(I).DataGridView.Columns(I).HeaderText = rowDGV.Cells(I).Value Then
                            Tm &= rowDGV.Cells(I).DataGridView.Columns(I).HeaderText
                        End If
                    End If
                End If
            End If
            ' No comma follows the last cell, so n cells always give n - 1 commas.
            If Not I = rowDGV.Cells.Count - 1 Then
                Tm &= ","
            End If
        Next
        Return Tm
    End Function
    ''' <summary>
    ''' Turns on word wrap in every column and zeroes cell padding; the DataGridView overload below
    ''' sets wrap only and leaves padding as it was.
    ''' </summary>
    Public Sub DGVWrap(ByRef cntDGV As DBDataGridView)
        If cntDGV.ColumnCount > 0 Then
            For Each Tcnt As DataGridViewColumn In cntDGV.Columns
                Tcnt.DefaultCellStyle.WrapMode = DataGridViewTriState.True
                Tcnt.DefaultCellStyle.Padding = New Padding(0, 0, 0, 0)
            Next
        End If
    End Sub
    Public Sub DGVWrap(ByRef cntDGV As DataGridView)
        If cntDGV.ColumnCount > 0 Then
            For Each Tcnt As DataGridViewColumn In cntDGV.Columns
                Tcnt.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Styles row 0 as a header row: grey background that stays grey when selected, centred text,
    ''' frozen so it stays on screen while scrolling, and read-only. The grid must already have a
    ''' row, or Rows(0) throws.
    ''' </summary>
    Public Sub DGVHead(ByRef cntDGV As DataGridView)
        cntDGV.Rows(0).DefaultCellStyle.BackColor = SystemColors.Control
        cntDGV.Rows(0).DefaultCellStyle.SelectionBackColor = SystemColors.Control
        cntDGV.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
        cntDGV.Rows(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        cntDGV.Rows(0).Frozen = True
        cntDGV.Rows(0).ReadOnly = True
        ' Called with a DataGridView, so this picks the overload that leaves padding unchanged.
        DGVWrap(cntDGV)
    End Sub

    ''' <summary>
    ''' Same styling as the DataGridView overload; DGVPaste and DGVPasteT step past row 0 when it is
    ''' frozen, as it is after this call.
    ''' </summary>
    Public Sub DGVHead(ByRef cntDGV As DBDataGridView)
        cntDGV.Rows(0).DefaultCellStyle.BackColor = SystemColors.Control
        cntDGV.Rows(0).DefaultCellStyle.SelectionBackColor = SystemColors.Control
        cntDGV.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
        cntDGV.Rows(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        cntDGV.Rows(0).Frozen = True
        cntDGV.Rows(0).ReadOnly = True
        ' Called with a DBDataGridView, so this picks the overload that also zeroes padding.
        DGVWrap(cntDGV)
    End Sub


    Public Sub DGVRowH(ByRef cntDGV As DataGridView, ByVal Hei As Integer)
        ' The requested height is divided by the font ratio and rounded by CInt; for example 30
        ' with a ratio of 1.5 gives 20.
        Dim AddHei = CInt(Hei / GSngSysFntHRatio)
        ' RowTemplate covers rows added later; existing rows are resized one by one below.
        cntDGV.RowTemplate.Height = AddHei
        ' The grid is disabled while rows are resized and re-enabled after, so it ends enabled
        ' whatever its state before the call.
        cntDGV.Enabled = False

        If Not cntDGV.RowCount < 1 Then
            For I As Integer = 0 To cntDGV.RowCount - 1
                cntDGV.Rows(I).Height = AddHei
            Next
        End If
        ' Column headers get 3 pixels more than the rows.
        cntDGV.ColumnHeadersHeight = AddHei + 3
        cntDGV.Enabled = True
    End Sub
    Public Sub DGVRowH(ByRef cntDGV As DBDataGridView, ByVal Hei As Integer)
        Dim AddHei = CInt(Hei / GSngSysFntHRatio)
        cntDGV.RowTemplate.Height = AddHei
        ' This overload suspends layout instead of disabling the grid; ResumeLayout(False) does
        ' not force a layout pass at once.
        cntDGV.SuspendLayout()
        If Not cntDGV.RowCount < 1 Then
            For I As Integer = 0 To cntDGV.RowCount - 1
                cntDGV.Rows(I).Height = AddHei
            Next
        End If
        cntDGV.ColumnHeadersHeight = AddHei + 3
        cntDGV.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Divides every column width by the font ratio, for example 100 with a ratio of 1.25 gives 80;
    ''' each call shrinks the widths again, so it must run once per set of widths.
    ''' </summary>
    Public Sub DGVColWidAdjust(ByRef cntDGV As DBDataGridView)

        cntDGV.SuspendLayout()

        If Not cntDGV.ColumnCount < 1 Then
            For I As Integer = 0 To cntDGV.ColumnCount - 1
                ' Width is an Integer, so the Double quotient is rounded back when it is stored.
                cntDGV.Columns(I).Width /= GSngSysFntHRatio
            Next
        End If
        cntDGV.ResumeLayout(False)
    End Sub
    Public Sub DGVColWidAdjust(ByRef cntDGV As DataGridView)

        cntDGV.SuspendLayout()

        If Not cntDGV.ColumnCount < 1 Then
            For I As Integer = 0 To cntDGV.ColumnCount - 1
                cntDGV.Columns(I).Width /= GSngSysFntHRatio
            Next
        End If
        cntDGV.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' 吹き出し表示
    ''' </summary>
    ''' <param name="prompt">メッセージ等</param>
    Public Sub MsgBaloon(ByVal prompt As String, Optional ByVal type As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "")
        ' Shows prompt as a balloon tip on the main window's notification icon for
        ' GIntOptTimeBaloon milliseconds; any exception is swallowed, so a failure shows nothing.
        Try
            mdi2020.Instance.NIconMDI.ShowBalloonTip(GIntOptTimeBaloon, title, prompt, ToolTipIcon.None)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' クリップボードの内容をStringArray配列へ
    ''' </summary>
    ''' <param name="cntDGV">cntDGV</param>
    ''' <param name="ClipRows">ClipRows</param>
    Public Function DGVClipPrepare(ByRef cntDGV As DBDataGridView, ByRef ClipRows() As String) As Boolean
        ' Returns True with ClipRows filled only when the clipboard holds text; otherwise ClipRows
        ' is left as passed, a message is written to the status labels, and the result is False.
        Dim Result = False

        If Clipboard.ContainsText Then
            'クリップボードの内容を取得して、行に分割
            ' Lines end in CR LF (Windows programs) or LF alone (Mono's grids); the break after the
            ' last line, as spreadsheets write it, adds no empty row.
            Dim strClip As String = Clipboard.GetText().Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            If strClip.EndsWith(vbLf, StringComparison.Ordinal) Then strClip = strClip.Remove(strClip.Length - 1)
            ' Example: a tab b, CR LF, c, CR LF becomes the two rows "a tab b" and "c"; only one
            ' trailing break is dropped, so a text ending in two breaks still gives a final empty
            ' row.
            ClipRows = Split(strClip, vbLf)

            Result = True
        Else
            ' Only StatusStrips placed directly on the form are searched, and every
            ' ToolStripStatusLabel on them gets the message.
            For Each cnt As Control In cntDGV.FindForm.Controls
                If TypeOf cnt Is StatusStrip Then
                    With CType(cnt, StatusStrip)
                        For Each status As ToolStripItem In .Items
                            If TypeOf status Is ToolStripStatusLabel Then status.Text = "クリップボードにデータがありません。"

                        Next
                    End With
                End If
            Next cnt
        End If
        Return Result
    End Function

    '======================================================================
    ' 機能   ：DgvにStringArray配列にてペースト　
    '          
    ' 返り値 ：Boolean
    '
    ' 引数   ：　(ByRef) CNTDGV - 　対象DGV名
    ' 　　　   　 (In)　force - 列数が合わない場合に強制的に貼り付ける
    '======================================================================
    Public Function DGVPaste(ByRef cntDGV As DBDataGridView, force As Boolean) As Boolean
        Dim rslt As Boolean
        Dim ClipRows() As String = Nothing 'クリップボードの内容を行に分割
        Dim vals2() As String
        Dim I As Integer
        Dim K As Integer
        Dim S As Integer
        Dim T As Integer

        If DGVClipPrepare(cntDGV, ClipRows) = False Then
            rslt = False
        Else
            If cntDGV.SelectedCells.Count = 0 Then
                rslt = False
            Else
                ' The paste starts at the cell at index 0 of SelectedCells.
                S = cntDGV.SelectedCells(0).ColumnIndex
                T = cntDGV.SelectedCells(0).RowIndex
                ' A frozen row 0, as DGVHead leaves it, is skipped so the header row is never
                ' overwritten.
                If T = 0 And cntDGV.Rows(T).Frozen Then
                    T = T + 1
                End If
                ' The grid grows so every clipboard row has a grid row; it never shrinks.
                If T + ClipRows.Length > cntDGV.RowCount Then
                    cntDGV.RowCount = T + ClipRows.Length
                End If

                rslt = True
                For I = 0 To ClipRows.Length - 1
                    ' S leading tabs make each field's array index equal its column index;
                    ' SetValues writes from column 0, so the columns left of S get empty strings.
                    ' For example, S = 2 and x tab y give "", "", x, y.
                    If S > 0 Then
                        For K = 0 To S - 1
                            ClipRows(I) = vbTab + ClipRows(I)
                        Next
                    End If
                    vals2 = Split(ClipRows(I), vbTab)
                    '''''入力規則対策
                    If cntDGV.ColumnCount < vals2.Length Then

                        If force = False Then
                            rslt = False
                            Exit For
                        Else
                            ReDim Preserve vals2(cntDGV.ColumnCount - 1)
                        End If
                    End If
                    '非表示による対策
                    For K = S To cntDGV.Columns.Count - 1
                        ' Each hidden column from S onward, while still inside the array, gets an
                        ' empty slot and later fields shift right, so visible columns still
                        ' receive the visible fields. For example, fields a and b with column 1
                        ' hidden become a, Nothing, b.
                        If cntDGV.Columns(K).Visible = False And K < vals2.Length Then
                            Dim bf2(vals2.Length) As String
                            Array.Copy(vals2, bf2, K)
                            Array.Copy(vals2, K, bf2, K + 1, vals2.Length - K)
                            ' ReDim with an upper bound of vals2.Length gives one more element,
                            ' matching bf2 before the copy back.
                            ReDim vals2(vals2.Length)
                            Array.Copy(bf2, vals2, bf2.Length)


                        End If
                    Next
                    cntDGV.Rows(T + I).SetValues(vals2)
                Next
            End If
        End If
        Return rslt
    End Function

    '======================================================================
    ' 機能   ：DgvにStringArray配列にてペースト　(メッセージ付き)
    '          
    ' 返り値 ：Boolean
    '
    ' 引数   ：　(ByRef) CNTDGV - 　対象DGV名
    ' 　　　   　 (In)　force - 列数が合わない場合に確認せず強制的に貼り付ける
    ' 　　　       (Out)　force - 強制貼り付けを選択した場合True
    '======================================================================
    Public Function DGVPasteT(ByRef cntDGV As DBDataGridView, ByRef force As Boolean) As Boolean
        ' Message-box form of DGVPaste: it writes cell by cell from column S only, so columns left
        ' of S keep their values, and hidden columns are not skipped.
        Dim rslt As Boolean
        Dim ClipRows() As String 'クリップボードの内容を行に分割

        If DGVClipPrepare(cntDGV, ClipRows) = False Then
            ' DGVClipPrepare has already written its status-bar message; this dialog is shown as
            ' well.
            MsgBox("貼り付けに失敗しました。クリップボードにデータがありません。")
            Return False
        Else
            If cntDGV.SelectedCells.Count = 0 Then
                MsgBox("貼り付けるセルの開始位置を指定してください。")
                Return False
            Else
                Dim S = cntDGV.SelectedCells(0).ColumnIndex
                Dim T = cntDGV.SelectedCells(0).RowIndex
                If T = 0 And cntDGV.Rows(T).Frozen Then
                    T = T + 1
                End If
                If T + ClipRows.Length > cntDGV.RowCount Then
                    cntDGV.RowCount = T + ClipRows.Length
                End If

                For I = 0 To ClipRows.Length - 1
                    If S > 0 Then
                        For K = 0 To S - 1
                            ClipRows(I) = vbTab + ClipRows(I)
                        Next
                    End If

                    Dim vals() As String
                    vals = Split(ClipRows(I), vbTab)
                    '''''入力規則対策
                    If cntDGV.ColumnCount < vals.Length Then
                        ' The first oversized row asks once; Yes truncates it and sets the ByRef
                        ' force to True, so later rows and later calls truncate without asking,
                        ' while No returns False with earlier rows already written.
                        If force = False Then
                            Select Case MsgBox("貼り付け元のデータと適合しません。強制的に貼り付けを実行しますか？", MsgBoxStyle.YesNo)
                                Case MsgBoxResult.Yes
                                    ReDim Preserve vals(cntDGV.ColumnCount - 1)
                                    force = True
                                Case Else
                                    Return False
                            End Select
                        Else
                            ReDim Preserve vals(cntDGV.ColumnCount - 1)
                        End If
                    End If

                    For K = S To vals.Length - 1
                        ' Text cells take the raw field; cells of other types besides checkboxes
                        ' are left unchanged.
                        If TypeOf cntDGV.Rows(T + I).Cells(K) Is DataGridViewTextBoxCell Then
                            cntDGV.Rows(T + I).Cells(K).Value = vals(K)
                        ElseIf TypeOf cntDGV.Rows(T + I).Cells(K) Is DataGridViewCheckBoxCell Then
                            ' A field with commas spreads over consecutive columns from K, and
                            ' each sub-field checks its column when it contains that column's
                            ' header text; for example, A,,C under headers A, B and C checks the
                            ' first and third. Cells are only ever set to True here.
                            If InStr(vals(K), ",") > 0 Then
                                'Checked項目
                                Dim cels() As String = Split(vals(K), ",")
                                For L As Integer = 0 To cels.Length - 1
                                    ' For the grid named DGVteach, sub-fields past the last column
                                    ' are ignored.
                                    If cntDGV.Name = "DGVteach" And K + L > cntDGV.ColumnCount - 1 Then Exit For
                                    If InStr(cels(L), cntDGV.Columns(K + L).HeaderText) > 0 Then
                                        cntDGV.Rows(T + I).Cells(K + L).Value = True
                                    End If
                                Next
                            Else
                                '単セル
                                If InStr(vals(K), "非常勤") > 0 Then
                                    ' A single field checks the cell only when it contains 非常勤;
                                    ' any other text leaves the box as it was.
                                    cntDGV.Rows(T + I).Cells(K).Value = True
                                End If

                            End If

                        End If
                    Next K
                Next I

                ' EndEdit commits the values set above.
                cntDGV.EndEdit()
                rslt = True
                Return rslt
            End If
        End If

    End Function

    ''' <summary>
    ''' Draws the timetable of class cno into pBox.Image, one cell per day K (columns) and period I
    ''' (rows); when JyuFLG is 1 it also draws mask lines, status outlines, names and counts over
    ''' each tile.
    ''' </summary>
    Public Sub ClassPicture1_Paint(ByRef pBox As PictureBox, ByVal cno As Integer, ByVal fonSZ As Single, Optional ByVal JyuFLG As Integer = 0, Optional ByVal sjFlg As Short = 0, Optional ByVal intSSJJ As Integer = 0)

        Dim tmpTenYou As TENAOSI.tblTEIAN
        Dim TmpStatus As AIgogo.tblHYOUKA
        Dim I As Integer = 1
        Dim K As Integer = 1
        Dim J As Integer
        Dim SIZEs As Object
        Dim Xpoint As Single
        Dim Ypoint As Single
        Dim COS As Integer
        Dim Ent As Integer
        Dim Num As Integer
        Dim S As Integer
        Dim STRs As String
        Dim i2 As Single
        Dim j2 As Single
        Dim Penw As Single = 2 '画像描くときのペンの太さ
        Dim Wid As Single
        Dim Hei As Single
        Dim Pwid As Single '右空白幅
        Dim Phei As Single '下リン太さ
        Dim FontH As Single = fonSZ * 1.333!
        Dim PagBMP As Graphics
        Dim C_Size As System.Drawing.Size
        Dim spa As Single
        Dim spa2 As Single

        C_Size = pBox.ClientSize
        ' Each day gets 0.9 units of cell and 0.05 of gap, with gintDay + 1 gaps; a width of 950
        ' and 5 days give 950 / 4.8 ≈ 197.9 per unit, so cells are 178.1 wide and start every
        ' 188.0 pixels.
        spa = C_Size.Width / ((gintDay + 1) * 0.05! + gintDay * 0.9!)
        C_Size = pBox.ClientSize
        spa2 = C_Size.Height / ((gintHour + 1) * 0.05! + gintHour * 0.9!)
        Wid = spa * 0.9!
        Pwid = spa * 0.95!
        Hei = spa2 * 0.9!
        Phei = spa2 * 0.95!

        ' Every paint starts from a fresh blank bitmap, so nothing from an earlier call remains.
        ClsP(pBox)

        PagBMP = Graphics.FromImage(pBox.Image)

        ' CFontSize scales fonSZ rather than the current size, so repeated paints do not compound
        ' the ratio.
        pBox.Font = CFontSize(pBox.Font, fonSZ)
        For K = 1 To gintDay
            ' The cell is offset from the start of its column by 5 percent of the pitch; the row
            ' offset below uses 7 percent.
            Xpoint = Pwid * (K - 1) + Pwid * 0.05!
            For I = 1 To gintHour
                Ypoint = Phei * (I - 1) + Phei * 0.07!
                J = Class_Renamed(cno).iOPT.iNM(K, I) '授業区分取得
                ' Blocked periods (90, 91) and 99 have no picture of their own; they draw as 41 and
                ' 49, as in frmTeachS.Picture1_Paint.
                Select Case J
                    Case 90, 91 : J = 41
                    Case 99 : J = 49
                End Select
                COS = 0

                Num = InClass2020(cno).DDHH(K)(I).intNum(0)
                Ent = 0
                ' When JyuFLG is 1, intHOPT(1) overrides the tile and sets COS to 1 for 10 to 23
                ' and 2 for 30 to 43; other values keep J.
                If JyuFLG = 1 Then
                    With InClass2020(cno).DDHH(K)(I)
                        Select Case .intHOPT(1)
                            Case 0 To 3
                            Case 10
                                J = 2 : COS = 1
                            Case 11 To 13
                                J = 58 : COS = 1
                            Case 20
                                J = 6 : COS = 1
                            Case 21 To 23
                                J = 62 : COS = 1
                            Case 30
                                J = 3 : COS = 2
                            Case 31 To 33
                                J = 59 : COS = 2
                            Case 40
                                J = 4 : COS = 2
                            Case 41 To 43
                                J = 60 : COS = 2
                            Case 90, 91
                                J = 41
                            Case 99
                                J = 49
                        End Select
                    End With

                End If
                With tmpTenYou
                    .intDDD = K
                    .intDHH = I
                    .intJnum = InClass2020(cno).DDHH(K)(I).intJnum(1)
                    .intKnum = InClass2020(cno).DDHH(K)(I).intKnum(1)
                    .intNum = InClass2020(cno).DDHH(K)(I).intNum(1)
                    .intLEN = 1

                    ' Below 29 the slot is looked up with fWatchJ, otherwise with fWatchS; Ent
                    ' becomes 1 when sjFlg names the same kind and intSSJJ matches the slot's
                    ' intNum(1), which later adds a magenta outline.
                    If InClass2020(cno).DDHH(K)(I).intHOPT(1) < 29 Then
                        .intSJ = 1
                        SIZEs = AIgogo.fWatchJ(tmpTenYou, TmpStatus)
                        If sjFlg = 1 And intSSJJ = InClass2020(cno).DDHH(K)(I).intNum(1) Then Ent = 1
                    Else
                        .intSJ = 2
                        SIZEs = AIgogo.fWatchS(tmpTenYou, TmpStatus)
                        If sjFlg = 2 And intSSJJ = InClass2020(cno).DDHH(K)(I).intNum(1) Then Ent = 1
                    End If
                End With
                ' The tile bitmap for J is stretched to fill the cell.
                PRcaMaker(ClsO(J), PagBMP, Xpoint, Ypoint, Wid, Hei)

                If JyuFLG = 1 Then

                    ' The comparison binds before And, so this is iNM(0,0) And (True or False); it
                    ' holds when iNM(0,0) is nonzero and the slot's value is above 0, drawing a
                    ' red diagonal from top-left to bottom-right.
                    If gintMASK.iNM(0, 0) And gintMASK.iNM(K, I) > 0 Then
                        POLNMaker(PagBMP, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 0, 0), Penw)
                    End If
                    If AIgogo.fTeachMASKCheck(InClass2020(cno).DDHH(K)(I).intNum(1), InClass2020(cno).DDHH(K)(I).intHOPT(1), InClass2020(cno).DDHH(K)(I).intKnum(1)) Then
                        ' The other diagonal, from top-right to bottom-left.
                        POLNMaker(PagBMP, Xpoint + Wid, Ypoint, Xpoint, Ypoint + Hei, RGB(255, 0, 0), Penw)
                    End If
                    If (gintClassMASK > 0 And Class_Renamed(cno).optMASK > 0) Or AIgogo.fClassMASKCheck(InClass2020(cno).DDHH(K)(I).intNum(1), InClass2020(cno).DDHH(K)(I).intHOPT(1), 0) Then
                        ' The class check and the lesson check below both draw the same red
                        ' horizontal line across the middle of the cell.
                        POLNMaker(PagBMP, Xpoint + Wid, Ypoint + Hei / 2, Xpoint, Ypoint + Hei / 2, RGB(255, 0, 0), Penw)
                    End If
                    If AIgogo.fLessonMASKCheck(InClass2020(cno).DDHH(K)(I).intNum(1), InClass2020(cno).DDHH(K)(I).intHOPT(1), 0) Then
                        POLNMaker(PagBMP, Xpoint + Wid, Ypoint + Hei / 2, Xpoint, Ypoint + Hei / 2, RGB(255, 0, 0), Penw)
                    End If

                End If

                ' COS is passed through sItteModosiTZN and replaced by its result; a positive
                ' value draws a blue outline when gintItteView is above 0.
                COS = ItteModosi.sItteModosiTZN(COS, InClass2020(cno).DDHH(K)(I).intNum(1), 0, K, I, False, 0)

                If JyuFLG = 1 Then
                    If ItteModosi.gintItteView > 0 And COS > 0 Then
                        PRLNMaker(PagBMP, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(0, 0, 255), Penw)
                    End If

                    If gintJOHOV = 0 Then
                        ' With gintJOHOV at 0, StatFLG 4 to 6 gives a yellow outline and 7 to 9 a
                        ' red one.
                        Select Case TmpStatus.StatFLG
                            Case 4, 5, 6
                                PRLNMaker(PagBMP, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 240, 0), Penw)
                            Case 7, 8, 9
                                PRLNMaker(PagBMP, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 10, 0), Penw)
                        End Select
                    End If

                    ' Above 29 the first line comes from fstrSSName and picPrnSentakuT draws the
                    ' second; otherwise the lesson and teacher names of JUGYO(S).CRLT(0) are
                    ' drawn. Each text is black unless its colour flag is set.
                    If InClass2020(cno).DDHH(K)(I).intHOPT(1) > 29 Then

                        S = InClass2020(cno).DDHH(K)(I).intNum(1)
                        If gintSColorFlg = 0 Then
                            pBox.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            pBox.ForeColor = ColorTranslator.FromOle(Sentaku(S).lngColor)
                        End If

                        STRs = MainAndSub.fstrSSName(S, InClass2020(cno).DDHH(K)(I).intJnum(1), 0, cno, 0)
                        i2 = Pwid * (K - 1) + Pwid * 0.1
                        j2 = Phei * (I - 1) + Phei * 0.05
                        PSTRMaker(i2, j2, pBox.Font, pBox.ForeColor, PagBMP, STRs)
                        i2 = Pwid * (K - 1) + Pwid * 0.1
                        j2 = Phei * (I - 1) + FontH + Phei * 0.05
                        colorSet.picPrnSentakuT(pBox, S, InClass2020(cno).DDHH(K)(I).intJnum(1), 1, cno, InClass2020(cno).DDHH(K)(I).intKnum(1), i2, j2, PagBMP)

                    Else
                        S = InClass2020(cno).DDHH(K)(I).intNum(1)
                        i2 = Pwid * (K - 1) + Pwid * 0.1
                        j2 = Phei * (I - 1) + Phei * 0.05
                        STRs = Trim(Lesson(JUGYO(S).CRLT(0).intL).strName)
                        If gintLColorFlg = 0 Then
                            pBox.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            pBox.ForeColor = ColorTranslator.FromOle(Lesson(JUGYO(S).CRLT(0).intL).lngColor)
                        End If
                        PSTRMaker(i2, j2, pBox.Font, pBox.ForeColor, PagBMP, STRs)
                        i2 = Pwid * (K - 1) + Pwid * 0.1
                        j2 = Phei * (I - 1) + FontH + Phei * 0.05
                        STRs = Trim(Teach(JUGYO(S).CRLT(0).intT).strName)
                        If gintTColorFlg = 0 Then
                            pBox.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            pBox.ForeColor = ColorTranslator.FromOle(Teach(JUGYO(S).CRLT(0).intT).lngColor)
                        End If
                        PSTRMaker(i2, j2, pBox.Font, pBox.ForeColor, PagBMP, STRs)
                    End If

                    ' Black again for the count drawn next.
                    pBox.ForeColor = ColorTranslator.FromOle(0)

                    If Num > 1 And gintOPTDBLV = 0 Then
                        SIZEs = fonSZ
                        ' The count sits 20 pixels plus one text height left of the column's right
                        ' edge.
                        i2 = Pwid * K - 20 - FontH
                        j2 = Phei * (I - 1) + FontH + Phei * 0.05
                        pBox.Font = CFontSize(pBox.Font, SIZEs * 0.6)
                        ' Right("  " & Num, 2) keeps two characters at 60 percent size: 3 becomes
                        ' " 3", 12 stays "12" and 123 becomes "23"; the font is then restored.
                        PSTRMaker(i2, j2, pBox.Font, pBox.ForeColor, PagBMP, Right("  " & Num, 2))
                        pBox.Font = CFontSize(pBox.Font, SIZEs)
                    End If

                    If Num > 1 And gintOPTDBLV = 1 Then
                        ' A two-pixel black strip is drawn along the right and bottom edges;
                        ' counts above 9 show as an asterisk.
                        PRFLMaker(PagBMP, Xpoint + Wid, Ypoint, Xpoint + Wid + 2, Ypoint + Hei + 2, RGB(0, 0, 0))
                        PRFLMaker(PagBMP, Xpoint, Ypoint + Hei, Xpoint + Wid + 2, Ypoint + Hei + 2, RGB(0, 0, 0))
                        STRs = Trim(Num)
                        If Num > 9 Then STRs = "*"
                        i2 = Pwid * K - 20 - FontH
                        j2 = Phei * (I - 1) + FontH + Phei * 0.05
                        pBox.ForeColor = ColorTranslator.FromOle(0)
                        PSTRMaker(i2, j2, pBox.Font, pBox.ForeColor, PagBMP, STRs)
                    End If
                End If

                If Ent > 0 And JyuFLG = 1 Then
                    PRLNMaker(PagBMP, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 0, 240), Penw)
                End If

            Next I
        Next K

    End Sub

    Public Sub PRcaMaker(ByVal kmBMP2 As System.Drawing.Bitmap, ByVal kmGPC As Graphics, ByVal x As Single, ByVal y As Single, ByVal Wid As Single, ByVal Hei As Single)

        ' Draws the whole bitmap stretched into the rectangle at (x, y) of size Wid by Hei;
        ' TRcaMaker below does the same.
        kmGPC.DrawImage(kmBMP2, x, y, Wid, Hei)

    End Sub

    Public Sub TRcaMaker(ByVal kmBMP2 As System.Drawing.Bitmap, ByVal kmGPC As Graphics, ByVal x As Single, ByVal y As Single, ByVal Wid As Single, ByVal Hei As Single)

        kmGPC.DrawImage(kmBMP2, x, y, Wid, Hei)

    End Sub

    Public Sub PSTRMaker(ByVal x As Single, ByVal y As Single, ByVal STRFONT As Font, ByVal colorC As Color, ByRef kmGPC As Graphics, ByVal STRS As String)

        ' NoClip lets text run past its layout area instead of being cut off.
        kmGPC.DrawString(STRS, STRFONT, New SolidBrush(colorC), x, y, New StringFormat(StringFormatFlags.NoClip))
    End Sub

    Public Sub PSTRMaker(ByVal x As Single, ByVal y As Single, ByVal STRFONT As Font, ByVal colorC As Color, ByRef kmGPC As Graphics, ByRef sSize As SizeF, ByVal STRS As String)

        ' sSize gets the size MeasureString reports without the NoClip format used for drawing.
        sSize = kmGPC.MeasureString(STRS, STRFONT)
        kmGPC.DrawString(STRS, STRFONT, New SolidBrush(colorC), x, y, New StringFormat(StringFormatFlags.NoClip))

    End Sub

    Public Sub PRLNMaker(ByVal kmGPC As Graphics, ByVal x As Single, ByVal y As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal colorIN As Integer, ByVal PenSize As Single)
        ' Takes two corners and turns them into a width and height; VB's RGB packs red in the low
        ' byte, the order FromOle expects, so RGB(255, 0, 0) is red.
        kmGPC.DrawRectangle(New Pen(ColorTranslator.FromOle(colorIN), PenSize), x, y, x2 - x, y2 - y)
    End Sub

    Public Sub PRFLMaker(ByVal kmGPC As Graphics, ByVal x As Single, ByVal y As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal colorIN As Integer)
        ' Same corner convention as PRLNMaker, but filled with no outline.
        kmGPC.FillRectangle(New SolidBrush(ColorTranslator.FromOle(colorIN)), x, y, x2 - x, y2 - y)
    End Sub

    Public Sub POLNMaker(ByVal kmGPC As Graphics, ByVal x As Single, ByVal y As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal colorIN As Integer, ByVal Pensize As Single)
        kmGPC.DrawLine(New Pen(ColorTranslator.FromOle(colorIN), Pensize), x, y, x2, y2)
    End Sub

    Public Sub PELLMaker(ByVal kmGPC As Graphics, ByVal x As Single, ByVal y As Single, ByVal wid As Single, ByVal hei As Single, ByVal colorIN As Integer, ByVal Pensize As Single)

        ' Unlike PRLNMaker, the third and fourth arguments are the width and height of the
        ' bounding box, not a second corner.
        kmGPC.DrawEllipse(New Pen(ColorTranslator.FromOle(colorIN), Pensize), x, y, wid, hei)
    End Sub

    ''' <summary>
    ''' Multiplies FSize by the font ratio and drops the sign, for example 10 with a ratio of 1.25
    ''' gives 12.5; only the family is kept, so style reverts to regular, and a zero size makes the
    ''' Font constructor throw.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Public Function CFontSize(ByVal fnt As Font, ByVal FSize As Single) As Font
        CFontSize = New System.Drawing.Font(fnt.FontFamily, Math.Abs(FSize * GSngSysFntHRatio))
    End Function
    ''' <summary>
    ''' Takes the size without scaling; zero or negative sizes become 0.1 so the constructor always
    ''' gets a positive size.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Public Function NFontSize(ByVal fnt As Font, ByVal FSize As Single) As Font
        If FSize > 0 Then
            Return New System.Drawing.Font(fnt.FontFamily, Math.Abs(FSize))
        Else
            Return New System.Drawing.Font(fnt.FontFamily, Math.Abs(0.1))
        End If
    End Function
    ''' <summary>
    ''' Keeps family and size, but the style becomes either strikeout or regular alone, so bold or
    ''' italic is lost.
    ''' </summary>
    Public Function CFontStrike(ByVal fnt As Font, ByVal Bol As Boolean) As Font
        If Bol Then
            Return New System.Drawing.Font(fnt.FontFamily, fnt.Size, Drawing.FontStyle.Strikeout)
        Else
            Return New System.Drawing.Font(fnt.FontFamily, fnt.Size, Drawing.FontStyle.Regular)
        End If
    End Function
    ''' <summary>
    ''' Positive values map to Checked, and zero or negatives to Unchecked; Indeterminate is never
    ''' returned.
    ''' </summary>
    Public Function IntState(ByVal ConvInt As Integer) As CheckState
        If ConvInt > 0 Then
            Return CheckState.Checked
        Else
            Return CheckState.Unchecked
        End If
    End Function

End Module

' Edits one teacher record, Define.Teach(tNO), from its detail window: the name and attribute
' boxes, the option check boxes, the consecutive-period count and the blocking of a whole day or
' period. tNO is copied from gintTNO on Load, which also wires the array controls whose handlers
' read their index from Tag. Each edit compares the control with the stored value. Only on a
' change does it bump ItteModosi.TesuCNT and ItteCount and call sItteT(tNO) before overwriting the
' field. It then repaints frmTeachA or calls sfrmPaintALL and brings the window forward. sFin,
' JyuFLG and each control's Enabled flag decide whether an event takes effect.
Partial Public Class frmTeachS
    Inherits System.Windows.Forms.Form

    Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The Tag picks the stored field: box 0 maps to strZoku4, 2 to strZoku2 and 3 to strZoku6.
        ' No box is wired with Tag 1, so that index falls through with no change.
        Dim Index As Integer = eventSender.Tag
        Select Case Index
            Case 0
                If Define.Teach(tNO).strZoku4 <> _Text1_0.Text Then
                    ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                    ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                    ' sItteT is called while Teach(tNO) still holds the old text. Keep this call
                    ' before the assignment below.
                    ItteModosi.sItteT(tNO)
                    Define.Teach(tNO).strZoku4 = _Text1_0.Text
                End If
            Case 2
                If Define.Teach(tNO).strZoku2 <> _Text1_2.Text Then
                    ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                    ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                    ItteModosi.sItteT(tNO)
                    Define.Teach(tNO).strZoku2 = _Text1_2.Text
                End If
            Case 3
                If Define.Teach(tNO).strZoku6 <> _Text1_3.Text Then
                    ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                    ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                    ItteModosi.sItteT(tNO)
                    Define.Teach(tNO).strZoku6 = _Text1_3.Text
                End If
        End Select
        ' The repaint runs even when nothing changed. It needs MojFLGT = 1, JyuFLG = 0 and the
        ' frmTeachA flag set.
        If Define.MojFLGT = 1 And JyuFLG = 0 Then
            Dim i As Integer = tNO
            If Define.gTeachAFLG = 1 Then
                frmTeachA.Instance.frmTeachA_Paint(frmTeachA.Instance)
            End If
        End If
        Me.BringToFront()
    End Sub
    Private Sub txtName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' Return commits the name through txtNameC, but it is not zeroed, so the key itself still
        ' reaches the box.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            txtNameC(eventSender)
        ElseIf KeyAscii = 34 Then
            ' A typed double quote is stored as a single quote.
            KeyAscii = 39
        ElseIf KeyAscii = -32408 Then
            ' Asc gives code-page values, so this swaps one double-byte code for another.
            KeyAscii = -32410
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Toggles blocking (value 90 in iOPT.iNM) for every period of day iD of teacher TT. If any
    ''' period that day is already 90, the whole day is reset from gintKihon. Otherwise each period
    ''' is set to 90, except occupied ones as noted below.
    ''' </summary>
    Private Sub sKinseiCHGY(ByRef TT As Integer, ByRef iD As Integer)
        Dim i As Integer
        Dim WA As Integer


        WA = 0
        For i = 1 To Define.gintHour
            If Define.Teach(TT).iOPT.iNM(iD, i) = 90 Then
                WA = 1
                Exit For
            End If
        Next i


        If WA = 0 Then

            For i = 1 To Define.gintHour
                '空いていればまずチェック
                If InTeach2020(TT).DDHH(iD)(i).intNum(0) > 0 Then
                    ' An occupied slot is blocked only when intHOPT(1) is 10–13 or 30–33, and it
                    ' is then passed to AIgogo.TsjOut. Any other occupied slot keeps its value.
                    ' Example with gintHour = 6 and no 90 yet: if period 3 holds a lesson with
                    ' intHOPT(1) = 20, periods 1, 2, 4, 5 and 6 become 90 when free or allowed,
                    ' and period 3 is left alone.
                    If InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 10 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 11 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 12 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 13 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 30 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 31 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 32 And InTeach2020(TT).DDHH(iD)(i).intHOPT(1) <> 33 Then
                        GoTo ZZ000
                    End If

                    Define.Teach(TT).iOPT.iNM(iD, i) = 90
                    AIgogo.TsjOut(TT, iD, i, 2)
                Else
                    Define.Teach(TT).iOPT.iNM(iD, i) = 90
                End If
ZZ000:
            Next i
        Else
            For i = 1 To Define.gintHour
                Define.Teach(TT).iOPT.iNM(iD, i) = Define.gintKihon.iNM(iD, i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as sKinseiCHGY, but across days 1..gintDay for the single period iH. A single 90
    ''' anywhere in that column restores the whole column from gintKihon.
    ''' </summary>
    Private Sub sKinseiCHGH(ByRef TT As Integer, ByRef iH As Integer)
        Dim i As Integer
        Dim WA As Integer


        WA = 0

        For i = 1 To Define.gintDay
            If Define.Teach(TT).iOPT.iNM(i, iH) = 90 Then
                WA = 1
                Exit For
            End If
        Next i


        If WA = 0 Then

            For i = 1 To Define.gintDay
                If InTeach2020(TT).DDHH(i)(iH).intNum(0) > 0 Then
                    If InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 10 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 11 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 12 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 13 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 30 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 31 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 32 And InTeach2020(TT).DDHH(i)(iH).intHOPT(1) <> 33 Then
                        GoTo ZZ000
                    End If
                    Define.Teach(TT).iOPT.iNM(i, iH) = 90
                    AIgogo.TsjOut(TT, i, iH, 2)
                Else
                    Define.Teach(TT).iOPT.iNM(i, iH) = 90
                End If
ZZ000:
            Next i
        Else
            For i = 1 To Define.gintDay
                Define.Teach(TT).iOPT.iNM(i, iH) = Define.gintKihon.iNM(i, iH)
            Next i
        End If
    End Sub
    Private Sub txtName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' An emptied name box is not committed on leave, so the stored name stays as it was.
        If sFin And sender.text <> "" Then
            txtNameC(sender)
        End If
    End Sub

    ''' <summary>
    ''' Commits the name box given by sender.Tag. After Return this also runs again on Leave, but
    ''' the second run finds the text equal to the stored value and does not bump the counters.
    ''' </summary>
    Private Sub txtNameC(ByVal sender As System.Object)
        Dim Index As Integer = sender.Tag

        ' Nothing is written for teacher 0 or while JyuFLG is 1.
        If tNO = 0 Then Exit Sub

        If JyuFLG = 1 Then Exit Sub

        Try
            Select Case Index
                Case 0
                    If Trim(_txtName_0.Text) <> Trim(Define.Teach(tNO).strName) Then
                        Dim stBefore As String
                        Dim j As Integer
                        stBefore = Trim(Define.Teach(tNO).strName)

                        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                        ItteModosi.sItteT(tNO)

                        _txtName_0.Text = Trim(_txtName_0.Text)
                        Define.Teach(tNO).strName = Trim(_txtName_0.Text)

                        ' クラスの方の先生　FORM3も同じ
                        For j = 0 To Define.gintClass
                            ' Every class whose strZoku3 matches the old full name, trimmed, takes
                            ' the new name. Class indexes run from 0 through gintClass inclusive,
                            ' and sItteC(j) is called before each write.
                            If Trim(Define.Class_Renamed(j).strZoku3) = stBefore Then
                                ItteModosi.sItteC(j)
                                Define.Class_Renamed(j).strZoku3 = Trim(Define.Teach(tNO).strName)
                            End If
                        Next j
                        ' The short name is regenerated only while it still looks generated:
                        ' empty, "新規", the old full name, or the old four-character default. The
                        ' default is the first four characters of fsMTrim(name), with padding so
                        ' short names work. For example, "ABC" becomes "ABC    ", then Left 4
                        ' gives "ABC " and Trim gives "ABC".
                        If _txtName_1.Text = "" Or _txtName_1.Text = "新規" Or _txtName_1.Text = stBefore OrElse _txtName_1.Text = Trim(VB.Left(MainAndSub.fsMTrim(stBefore) & "    ", 4)) Then
                            _txtName_1.Text = Trim(VB.Left(MainAndSub.fsMTrim(_txtName_0.Text) & "    ", 4))
                            Define.Teach(tNO).strName1 = Trim(_txtName_1.Text)
                            ' This check sits inside the short-name branch, so a hand-typed short
                            ' name also protects the narrow name. The narrow name is the
                            ' half-width form of the new short name.
                            If _txtName_2.Text = "" Or _txtName_2.Text = "新規" Or _txtName_2.Text = StrConv(stBefore, VbStrConv.Narrow) OrElse _txtName_2.Text = StrConv(Trim(VB.Left(MainAndSub.fsMTrim(stBefore) & "    ", 4)), VbStrConv.Narrow) Then
                                _txtName_2.Text = StrConv(_txtName_1.Text, VbStrConv.Narrow)
                                Define.Teach(tNO).strName2 = Trim(_txtName_2.Text)
                            End If
                        End If
                    End If
                Case 1
                    If Trim(_txtName_1.Text) <> Trim(Define.Teach(tNO).strName1) Then
                        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                        ItteModosi.sItteT(tNO)
                        _txtName_1.Text = Trim(_txtName_1.Text)
                        Define.Teach(tNO).strName1 = Trim(_txtName_1.Text)
                    End If
                Case 2
                    If Trim(_txtName_2.Text) <> Trim(Define.Teach(tNO).strName2) Then
                        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                        ItteModosi.sItteT(tNO)
                        _txtName_2.Text = Trim(_txtName_2.Text)
                        Define.Teach(tNO).strName2 = Trim(_txtName_2.Text)
                    End If
            End Select
            ' Runs after any case, even when nothing changed. Any exception is caught here, so
            ' DoEvents and BringToFront still run.
            Dim i As Integer = tNO
            If Define.gTeachAFLG = 1 Then
                frmTeachA.Instance.frmTeachA_Paint(frmTeachA.Instance)
            End If
            UpdateTJAJS()
        Catch ex As Exception

        End Try
        Application.DoEvents()
        Me.BringToFront()
    End Sub


    ''' <summary>
    ''' Callers set gintTNO just before Show; the number goes into lblTeach, which frmTeachS_Paint
    ''' reads and other windows use to find this one. Shown then paints.
    ''' </summary>
    Private Sub frmTeachS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tNO = gintTNO
        lblTeach.Text = CStr(tNO)

        ' Option2(i) is the button whose Tag is i, so the current 手直し mode TenaFLG is shown checked.
        Option2 = New RadioButton() {Nothing, _Option2_1, _Option2_2, _Option2_3, _Option2_4, _Option2_5, _Option2_6}
        ' TenaFLG must be 1 to 6, because slot 0 of the array is Nothing.
        Option2(TenaFLG).Checked = True

        ' The array handlers take their index from the control's Tag.
        AddHandler _Check1_0.CheckStateChanged, AddressOf Check1_CheckStateChanged
        AddHandler _Check1_1.CheckStateChanged, AddressOf Check1_CheckStateChanged
        AddHandler _Check1_2.CheckStateChanged, AddressOf Check1_CheckStateChanged
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command9_0.Click, AddressOf Command9_Click
        AddHandler _Command9_1.Click, AddressOf Command9_Click
        AddHandler _Option2_1.CheckedChanged, AddressOf Option2_CheckedChanged
        AddHandler _Option2_2.CheckedChanged, AddressOf Option2_CheckedChanged
        AddHandler _Option2_3.CheckedChanged, AddressOf Option2_CheckedChanged
        AddHandler _Option2_4.CheckedChanged, AddressOf Option2_CheckedChanged
        AddHandler _Option2_5.CheckedChanged, AddressOf Option2_CheckedChanged
        AddHandler _Option2_6.CheckedChanged, AddressOf Option2_CheckedChanged
        AddHandler _Text1_0.KeyPress, AddressOf Text1_KeyPress
        AddHandler _Text1_2.KeyPress, AddressOf Text1_KeyPress
        AddHandler _Text1_3.KeyPress, AddressOf Text1_KeyPress
        AddHandler _Text1_0.Leave, AddressOf Text1_Leave
        AddHandler _Text1_2.Leave, AddressOf Text1_Leave
        AddHandler _Text1_3.Leave, AddressOf Text1_Leave
        AddHandler _txtName_0.KeyPress, AddressOf txtName_KeyPress
        AddHandler _txtName_1.KeyPress, AddressOf txtName_KeyPress
        AddHandler _txtName_2.KeyPress, AddressOf txtName_KeyPress
        AddHandler _txtName_0.Leave, AddressOf txtName_Leave
        AddHandler _txtName_1.Leave, AddressOf txtName_Leave
        AddHandler _txtName_2.Leave, AddressOf txtName_Leave
        AddHandler grdNokori.Leave, AddressOf grdNokori_Leave
        AddHandler grdNokori.Scroll, AddressOf grdNokori_Scroll

        ' Sizes are stored at 15 units per pixel (frmTeachS_Resize saves them); 0.0666… is 1/15.
        If ViewSYPic < 2720 Then ViewSYPic = 2720
        ' The minimum of 2720 gives a height of about 181 pixels. The minimum of 3980 below gives
        ' a width of about 265 pixels.
        Me.Height = 0.06666666666666667 * ViewSYPic
        If ViewSXPic < 3980 Then ViewSXPic = 3980
        Me.Width = 0.06666666666666667 * ViewSXPic
        ' The remaining-lessons grid keeps the font size that Command9 and Command10 save.
        grdNokori.Font = NFontSize(grdNokori.Font, ViewNFont)

        ' The swatches take their colour from their Tag: 1 means a lesson may be placed, 33 blocked.
        Call Picture2_Paint(_Picture2_1)
        Call Picture2_Paint(_Picture2_41)

        ' The guide text is shown once. MESfrmTeachS is set to 1 afterwards.
        If MESfrmTeachS = 0 Then
            gstrGuideMES(1) = "先生の名称や略称、担任クラス、禁制時間と先生個別のオプションを設定します。" & vbCr & vbCr & "時間割の升目をクリックすると禁制時間を設定したり解除したりできます。" & vbCr & vbCr & "「手直しへ」で手直しモードにすると、配置された授業を振替提案や駒はずしなどで調整したり、残り駒を確認したりできます"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTeachS = 1
        End If
    End Sub

    ''' <summary>
    ''' Public because other code calls it by name through Object after changing lblTeach
    ''' (MainAndSub.ClassEditAndRenumber.vb). frmTeachS_Paint re-reads the number and closes the window when it is out
    ''' of range.
    ''' </summary>
    Public Sub frmTeachS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        frmTeachS_Paint(Me)
    End Sub

    ' The list window's cut refreshes the open detail windows by this name (late-bound).
    Public Sub Form_DblClick()
        frmTeachS_Paint(Me)
    End Sub

    Private Sub frmTeachS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Layout is recomputed before the first paint so frmTeachS_Paint draws at the restored
        ' size.
        Call OnResize(New EventArgs)
        frmTeachS_Paint(Me)
    End Sub

    Private Sub grdNokori_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdNokori.ColumnWidthChanged
        ' Width changes while sFin is False are ignored, so they are not written by sSaveRegS.
        If sFin = False Then Exit Sub
        sSaveRegS()
    End Sub

    Private Sub CheckRENBRK_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckRENBRK.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckRENBRK.Enabled = False Then Exit Sub

        Try
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount = ItteModosi.ItteCount + 1
            ItteModosi.sItteT(tNO)

            ' The stored flag is the inverse of the box: checked stores 0 and unchecked stores 1.
            If CheckRENBRK.CheckState = 1 Then
                Define.Teach(tNO).optRENBRK = 0
            Else
                Define.Teach(tNO).optRENBRK = 1
            End If

            If Me.Visible Then
                sfrmPaintALL()
                Me.BringToFront()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Check1JKin_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1JKin.CheckStateChanged
        If sFin = False Then Exit Sub
        If Check1JKin.Enabled = False Then Exit Sub


        Try
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount = ItteModosi.ItteCount + 1
            ItteModosi.sItteT(tNO)

            ' CheckState is stored as its integer value: 0 unchecked, 1 checked, 2 indeterminate.
            Define.Teach(tNO).opt1JKin = Check1JKin.CheckState

            If Me.Visible Then
                sfrmPaintALL()
                Me.BringToFront()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckCLREN_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckCLREN.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckCLREN.Enabled = False Then Exit Sub

        Try
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount = ItteModosi.ItteCount + 1
            ItteModosi.sItteT(tNO)

            ' Same pattern as Check1JKin: the raw CheckState goes into optTCLSRen.
            Define.Teach(tNO).optTCLSRen = CheckCLREN.CheckState

            If Me.Visible Then
                sfrmPaintALL()
                Me.BringToFront()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckGOZEN_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckGOZEN.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckGOZEN.Enabled = False Then Exit Sub

        Try
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount = ItteModosi.ItteCount + 1
            ItteModosi.sItteT(tNO)

            ' Same pattern: the raw CheckState goes into optGOZEN.
            Define.Teach(tNO).optGOZEN = CheckGOZEN.CheckState

            If Me.Visible Then
                sfrmPaintALL()
                Me.BringToFront()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other check boxes, this handler has no Try.
    ''' </summary>
    Private Sub CheckREN_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckREN.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckREN.Enabled = False Then Exit Sub

        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        ItteModosi.sItteT(tNO)

        ' A negative optRENs marks the option as off but keeps its size. For example, 4 becomes -4
        ' when unchecked and 4 again when rechecked.
        If CheckREN.CheckState = 0 Then
            Define.Teach(tNO).optRENs = -Math.Abs(Define.Teach(tNO).optRENs)
            TextRen.Enabled = False
        Else
            Define.Teach(tNO).optRENs = Math.Abs(Define.Teach(tNO).optRENs)
            ' A zero count gets a default: gintOPTREN when positive, else 3 when there are more
            ' than 3 periods a day, else 1. With gintOPTREN = 0 and gintHour = 6 the count becomes
            ' 3.
            If Define.Teach(tNO).optRENs = 0 Then
                If Define.gintOPTREN > 0 Then
                    TextRen.Text = (Math.Abs(Define.gintOPTREN)).ToString
                    Define.Teach(tNO).optRENs = Math.Abs(Define.gintOPTREN)
                ElseIf Define.gintHour > 3 Then
                    TextRen.Text = (Math.Abs(3)).ToString
                    Define.Teach(tNO).optRENs = Math.Abs(3)
                Else
                    TextRen.Text = (Math.Abs(1)).ToString
                    Define.Teach(tNO).optRENs = Math.Abs(1)
                End If
            End If
            TextRen.Enabled = True
            ' Turning this option on clears _Check1_1, which raises that box's CheckStateChanged
            ' handler.
            _Check1_1.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If Me.Visible Then
            sfrmPaintALL()
            Me.BringToFront()
        End If
    End Sub

    Private Sub TextRen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextRen.Leave
        If TextRen.Enabled = False Then Exit Sub
        ' Full-width digits are narrowed first so they pass IsNumeric.
        TextRen.Text = StrConv(TextRen.Text, VbStrConv.Narrow)
        If IsNumeric(TextRen.Text) = True Then
            ' Accepts 1 through gintHour. With gintHour = 6, an entry of "７" becomes "7" and is
            ' rejected with the range message.
            If Val(TextRen.Text) > 0 And Val(TextRen.Text) <= Define.gintHour Then
                ' An unchanged value exits before the repaint. Invalid input also exits, after
                ' selecting the text, without storing anything.
                If Define.Teach(tNO).optRENs <> Val(TextRen.Text) Then
                    ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
                    ItteModosi.ItteCount = ItteModosi.ItteCount + 1
                    ItteModosi.sItteT(tNO)
                    Define.Teach(tNO).optRENs = Val(TextRen.Text)
                Else : Exit Sub

                End If
            Else
                MsgBox("時限数は１～一日の時限数までの範囲で指定してください", MsgBoxStyle.OkOnly, "入力エラー")
                Text_Sel(TextRen)
                Exit Sub
            End If
        Else
            MsgBox("数字で入力してください", MsgBoxStyle.OkOnly, "入力エラー")
            Text_Sel(TextRen)
            Exit Sub
        End If

        If Me.Visible Then
            sfrmPaintALL()
            Me.BringToFront()
        End If

    End Sub

    Private Sub TextRen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextRen.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            ' Enter runs the same check as Leave, and the key is swallowed.
            TextRen_Leave(TextRen, New System.EventArgs())
            KeyAscii = 0
        ElseIf KeyAscii = 27 Then
            ' Escape shows the stored count again as a positive number, even while the option is
            ' off and optRENs is negative.
            TextRen.Text = CStr(Math.Abs(Define.Teach(tNO).optRENs))
            KeyAscii = 0
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub CheckGakunen_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckGakunen.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckGakunen.Enabled = False Then Exit Sub

        Try
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount = ItteModosi.ItteCount + 1
            ItteModosi.sItteT(tNO)

            ' Same pattern: the raw CheckState goes into optGakunen.
            Define.Teach(tNO).optGakunen = CheckGakunen.CheckState

            If Me.Visible Then
                sfrmPaintALL()
                Me.BringToFront()
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class

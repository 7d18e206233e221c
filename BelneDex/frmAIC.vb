' A class-selection dialog for printing, backed by the shared `prin.gintSELClass` array. Slots 1
' to `gintClass` each hold one class's `FLG`, and slot 0 holds the count in `iNum`. On load, the
' array is resized and the checkbox array `chkSenPrn2` is built and laid out in pages.
' `subLblTeach` then enables only the classes that a selected teacher teaches in a selected
' lesson. The buttons, dispatched by their `Tag`, confirm, cancel, check all, clear all or turn
' the page. `FormClosing` uses `closetype` to either zero the count or rewrite every `FLG` and the
' count from the checkboxes.
Partial Public Class frmAIC

    ''' <summary>
    ''' Starts at 2 so that closing the window any way other than the confirm button is treated as a
    ''' cancel; only a successful confirm sets it to 1.
    ''' </summary>
    Private closetype As Integer = 2

    ''' <summary>
    ''' Only ever sets `Enabled` to True, so a class stays disabled unless a selected teacher has a
    ''' lesson in it. The range checks on `intL` and `intC` keep out-of-range or zero references
    ''' from indexing the flag and checkbox arrays.
    ''' </summary>
    Private Sub subLblTeach()
        Dim intNum As Integer
        Dim i As Integer
        Dim intJyugyoNo As Integer

        For i = 1 To gintTeach
            If prin.gintSELTeach(i).FLG > 0 Then
                For intJyugyoNo = 1 To gintJyugyo
                    ' Regular lessons are matched through their first `CRLT` entry only.
                    If JUGYO(intJyugyoNo).CRLT(0).intT = i Then
                        If JUGYO(intJyugyoNo).CRLT(0).intL > 0 And JUGYO(intJyugyoNo).CRLT(0).intL <= gintLesson Then
                            If prin.gintSELLesson(JUGYO(intJyugyoNo).CRLT(0).intL).FLG > 0 Then
                                If JUGYO(intJyugyoNo).CRLT(0).intC > 0 And JUGYO(intJyugyoNo).CRLT(0).intC <= gintClass Then
                                    chkSenPrn2(JUGYO(intJyugyoNo).CRLT(0).intC).Enabled = True
                                End If
                            End If
                        End If
                    End If
                Next intJyugyoNo

                ' Elective entries can carry several teacher/lesson/class triples, so each one
                ' from 1 to `intCRLTMAX` is checked.
                For intJyugyoNo = 1 To gintSJyugyo
                    For intNum = 1 To Sentaku(intJyugyoNo).intCRLTMAX
                        If Sentaku(intJyugyoNo).CRLT(intNum).intT = i Then
                            If Sentaku(intJyugyoNo).CRLT(intNum).intL > 0 And Sentaku(intJyugyoNo).CRLT(intNum).intL <= gintLesson Then
                                If prin.gintSELLesson(Sentaku(intJyugyoNo).CRLT(intNum).intL).FLG > 0 Then
                                    If Sentaku(intJyugyoNo).CRLT(intNum).intC > 0 And Sentaku(intJyugyoNo).CRLT(intNum).intC <= gintClass Then
                                        chkSenPrn2(Sentaku(intJyugyoNo).CRLT(intNum).intC).Enabled = True
                                    End If
                                End If
                            End If
                        End If
                    Next intNum
                Next intJyugyoNo
            End If
        Next i
    End Sub

    Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The control's `Tag` carries its array index. This handler keeps `FLG` in step with each
        ' click, and any state other than Checked, including Indeterminate, stores 0.
        Dim Index As Integer = eventSender.Tag

        If chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            prin.gintSELClass(Index).FLG = 1
        Else
            prin.gintSELClass(Index).FLG = 0
        End If
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim intNum As Integer
        Dim RET As MsgBoxResult

        ' Index 0 and the "学年指定" entry at index 1 are ignored. The `Enabled` test stops the
        ' handler acting while `Load` fills the combo and sets index 1 with the combo disabled.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled Then

            RET = MsgBox(FenteRio.CMBGetItemString(Combo2, (Combo2.SelectedIndex)) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")

            Select Case RET
                Case vbOK
                    ' Each class whose trimmed `strZoku1` equals the chosen item is checked.
                    ' Disabled classes are left untouched, so they cannot be selected this way.
                    For intNum = 1 To gintClass
                        If Trim(Class_Renamed(intNum).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, (Combo2.SelectedIndex))) Then
                            If chkSenPrn2(intNum).Enabled = True Then
                                chkSenPrn2(intNum).CheckState = System.Windows.Forms.CheckState.Checked
                                prin.gintSELClass(intNum).FLG = 1
                            End If
                        End If
                    Next intNum
                Case vbCancel
            End Select

        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/050711v4.htm")
    End Sub

    Private Sub comSenPrn2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
            Handles _comSenPrn2_5.Click, _comSenPrn2_4.Click, _comSenPrn2_3.Click, _comSenPrn2_2.Click, _comSenPrn2_1.Click, _comSenPrn2_0.Click
        Dim Index As Integer = eventSender.Tag
        Dim intFlg As Integer
        Dim i As Integer
        Dim loopTo As Integer
        Dim loopTo1 As Integer

        ' Index 0 confirms, 1 cancels, 2 checks all, 3 clears all and 4 shows the next page.
        Select Case Index
            Case 0
                ' Confirming requires at least one checked box; otherwise a message is shown and
                ' the form stays open.
                For i = 1 To gintClass
                    If chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        intFlg = 1
                    End If
                Next i

                If intFlg = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。" & vbCrLf & vbCrLf & "クラスを指定しないときは、全クラスにチェックをつけてください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                Else
                    closetype = 1
                    Me.Close()
                End If
            Case 1
                closetype = 2
                ' The count in slot 0 is cleared here and again by `FormClosing`, since
                ' `closetype` is 2.
                prin.gintSELClass(0).iNum = 0
                Me.Close()
            Case 2
                For i = 1 To gintClass
                    ' Only enabled boxes are checked, matching the teacher/lesson filter.
                    ' Clearing, by contrast, unchecks every box.
                    If chkSenPrn2(i).Enabled Then chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked
                Next i
            Case 3
                For i = 1 To gintClass
                    chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next i
            Case 4
                ' Page bounds: with `PagePer` = 40 and `PageNow` = 2, boxes 41–80 are hidden. The
                ' page becomes 3, or wraps to 1 when `PageMax` is 2, and boxes 1–40 are shown. The
                ' loop stops early past `gintClass` on a short last page.
                loopTo = (PageNow - 1) * PagePer + 1
                loopTo1 = PageNow * PagePer
                For i = loopTo To loopTo1
                    If i > gintClass Then
                        Exit For
                    End If
                    chkSenPrn2(i).Visible = False
                Next i

                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1

                loopTo = (PageNow - 1) * PagePer + 1
                loopTo1 = PageNow * PagePer
                For i = loopTo To loopTo1
                    If i > gintClass Then
                        Exit For
                    End If
                    chkSenPrn2(i).Visible = True
                Next i
        End Select
    End Sub

    Private Sub frmAIC_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' `Preserve` keeps the flags from an earlier opening, so previous selections can be
        ' restored into the checkboxes.
        ReDim Preserve prin.gintSELClass(gintClass)

        _comSenPrn2_5.Visible = False
        ' The combo is disabled while it is filled so that setting `SelectedIndex` does not
        ' trigger the class-adding prompt.
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")

        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        CntMake.CheckBoxARM(chkSenPrn2, gintClass)
        ' Element 0 is the designer checkbox. `AICchkbox` uses its width as the size template for
        ' every class box.
        chkSenPrn2(0) = _chkSenPrn2_0

        ' Only print number 42 changes the layout: the extra button is shown and the help button
        ' is moved. All other numbers keep the defaults.
        Select Case prin.gintPrnBANGO
            Case 2, 5
            Case 8
            Case 42
                Command1.Left = 360
                _comSenPrn2_5.Visible = True
        End Select

        ' Layout and paging are delegated to `DialogDesigner`, with `chkSenPrn2_CheckStateChanged`
        ' wired as the change handler and `gintSELClass` supplying the initial states.
        DialogDesigner.DialogDesign(Me, 554, 500, 500, 800, chkSenPrn2, _comSenPrn2_4, 10, gintClass, New Task(Sub() DialogDesigner.CDialogCheckBoxD(500, 800, chkSenPrn2, prin.gintSELClass, 10, PageLow, 20, PagePer, PageMax, WidthMax, 1, AddressOf chkSenPrn2_CheckStateChanged, Nothing, Nothing, Nothing)), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        Me.Controls.AddRange(chkSenPrn2)
        ' Enabling runs last, after the boxes exist and have been added to the form.
        subLblTeach()
    End Sub

    ''' <summary>
    ''' Disables every class box, colours it and arranges each page in columns of 20. For example,
    ''' with `PagePer` = 40, box 25 is at page position 24, row 5 (24 Mod 20 + 1) and column 1
    ''' (Int(24/20)). That gives a top of 0.0667×(5×250+500) and a left of 0.0667×(1×1700+700), both
    ''' divided by `GSngSysFntHRatio`, and it is visible on page 1.
    ''' </summary>
    Private Sub AICchkbox()
        Dim intNum As Integer

        For intNum = 1 To gintClass
            chkSenPrn2(intNum).Enabled = False
            If gintCColorFlg = 0 Then
                chkSenPrn2(intNum).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn2(intNum).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(intNum).lngColor)
            End If
            chkSenPrn2(intNum).Top = CInt(0.06666666666666667 * ((((intNum - 1) Mod PagePer) Mod 20 + 1) * 250 + 500) / GSngSysFntHRatio)
            chkSenPrn2(intNum).Left = CInt(0.06666666666666667 * (Int(((intNum - 1) Mod PagePer) / 20) * 1700 + 700) / GSngSysFntHRatio)
            chkSenPrn2(intNum).Text = Trim(Class_Renamed(intNum).strName)
            chkSenPrn2(intNum).Visible = Int(CDbl(intNum - 1) / PagePer) + 1 = PageNow
            chkSenPrn2(intNum).TabIndex = intNum
            chkSenPrn2(intNum).Width = chkSenPrn2(0).Width
            chkSenPrn2(intNum).Height = 15

            ' Long names shrink the font: 6 or more characters lose 2 points, and 9 or more lose a
            ' further 1.5.
            If Len(Trim(Class_Renamed(intNum).strName)) >= 6 Then
                chkSenPrn2(intNum).Font = NFontSize(chkSenPrn2(intNum).Font, chkSenPrn2(intNum).Font.SizeInPoints - 2)
                If Len(Trim(Class_Renamed(intNum).strName)) >= 9 Then
                    chkSenPrn2(intNum).Font = NFontSize(chkSenPrn2(intNum).Font, chkSenPrn2(intNum).Font.SizeInPoints - 1.5)
                End If
            End If

            ' The handler is detached while the saved `FLG` (0 or 1, cast directly to a
            ' `CheckState`) is applied, so restoring the state does not write back into the flags.
            RemoveHandler chkSenPrn2(intNum).CheckStateChanged, AddressOf Me.chkSenPrn2_CheckStateChanged
            chkSenPrn2(intNum).CheckState = CType(prin.gintSELClass(intNum).FLG, System.Windows.Forms.CheckState)
            AddHandler chkSenPrn2(intNum).CheckStateChanged, AddressOf Me.chkSenPrn2_CheckStateChanged
        Next intNum
    End Sub

    Private Sub frmAIC_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim intNum As Integer
        Dim intKosuu As Integer

        ' A cancel keeps the individual flags but zeroes the count. A confirm rebuilds every `FLG`
        ' from the checkboxes.
        If closetype = 2 Then
            prin.gintSELClass(0).iNum = 0
        Else
            intKosuu = 0
            For intNum = 1 To gintClass
                If chkSenPrn2(intNum).CheckState = System.Windows.Forms.CheckState.Checked Then
                    prin.gintSELClass(intNum).FLG = 1
                    intKosuu = intKosuu + 1
                    ' The count is updated on each checked box and ends as the total. Confirm
                    ' guarantees that at least one box is checked.
                    prin.gintSELClass(0).iNum = intKosuu
                Else
                    prin.gintSELClass(intNum).FLG = 0
                End If
            Next intNum
        End If
    End Sub

    Private Sub frmAIC_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every box in the array, including the designer box at index 0.
        Array.ForEach(chkSenPrn2, Sub(cBox) cBox.Dispose())
    End Sub

    Private WidthMax As Integer
    Private PageNow As Integer
    Private PageLow As Integer
    Private PageMax As Integer
    Private PagePer As Integer
    Private classRes As Integer
    Public chkSenPrn2() As System.Windows.Forms.CheckBox
    Private Shared _instance As frmAIC
    ''' <summary>
    ''' Returns the single live form, creating a new one after the previous instance has been
    ''' disposed by closing.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmAIC
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmAIC
            End If
            Return _instance
        End Get
    End Property
End Class

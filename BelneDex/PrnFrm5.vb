' Shows a dialog for picking which rooms (教室) to print and in what order. For each room,
' gintPrnOptRoom holds a selected flag (FLG) and a print position (iJUN), and gintPrnTjunMax is
' the highest position in use. Checking a room appends it at the next position and unchecking it
' closes the gap, while typing a number into a room's box moves it there and shifts the others.
' Load repairs the stored orders and lays out the paged check boxes. Closing either returns to a
' print-settings form or writes the orders back and builds WKintPrnOptRoom, which is indexed by
' print position, before printing.
Option Strict Off
Option Explicit On

Partial Public Class PrnFrm5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexed by room number 1 to Define.gintRoom. Slot 0 holds the designer-placed control, whose
    ''' size the generated controls copy. Each control's Tag holds its index, which the handlers use
    ''' to find the room.
    ''' </summary>
    Public chkSenPrn2() As System.Windows.Forms.CheckBox
    Public comSenPrn2() As System.Windows.Forms.Button
    Public txtSenPrin() As REMOVEcrlfTextBox

    ''' <summary>
    ''' 2 closes back to a settings form without saving, 1 saves and prints through CDLinsatu, and 5
    ''' saves and reopens a settings form. It is reset to 2 on load, so closing the window directly
    ''' takes the no-save path.
    ''' </summary>
    Dim closetype As Integer = 2

    ''' <summary>
    ''' Moves room iTD from its stored position (iJUN) to the number now in its text box and shifts
    ''' the selected rooms in between by one. Moving up: with A=1, B=2, C=3 and C typed as 1, A
    ''' becomes 2, B becomes 3 and C becomes 1. Moving down: with A typed as 3, B becomes 1, C
    ''' becomes 2 and A becomes 3. Positions stay a gap-free 1..max.
    ''' </summary>
    Private Sub gintPrnOptRoomR(ByVal iTD As Integer)
        Dim ii, iLow, iHigh As Integer
        If gintPrnOptRoom(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            iLow = CInt(Val(txtSenPrin(iTD).Text))
            iHigh = gintPrnOptRoom(iTD).iJUN
            For ii = 1 To Define.gintRoom
                If gintPrnOptRoom(ii).FLG = 1 Then
                    ' The upper bound is exclusive, so room iTD itself, still holding iHigh, is
                    ' not shifted.
                    If gintPrnOptRoom(ii).iJUN >= iLow And gintPrnOptRoom(ii).iJUN < iHigh Then
                        gintPrnOptRoom(ii).iJUN = gintPrnOptRoom(ii).iJUN + 1
                        txtSenPrin(ii).Text = CStr(gintPrnOptRoom(ii).iJUN)
                    End If
                End If
            Next ii
            gintPrnOptRoom(iTD).iJUN = iLow
        ElseIf gintPrnOptRoom(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            iLow = gintPrnOptRoom(iTD).iJUN
            iHigh = CInt(Val(txtSenPrin(iTD).Text))
            For ii = 1 To Define.gintRoom
                If gintPrnOptRoom(ii).FLG = 1 Then
                    If gintPrnOptRoom(ii).iJUN > iLow And gintPrnOptRoom(ii).iJUN <= iHigh Then
                        gintPrnOptRoom(ii).iJUN = gintPrnOptRoom(ii).iJUN - 1
                        txtSenPrin(ii).Text = CStr(gintPrnOptRoom(ii).iJUN)
                    End If
                End If
            Next ii
            gintPrnOptRoom(iTD).iJUN = iHigh
        End If
    End Sub

    ''' <summary>
    ''' Drops room iTD from the order and pulls every position above it down by one. For positions
    ''' 1, 2, 3 with position 2 removed, 3 becomes 2 and gintPrnTjunMax becomes 2. The room is
    ''' zeroed first so the loop does not shift it.
    ''' </summary>
    Private Sub gintPrnOptRoomD(ByVal iTD As Integer)
        Dim ii As Integer
        Dim iOld As Integer = gintPrnOptRoom(iTD).iJUN
        gintPrnOptRoom(iTD).iJUN = 0
        gintPrnOptRoom(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        Dim iMax As Integer = 0
        ' Any runtime error inside the loop is skipped, so one bad entry does not stop the
        ' renumbering or the recount of the maximum.
        On Error Resume Next
        For ii = 1 To Define.gintRoom
            If iOld > 0 And Not (iOld > gintPrnOptRoom(ii).iJUN) Then
                If gintPrnOptRoom(ii).iJUN > 0 Then
                    gintPrnOptRoom(ii).iJUN = gintPrnOptRoom(ii).iJUN - 1
                    txtSenPrin(ii).Text = CStr(gintPrnOptRoom(ii).iJUN)
                End If
            End If
            If gintPrnOptRoom(ii).iJUN > iMax Then
                iMax = gintPrnOptRoom(ii).iJUN
            End If
        Next ii
        gintPrnTjunMax = iMax
    End Sub

    ''' <summary>
    ''' sFin starts at 0 and is set only on load, so check changes made before then do nothing. A
    ''' room that already has a position keeps it. Otherwise it gets gintPrnTjunMax + 1, as long as
    ''' that stays within the room count. Unchecking hands off to gintPrnOptRoomD.
    ''' </summary>
    Private Sub chkSenPrn2_CheckStateChanged(eventSender As Object, eventArgs As EventArgs)
        ' Keeps the numbering warning from appearing once per box during bulk checking. A
        ' successful assignment re-arms it.
        Static msgShown As Integer

        If sFin = 0 Then Exit Sub

        Dim Index As Integer = eventSender.Tag

        If chkSenPrn2(Index).CheckState = 1 Then
            gintPrnOptRoom(Index).FLG = 1
            If gintPrnOptRoom(Index).iJUN > 0 Then
                txtSenPrin(Index).Text = CStr(gintPrnOptRoom(Index).iJUN)
            Else
                If gintPrnTjunMax < Define.gintRoom Then
                    msgShown = 0
                    gintPrnTjunMax = gintPrnTjunMax + 1
                    gintPrnOptRoom(Index).iJUN = gintPrnTjunMax
                    txtSenPrin(Index).Text = CStr(gintPrnOptRoom(Index).iJUN)
                Else
                    If msgShown = 0 Then
                        MsgBox("印刷の番号指定に欠番があります。一度全解除をおこなってから指定してください。", vbExclamation, "印刷順のエラー")
                        msgShown = 1
                    End If
                End If
            End If
        Else
            gintPrnOptRoomD(Index)
        End If

    End Sub

    ''' <summary>
    ''' Index 0 and the inserted placeholder at index 1 are ignored. Any later item, once confirmed,
    ''' checks every room whose strZoku1 matches the item text. Load disables the combo while
    ''' filling it so these events are ignored then.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Combo2.SelectedIndexChanged
        Dim ix As Integer
        If Combo2.Enabled = False Then Exit Sub
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の教室を追加します", vbOKCancel, "学年指定")
                Case MsgBoxResult.Ok
                    For ix = 1 To Define.gintRoom
                        If Trim(Define.Room(ix).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            ' Setting the check state raises chkSenPrn2_CheckStateChanged, which
                            ' also gives the room a print position.
                            chkSenPrn2(ix).CheckState = 1
                            gintPrnOptRoom(ix).FLG = 1
                        End If
                    Next ix
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub

    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        MainAndSub.subHELPOpen("html/0508235e.htm")
    End Sub

    ''' <summary>
    ''' The clicked button is identified by its Tag, not by the array.
    ''' </summary>
    Private Sub comSenPrn2_Click(eventSender As Object, eventArgs As EventArgs) Handles _comSenPrn2_6.Click, _comSenPrn2_5.Click, _comSenPrn2_1.Click, _comSenPrn2_0.Click, _comSenPrn2_2.Click, _comSenPrn2_3.Click, _comSenPrn2_4.Click
        Dim Index As Integer = eventSender.Tag
        Dim ii, oo As Integer
        Select Case Index
            Case 0, 6 '処理
                ' oo only becomes 1 if at least one room is checked. An empty selection stops here
                ' and the form stays open.
                For ii = 1 To Define.gintRoom
                    If chkSenPrn2(ii).CheckState = 1 Then
                        oo = 1
                    End If
                Next ii
                If oo = 0 Then
                    MsgBox("何も選択されていません。印刷対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                    Exit Sub
                End If
                If Index = 0 Then
                    closetype = 1
                Else
                    closetype = 5
                End If
                Me.Close()
            Case 1 'キャンセル
                closetype = 2
                Me.Close()
            Case 2 '全選択
                ' Skips disabled boxes and the Tag 0 template. Each newly checked box receives the
                ' next position through the check-state handler, in array order.
                Array.ForEach(chkSenPrn2, Sub(chk)
                                              If chk.Enabled AndAlso chk.Tag <> 0 Then
                                                  chk.CheckState = 1
                                                  gintPrnOptRoom(ii).FLG = 1
                                              End If
                                          End Sub)
            Case 3 '全解除
                ' The loop bodies can run on worker threads, so each uncheck is queued onto the
                ' form's thread with BeginInvoke. Each uncheck then removes that room's position
                ' through the handler.
                Parallel.ForEach(chkSenPrn2, Sub(chk) BeginInvoke(Sub() chk.CheckState = 0))

                Array.ForEach(gintPrnOptRoom, Sub(TPL) TPL.FLG = 0)

            Case 4
                ' Page n covers rooms (n-1)*PagePer+1 to n*PagePer. With PagePer 20, page 2 is
                ' rooms 21 to 40. The last page stops at gintRoom.
                For ii = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If ii > Define.gintRoom Then Exit For
                    chkSenPrn2(ii).Visible = False
                    txtSenPrin(ii).Visible = False
                Next

                PageNow = PageNow + 1
                ' Advancing past the last page wraps to page 1.
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For ii = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If ii > Define.gintRoom Then Exit For
                    chkSenPrn2(ii).Visible = True
                    txtSenPrin(ii).Visible = True
                Next

        End Select

    End Sub

    Private Sub fmdcPrnFrm5_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' Preserve keeps earlier selections while resizing to the current room count.
        ReDim Preserve gintPrnOptRoom(Define.gintRoom + 1)
        ReDim WKintPrnOptRoom(Define.gintRoom + 1)

        ' Empty arrays for CntMake to fill with one control per room. Slot 0 is then replaced by
        ' the designer control.
        ReDim chkSenPrn2(-1)
        comSenPrn2 = New Button() {_comSenPrn2_0, _comSenPrn2_1, _comSenPrn2_2, _comSenPrn2_3, _comSenPrn2_4, _comSenPrn2_5, _comSenPrn2_6}
        ReDim txtSenPrin(-1)

        comSenPrn2(5).Visible = False

        CntMake.CheckBoxARM(chkSenPrn2, Define.gintRoom)
        chkSenPrn2(0) = _chkSenPrn2_0
        CntMake.TextBoxARM(txtSenPrin, Define.gintRoom)
        txtSenPrin(0) = _txtSenPrin_0

        sFin = -1
        tCount = 0
        gintPrnTjunMax = 0
        closetype = 2
        Dim intloop As Integer
        Dim intloop2 As Integer
        ' Copies each room's saved order. A value above the room count, or one already taken by an
        ' earlier room, is reset to 0. WKintPrnOptRoom then maps each position back to its room,
        ' and rooms with position 0 all land in slot 0.
        For intloop = 1 To Define.gintRoom
            gintPrnOptRoom(intloop).iJUN = Define.Room(intloop).intPRTJun
            If gintPrnOptRoom(intloop).iJUN > Define.gintRoom Then
                gintPrnOptRoom(intloop).iJUN = 0
                gintPrnOptRoom(intloop).FLG = 0
            Else
                If intloop > 1 Then
                    For intloop2 = 1 To intloop - 1
                        If gintPrnOptRoom(intloop).iJUN = gintPrnOptRoom(intloop2).iJUN Then
                            gintPrnOptRoom(intloop).iJUN = 0
                            gintPrnOptRoom(intloop).FLG = 0
                        End If
                    Next intloop2
                End If
            End If
            WKintPrnOptRoom(gintPrnOptRoom(intloop).iJUN).iNum = intloop
        Next intloop
        ' Slot 0's iJUN is used as a flag that is set once a position has no room.
        WKintPrnOptRoom(0).iJUN = 0
        ' Walks positions 1, 2, … and keeps only the unbroken run from 1. From the first empty
        ' position on, rooms are cleared. For orders 1, 2, 4, position 3 is empty, so the room at
        ' 4 is cleared and gintPrnTjunMax is 2.
        For intloop = 1 To Define.gintRoom
            If gintPrnBANGO <> 56 Then 'プリントバッチ以外
                If WKintPrnOptRoom(intloop).iNum = 0 Then WKintPrnOptRoom(0).iJUN = 1
                If WKintPrnOptRoom(0).iJUN = 1 Then
                    gintPrnOptRoom(WKintPrnOptRoom(intloop).iNum).iJUN = 0
                    gintPrnOptRoom(WKintPrnOptRoom(intloop).iNum).FLG = 0
                Else
                    gintPrnTjunMax = intloop
                End If
            Else
                ' In this mode, a room for which fintCMPInHn returns 0 loses its position without
                ' starting the cut-off for later positions.
                intloop2 = fintCMPInHn(InRoom2020(WKintPrnOptRoom(intloop).iNum), HnRoom2020(WKintPrnOptRoom(intloop).iNum))
                If intloop2 = 0 Then
                    gintPrnOptRoom(WKintPrnOptRoom(intloop).iNum).iJUN = 0
                    gintPrnOptRoom(WKintPrnOptRoom(intloop).iNum).FLG = 0
                    WKintPrnOptRoom(intloop).iNum = 0
                Else
                    If WKintPrnOptRoom(intloop).iNum = 0 Then WKintPrnOptRoom(0).iJUN = 1
                    If WKintPrnOptRoom(0).iJUN = 1 Then
                        gintPrnOptRoom(WKintPrnOptRoom(intloop).iNum).iJUN = 0
                        gintPrnOptRoom(WKintPrnOptRoom(intloop).iNum).FLG = 0
                    Else
                        gintPrnTjunMax = intloop
                    End If
                End If
            End If
        Next intloop

        ' Disabled while it is filled so Combo2_SelectedIndexChanged ignores the changes.
        Combo2.Enabled = False
        Call MainAndSub.sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        Select Case gintPrnBANGO
            Case 2
            Case 5

            Case 8
            Case 42
                Command1.Left = 360
                comSenPrn2(5).Visible = True
            Case Else
        End Select

        Text = gstrPrnCapName
        comSenPrn2(0).Text = gstrComCapName
        '初期表示サイズ設定
        PageNow = 1 '≒PageLowみたいなモノの定義


        '全てのチェックボックスに反応するよう設定
        Handlers.ControlCheckStateChanged(chkSenPrn2, AddressOf chkSenPrn2_CheckStateChanged)

        '全てのテキストボックスに反応するよう
        Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        ' Enter clears the form's Accept and Cancel buttons and Leave restores them, so Enter and
        ' Escape reach txtSenPrin_KeyPress while a box has focus.
        Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
        Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)

        'ここで動的にコントロールを追加して並べる設定
        DialogDesigner.DialogDesign(Me, 554, _
                                    300, 500, 500, _
                     chkSenPrn2, _
                     _comSenPrn2_4, _
                    10, _
                    Define.gintRoom, _
                     New Task(AddressOf PrnFrm5chkbox), PageLow, 10, _
                     PagePer, PageMax, WidthMax, PageNow, True)

        ' tCount is only set inside PrnFrm5chkbox, so this check sees 1 only if DialogDesign has
        ' run that task by the time it returns.
        If tCount = 0 Then
            If Define.gintRoom > 0 Then
                MsgBox("印刷対象になる授業を変更された教室がありません。振り替えの作業を行ったあとで印刷を行ってください。", MsgBoxStyle.Exclamation, "印刷対象がありません")
            Else
                MsgBox("教室が登録されていません。", MsgBoxStyle.Exclamation, "印刷対象がありません")
            End If
        Else
            ' The guide text is shown only the first time the form is opened, after which
            ' MESfmdcPrnFrm5 stays 1.
            If Define.MESfmdcPrnFrm5 = 0 Then
                Define.gstrGuideMES(1) = "チェックを付けて対象の教室を指定します。「全解除」や「全選択」などまとめての処理も可能です"
                Define.gintGuideFLG = 1

                frmAutoReport.Instance.Visible = True

                Define.gintGuideNum = 0
                Define.MESfmdcPrnFrm5 = 1
            End If
        End If

        ' The generated controls join the form only here, after they have been laid out.
        CntMake.ReduceTextLength(chkSenPrn2, 16)
        Me.Controls.AddRange(chkSenPrn2)
        Me.Controls.AddRange(txtSenPrin)
    End Sub

    'エリア拡大でコントロールを追加するプロシージャ
    Private Sub PrnFrm5chkbox()

        ' Places each room's check box and number box and fills them from gintPrnOptRoom.
        Dim x As Integer

        For x = 1 To Define.gintRoom

            If Define.gintRColorFlg = 0 Then
                ' A fixed color when gintRColorFlg is 0, otherwise each room's own color.
                chkSenPrn2(x).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn2(x).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Room(x).lngColor)
            End If

            ' Positions are computed in twips and divided by 15 for pixels, then by the font
            ' ratio, with 10 rows per column. With PagePer 20 and x = 13, the slot is 12, so the
            ' row is 2 and Top is (3*280+500)/15 ≈ 89. The column is 1, so Left is
            ' (2*1700−1000)/15 = 160, both at ratio 1.
            chkSenPrn2(x).Top = CInt(1 / 15 * ((((x - 1) Mod PagePer) Mod 10 + 1) * 280 + 500) / Define.GSngSysFntHRatio)
            chkSenPrn2(x).Left = CInt(1 / 15 * ((Int(((x - 1) Mod PagePer) / 10) + 1) * 1700 - 1000) / Define.GSngSysFntHRatio)
            chkSenPrn2(x).Text = Trim(Define.Room(x).strName)

            ' Only boxes on the current page are shown.
            chkSenPrn2(x).Visible = Int((x - 1) / PagePer) + 1 = PageNow


            chkSenPrn2(x).TabIndex = x
            chkSenPrn2(x).Height = 15
            chkSenPrn2(x).Width = chkSenPrn2(0).Width

            ' Names of 6 or more characters lose 2 points of font size, and names of 9 or more
            ' lose 1.5 more.
            If Len(Trim(Define.Room(x).strName)) >= 6 Then
                chkSenPrn2(x).Font = FenteRio.NFontSize(chkSenPrn2(x).Font, chkSenPrn2(x).Font.SizeInPoints - 2)

                If Len(Trim(Define.Room(x).strName)) >= 9 Then
                    chkSenPrn2(x).Font = FenteRio.NFontSize(chkSenPrn2(x).Font, chkSenPrn2(x).Font.SizeInPoints - 1.5)
                End If
            End If

            txtSenPrin(x).Top = CInt(1 / 15 * ((((x - 1) Mod PagePer) Mod 10 + 1) * 280 + 500) / Define.GSngSysFntHRatio)
            txtSenPrin(x).Visible = Int((x - 1) / PagePer) + 1 = PageNow

            txtSenPrin(x).TabIndex = x
            txtSenPrin(x).Height = 13
            txtSenPrin(x).Width = txtSenPrin(0).Width
            ' Each number box sits directly to the left of its check box.
            txtSenPrin(x).Left = chkSenPrn2(x).Left - txtSenPrin(x).Width


            ' A position outside 1..gintRoom is treated as unselected.
            If gintPrnOptRoom(x).iJUN > 0 And gintPrnOptRoom(x).iJUN <= Define.gintRoom Then
                txtSenPrin(x).Text = CStr(gintPrnOptRoom(x).iJUN)
                gintPrnOptRoom(x).FLG = 1
            Else
                gintPrnOptRoom(x).iJUN = 0
                gintPrnOptRoom(x).FLG = 0
                txtSenPrin(x).Text = ""
            End If

            chkSenPrn2(x).CheckState = gintPrnOptRoom(x).FLG

            ' In batch mode, rooms that fail the fintCMPInHn check are greyed out and unchecked.
            ' Any usable room sets tCount so load does not show the "nothing to print" message.
            If gintPrnBANGO = 56 AndAlso fintCMPInHn(InRoom2020(x), HnRoom2020(x)) = 0 Then
                txtSenPrin(x).Enabled = False
                chkSenPrn2(x).Enabled = False
                chkSenPrn2(x).CheckState = 0
            Else
                tCount = 1
            End If
        Next x

    End Sub

    Private Sub fmdcPrnFrm5_FormClosing(eventSender As Object,
                               eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Chooses the follow-up form by the OK button's caption and gintFileflg, the same way in
        ' both branches.
        Select Case closetype
            Case 2
                If comSenPrn2(0).Text <> "HTMLへ" Then
                    If gintFileflg = 0 Then
                        PrnSet.Instance.Show()
                    Else
                        PrnSet1.Instance.Show()
                    End If
                Else
                    PrnSet2.Instance.Show()
                End If
            Case Else
                Dim intloop As Integer
                Dim intloop2 As Integer
                ' The check boxes decide the final selection flags.
                For intloop = 1 To Define.gintRoom
                    If chkSenPrn2(intloop).CheckState = 1 Then
                        gintPrnOptRoom(intloop).FLG = 1
                    Else
                        gintPrnOptRoom(intloop).FLG = 0
                    End If
                Next intloop

                ' Saves every room's position, including 0, back into the room definitions so it
                ' is restored on the next load.
                For intloop = 1 To Define.gintRoom
                    Define.Room(intloop).intPRTJun = gintPrnOptRoom(intloop).iJUN
                Next intloop

                ReDim WKintPrnOptRoom(Define.gintRoom + 1)
                ' Fills WKintPrnOptRoom in print order: entry k is a clone of the room at position
                ' k, with iNum holding its room number. Slot 0's iNum holds the count. For rooms 7
                ' and 3 at positions 1 and 2, the result is WK(1).iNum=7, WK(2).iNum=3 and
                ' WK(0).iNum=2.
                For intloop = 1 To Define.gintRoom
                    If intloop <= gintPrnTjunMax Then
                        For intloop2 = 1 To Define.gintRoom
                            If gintPrnOptRoom(intloop2).iJUN = intloop Then
                                WKintPrnOptRoom(intloop) = gintPrnOptRoom(intloop2).Clones()
                                WKintPrnOptRoom(intloop).iNum = intloop2
                                Exit For
                            End If
                        Next intloop2
                    Else
                        WKintPrnOptRoom(intloop).FLG = 0
                        WKintPrnOptRoom(intloop).iNum = 0
                    End If
                Next intloop
                WKintPrnOptRoom(0).iNum = gintPrnTjunMax
                Me.Visible = False
                If closetype = 1 Then
                    CDLinsatu()
                Else
                    If comSenPrn2(0).Text <> "HTMLへ" Then
                        If gintFileflg = 0 Then
                            PrnSet.Instance.Show()
                            ' Lets the shown form process its pending messages before its preview
                            ' paint or activation routine is called directly.
                            System.Windows.Forms.Application.DoEvents()
                            PrnSet.Instance.PicPreView_Paint(PrnSet.Instance.PicPreview)
                        Else
                            PrnSet1.Instance.Show()
                            System.Windows.Forms.Application.DoEvents()
                            PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New EventArgs)

                        End If
                    Else
                        PrnSet2.Instance.Show()
                    End If
                End If

        End Select


    End Sub
    ''' <summary>
    ''' busy blocks re-entry while the check-state handler and DoEvents run. Entering an empty box
    ''' checks its room, which assigns it the next position.
    ''' </summary>
    Private Sub txtSenPrin_Enter(eventSender As Object, eventArgs As EventArgs)
        Static busy As Boolean

        Dim Index As Integer = eventSender.Tag

        If busy = True Then Exit Sub
        busy = True
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn2(Index).CheckState = 1
        End If
        AcceptButton = Nothing
        CancelButton = Nothing

        MainAndSub.Text_Sel(txtSenPrin(Index))

        busy = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Enter commits the typed number. Escape puts back the stored position, so the following Leave
    ''' changes nothing. Both then move focus to the OK button.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs)

        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag

        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New EventArgs)
            comSenPrn2(0).Focus()
        ElseIf KeyAscii = 27 Then
            txtSenPrin(Index).Text = gintPrnOptRoom(Index).iJUN
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New EventArgs)
            comSenPrn2(0).Focus()
        End If
        ' A key changed to 0 is marked handled so it is not typed into the box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
        End If

    End Sub

    ''' <summary>
    ''' Full-width characters are converted to narrow ones first, so full-width digits parse with
    ''' Val. Clearing the box unchecks the room and removes its position. A number that survives the
    ''' range checks is applied through gintPrnOptRoomR.
    ''' </summary>
    Private Sub txtSenPrin_Leave(eventSender As Object, eventArgs As EventArgs)
        Static busy As Boolean

        Dim Index As Integer = eventSender.Tag

        If busy = True Then Exit Sub
        busy = True
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, vbNarrow)
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn2(Index).CheckState = 0
        Else
            ' Numbers above the current maximum are clamped to it. With a maximum of 5, typing 9
            ' gives 5. Numbers below 1 put back the stored order.
            If Val(txtSenPrin(Index).Text) > gintPrnTjunMax Then
                txtSenPrin(Index).Text = gintPrnTjunMax
            ElseIf Val(txtSenPrin(Index).Text) < 1 Then
                txtSenPrin(Index).Text = gintPrnOptRoom(Index).iJUN
            End If
            gintPrnOptRoomR(Index)
        End If
        AcceptButton = comSenPrn2(0)
        CancelButton = comSenPrn2(1)

        busy = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' The generated controls, template slot included, are disposed here along with the form.
    ''' </summary>
    Private Sub fmdcPrnFrm5_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Array.ForEach(chkSenPrn2, Sub(cbox) cbox.Dispose())
        Array.ForEach(txtSenPrin, Sub(tbox) tbox.Dispose())

    End Sub

#Region "静的インスタンス"
    Private Shared _instance As PrnFrm5
    Public Shared ReadOnly Property Instance() As PrnFrm5
        Get
            ' A closed form is disposed, so the next access builds a fresh one that goes through
            ' Load again.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnFrm5
            End If
            Return _instance
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Paging state, passed to DialogDesign with the room count. PageNow is the visible page, and
    ''' PagePer is the number of rooms per page used by the layout and page-turn code.
    ''' </summary>
    Private WidthMax, PageNow, PageLow, PageMax, PagePer As Integer

    Private roomRes As Integer

    ''' <summary>
    ''' Starts at 0 to mute the check-state handler until Load sets it.
    ''' </summary>
    Private sFin As Integer = 0

    ''' <summary>
    ''' Becomes 1 when PrnFrm5chkbox finds at least one room that can be selected. Load warns when
    ''' it is still 0.
    ''' </summary>
    Private tCount As Integer

End Class

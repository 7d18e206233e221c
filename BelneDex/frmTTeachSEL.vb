' Lets the user pick which teachers to include and in what order, showing one checkbox per teacher
' with a textbox holding that teacher's order number, spread over pages. Orders live in
' prin.gintSenTeach (iJUN for the order, FLG for checked) and are kept as the unbroken sequence
' 1..intTjunMax. Checking a box appends the next number, unchecking closes the gap, and typing a
' number shifts the others. On confirmed close the selection is copied, in order, into
' prin.WKintPrnOptTeach and the class selection dialog opens; on cancel the report form is shown
' again.
Option Strict Off
Option Explicit On

Partial Public Class frmTTeachSEL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing mode read by FormClosing: 1 means confirmed, 2 means cancelled, and -1 makes the
    ''' next close attempt be refused once before it falls back to 2.
    ''' </summary>
    Private closetype As Integer = 2
    Private WidthMax As Integer
    ''' <summary>
    ''' Paging state: PagePer controls per page, PageMax page count, PageNow current page (1-based).
    ''' </summary>
    Private PagePer, PageMax, PageLow, PageNow As Integer
    ''' <summary>
    ''' Rows per column, 20 + 2*(10 - font ratio): 26 at ratio 7, 20 at ratio 10, 14 at ratio 13.
    ''' </summary>
    Private LowPer As Integer
    Private teaRes As Integer
    ''' <summary>
    ''' Highest order number handed out, which equals the number of teachers that have an order.
    ''' </summary>
    Private intTjunMax As Integer

    Public txtSenPrin() As REMOVEcrlfTextBox
    Public chkSenPrn1() As CheckBox
    ''' <summary>
    ''' Stays False until Load finishes, so combo and option events raised while the form is being
    ''' filled do nothing.
    ''' </summary>
    Private sFin As Boolean = False
    Private Shared _instance As frmTTeachSEL
    Public Shared ReadOnly Property Instance() As frmTTeachSEL
        Get
            ' A disposed form cannot be shown again, so a closed instance is replaced with a new
            ' one.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTTeachSEL()
            End If
            Return _instance
        End Get
    End Property
    '***************************************
    '項目 表         示
    '機能 先生　表示
    '***************************************
    Private Sub gintSenTeachR(ByVal iTD As Integer)
        Dim i As Integer
        Dim a1 As Integer
        Dim max As Integer
        ' Moves teacher iTD to the typed order and shifts the teachers in between. Moving up from
        ' 4 to 2 adds one to the checked teachers at 2 and 3, giving 3 and 4. Moving down from 2
        ' to 4 subtracts one from those at 3 and 4. The mover keeps its old value while the loop
        ' runs, which keeps it out of the shifted range.
        If prin.gintSenTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then  ''''上げる
            max = Val(txtSenPrin(iTD).Text)
            a1 = prin.gintSenTeach(iTD).iJUN
            For i = 1 To Define.gintTeach
                If prin.gintSenTeach(i).FLG = 1 Then
                    If prin.gintSenTeach(i).iJUN >= max And prin.gintSenTeach(i).iJUN < a1 Then
                        prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN + 1
                        txtSenPrin(i).Text = prin.gintSenTeach(i).iJUN
                    End If
                End If
            Next
            prin.gintSenTeach(iTD).iJUN = max
        ElseIf prin.gintSenTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then  ''''下げる
            a1 = prin.gintSenTeach(iTD).iJUN
            max = Val(txtSenPrin(iTD).Text)
            For i = 1 To Define.gintTeach
                If prin.gintSenTeach(i).FLG = 1 Then
                    If prin.gintSenTeach(i).iJUN > a1 And prin.gintSenTeach(i).iJUN <= max Then
                        prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN - 1
                        txtSenPrin(i).Text = prin.gintSenTeach(i).iJUN
                    End If
                End If
            Next
            prin.gintSenTeach(iTD).iJUN = max
        End If
    End Sub
    '***************************************
    '項目 表         示
    '機能 先生非表示
    '***************************************
    Private Sub gintSenTeachD(ByVal iTD As Integer)
        Dim i As Integer
        Dim wmax, del As Integer
        ' Clears teacher iTD's order and closes the gap: every order at or above the removed one
        ' drops by one. The new maximum is then recomputed, so the next checked teacher is
        ' appended right after it.
        del = prin.gintSenTeach(iTD).iJUN
        prin.gintSenTeach(iTD).iJUN = 0
        prin.gintSenTeach(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        wmax = 0
        For i = 1 To Define.gintTeach
            If del <= prin.gintSenTeach(i).iJUN Then
                prin.gintSenTeach(i).iJUN = prin.gintSenTeach(i).iJUN - 1
                txtSenPrin(i).Text = prin.gintSenTeach(i).iJUN
            End If
            If prin.gintSenTeach(i).iJUN > wmax Then
                wmax = prin.gintSenTeach(i).iJUN
            End If
        Next i
        intTjunMax = wmax
    End Sub
    '''先生初期設定
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' The control's Tag holds the teacher index, so one handler serves every checkbox.
        Dim Index As Integer = CInt(eventSender.Tag)
        If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            prin.gintSenTeach(Index).FLG = 1
            ' A teacher who already has an order keeps it. Otherwise it is appended after the
            ' current last one.
            If prin.gintSenTeach(Index).iJUN > 0 Then
                txtSenPrin(Index).Text = prin.gintSenTeach(Index).iJUN
            Else
                intTjunMax = intTjunMax + 1
                prin.gintSenTeach(Index).iJUN = intTjunMax
                txtSenPrin(Index).Text = prin.gintSenTeach(Index).iJUN
            End If
        Else
            gintSenTeachD(Index)
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Only indexes above 1 are real categories, because index 1 holds the inserted placeholder.
    ''' Each teacher whose strZoku2 contains the chosen text (case-insensitive) is checked, and that
    ''' fires the checkbox handler, which assigns the order.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) _
        Handles Combo1.SelectedIndexChanged
        Dim i, r As Integer
        If Not sFin Then Exit Sub
        If Combo1.Enabled = False Then Exit Sub
        r = 2
        ''''科(ｺﾒﾝﾄ)別の先生のチェック
        If Combo1.SelectedIndex > 1 Then

            Select Case MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
                Case MsgBoxResult.Ok
                    r = 0
                    For i = 1 To Define.gintTeach
                        If InStr(1, Define.Teach(i).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            r = 1
                        End If
                    Next i
                Case MsgBoxResult.Cancel
            End Select

        End If
    End Sub

    ''''学年別の先生のチェック
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) _
        Handles Combo2.SelectedIndexChanged
        Dim i, r As Integer
        If Not sFin Then Exit Sub
        If Combo2.Enabled = False Then Exit Sub
        r = 2
        ' Same as Combo1 but matches strZoku1. r stays 2 when nothing was tried, becomes 0 after
        ' OK, and becomes 1 once any teacher matches, so the message appears only when OK found
        ' nobody.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")

                Case MsgBoxResult.Ok
                    r = 0
                    For i = 1 To Define.gintTeach
                        If InStr(1, Define.Teach(i).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then  'V2.4V22F00
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            r = 1
                        End If
                    Next i
                Case MsgBoxResult.Cancel
            End Select
        End If
        If r = 0 Then
            MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
        End If
    End Sub

    ''''ヘルプ
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        subHELPOpen("html/05051xv4.htm")
    End Sub

    ''''先生の検索
    Private Sub Command6_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command6.Click
        Dim i, wfull As Integer
        Dim w1 As String
        ' Static flag guarding against re-entry while the input box is open.
        Static Inh As Boolean

        If Inh = True Then Exit Sub

        Inh = True

        On Error Resume Next
        If Define.gintTeach > 0 Then
            wfull = 0
            w1 = FenteRio.InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", "", -1, -1)
            ' An empty entry does nothing. Otherwise every teacher whose trimmed name contains the
            ' text, compared case-sensitively, is checked in turn.
            If w1 <> "" Then
                For i = 1 To Define.gintTeach
                    If InStr(Trim(Define.Teach(i).strName), Trim(w1)) Then
                        wfull = 1
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next i
                If wfull = 0 Then
                    MsgBox("[" & w1 & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
                End If
            End If
        End If
        Inh = False
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _
        _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click,
        _comSenPrn1_5.Click
        Dim i, cnt, st, ed As Integer
        ' The Tag selects the action: 0 confirm, 1 cancel, 2 check all, 3 uncheck all, 4 next
        ' page.
        Select Case CInt(eventSender.Tag)
            Case 0
                cnt = 0
                For i = 1 To Define.gintTeach
                    If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        cnt = cnt + 1
                    End If
                Next i
                ' Confirming needs at least one checked teacher.
                If cnt = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly,
                           "対象を選択してください")
                    Exit Sub
                End If
                closetype = 1
                Me.Close()
            Case 1
                Select Case MsgBox("先生などの設定を行わずに試験時間割の作成を終わりますか", MsgBoxStyle.YesNo,
                                   "メッセージ")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.No, MsgBoxResult.Cancel
                        ' Answering No leaves the form open. FormClosing later treats -1 as a
                        ' veto.
                        closetype = -1
                End Select
            Case 2
                For i = 1 To Define.gintTeach
                    chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                Next i
            Case 3
                ' Each uncheck runs gintSenTeachD, so orders are removed one by one and intTjunMax
                ' reaches 0.
                For i = 1 To Define.gintTeach
                    chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next i
            Case 4
                ' Hides the current page's range, for example 1..PagePer on page 1, then shows the
                ' next page, wrapping from PageMax back to 1. Indexes past gintTeach are skipped
                ' on the last page.
                st = (PageNow - 1) * PagePer + 1
                ed = PageNow * PagePer
                For i = st To ed
                    If i > Define.gintTeach Then Exit For
                    chkSenPrn1(i).Visible = False
                    txtSenPrin(i).Visible = False
                Next i
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                st = (PageNow - 1) * PagePer + 1
                ed = PageNow * PagePer
                For i = st To ed
                    If i > Define.gintTeach Then Exit For
                    chkSenPrn1(i).Visible = True
                    txtSenPrin(i).Visible = True
                Next i

        End Select
    End Sub

    Private Sub frmTTeachSEL_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Index 0 of each array is the designer control. Its font and size serve as the template
        ' that every teacher control 1..gintTeach is scaled from.
        CntMake.TextBoxARM(txtSenPrin, Define.gintTeach)
        CntMake.CheckBoxARM(chkSenPrn1, Define.gintTeach)
        intTjunMax = 0

        txtSenPrin(0) = _txtSenPrin_0
        chkSenPrn1(0) = _chkSenPrn1_0

        ' Starts every teacher with no order. frmTTeachSELchkbox then assigns the initial numbers.
        ReDim prin.gintSenTeach(Define.gintTeach + 1)
        _comSenPrn1_5.Visible = False
        ' The combos are disabled while they are filled, so their SelectedIndexChanged handlers
        ' exit early.
        Combo2.Enabled = False
        MainAndSub.sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        Combo1.Enabled = False
        MainAndSub.sComb1Set(Combo1, "")
        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")

        Combo1.SelectedIndex = 1
        Combo1.Enabled = True

        ' The saved font ratio defaults to 10. Checking the matching option button runs
        ' Option4_CheckedChanged, which saves the ratio and recomputes LowPer but stops before
        ' repainting because sFin is still False.
        Define.gintFontRatioT = CShort(GetSetting(gconstRegName, "SIZE", "FontRatioT", 10))
        Select Case Define.gintFontRatioT
            Case 7 : _Option4_7.Checked = True
            Case 10 : _Option4_10.Checked = True
            Case 13 : _Option4_13.Checked = True
        End Select
        LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
        Select Case prin.gintPrnBANGO
            Case 1
            Case 4
            Case 7
            Case 41
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
            Case Else
        End Select
        PageNow = 1

        ' Passes the paging fields and a task that lays out the controls with firsttime True, so
        ' the initial orders get assigned.
        DialogDesigner.DialogDesign(Me, 554, 500, 1100, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT,
                                    Define.gintTeach, New Task(
                                        Sub()
                                            frmTTeachSELchkbox(True)
                                        End Sub), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        Me.Controls.AddRange(chkSenPrn1)
        Me.Controls.AddRange(txtSenPrin)

        ' Only from here on do the combo and option handlers react.
        sFin = True
    End Sub

    Private Sub frmTTeachSELchkbox(ByVal firsttime As Boolean)
        Dim i As Integer
        Dim cnt As Integer
        cnt = 0
        For i = 1 To Define.gintTeach

            If Define.gintTColorFlg = 0 Then
                ' A color of 0 in gintTColorFlg gives every name one fixed color. Otherwise each
                ' teacher's own color is used.
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(-2147483630)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(i).lngColor)
            End If

            ' Row = ((i-1) mod PagePer) mod LowPer. At ratio 10 (LowPer 20) row 0 gives 750/15 =
            ' 50 before dividing by GSngSysFntHRatio, and each further row adds 280*20/20/15 ≈
            ' 18.7.
            chkSenPrn1(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer Mod LowPer) * 280) / LowPer * 20 + 750) /
                                Define.GSngSysFntHRatio
            ' Column = Int(((i-1) mod PagePer)/LowPer). In VB, (ratio = 7) is -1 when true, so at
            ' ratio 7 the column width is divided by LowPer-1 (25) rather than 26.
            chkSenPrn1(i).Left = 0.06666666666666667 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (Define.gintFontRatioT = 7)) * 20 + 700) /
                                 Define.GSngSysFntHRatio
            chkSenPrn1(i).Text = Trim(Define.Teach(i).strName)
            ' Only controls whose page, Int((i-1)/PagePer)+1, equals PageNow are shown.
            chkSenPrn1(i).Visible = ((Int((i - 1) / PagePer) + 1) = PageNow)
            chkSenPrn1(i).TabIndex = i
            txtSenPrin(i).Font = FenteRio.NFontSize(txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * Define.gintFontRatioT / 10)
            txtSenPrin(i).Height = txtSenPrin(0).Height * Define.gintFontRatioT / 10
            txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + Define.gintFontRatioT) / 20
            chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * Define.gintFontRatioT / 10)
            chkSenPrn1(i).Height = chkSenPrn1(0).Height * Define.gintFontRatioT / 10
            ' The comparisons are -1 when true, so subtracting them widens the box: by 50 when the
            ' ratio is not 10, plus 280 more at ratio 13.
            chkSenPrn1(i).Width = chkSenPrn1(0).Width * Define.gintFontRatioT / 10 - ((Define.gintFontRatioT <> 10) * 50) -
                                  ((Define.gintFontRatioT = 13) * 280)

            ' Long names get a tooltip with the full text and a smaller font: 2 points smaller
            ' from 6 characters, and 3.5 points smaller from 9.
            If Len(Trim(Define.Teach(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Define.Teach(i).strName))
                chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - (2))

                If Len(Trim(Define.Teach(i).strName)) >= 9 Then  'V2.3
                    chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - (1.5))
                End If

            End If

            txtSenPrin(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer Mod LowPer) * 280) / LowPer * 20 + 750) /
                                Define.GSngSysFntHRatio
            txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width
            txtSenPrin(i).Visible = ((Int((i - 1) / PagePer) + 1) = PageNow)
            txtSenPrin(i).TabIndex = i
            txtSenPrin(i).Height = 15 * Define.gintFontRatioT / 10 / Define.GSngSysFntHRatio

            ' Orders are assigned only on the first layout. Repaints keep the user's numbers.
            ' Teachers named 担任 or ダミー start unchecked with order 0, and all others are numbered
            ' 1, 2, ... in list order.
            If Not firsttime Then
            ElseIf (Trim(Define.Teach(i).strName) = "担任") Or (Trim(Define.Teach(i).strName) = "ダミー") Then
                prin.gintSenTeach(i).iJUN = 0
                prin.gintSenTeach(i).FLG = 0
            Else
                cnt = cnt + 1
                prin.gintSenTeach(i).iJUN = cnt
                prin.gintSenTeach(i).FLG = 1
            End If
            ' Handlers are detached while text and check state are set in code, so these changes
            ' do not trigger reordering. Removing them before adding also keeps repeated layouts
            ' from subscribing the same handler twice.
            RemoveHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
            RemoveHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
            RemoveHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress

            txtSenPrin(i).Text = prin.gintSenTeach(i).iJUN

            AddHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
            AddHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
            AddHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress

            RemoveHandler chkSenPrn1(i).CheckStateChanged, AddressOf chkSenPrn1_CheckStateChanged
            chkSenPrn1(i).CheckState = CInt(prin.gintSenTeach(i).FLG)
            AddHandler chkSenPrn1(i).CheckStateChanged, AddressOf chkSenPrn1_CheckStateChanged
        Next i
        ' After first-time numbering, cnt is the number of teachers with an order.
        If firsttime = True Then
            intTjunMax = cnt
        End If

    End Sub


    Private Sub frmTTeachSEL_Paint(ByVal eventSender As Object)
        DialogDesigner.DialogDesign(Me, 554, 500, 1100, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT,
                                    Define.gintTeach, New Task(
                                        Sub()
                                            frmTTeachSELchkbox(False)
                                        End Sub), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

    Private Sub frmTTeachSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) _
        Handles MyBase.FormClosing
        Dim i As Integer
        Try
            ' A -1 vetoes this close once and resets the mode, so a later close goes through as a
            ' cancel.
            If closetype = -1 Then
                eventArgs.Cancel = True
                closetype = 2
                Exit Sub
            End If

            ' FLG is rewritten from the final check states before either path runs.
            For i = 1 To Define.gintTeach
                If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then    ''''チェック済み
                    prin.gintSenTeach(i).FLG = 1
                Else
                    prin.gintSenTeach(i).FLG = 0
                End If
            Next i
            If closetype = 2 Then 'cancel
                mdi2020.Instance.Enabled = True
                Define.gintDAME = 0
                frmAutoReport.Instance.Enabled = True
                frmAutoReport.Instance.Show()
                frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
            Else
                ' Slot X receives a copy of the teacher whose order is X, with iNum set to that
                ' teacher's index. Slots past intTjunMax are zeroed, and slot 0's iNum holds the
                ' count. Example: teacher 7 at order 1 and teacher 3 at order 2 give slot1.iNum=7,
                ' slot2.iNum=3 and slot0.iNum=2.
                prin.WKintPrnOptTeach = New prin.tprnTBL(Define.gintTeach + 1) {}
                For X As Integer = 1 To Define.gintTeach
                    If X <= intTjunMax Then
                        For Y As Integer = 1 To Define.gintTeach
                            If prin.gintSenTeach(Y).iJUN = X Then
                                prin.WKintPrnOptTeach(X) = prin.gintSenTeach(Y).Clones
                                prin.WKintPrnOptTeach(X).iNum = Y
                                Exit For
                            End If
                        Next
                    Else
                        prin.WKintPrnOptTeach(X).FLG = 0
                        prin.WKintPrnOptTeach(X).iNum = 0
                    End If
                Next X
                prin.WKintPrnOptTeach(0).iNum = intTjunMax

                ' The form is hidden before the next dialog opens modally over the main window.
                Me.Visible = False
                frmTClassSEL.Instance.ShowDialog(mdi2020.Instance)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) _
        Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        If eventSender.Checked Then
            Dim i As Integer = CInt(eventSender.Tag)
            Define.gintFontRatioT = i
            SaveSetting(gconstRegName, "SIZE", "FontRatioT", Define.gintFontRatioT)
            LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
            ' Recomputes the page count for the new rows-per-column value, using the form width.
            PageMax = Int(((Int(Define.gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)

            If sFin = False Then Exit Sub

            Call frmTTeachSEL_Paint(Me)
        End If
    End Sub

    Private Sub txtSenPrin_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim Index As Integer = CInt(eventSender.Tag)
        Static Inh As Boolean
        If Inh = True Then Exit Sub
        Inh = True
        ' Entering an empty box checks the teacher, which appends the next order and fills the
        ' text.
        If txtSenPrin(Index).Text = "" Then  ''''未入力なら
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked    ''''チェック済み
        End If
        ' Enter and Esc are detached from the OK and Cancel buttons while editing so they reach
        ' KeyPress. Leave restores them.
        AcceptButton = Nothing
        CancelButton = Nothing
        Call Text_Sel(txtSenPrin(Index))
        Inh = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub txtSenPrin_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)
        ' Enter commits through Leave and moves focus to the OK button. Esc first restores the
        ' stored order, so the Leave that follows changes nothing.
        If KeyAscii = 13 Then ''＊＊＊
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New EventArgs())
            _comSenPrn1_0.Focus()
        ElseIf KeyAscii = 27 Then ''''esc
            txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New EventArgs())
            _comSenPrn1_0.Focus()
        End If
        ' A key code set to 0 is swallowed by marking the event handled.
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtSenPrin_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim Index As Integer = CInt(eventSender.Tag)
        Static Inh As Boolean
        If Inh = True Then Exit Sub
        Inh = True
        ' Full-width characters are narrowed so Val can read full-width digits.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, vbNarrow)
        ' Empty means the teacher is removed. Values above intTjunMax are clamped to it, and
        ' values of 1 or less, including non-numeric text that Val reads as 0, become 1. Example:
        ' with 5 ordered teachers, typing 9 becomes 5. gintSenTeachR then shifts the others.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked ''''チェック解除
        ElseIf Val(txtSenPrin(Index).Text) > intTjunMax Then
            txtSenPrin(Index).Text = CStr(intTjunMax)
            Call gintSenTeachR(Index)
        ElseIf Val(txtSenPrin(Index).Text) <= 1 Then
            txtSenPrin(Index).Text = "1"
            Call gintSenTeachR(Index)
        Else
            Call gintSenTeachR(Index)
        End If
        AcceptButton = _comSenPrn1_0
        CancelButton = _comSenPrn1_1
        Inh = False
        System.Windows.Forms.Application.DoEvents()
    End Sub


    Private Sub frmTTeachSEL_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Also disposes the controls at index 0 of each array, which come from the designer.
        Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(cBox) cBox.Dispose())
        Array.ForEach(Of REMOVEcrlfTextBox)(txtSenPrin, Sub(tBox) tBox.Dispose())
    End Sub
End Class

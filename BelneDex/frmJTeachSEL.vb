' Lets the user tick teachers and give each ticked teacher a position in an ordered list, then
' hands that list to the lesson selection dialog. Ticking a box, or picking a combo item, a name
' search or Select All, adds the teacher at the end of the order. Typing a number into the box
' beside a teacher moves that teacher, and the teachers in between shift by one. gintSenTeach
' holds each teacher's ticked flag and position, and intTjunMax holds the highest position given
' so far. On closing, closetype decides whether the form cancels, refuses to close or copies up to
' 32 ordered teachers into WKintPrnOptTeach and opens frmJLessonSEL.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Partial Public Class frmJTeachSEL
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexed directly by font ratio (7, 10 or 13), so the unused slots are Nothing.
    ''' </summary>
    Public Option4 As RadioButton()
    ''' <summary>
    ''' Slot 0 is the designer template and is used only as the size and font reference. Slots
    ''' 1..gintTeach match Teach and gintSenTeach by index.
    ''' </summary>
    Public chkSenPrn1 As CheckBox()
    Public comSenPrn1 As Button()
    Public txtSenPrin As REMOVEcrlfTextBox()

    ''' <summary>
    ''' 1 means Next, 2 means cancel, and -1 makes the next closing attempt be refused. The default
    ''' of 2 makes the window's close box act as cancel.
    ''' </summary>
    Private closetype% = 2

    Private WidthMax As Integer
    Private PagePer As Integer '１ページの行数
    Private PageMax As Integer '最大のページ数
    Private PageLow As Integer '１ページの行数
    Private PageNow As Integer '現在のページ数
    Private LowPer As Integer '１行の人数

    Private teaRes%
    ''' <summary>
    ''' Highest order position given out. A newly ticked teacher gets this value plus 1.
    ''' </summary>
    Private intTjunMax As Integer

    Private Shared _instance As frmJTeachSEL
    ''' <summary>
    ''' Hands back the live form, or a new one once the old one has been disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmJTeachSEL
        Get
            If (_instance Is Nothing) OrElse (_instance.IsDisposed = True) Then
                _instance = New frmJTeachSEL
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Moves teacher iTD from its stored position to the number typed in its box, shifting only
    ''' ticked teachers in between. Example: positions 1,2,3,4, and the teacher at 4 types 2. Those
    ''' at 2 and 3 become 3 and 4, and the mover becomes 2. Moving down works the other way round.
    ''' </summary>
    Private Sub gintSenTeachR(ByVal iTD As Integer)
        '指定先生追加処理
        Dim i%, j%, k%
        If gintSenTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            i = Val(txtSenPrin(iTD).Text)
            j = gintSenTeach(iTD).iJUN
            For k = 1 To gintTeach
                If gintSenTeach(k).FLG = 1 Then
                    If gintSenTeach(k).iJUN >= i And gintSenTeach(k).iJUN < j Then
                        gintSenTeach(k).iJUN = gintSenTeach(k).iJUN + 1
                        txtSenPrin(k).Text = gintSenTeach(k).iJUN
                    End If
                End If
            Next k
            gintSenTeach(iTD).iJUN = i
        ElseIf gintSenTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            i = gintSenTeach(iTD).iJUN
            j = Val(txtSenPrin(iTD).Text)
            For k = 1 To gintTeach
                If gintSenTeach(k).FLG = 1 Then
                    If gintSenTeach(k).iJUN > i And gintSenTeach(k).iJUN <= j Then
                        gintSenTeach(k).iJUN = gintSenTeach(k).iJUN - 1
                        txtSenPrin(k).Text = gintSenTeach(k).iJUN
                    End If
                End If
            Next k
            gintSenTeach(iTD).iJUN = j
        End If
    End Sub

    ''' <summary>
    ''' Removes teacher iTD from the order and closes the gap. Example: positions 1,2,3 with 2
    ''' removed leave the teacher at 3 moved to 2 and intTjunMax set to 2, the largest position
    ''' left.
    ''' </summary>
    Private Sub gintSenTeachD(ByVal iTD As Integer)
        Dim i%, j%, k%
        '指定先生取消処理
        i = gintSenTeach(iTD).iJUN
        gintSenTeach(iTD).iJUN = 0
        gintSenTeach(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        j = 0
        For k = 1 To gintTeach
            If gintSenTeach(k).iJUN >= i Then
                gintSenTeach(k).iJUN = gintSenTeach(k).iJUN - 1
                txtSenPrin(k).Text = gintSenTeach(k).iJUN
            End If
            If gintSenTeach(k).iJUN > j Then j = gintSenTeach(k).iJUN
        Next k
        intTjunMax = j
    End Sub

    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Tag carries the array index. Index 0 is the template and is ignored.
        Dim Index As Integer = eventSender.Tag
        If Index = 0 Then Exit Sub
        If chkSenPrn1(Index).CheckState = CheckState.Checked Then
            gintSenTeach(Index).FLG = 1
            ' A teacher that still has a position from an earlier visit keeps it. Otherwise it is
            ' appended after intTjunMax.
            If gintSenTeach(Index).iJUN > 0 Then
                txtSenPrin(Index).Text = gintSenTeach(Index).iJUN
            Else
                intTjunMax = intTjunMax + 1
                gintSenTeach(Index).iJUN = intTjunMax
                txtSenPrin(Index).Text = gintSenTeach(Index).iJUN
            End If
        Else
            gintSenTeachD(Index)
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        ' Enabled is False while the load code fills the list, so filling it does not trigger a
        ' prompt.
        If Combo1.Enabled = False Then Exit Sub
        Dim i As Integer
        Dim Cmbbox_No As Integer
        Cmbbox_No = 2
        ' Items 0 and 1 are not selections. Item 1 is the caption inserted at load.
        If Combo1.SelectedIndex > 1 Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
                Case MsgBoxResult.Ok
                    Cmbbox_No = 0
                    For i = 1 To gintTeach
                        ' Text comparison ignores case. Each tick raises
                        ' chkSenPrn1_CheckStateChanged, so matches are appended to the order in
                        ' index order.
                        If InStr(1, Teach(i).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            Cmbbox_No = 1
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        If Combo2.Enabled = False Then Exit Sub
        Dim i As Integer
        Dim Cmbbox_No As Integer
        ' 2 means not confirmed, 0 means confirmed with no match and 1 means at least one match.
        ' Only this combo reports the no-match case.
        Cmbbox_No = 2
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case MsgBoxResult.Ok
                    Cmbbox_No = 0
                    For i = 1 To gintTeach
                        If InStr(1, Teach(i).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            Cmbbox_No = 1
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If
        If Cmbbox_No = 0 Then
            MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
        End If
    End Sub

    Private Sub Combo3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo3.SelectedIndexChanged
        If Combo3.Enabled = False Then Exit Sub
        Dim i As Integer
        Dim Cmbbox_No As Integer
        Cmbbox_No = 2
        If Combo3.SelectedIndex > 1 Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "校務ほかの指定")
                Case MsgBoxResult.Ok
                    Cmbbox_No = 0
                    For i = 1 To gintTeach
                        If InStr(1, Teach(i).strZoku4, Trim(FenteRio.CMBGetItemString(Combo3, Combo3.SelectedIndex)), CompareMethod.Text) > 0 Then
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            Cmbbox_No = 1
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05045m9e.htm")
    End Sub

    Private isSearching, isEntering, isLeaving As Boolean

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        ' Guard against the handler being entered again while the input box is open.
        If isSearching = True Then Exit Sub
        isSearching = True
        Dim Today_Get As String
        Dim i As Integer
        Dim FoundKey As Integer = 0

        On Error Resume Next

        If gintTeach > 0 Then
            Today_Get = InhInputBox("検索する先生名称を入力してください" & vbNewLine & vbCr & "名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", 0, -1, -1)
            If Today_Get <> "" Then
                For i = 1 To gintTeach
                    ' Binary comparison is case-sensitive. Any non-zero position counts as a
                    ' match.
                    If InStr(Trim(Teach(i).strName), Trim(Today_Get), CompareMethod.Binary) Then
                        FoundKey = 1
                        Me.chkSenPrn1(i).CheckState = CheckState.Checked
                    End If
                Next

                If FoundKey = 0 Then
                    MsgBox("[" & Today_Get & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
                End If
            End If
        End If
        isSearching = False
        Application.DoEvents()
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click
        Dim Index As Integer = eventSender.Tag
        Dim i, j As Integer
        Select Case Index
            Case 0
                '次へ
                i = 0
                ' Next counts the ticks first, refusing none or more than 32, before closing with
                ' closetype 1 so FormClosing builds the list.
                For j = 1 To gintTeach
                    If chkSenPrn1(j).CheckState = CheckState.Checked Then
                        i = i + 1
                    End If
                Next
                If i = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", , "対象を選択してください")
                    Exit Sub
                ElseIf i > 32 Then
                    MsgBox("選択されている先生の数が多すぎます。一度の授業登録は３０人以下を目安にして登録してください。", , "対象を選択してください")
                    Exit Sub
                End If
                closetype = 1
                Me.Close()
            Case 1
                Select Case MsgBox("授業の登録をキャンセルしますか", MsgBoxStyle.YesNo, "授業の新規登録")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    ' Stays open. FormClosing will refuse and reset the very next close request.
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        '取消
                        closetype = -1
                End Select
            Case 2
                For j = 1 To gintTeach
                    ' Each change of state runs the check handler, so Select All appends positions
                    ' in index order and Clear removes them all.
                    Me.chkSenPrn1(j).CheckState = CheckState.Checked
                Next
            Case 3
                For j = 1 To gintTeach
                    Me.chkSenPrn1(j).CheckState = CheckState.Unchecked
                Next
            Case 4
                Dim IDXS, IDXE As Integer
                ' Page n covers indices (n-1)*PagePer+1 to n*PagePer. For example, with PagePer
                ' 40, page 2 is 41..80. The last page stops at gintTeach.
                IDXS = (PageNow - 1) * PagePer + 1
                IDXE = PageNow * PagePer
                For j = IDXS To IDXE
                    If j > gintTeach Then Exit For
                    Me.chkSenPrn1(j).Visible = False
                    Me.txtSenPrin(j).Visible = False
                Next
                PageNow = PageNow + 1

                ' Wraps back to page 1 after the last page.
                If PageMax < PageNow Then PageNow = 1

                IDXS = (PageNow - 1) * PagePer + 1
                IDXE = PageNow * PagePer
                For j = IDXS To IDXE
                    If j > gintTeach Then Exit For
                    Me.chkSenPrn1(j).Visible = True
                    Me.txtSenPrin(j).Visible = True
                Next
                System.Windows.Forms.Application.DoEvents()
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub frmJTeachSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Option4 = New RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}

        ' Emptied here so CntMake can build one control per teacher. Slot 0 is then pointed at the
        ' template.
        ReDim chkSenPrn1(-1)
        ReDim comSenPrn1(5)

        comSenPrn1(0) = _comSenPrn1_0
        comSenPrn1(1) = _comSenPrn1_1
        comSenPrn1(2) = _comSenPrn1_2
        comSenPrn1(3) = _comSenPrn1_3
        comSenPrn1(4) = _comSenPrn1_4
        comSenPrn1(5) = _comSenPrn1_5

        ReDim txtSenPrin(-1)
        intTjunMax = 0

        CntMake.CheckBoxARM(chkSenPrn1, gintTeach)
        chkSenPrn1(0) = _chkSenPrn1_0

        CntMake.TextBoxARM(txtSenPrin, gintTeach)
        txtSenPrin(0) = _txtSenPrin_0

        ' Preserve keeps flags and positions from an earlier visit, which frmJTeachSELchkbox
        ' restores.
        ReDim Preserve gintSenTeach(gintTeach + 1)
        comSenPrn1(5).Visible = False

        ' Each combo is disabled while it is filled and the caption is selected, so its
        ' SelectedIndexChanged handler exits early.
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Me.Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        Combo1.Enabled = False
        sComb1Set(Combo1, "")
        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
        Me.Combo1.SelectedIndex = 1
        Combo1.Enabled = True

        Combo3.Enabled = False
        sComb3Set(Combo3, "")
        Combo3.Items.Insert(1, "校務ほかの指定")
        Me.Combo3.SelectedIndex = 1
        Combo3.Enabled = True

        ' Read from the registry with a default of 10. Only 7, 10 and 13 have option buttons.
        gintFontRatioT = GetSetting("belneDexT", "SIZE", "FontRatioT", 10)

        If gintFontRatioT = 13 Or gintFontRatioT = 10 Or gintFontRatioT = 7 Then
            Option4(gintFontRatioT).Checked = True
        End If

        ' Teachers per column: ratio 7 gives 26, 10 gives 20 and 13 gives 14.
        LowPer = 20 + 2 * (10 - gintFontRatioT)

        Select Case gintPrnBANGO
            Case 1
            Case 4
            Case 7
            Case 41
                ' Only for print number 41 is the extra button shown and the help button moved.
                Me.Command1.Left = 360
                comSenPrn1(5).Visible = True
            Case Else
        End Select

        PageNow = 1

        ' Passes the paging fields and the layout routine for the teacher controls to
        ' DialogDesigner.
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioT, gintTeach, New Task(AddressOf frmJTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        Me.Controls.AddRange(chkSenPrn1)
        Me.Controls.AddRange(txtSenPrin)

        ' Handlers are attached only after the controls exist and the layout has set their
        ' starting states.
        Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
        Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)

    End Sub

    ''' <summary>
    ''' Lays out each teacher's checkbox and order box for the current page and font ratio, then
    ''' restores the saved tick and position.
    ''' </summary>
    Private Sub frmJTeachSELchkbox()
        Dim i As Integer
        For i = 1 To gintTeach
            If gintTColorFlg = 0 Then
                Me.chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                Me.chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(i).lngColor)
            End If

            ' Row = ((i-1) Mod PagePer) Mod LowPer. For example, with LowPer 20 and i=3:
            ' 2*280/20*20+750 = 1310, then divided by 15 and the system font ratio.
            Me.chkSenPrn1(i).Top = 1 / 15 * (((i - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 750) / GSngSysFntHRatio

            ' Column = Int(((i-1) Mod PagePer)/LowPer). For example, with LowPer 20 and i=25:
            ' 1*1700/20*20+700 = 2400, then divided by 15 and the font ratio. Ratio 7 divides by
            ' one less than LowPer.
            Me.chkSenPrn1(i).Left = 1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + If(gintFontRatioT = 7, -1, 0)) * 20 + 700) / GSngSysFntHRatio

            Me.chkSenPrn1(i).Text = Trim(Teach(i).strName)
            ' Only the teachers on PageNow are shown. The page number is Int((i-1)/PagePer)+1.
            Me.chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow

            Me.chkSenPrn1(i).TabIndex = i
            Me.chkSenPrn1(i).Height = 13

            Me.txtSenPrin(i).Font = NFontSize(Me.txtSenPrin(i).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioT / 10)
            Me.txtSenPrin(i).Height = txtSenPrin(0).Height * gintFontRatioT / 10
            ' Scales the order box width by (10+ratio)/20: 0.85 at ratio 7, 1 at 10 and 1.15 at
            ' 13.
            Me.txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + gintFontRatioT) / 20
            Me.chkSenPrn1(i).Font = NFontSize(Me.chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioT / 10)
            Me.chkSenPrn1(i).Height = chkSenPrn1(0).Height * gintFontRatioT / 10
            ' Subtracting -1*50 adds 50 at ratios 7 and 13, and ratio 13 adds a further 280,
            ' before dividing by 15.
            Me.chkSenPrn1(i).Width = 1 / 15 * (15 * chkSenPrn1(0).Width * gintFontRatioT / 10 - If(gintFontRatioT <> 10, -1, 0) * 50 - If(gintFontRatioT = 13, -1, 0) * 280)

            ' Long names get a tooltip and a smaller font: 2 points less at six characters or
            ' more, and 1.5 points less again at nine or more.
            If Len(Trim(Teach(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Teach(i).strName))
                Me.chkSenPrn1(i).Font = NFontSize(Me.chkSenPrn1(i).Font, Me.chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Teach(i).strName)) >= 9 Then
                    Me.chkSenPrn1(i).Font = NFontSize(Me.chkSenPrn1(i).Font, Me.chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If
            End If

            Me.txtSenPrin(i).Top = 1 / 15 * (((i - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 750) / GSngSysFntHRatio
            ' The order box sits directly to the left of its checkbox.
            Me.txtSenPrin(i).Left = chkSenPrn1(i).Left - Me.txtSenPrin(i).Width
            Me.txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            Me.txtSenPrin(i).TabIndex = i
            Me.txtSenPrin(i).Height = 15 * gintFontRatioT / 10 / GSngSysFntHRatio
            ' A position outside 1..gintTeach is cleared to 0 so it cannot collide with real
            ' positions.
            If gintSenTeach(i).iJUN > 0 And gintSenTeach(i).iJUN <= gintTeach Then
                Me.txtSenPrin(i).Text = gintSenTeach(i).iJUN
            Else
                gintSenTeach(i).iJUN = 0
                Me.txtSenPrin(i).Text = ""
            End If
            Me.chkSenPrn1(i).CheckState = gintSenTeach(i).FLG
            ' A teacher ticked on an earlier visit keeps its order, so the next tick goes after it
            ' and 次へ passes it on.
            If gintSenTeach(i).FLG = 1 AndAlso gintSenTeach(i).iJUN > intTjunMax Then intTjunMax = gintSenTeach(i).iJUN
        Next
    End Sub

    ''' <summary>
    ''' Not tied to an event. The font option calls it to rerun the whole layout with layout
    ''' suspended.
    ''' </summary>
    Private Sub frmJTeachSEL_Paint(ByVal eventSender As Object)
        Me.SuspendLayout()
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioT, gintTeach, New Task(AddressOf frmJTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        Me.ResumeLayout(True)
    End Sub

    Private Sub frmJTeachSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles Me.FormClosing
        Dim i, j As Integer
        ' A close refused after declining cancel uses up the -1, so the close after that behaves
        ' as cancel.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If
        j = 0
        For i = 1 To gintTeach
            If chkSenPrn1(i).CheckState = CheckState.Checked Then
                gintSenTeach(i).FLG = 1
                j = j + 1
            Else
                gintSenTeach(i).FLG = 0
            End If
        Next
        ' Cancel refreshes frmJyugyo and re-enables the main window without building a list.
        If closetype = 2 Then
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            mdi2020.Instance.Enabled = True
        ElseIf j = 0 Then
            MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", , "対象を選択してください")
            eventArgs.Cancel = True
            Exit Sub
        Else
            ' Slot p receives a copy of the teacher at position p, with iNum set to that teacher's
            ' index. For example, teachers 3, 7 and 5 ticked in that order give iNum 3, 7 and 5 in
            ' slots 1 to 3, and slot 0 gets iNum 3, the count.
            ReDim WKintPrnOptTeach(gintTeach + 1)
            ' Positions above 32 are dropped from the list.
            If intTjunMax > 32 Then intTjunMax = 32
            For i = 1 To gintTeach
                If i <= intTjunMax Then
                    For j = 1 To gintTeach
                        If gintSenTeach(j).iJUN = i Then
                            WKintPrnOptTeach(i) = gintSenTeach(j).Clones()
                            WKintPrnOptTeach(i).iNum = j
                            Exit For
                        End If
                    Next j
                Else
                    WKintPrnOptTeach(i).FLG = 0
                    WKintPrnOptTeach(i).iNum = 0
                End If
            Next i
            intTjunMaxMAX = intTjunMax
            WKintPrnOptTeach(0).iNum = intTjunMax

            ' Hidden rather than closed while frmJLessonSEL runs modally over the main window.
            Me.Visible = False

            frmJyugyo.Instance.grdJyu_ALL()
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            frmJLessonSEL.Instance.ShowDialog(mdi2020.Instance)

        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        If eventSender.Checked Then
            ' Tag holds the ratio itself: 7, 10 or 13.
            Dim Index As Integer = eventSender.Tag
            gintFontRatioT = Index
            SaveSetting("belneDexT", "SIZE", "FontRatioT", gintFontRatioT)
            LowPer = 20 + 2 * (10 - gintFontRatioT)
            ' Column count times column width, plus a margin, compared with the form width in
            ' twips. For example, with 50 teachers, LowPer 20 and Width 1000: (3*1700+1668)/15000
            ' = 0.45, giving 1 page.
            PageMax = Int(((Int(gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            frmJTeachSEL_Paint(Me)
        End If
    End Sub

    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        If isEntering = True Then Exit Sub
        isEntering = True
        ' Entering an empty box ticks its teacher, which appends it to the order.
        If Me.txtSenPrin(Index).Text = "" Then
            Me.chkSenPrn1(Index).CheckState = CheckState.Checked
        End If
        ' Clearing these lets Enter and Esc reach KeyPress instead of pressing Next or Cancel.
        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing
        Text_Sel(txtSenPrin(Index))
        isEntering = False
        Application.DoEvents()
    End Sub

    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        ' Enter commits the typed position. Esc restores the stored one and commits that. Both
        ' then move focus to Next.
        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs)
            Me.comSenPrn1(0).Focus()
        ElseIf KeyAscii = 27 Then
            Me.txtSenPrin(Index).Text = gintSenTeach(Index).iJUN
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs)
            Me.comSenPrn1(0).Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A zeroed key is swallowed so nothing is typed.
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        If isLeaving = True Then Exit Sub
        isLeaving = True
        ' Converts full-width digits to half-width so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)
        ' An empty box unticks the teacher, removing it from the order.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = CheckState.Unchecked
        Else
            ' Below 1 reverts to the stored position, and above intTjunMax is clamped, so with a
            ' maximum of 4, typing 9 gives 4.
            If Val(txtSenPrin(Index).Text) < 1 Then txtSenPrin(Index).Text = gintSenTeach(Index).iJUN
            If Val(txtSenPrin(Index).Text) > intTjunMax Then txtSenPrin(Index).Text = intTjunMax
            gintSenTeachR(Index)
        End If
        ' Restores the default buttons that txtSenPrin_Enter cleared.
        Me.AcceptButton = comSenPrn1(0)
        Me.CancelButton = comSenPrn1(1)
        isLeaving = False
        Application.DoEvents()
    End Sub

    Private Sub frmJTeachSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The per-teacher controls are built at load, so they are disposed on close.
        Array.ForEach(chkSenPrn1, Sub(cbox As CheckBox) cbox.Dispose())
        Array.ForEach(txtSenPrin, Sub(tbox As REMOVEcrlfTextBox) tbox.Dispose())
    End Sub

End Class

' Bulk editor for one per-teacher option at a time: gintTeaOptsel (0 to 11) picks which field of
' Teach appears as one checkbox per teacher, and options 3, 4 and 6 add a number box beside each
' checkbox. Load builds the control arrays, lays them out in paged columns and fills them with
' sSetValue. Edits set iCHGFLG, and sSetOption writes the checkboxes and numbers back into Teach
' before the form moves to another option or closes with OK. The previous and next buttons step
' gintTeaOptsel round a ring, so sSetOption must run before the index changes and sSetValue after
' it. closetype records how a close was started, so FormClosing can decide whether to ask before
' dropping edits.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTeachOPTSet
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the single form object handed out by Instance.
    ''' </summary>
    Private Shared _instance As frmTeachOPTSet

#Region "Windows フォーム デザイナーで作成されたコード "
    ''' <summary>
    ''' Only indices 7, 10 and 13 are filled, one per font ratio, so Option4(gintFontRatioT) reaches
    ''' the radio button for the stored ratio directly.
    ''' </summary>
    Public Option4() As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Index 0 is the designer checkbox that serves as the size and font template; indices 1 to
    ''' gintTeach map one-to-one onto Teach(1..gintTeach).
    ''' </summary>
    Public chkSenPrn1() As System.Windows.Forms.CheckBox

    Public comSenPrn1() As System.Windows.Forms.Button
    ''' <summary>
    ''' Runs parallel to chkSenPrn1 and holds the hour count for options 3, 4 and 6; it is hidden
    ''' for the other options.
    ''' </summary>
    Public txtSenPrin() As REMOVEcrlfTextBox

#End Region

    ''' <summary>
    ''' 9 after load (a close from the title bar), 1 after OK, 2 after a confirmed cancel, and -1
    ''' when the user declined to cancel; FormClosing reads it.
    ''' </summary>
    Private closetype As Short           'closeの判定
    Dim WidthMax As Integer
    ''' <summary>
    ''' Set by any checkbox or number edit and cleared by sSetValue and sSetOption; it decides
    ''' whether a write-back or a close prompt is needed.
    ''' </summary>
    Dim iCHGFLG As Short            '変更フラグ
    Dim PagePer As Integer          '一ページあたりの先生数
    Dim PageMax As Integer          'ページ数
    Dim PageLow As Integer          '調整量
    Dim PageNow As Integer          '表示するページ
    ''' <summary>
    ''' Rows per column of checkboxes, 20 + 2 × (10 − font ratio): 26 at ratio 7, 20 at 10 and 14 at
    ''' 13.
    ''' </summary>
    Dim LowPer As Integer
    Dim teaRes As Short
    Dim intTjunMax As Short

    Public Shared ReadOnly Property Instance() As frmTeachOPTSet
        Get
            ' A new form is created when none exists or the previous one was disposed by closing,
            ' so each open starts with fresh control arrays.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTeachOPTSet()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' For the numeric options 3, 4 and 6, checking a teacher enables that teacher's number box. If
    ''' the box is empty or zero, it is filled with a default: |gintOPTMAX| for 3, |gintOPTREN| for
    ''' 4 and 1 for 6. Unchecking disables the box but keeps its number, which sSetOption then
    ''' stores negated.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The Tag of each checkbox is its index in chkSenPrn1, which equals the teacher number.
        Dim Index As Short = eventSender.Tag
        If gintTeaOptsel = 3 Then
            If (chkSenPrn1(Index).CheckState = CheckState.Checked) Then
                txtSenPrin(Index).Enabled = True
                If (txtSenPrin(Index).Text = "") Then
                    txtSenPrin(Index).Text = CStr(Math.Abs(gintOPTMAX))
                    txtSenPrin(Index).Focus()
                ElseIf (Val(txtSenPrin(Index).Text) = 0) Then
                    txtSenPrin(Index).Text = CStr(Math.Abs(gintOPTMAX))
                    txtSenPrin(Index).Focus()
                End If
            Else
                txtSenPrin(Index).Enabled = False
            End If
        ElseIf gintTeaOptsel = 4 Then
            If (chkSenPrn1(Index).CheckState = CheckState.Checked) Then
                txtSenPrin(Index).Enabled = True
                If (txtSenPrin(Index).Text = "") Then
                    txtSenPrin(Index).Text = CStr(Math.Abs(gintOPTREN))
                    txtSenPrin(Index).Focus()
                ElseIf (Val(txtSenPrin(Index).Text) = 0) Then
                    txtSenPrin(Index).Text = CStr(Math.Abs(gintOPTREN))
                    txtSenPrin(Index).Focus()
                End If
            Else
                txtSenPrin(Index).Enabled = False
            End If
        ElseIf gintTeaOptsel = 6 Then
            If (chkSenPrn1(Index).CheckState = CheckState.Checked) Then
                txtSenPrin(Index).Enabled = True
                If (txtSenPrin(Index).Text = "") Then
                    txtSenPrin(Index).Text = "1"
                    txtSenPrin(Index).Focus()
                ElseIf (Val(txtSenPrin(Index).Text) = 0) Then
                    txtSenPrin(Index).Text = "1"
                    txtSenPrin(Index).Focus()
                End If
            Else
                txtSenPrin(Index).Enabled = False
            End If
        End If
        ' Set for every option, including those without a number box, so any toggle makes
        ' sSetOption write back.
        iCHGFLG = 1
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

    End Sub


    ''' <summary>
    ''' Steps to the previous option, wrapping from 0 to 11. The current edits are written first
    ''' because sSetValue will overwrite every checkbox with the stored values of the new option.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Call sSetOption()
        gintTeaOptsel -= 1
        If gintTeaOptsel < 0 Then gintTeaOptsel = 11
        Call sSetCaption()
        Call sSetValue()
        ' Layout is redone because the number boxes appear or disappear with the new option.
        Call frmTeachOPTSet_Paint(Me)
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Same as Command2 in the forward direction, wrapping from 11 to 0.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Call sSetOption()
        gintTeaOptsel += 1
        If gintTeaOptsel > 11 Then gintTeaOptsel = 0
        Call sSetCaption()
        Call sSetValue()
        Call frmTeachOPTSet_Paint(Me)
        Call sfrmPaintALL()
    End Sub
    ''' <summary>
    ''' Guards Command6 against re-entry while its input box or message box is open.
    ''' </summary>
    Private SearchBusy As Boolean
    ''' <summary>
    ''' Checks every enabled teacher whose trimmed name contains the trimmed search text. Teachers
    ''' that are already checked stay checked, and nothing is unchecked.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        If SearchBusy Then Exit Sub
        SearchBusy = True
        Try
            If gintTeach > 0 Then
                Dim strname As String  '_____先生名称の検索文字列
                Dim chkFLG As Short
                Dim stt As Short
                chkFLG = 0
                strname = InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", "", -1, -1)
                ' An empty answer does nothing.
                If strname <> "" Then
                    For stt = 1 To gintTeach
                        If InStr(Trim(Teach(stt).strName), Trim(strname)) <> 0 Then
                            If chkSenPrn1(stt).Enabled Then
                                chkFLG = 1
                                chkSenPrn1(stt).CheckState = CheckState.Checked
                            End If
                        End If
                    Next
                    ' chkFLG stays 0 only when no enabled teacher matched.
                    If chkFLG = 0 Then MsgBox("[" & strname & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
                End If
            End If
        Catch ex As Exception
        End Try
        ' Reached even after an exception, since the Catch above swallows it, so the guard is
        ' always released.
        SearchBusy = False
    End Sub

    ''' <summary>
    ''' The Tag picks the action: 0 saves and closes, 1 asks and then cancels, 2 checks all enabled
    ''' teachers, 3 unchecks all, and 4 shows the next page; 5 is hidden at load.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
        Dim Index As Short = eventSender.Tag

        Select Case Index
            Case 0
                Call sSetOption()
                closetype = 1
                Close()
            Case 1
                ' Yes calls sItteModosi and closes with closetype 2, so FormClosing skips its own
                ' question. No sets -1, which makes FormClosing cancel the next close once.
                Select Case MsgBox("個別オプションの一括設定・変更をキャンセルしますか", MsgBoxStyle.YesNo, "設定・変更のキャンセル")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Call sItteModosi()
                        Close()
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        closetype = -1
                End Select
            Case 2
                Dim Index2 As Short
                For Index2 = 1 To gintTeach
                    ' Disabled checkboxes are skipped.
                    If chkSenPrn1(Index2).Enabled Then chkSenPrn1(Index2).CheckState = CheckState.Checked
                Next Index2
            Case 3
                Dim Index2 As Short
                For Index2 = 1 To gintTeach
                    ' Unlike check-all, this clears every teacher whether enabled or not.
                    chkSenPrn1(Index2).CheckState = CheckState.Unchecked
                Next Index2
            Case 4
                Dim Index2 As Short
                ' Hides the current page, advances PageNow (wrapping to 1 past PageMax), then
                ' shows the next page. For example, with PagePer 40 and PageNow 2 the loop covers
                ' 41 to 80 and stops early at gintTeach.
                For Index2 = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If Index2 > gintTeach Then Exit For
                    chkSenPrn1(Index2).Visible = False
                    txtSenPrin(Index2).Visible = False
                Next Index2
                PageNow += 1
                If PageMax < PageNow Then PageNow = 1
                For Index2 = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If Index2 > gintTeach Then Exit For
                    chkSenPrn1(Index2).Visible = True
                    ' Number boxes are shown only for options 3, 4 and 6.
                    txtSenPrin(Index2).Visible = (gintTeaOptsel = 3 Or gintTeaOptsel = 4 Or gintTeaOptsel = 6)
                Next Index2
        End Select
    End Sub

    Private Sub frmTeachOPTSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Option4 = New System.Windows.Forms.RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
        chkSenPrn1 = New System.Windows.Forms.CheckBox() {}
        comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
        txtSenPrin = New REMOVEcrlfTextBox() {}

        '-----先生ｵﾌﾟｼｮﾝのコントロール定義
        CntMake.CheckBoxARM(chkSenPrn1, gintTeach)
        ' The designer control replaces slot 0 after the array is sized, so the layout can scale
        ' every entry from its font, height and width.
        chkSenPrn1(0) = _chkSenPrn1_0
        CntMake.TextBoxARM(txtSenPrin, gintTeach)
        txtSenPrin(0) = _txtSenPrin_0

        comSenPrn1(5).Visible = False               '変更分゙は未使用

        '-----一括変更縟の初期化
        TesuCNT += 1
        ItteCount += 1
        sItteT(0)
        gintFontRatioT = CShort(GetSetting("belneDexT", "SIZE", "FontRatioT", "10"))
        ' Only 7, 10 and 13 have radio buttons; any other stored value leaves all three unchecked
        ' but is still used by the layout.
        Select Case gintFontRatioT
            Case 13 : Option4(gintFontRatioT).Checked = True
            Case 10 : Option4(gintFontRatioT).Checked = True
            Case 7 : Option4(gintFontRatioT).Checked = True
        End Select
        LowPer = 20 + 2 * (10 - gintFontRatioT)
        '-----一括設定・変更オプションの先生別オプションの判定
        Call sSetCaption()
        PageNow = 1
        ' The layout routine receives an unstarted Task wrapping frmTeachOPTSetchkbox(True) along
        ' with the paging variables. True makes that layout disable every checkbox and clear every
        ' number box.
        Call DialogDesign(Me, 554, 510, 1000, 1400, chkSenPrn1, _comSenPrn1_4, gintFontRatioT, gintTeach, New System.Threading.Tasks.Task(Sub() frmTeachOPTSetchkbox(True)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        ' Runs after the layout so it re-enables the checkboxes and overwrites the cleared text
        ' with stored values.
        Call sSetValue()
        ' The guide text is shown only on the first open; MESfrmTeachOPTSet then blocks it.
        If MESfrmTeachOPTSet = 0 Then
            gstrGuideMES(1) = "先生個別のオプションを一括して設定・変更します。" & vbCr & vbCr & _
                              "変更するオプション項目は左上とタイトルバーに表示されています。" & vbCr & vbCr & _
                              "オプションを変更する先生をクリックして設定してください。" & vbCr & vbCr & _
                              "[キャンセル]で変更を中止します"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTeachOPTSet = 1
        End If

        ' Handlers are attached only after sSetValue has filled the controls, so that first fill
        ' does not run chkSenPrn1_CheckStateChanged or mark a change.
        Controls.AddRange(chkSenPrn1)
        Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Controls.AddRange(txtSenPrin)
        Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)

        '先生ｵﾌﾟｼｮﾝｷｬﾝｾﾙ＝クローズタイプ
        closetype = 9
    End Sub

    ''' <summary>
    ''' Positions, colours, fonts and sizes each checkbox, and the number box for options 3, 4 and
    ''' 6, from the template at index 0. The teacher's slot on its page, p = (Index−1) mod PagePer,
    ''' gives row p mod LowPer and column Int(p / LowPer).
    ''' </summary>
    Private Sub frmTeachOPTSetchkbox(firsttime As Boolean)
        Dim Index As Short

        For Index = 1 To gintTeach
            ' Uses the system default colour when gintTColorFlg is 0, otherwise the teacher's own
            ' OLE colour.
            If gintTColorFlg = 0 Then
                chkSenPrn1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Index).lngColor)
            End If
            ' Twips are divided by 15 to give pixels. Example with PagePer 40, LowPer 20 and
            ' GSngSysFntHRatio 1: Index 23 is p = 22, row 2, so Top = (2×280/20×20 + 1300)/15 =
            ' 124; with column 1, Left = (1700 + 600)/15 ≈ 153.
            chkSenPrn1(Index).Top = CInt(0.06666666666666667 * (((Index - 1) Mod PagePer Mod LowPer) * 280 / GSngSysFntHRatio / LowPer * 20 + 1300 / GSngSysFntHRatio))
            ' CShort(True) is −1, so at ratio 7 the column spacing divides by LowPer − 1 (25)
            ' instead of 26.
            chkSenPrn1(Index).Left = CInt(0.06666666666666667 * (Int(((Index - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + CShort(gintFontRatioT = 7)) * 20 + 600) / GSngSysFntHRatio)
            chkSenPrn1(Index).Text = Trim(Teach(Index).strName)
            ' Visible only when the teacher's page, Int((Index−1)/PagePer) + 1, equals PageNow;
            ' with PagePer 40, teachers 41 to 80 are on page 2.
            chkSenPrn1(Index).Visible = CBool(Int((Index - 1) / PagePer) + 1 = PageNow)
            If firsttime Then chkSenPrn1(Index).Enabled = False
            chkSenPrn1(Index).TabIndex = Index
            chkSenPrn1(Index).Font = NFontSize(chkSenPrn1(Index).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioT / 10)
            chkSenPrn1(Index).Height = CInt(chkSenPrn1(0).Height * gintFontRatioT / 10)
            ' Because CShort(True) is −1, the subtractions add width. Ratio 7 gives 0.7 × template
            ' width + 50, ratio 13 gives 1.3 × + 330, and ratio 10 keeps the template width.
            chkSenPrn1(Index).Width = CInt(chkSenPrn1(0).Width * gintFontRatioT / 10 - CShort(gintFontRatioT <> 10) * 50 - CShort(gintFontRatioT = 13) * 280)
            ' Names of six or more characters get a tooltip and a font 2 points smaller; names of
            ' nine or more lose a further 1.5 points.
            If Len(Trim(Teach(Index).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(Index), Trim(Teach(Index).strName))
                chkSenPrn1(Index).Font = NFontSize(chkSenPrn1(Index).Font, chkSenPrn1(Index).Font.SizeInPoints - 2)
                If Len(Trim(Teach(Index).strName)) >= 9 Then
                    chkSenPrn1(Index).Font = NFontSize(chkSenPrn1(Index).Font, chkSenPrn1(Index).Font.SizeInPoints - 1.5!)
                End If
            End If
            If gintTeaOptsel = 3 Or gintTeaOptsel = 4 Or gintTeaOptsel = 6 Then
                txtSenPrin(Index).Top = CInt(0.06666666666666667 * (((Index - 1) Mod PagePer Mod LowPer) * 280 / GSngSysFntHRatio / LowPer * 20 + 1300 / GSngSysFntHRatio))
                ' The number box sits just left of its checkbox, using the width the box had
                ' before the resize below.
                txtSenPrin(Index).Left = chkSenPrn1(Index).Left - txtSenPrin(Index).Width
                txtSenPrin(Index).Visible = CBool(Int((Index - 1) / PagePer) + 1 = PageNow)
                txtSenPrin(Index).TabIndex = Index
                txtSenPrin(Index).Font = NFontSize(txtSenPrin(Index).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioT / 10)
                txtSenPrin(Index).Height = CInt(txtSenPrin(0).Height * gintFontRatioT / 10)
                ' Width scales by (10 + ratio)/20, for example 0.85 of the template at ratio 7 and
                ' 1.15 at ratio 13.
                txtSenPrin(Index).Width = CInt(txtSenPrin(0).Width * (10 + gintFontRatioT) / 20)
                If firsttime Then
                    txtSenPrin(Index).Text = ""
                End If
                txtSenPrin(Index).Visible = CBool(Int((Index - 1) / PagePer) + 1 = PageNow)
            Else
                txtSenPrin(Index).Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-runs the layout without disabling checkboxes or clearing number boxes; it is called after
    ''' an option change or a font change.
    ''' </summary>
    Private Sub frmTeachOPTSet_Paint(ByVal eventSender As System.Object)
        Call DialogDesign(Me, 554, 510, 1000, 1400, chkSenPrn1, _comSenPrn1_4, gintFontRatioT, gintTeach, New System.Threading.Tasks.Task(Sub() frmTeachOPTSetchkbox(False)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

    ''' <summary>
    ''' A closetype of −1 cancels this close once and resets it to 9. A title-bar close (9) with
    ''' pending edits asks first: Yes continues without writing back, No cancels. OK (1) and a
    ''' confirmed cancel (2) skip the question.
    ''' </summary>
    Private Sub frmTeachOPTSet_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 9
            Exit Sub
        End If
        Try
            If ((closetype = 9) And (iCHGFLG <> 0)) Then '先生ｵﾌﾟｼｮﾝｷｬﾝｾﾙ
                Select Case MsgBox("個別オプションの変更をキャンセルしますか", MsgBoxStyle.YesNo, "変更のキャンセル")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        eventArgs.Cancel = True
                        Exit Sub
                End Select
            End If
            ' The main window is enabled on every close that is not cancelled, and any error here
            ' is swallowed.
            mdi2020.Instance.Enabled = True
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chosen ratio to the registry and recomputes LowPer and PageMax before re-laying
    ''' out. Example: 45 teachers at ratio 10 give LowPer 20 and Int(45/20) + 1 = 3 columns, so
    ''' 3×1700/20×20 + 1668 = 6768. With a form 554 wide, 6768/8310 + 1 truncates to 1 page.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
        If eventSender.Checked Then
            'UPGRADE_WARNING: オブジェクト eventSender.Tag の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
            Dim Index As Short = eventSender.Tag
            gintFontRatioT = Index
            SaveSetting("belneDexT", "SIZE", "FontRatioT", CStr(gintFontRatioT))
            LowPer = 20 + 2 * (10 - gintFontRatioT)
            PageMax = CInt(Int(((Int(gintTeach / LowPer) + 1) * 1700 / LowPer * 20.0# + 1668.0#) / (15 * Me.Width) + 1))
            Call frmTeachOPTSet_Paint(Me)
        End If
    End Sub

    ''' <summary>
    ''' Enter validates through txtSenPrin_Leave and swallows the key. Esc restores the box from the
    ''' stored value, taken as an absolute so a disabled option's number reappears, and swallows the
    ''' key. Other keys pass through.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        'UPGRADE_WARNING: オブジェクト eventSender.Tag の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = CShort(eventSender.Tag)
        If KeyAscii = 13 Then
            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            KeyAscii = 0
        ElseIf KeyAscii = 27 Then
            Select Case gintTeaOptsel
                Case 4 : txtSenPrin(Index).Text = CStr(Math.Abs(Teach(Index).optRENs))
                Case 6 : txtSenPrin(Index).Text = CStr(Math.Abs(Teach(Index).optNJKN))
                Case Else : txtSenPrin(Index).Text = CStr(Math.Abs(Teach(Index).optMAX))
            End Select
            KeyAscii = 0
        End If
        ' Setting KeyChar to Chr(0) and Handled keeps Enter and Esc out of the text box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Does nothing for disabled boxes. Full-width digits become half-width before the check. A
    ''' non-numeric value, or one outside 1 to gintHour, shows a message and calls Text_Sel on the
    ''' box; the text itself is left in place.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'UPGRADE_WARNING: オブジェクト eventSender.Tag の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        Dim Index As Short = eventSender.Tag
        If Not txtSenPrin(Index).Enabled Then Exit Sub
        ' Marked as changed before validation, so even a rejected entry counts as a change.
        iCHGFLG = 1
        System.Windows.Forms.Application.DoEvents()
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)
        If IsNumeric(txtSenPrin(Index).Text) Then
            If Val(txtSenPrin(Index).Text) > 0 And Val(txtSenPrin(Index).Text) <= gintHour Then
            Else
                MsgBox("時限数は１～一日の時限数までの範囲で指定してください", MsgBoxStyle.OkOnly, "入力エラー")
                Text_Sel(txtSenPrin(Index))
            End If
        Else
            MsgBox("数字で入力してください", MsgBoxStyle.OkOnly, "入力エラー")
            Text_Sel(txtSenPrin(Index))
        End If
    End Sub

    ''' <summary>
    ''' Writes the checkbox states, plus the numbers for options 3, 4 and 6, into the Teach field
    ''' chosen by gintTeaOptsel. Numeric options keep their magnitude when off: checked stores +N
    ''' and unchecked stores −N, so an unchecked 5 for option 3 stores optMAX = −5. Option 5 is
    ''' inverted: checked stores optRENBRK 0.
    ''' </summary>
    Private Sub sSetOption()
        ' Nothing is written back unless a checkbox or a number changed after the last load or save.
        If iCHGFLG = 0 Then Exit Sub
        Dim Index As Short

        For Index = 1 To gintTeach

            chkSenPrn1(Index).Enabled = True
            Select Case gintTeaOptsel
                ' CheckState 1 is Checked.
                Case 0 : If chkSenPrn1(Index).CheckState = 1 Then Teach(Index).strZoku5 = "非常勤" Else Teach(Index).strZoku5 = ""
                Case 1 : Teach(Index).optRENZOK = chkSenPrn1(Index).CheckState
                ' Options 2 and 6 exclude each other: checking 2 negates optNJKN, and checking 6
                ' below clears opt1JKN.
                Case 2 : Teach(Index).opt1JKN = chkSenPrn1(Index).CheckState : If chkSenPrn1(Index).CheckState = 1 Then Teach(Index).optNJKN = -1 * Math.Abs(Teach(Index).optNJKN)
                Case 3 : If chkSenPrn1(Index).CheckState = 1 Then Teach(Index).optMAX = CInt(Val(txtSenPrin(Index).Text)) Else Teach(Index).optMAX = CInt(-Val(txtSenPrin(Index).Text))
                Case 4 : If chkSenPrn1(Index).CheckState = 1 Then Teach(Index).optRENs = CShort(Val(txtSenPrin(Index).Text)) Else Teach(Index).optRENs = CShort(-Val(txtSenPrin(Index).Text))
                Case 5 : If chkSenPrn1(Index).CheckState = 1 Then Teach(Index).optRENBRK = 0 Else Teach(Index).optRENBRK = 1
                ' In single-line If syntax, both statements after Then belong to the checked
                ' branch.
                Case 6 : If chkSenPrn1(Index).CheckState = 1 Then Teach(Index).optNJKN = CInt(Val(txtSenPrin(Index).Text)) : Teach(Index).opt1JKN = 0 Else Teach(Index).optNJKN = CInt(-Val(txtSenPrin(Index).Text))
                Case 7 : Teach(Index).opt1JKin = chkSenPrn1(Index).CheckState
                Case 8 : Teach(Index).optGOZEN = chkSenPrn1(Index).CheckState
                Case 9 : Teach(Index).optONAJ = chkSenPrn1(Index).CheckState
                Case 10 : Teach(Index).optTCLSRen = chkSenPrn1(Index).CheckState
                Case 11 : Teach(Index).optGakunen = chkSenPrn1(Index).CheckState
            End Select
        Next Index
        ' Cleared only after the loop, so the next call skips writing unless something changes
        ' again.
        iCHGFLG = 0
        Call sfrmPaintALL()                                 '１５ミリ秒かける１４８＝約２秒かかっとる
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Reverse of sSetOption: fills each checkbox from Teach for the current option. For 3, 4 and 6
    ''' it shows the magnitude in the box, enabled only when the stored value is positive. −CShort(x
    ''' &gt; 0) turns True into 1 (Checked) and False into 0, so optRENs = −3 gives an unchecked
    ''' teacher with a disabled box showing 3.
    ''' </summary>
    Private Sub sSetValue()
        Dim Index As Short
        For Index = 1 To gintTeach
            chkSenPrn1(Index).Enabled = True
            Select Case gintTeaOptsel
                Case 0 : txtSenPrin(Index).Visible = False : If Teach(Index).strZoku5 = "非常勤" Then chkSenPrn1(Index).CheckState = CheckState.Checked Else chkSenPrn1(Index).CheckState = CheckState.Unchecked
                Case 1 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).optRENZOK
                Case 2 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).opt1JKN
                ' CheckState is set before Text and Enabled, so the stored values overwrite any
                ' defaults and enabling done by chkSenPrn1_CheckStateChanged.
                Case 3 : txtSenPrin(Index).Visible = CBool(Int((Index - 1) / PagePer) + 1 = PageNow) : chkSenPrn1(Index).CheckState = -CShort(Teach(Index).optMAX > 0) : txtSenPrin(Index).Text = CStr(Math.Abs(Teach(Index).optMAX)) : txtSenPrin(Index).Enabled = Teach(Index).optMAX > 0
                Case 4 : txtSenPrin(Index).Visible = CBool(Int((Index - 1) / PagePer) + 1 = PageNow) : chkSenPrn1(Index).CheckState = -CShort(Teach(Index).optRENs > 0) : txtSenPrin(Index).Text = CStr(Math.Abs(Teach(Index).optRENs)) : txtSenPrin(Index).Enabled = Teach(Index).optRENs > 0
                Case 5 : txtSenPrin(Index).Visible = False
                    If Teach(Index).optRENBRK = 0 Then chkSenPrn1(Index).CheckState = CheckState.Checked Else chkSenPrn1(Index).CheckState = CheckState.Unchecked
                Case 6 : txtSenPrin(Index).Visible = CBool(Int((Index - 1) / PagePer) + 1 = PageNow) : chkSenPrn1(Index).CheckState = -CShort(Teach(Index).optNJKN > 0) : txtSenPrin(Index).Text = CStr(Math.Abs(Teach(Index).optNJKN)) : txtSenPrin(Index).Enabled = Teach(Index).optNJKN > 0
                Case 7 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).opt1JKin
                Case 8 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).optGOZEN
                Case 9 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).optONAJ
                Case 10 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).optTCLSRen
                Case 11 : txtSenPrin(Index).Visible = False : chkSenPrn1(Index).CheckState = Teach(Index).optGakunen
            End Select
        Next
        ' Reset after the loop because setting CheckState fires the change handler, which sets the
        ' flag.
        iCHGFLG = 0
    End Sub

    ''' <summary>
    ''' Sets the title, the hint label and the two navigation captions, which name the neighbouring
    ''' options in the 0…11 ring that Command2 and Command3 step through.
    ''' </summary>
    Private Sub sSetCaption()
        Select Case gintTeaOptsel
            '-----Caption選択.Labelそれぞれのクラス
            Case 0
                Me.Text = "先生個別オプション「非常勤」の一括変更"
                Me.Label1.Text = "チェックありで非常勤"
                Me.Command2.Text = "「個別に違う学年のクラスの授業を連続させない」へ"
                Me.Command3.Text = "「連続可」へ"
            Case 1
                Me.Text = "先生個別オプション「連続可」の一括変更"
                Me.Label1.Text = "チェックありで連続可"
                Me.Command2.Text = "「非常勤」へ"
                Me.Command3.Text = "「休憩不要」へ"
            Case 2
                Me.Text = "先生個別オプション「休憩不要」の一括変更"
                Me.Label1.Text = "チェックありで休憩不要"
                Me.Command2.Text = "「連続可」へ"
                Me.Command3.Text = "「個別に一日の授業時間を制限する」へ"
            Case 3
                Me.Text = "先生個別オプション「個別に一日の授業時間を制限する」の一括変更"
                Me.Label1.Text = "チェックありで一日の授業時間を制限する、Ｎ時間"
                Me.Command2.Text = "「休憩不要」へ"
                Me.Command3.Text = "「個別に授業の連続を制限する」へ"
            Case 4
                Me.Text = "先生個別オプション「個別に授業の連続を制限する」の一括変更"
                Me.Label1.Text = "チェックありで個別に授業の連続を制限する、Ｎ時間"
                Me.Command2.Text = "「個別に一日の授業時間を制限する」へ"
                Me.Command3.Text = "「個別に連続のカウントは昼休みで区切る」へ"
            Case 5
                Me.Text = "先生個別オプション「個別に連続のカウントは昼休みで区切る」の一括変更"
                Me.Label1.Text = "チェックありで連続のカウントは昼休みで区切る"
                Me.Command2.Text = "「個別に授業の連続を制限する」へ"
                Me.Command3.Text = "「個別に一日に最低Ｎ時間は空ける」へ"
            Case 6
                Me.Text = "先生個別オプション「個別に一日に最低Ｎ時間は空ける」の一括変更"
                Me.Label1.Text = "チェックありで一日に最低Ｎ時間は空ける"
                Me.Command2.Text = "「個別に連続のカウントは昼休みで区切る」へ"
                Me.Command3.Text = "「個別に先生禁制を空き時間とみなす」へ"
            Case 7
                Me.Text = "先生個別オプション「個別に先生禁制を空き時間とみなす」の一括変更"
                Me.Label1.Text = "チェックありで先生禁制を空き時間とみなす"
                Me.Command2.Text = "「個別に一日に最低Ｎ時間は空ける」へ"
                Me.Command3.Text = "「個別に午前中に空き時間を確保する」へ"
            Case 8
                Me.Text = "先生個別オプション「個別に午前中に空き時間を確保する」の一括変更"
                Me.Label1.Text = "チェックありで午前中に空き時間を確保する"
                Me.Command2.Text = "「個別に先生禁制を空き時間とみなす」へ"
                Me.Command3.Text = "「個別に一日に同じクラスで２度授業しない」へ"
            Case 9
                Me.Text = "先生個別オプション「個別に一日に同じクラスで２度授業しない」の一括変更"
                Me.Label1.Text = "チェックありで一日に同クラスで２度授業しない"
                Me.Command2.Text = "「個別に午前中に空き時間を確保する」へ"
                Me.Command3.Text = "「個別に同じクラスの授業を連続させない」へ"
            Case 10
                Me.Text = "先生個別オプション「個別に同じクラスの授業を連続させない」の一括変更"
                Me.Label1.Text = "チェックありで同じクラスの授業を連続させない"
                Me.Command2.Text = "「個別に一日に同じクラスで２度授業しない」へ"
                Me.Command3.Text = "「個別に違う学年のクラスの授業を連続させない」へ"
            Case 11
                Me.Text = "先生個別オプション「個別に違う学年のクラスの授業を連続させない」の一括変更"
                Me.Label1.Text = "チェックありで違う学年のクラスの授業を連続させない"
                Me.Command2.Text = "「個別に同じクラスの授業を連続させない」へ"
                Me.Command3.Text = "「非常勤」へ"
        End Select
    End Sub

    ''' <summary>
    ''' Disposes every checkbox and number box in the arrays, including the designer controls at
    ''' index 0.
    ''' </summary>
    Private Sub frmTeachOPTSet_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Array.ForEach(chkSenPrn1, Sub(cbox As CheckBox)
                                      cbox.Dispose()
                                  End Sub)
        Array.ForEach(txtSenPrin, Sub(tbox As REMOVEcrlfTextBox)
                                        tbox.Dispose()
                                    End Sub
                      )
    End Sub

End Class

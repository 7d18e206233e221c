' A dialog for bulk-editing one of seven per-lesson option flags, with one checkbox per lesson
' laid out in paged columns. gintLesOptsel picks the option (0 to 6). sSetValue copies that field
' from each Lesson entry into the checkboxes. sSetOption writes the checkboxes back, but only
' after a checkbox change has set iCHGFLG. The navigation buttons always save before switching
' options. The stored font ratio (7, 10 or 13) drives the rows per column, the page count and the
' checkbox sizing, and closetype tells FormClosing whether the user saved, discarded or closed the
' window directly.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports Timer = System.Timers.Timer
Partial Public Class frmLessonOPTSet
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Close mode read by FormClosing: -1 cancels one close and reverts to 9, 1 means saved by the
    ''' OK action, 2 means discarded, and 9 (set at the end of Load) means a direct close that asks
    ''' first if edits are pending.
    ''' </summary>
    Dim closetype As Short
    Dim WidthMax As Integer
    ''' <summary>
    ''' Set to 1 by any checkbox state change and cleared by both sSetOption and sSetValue, so it
    ''' marks edits not yet written to Lesson.
    ''' </summary>
    Dim iCHGFLG As Short
    Dim PagePer As Integer
    Dim PageMax As Integer
    Dim PageLow As Integer
    Dim PageNow As Integer
    Dim LowPer As Integer
    Dim teaRes As Short
    Dim intTjunMax As Short
    Private ItteCancel As Boolean

    ''' <summary>
    ''' Option labels cut at the first "(", so "X(Y)" becomes "X"; the short forms go on the label
    ''' and the buttons, and the title uses the full text.
    ''' </summary>
    Dim wk_opt_stringsLesson() As String = Define2.OPTstringsLesson.Select(Function(wkstr As String) wkstr.Split("("c)(0)).ToArray()

    Private Shared _instance As frmLessonOPTSet
    ''' <summary>
    ''' Recreated whenever the previous instance has been disposed, since closing the form disposes
    ''' it.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmLessonOPTSet
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmLessonOPTSet()
            End If
            Return _instance
        End Get
    End Property
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim index = CShort(eventSender.Tag)
        iCHGFLG = 1
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
    End Sub
    ''' <summary>
    ''' sSetOption must run before gintLesOptsel changes, or the checkbox states would be written
    ''' into the newly selected option's field; the index wraps from 0 to 6.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        sSetOption()
        gintLesOptsel -= 1
        If gintLesOptsel < 0 Then gintLesOptsel = 6
        sSetCaption()
        sSetValue()
        frmLessonOPTSet_Paint(Me)
        sfrmPaintALL()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Same save-then-switch order as Command2, wrapping from 6 to 0.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        sSetOption()
        gintLesOptsel += 1
        If gintLesOptsel > 6 Then gintLesOptsel = 0
        sSetCaption()
        sSetValue()
        frmLessonOPTSet_Paint(Me)
        sfrmPaintALL()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        ' The static flag ignores repeat clicks while the input box is open; with errors resumed,
        ' execution still reaches the line that clears it.
        Static thiscom6 As Boolean
        If thiscom6 = True Then Exit Sub
        thiscom6 = True

        On Error Resume Next
        If gintLesson > 0 Then
            Dim serstring As String
            Dim Ichitou As Short
            Dim i As Short
            Ichitou = 0
            serstring = InhInputBox("検索する科目名称を入力してください" & vbCrLf & vbCrLf & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "", -1, -1)
            ' Matching is a trimmed substring test, so searching for one character checks every
            ' lesson whose name contains it; it only ever adds checks, and disabled boxes are
            ' skipped.
            If Trim(serstring) <> "" Then
                For i = 1 To gintLesson
                    If InStr(Trim(Lesson(i).strName), Trim(serstring)) <> 0 Then
                        If chkSenPrn1(i).Enabled = True Then
                            Ichitou = 1
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    End If
                Next
                If Ichitou = 0 Then
                    MsgBox("[" & serstring & "]を含む科目が見つかりませんでした", MsgBoxStyle.Critical, "科目名称の検索")
                End If
            End If
        End If
        thiscom6 = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click
        ' The button's Tag picks the action: 0 saves and closes, 1 discards after confirmation, 2
        ' checks every enabled box, 3 unchecks all boxes including disabled ones, 4 shows the next
        ' page.
        Select Case CShort(eventSender.Tag)
            Case 0
                '科目個別オプション一括設定(全科目)
                sSetOption()
                closetype = 1
                Me.Close()

            Case 1
                Select Case MsgBox("個別オプションの一括設定・変更をキャンセルしますか", MsgBoxStyle.YesNo, "設定・変更のキャンセル")
                    Case MsgBoxResult.Yes
                        '元に戻す範囲の設定
                        sItteModosi()
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.No
                        closetype = -1
                End Select

            Case 2
                Dim i As Short
                For i = 1 To gintLesson
                    If chkSenPrn1(i).Enabled = True Then
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next i

            Case 3
                Dim i As Short
                For i = 1 To gintLesson
                    chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next i

            Case 4
                Dim i As Short
                ' Hides the current page's slice; with PagePer 40 and PageNow 2 that is indices 41
                ' to 80, stopping early at gintLesson. The page then advances and wraps to 1 after
                ' PageMax.
                For i = ((PageNow - 1) * PagePer + 1) To (PageNow * PagePer) Step 1
                    If i > gintLesson Then Exit For

                    chkSenPrn1(i).Visible = False

                Next i
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                For i = ((PageNow - 1) * PagePer + 1) To (PageNow * PagePer) Step 1
                    If i > gintLesson Then Exit For

                    chkSenPrn1(i).Visible = True

                Next i
                System.Windows.Forms.Application.DoEvents()

        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub frmLessonOPTSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The radio array is sized to 13 so the buttons sit at indices 7, 10 and 13, the same
        ' values as the font ratios their Tags carry.
        Option4 = New System.Windows.Forms.RadioButton(13) {}
        chkSenPrn1 = New System.Windows.Forms.CheckBox(-1) {}
        comSenPrn1 = New System.Windows.Forms.Button(5) {}
        Option4(7) = _Option4_7
        Option4(10) = _Option4_10
        Option4(13) = _Option4_13
        comSenPrn1(0) = _comSenPrn1_0
        comSenPrn1(1) = _comSenPrn1_1
        comSenPrn1(2) = _comSenPrn1_2
        comSenPrn1(3) = _comSenPrn1_3
        comSenPrn1(4) = _comSenPrn1_4
        comSenPrn1(5) = _comSenPrn1_5

        CntMake.CheckBoxARM(chkSenPrn1, gintLesson)
        ' Element 0 is the designer checkbox; it is never a lesson and serves as the font, height
        ' and width template in frmLessonOPTSETchkbox.
        chkSenPrn1(0) = _chkSenPrn1_0
        _comSenPrn1_5.Visible = False

        '一括設定変更　000328.
        ItteCancel = False
        ItteModosi.TesuCNT += 1
        ItteModosi.ItteCount += 1
        sItteL(0)

        ' Ensures gintSenLesson has an entry for every lesson index 1 to gintLesson read during
        ' layout.
        ReDim Preserve gintSenLesson(gintLesson)

        ' Stored as text with "10" as the default and converted implicitly; only 7, 10 and 13
        ' select a radio button.
        gintFontRatioL = GetSetting("belneDexT", "SIZE", "FontRatioL", "10")

        Select Case gintFontRatioL
            Case 7
                _Option4_7.Checked = True
            Case 10
                _Option4_10.Checked = True
            Case 13
                _Option4_13.Checked = True
        End Select
        ''20110719画面レイアウト設定変更 20110714画面レイアウト設定変更
        LowPer = 20 + (10 - gintFontRatioL) * 2
        ''20110719画面レイアウト設定変更 20110714画面レイアウト設定変更
        sSetCaption()
        PageNow = 1
        ' The layout routine is handed as an unstarted Task, together with the paging fields.
        DialogDesigner.DialogDesign(Me, 554, 500, 800, 800, chkSenPrn1, _comSenPrn1_4,
                                    gintFontRatioL, gintLesson, New Task(AddressOf frmLessonOPTSETchkbox),
                                    PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        ' Values are loaded before the change handler is attached below, so this initial fill does
        ' not mark the form as edited.
        sSetValue()
        CntMake.ReduceTextLength(chkSenPrn1, 16)
        ' The guide text is shown only the first time per session, guarded by MESfrmLessonOPTSet.
        If MESfrmLessonOPTSet = 0 Then
            gstrGuideMES(1) = "科目個別のオプションを一括して設定・変更します。" & vbCrLf & vbCrLf & "変更するオプション" &
                              "項目は左上とタイトルバーに表示されています。" & vbCrLf & vbCrLf &
                              "オプションを変更する科目をクリックして設定してください。" & vbCrLf & vbCrLf & "[キャンセル]で変更を中止します"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmLessonOPTSet = 1
        End If
        Me.Controls.AddRange(chkSenPrn1)
        Handlers.ControlCheckStateChanged(chkSenPrn1, Sub(sender As System.Object, e As System.EventArgs)
                                                          chkSenPrn1_CheckStateChanged(sender, e)
                                                      End Sub)
        closetype = 9
    End Sub
    Private Sub frmLessonOPTSETchkbox()
        Dim i As Short
        For i = 1 To gintLesson
            '２０１３／１２連絡帳対応 2013/09/20---------------------------------------------------Start
            If gintLColorFlg = 0 Then
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(i).lngColor)
            End If
            '２０１３／１２連絡帳対応 2013/09/20---------------------------------------------------End
            ''20110719画面レイアウト設定変更 20110714画面レイアウト設定変更 start
            chkSenPrn1(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 1200) / GSngSysFntHRatio)
            ' Column = Int(((i-1) Mod PagePer)/LowPer); for i = 25 and LowPer 20 that is column 1,
            ' giving (1700/20*20+500)/15 ≈ 147. At ratio 7 the divisor is LowPer-1.
            chkSenPrn1(i).Left = CInt(1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 /
                                                 (LowPer + (If(gintFontRatioL = 7, -1, 0))) * 20 + 500) / GSngSysFntHRatio)
            chkSenPrn1(i).Text = Trim(Lesson(i).strName)

            ' A box is visible only when its page, Int((i-1)/PagePer)+1, equals PageNow.
            chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn1(i).TabIndex = i

            ' Scales the template font by ratio/10, so a 9 pt template becomes 11.7 pt at ratio
            ' 13.
            chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioL / 10)

            chkSenPrn1(i).Height = CInt(chkSenPrn1(0).Height * gintFontRatioL / 10)
            ' Ratio 10 keeps the template width; ratio 7 gives 0.7 times the width plus 50, and
            ' ratio 13 gives 1.3 times the width plus 330.
            chkSenPrn1(i).Width = CInt(chkSenPrn1(0).Width * gintFontRatioL / 10 -
                                ((If(gintFontRatioL <> 10, -1, 0)) * 50) -
                                ((If(gintFontRatioL = 13, -1, 0)) * 280))

            ' Names of six or more characters get a tooltip and a font 2 pt smaller; names of nine
            ' or more lose another 1.5 pt.
            If Len(Trim(Lesson(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Lesson(i).strName))
                chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Lesson(i).strName)) >= 9 Then
                    chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If
            End If

            chkSenPrn1(i).CheckState = gintSenLesson(i).FLG
            ''20110719画面レイアウト設定変更 20110714画面レイアウト設定変更 end
        Next i
    End Sub
    ''' <summary>
    ''' Called directly rather than as a paint event; it re-runs the full layout and then reloads
    ''' values, because the layout step sets the check states from gintSenLesson.
    ''' </summary>
    Private Sub frmLessonOPTSet_Paint(ByVal eventSender As System.Object)
        Me.SuspendLayout()

        '科目個別オプション復活　1999/01/26
        ReDim Preserve gintSenLesson(gintLesson)

        ' Out-of-range pages, for example after a font change lowers PageMax, fall back to page 1.
        If PageNow > PageMax Or PageNow <= 0 Then
            PageNow = 1
        End If
        DialogDesigner.DialogDesign(Me, 554, 500, 800, 800, chkSenPrn1, _comSenPrn1_4,
                                    gintFontRatioL, gintLesson, New Task(AddressOf frmLessonOPTSETchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        Me.ResumeLayout(True)
        sSetValue()

    End Sub
    Private Sub frmLessonOPTSet_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A pending cancel request swallows this one close and restores the default mode.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 9
            Exit Sub
        End If
        ' Pending edits are reported only when the close did not come from the OK or cancel
        ' buttons; answering Yes leaves them unwritten.
        If (closetype = 9) And (iCHGFLG <> 0) Then
            Select Case MsgBox("個別オプションの変更をキャンセルしますか", MsgBoxStyle.YesNo, "変更のキャンセル")
                Case MsgBoxResult.Yes
                    closetype = 2
                Case MsgBoxResult.No
                    eventArgs.Cancel = True
                    Exit Sub
            End Select
        End If
        ' The main window is re-enabled on every close that is not cancelled.
        mdi2020.Instance.Enabled = True
        sfrmPaintALL()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked one
        ' acts; its Tag is the ratio.
        If eventSender.Checked Then

            Dim index As Short = CShort(eventSender.Tag)

            gintFontRatioL = index
            SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))

            ''20110714画面レイアウト設定変更 start
            LowPer = 20 + (10 - gintFontRatioL) * 2
            ''20110714画面レイアウト設定変更 end

            PageMax =
                CInt(Int((((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20) + 1668) / (15 * Me.Width) + 1))
            sSetOption()
            frmLessonOPTSet_Paint(Me)
        End If
    End Sub
    Private Sub sSetOption()

        Dim i As Short

        ' Nothing is written unless a checkbox changed since the last load or save.
        If iCHGFLG = 0 Then Exit Sub

        ' Each box's CheckState value is stored directly into the field for the current option,
        ' and every box is re-enabled.
        For i = 1 To gintLesson
            chkSenPrn1(i).Enabled = True
            Select Case gintLesOptsel
                Case 0
                    Lesson(i).intNOCount = chkSenPrn1(i).CheckState
                Case 1
                    Lesson(i).int2DayRun = chkSenPrn1(i).CheckState
                Case 2
                    Lesson(i).int2DayWKEND = chkSenPrn1(i).CheckState
                Case 3
                    Lesson(i).intCareAFTN = chkSenPrn1(i).CheckState
                Case 4
                    Lesson(i).int2NoAFTN = chkSenPrn1(i).CheckState
                Case 5
                    Lesson(i).int2PerDay = chkSenPrn1(i).CheckState
                Case 6
                    Lesson(i).int2PDEach = chkSenPrn1(i).CheckState
            End Select

        Next i
        iCHGFLG = 0

        sfrmPaintALL()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Options 2, 4 and 6 depend on options 1, 3 and 5: a lesson's box is disabled when the option
    ''' it depends on is 0.
    ''' </summary>
    Private Sub sSetValue()
        ToolTip1.SetToolTip(Me, "")

        Dim i As Short
        For i = 1 To gintLesson
            chkSenPrn1(i).Enabled = True
            Select Case gintLesOptsel
                Case 0
                    chkSenPrn1(i).CheckState = Lesson(i).intNOCount
                Case 1
                    chkSenPrn1(i).CheckState = Lesson(i).int2DayRun
                Case 2
                    chkSenPrn1(i).CheckState = Lesson(i).int2DayWKEND
                    If Lesson(i).int2DayRun = 0 Then chkSenPrn1(i).Enabled = False
                Case 3
                    chkSenPrn1(i).CheckState = Lesson(i).intCareAFTN
                Case 4
                    If Lesson(i).intCareAFTN = 0 Then chkSenPrn1(i).Enabled = False
                    chkSenPrn1(i).CheckState = Lesson(i).int2NoAFTN
                Case 5
                    chkSenPrn1(i).CheckState = Lesson(i).int2PerDay
                Case 6
                    If Lesson(i).int2PerDay = 0 Then chkSenPrn1(i).Enabled = False
                    chkSenPrn1(i).CheckState = Lesson(i).int2PDEach
            End Select

        Next i
        ' Setting CheckState above fires the change handler, so the flag is cleared here to avoid
        ' treating a reload as an edit.
        iCHGFLG = 0

    End Sub
    Private Sub setMyTexts()
        Try
            ' The neighbouring option names wrap around the option list, so the buttons at either
            ' end name the option on the opposite end.
            Dim oneBefore As Integer = gintLesOptsel - 1
            If oneBefore < 0 Then oneBefore = OPTstringsLesson.Length - 1
            Dim oneAfter As Integer = gintLesOptsel + 1
            If oneAfter >= OPTstringsLesson.Length Then oneAfter = 0
            Me.Text = "科目個別オプション「" & OPTstringsLesson(gintLesOptsel) & "」の一括変更"
            Label1.Text = "チェックありで" & wk_opt_stringsLesson(gintLesOptsel)
            Command2.Text = "「" & wk_opt_stringsLesson(oneBefore) & "」へ"
            Command3.Text = "「" & wk_opt_stringsLesson(oneAfter) & "」へ"
        Catch ex As Exception
            '黙殺
        End Try
    End Sub
    Private Sub sSetCaption()
        Call setMyTexts()
    End Sub

    Private Sub frmLessonOPTSet_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every checkbox in the array, including the template at index 0.
        Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(cbox)
                                                   cbox.Dispose()
                                               End Sub)
    End Sub
End Class

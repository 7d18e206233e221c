' Lets the user choose which lessons (subjects) to print, and in what order, through a paged grid
' of generated checkboxes. Load rebuilds the checkboxes from the print order stored in
' Define.Lesson and clears orders that are out of range, duplicated or after a gap. It also builds
' prin.WKintPrnOptLesson, which maps each order number back to a lesson index. The buttons set
' closetype and close the form, and FormClosing does the real work. On a cancel-type close it only
' reopens the settings form. Otherwise it renumbers the checked lessons, saves the order back to
' Define.Lesson, rebuilds the work array, and then either prints or returns to a settings form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Partial Public Class PrnFrm6
    Inherits System.Windows.Forms.Form

    Public chkSenPrn2() As System.Windows.Forms.CheckBox
    Public comSenPrn2() As System.Windows.Forms.Button
    ''' <summary>
    ''' How the form was closed, read in FormClosing: 1 means print, 5 means OK and 2 means cancel
    ''' or back. It starts at 2 so that closing the window any other way counts as cancel.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer
    Dim LessonRes As Integer

    Private Shared _instance As PrnFrm6
    ''' <summary>
    ''' Returns the cached form unless it is missing or disposed; in that case a new form is created
    ''' and cached.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As PrnFrm6
        Get
            If _instance IsNot Nothing Then
                If _instance.IsDisposed = False Then
                    Return _instance
                End If
            End If
            _instance = New PrnFrm6
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The sender's Tag is the lesson index. Checking a box keeps an existing positive order or
    ''' else uses the index as the order. Unchecking clears only the order and leaves FLG as it is.
    ''' FormClosing recomputes FLG from the boxes in any case.
    ''' </summary>
    Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim Index As Integer = CInt(eventSender.Tag)
        If chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            prin.gintPrnOptLesson(Index).FLG = 1
            If prin.gintPrnOptLesson(Index).iJUN > 0 Then
            Else
                prin.gintPrnOptLesson(Index).iJUN = Index
            End If
        Else
            prin.gintPrnOptLesson(Index).iJUN = 0
        End If
    End Sub
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim Cnt As Integer

        ' Load fills the combo while it is disabled, so its own SelectedIndex = 1 ends here and
        ' does not prompt.
        If Combo2.Enabled = False Then Exit Sub

        ' Index 1 is the inserted "学年指定" prompt, so only entries after it name a grade. On OK,
        ' every lesson whose trimmed strZoku1 equals that entry is checked; other lessons keep
        ' their state.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の科目を追加します", vbOKCancel, "学年指定")
                Case vbOK
                    For Cnt = 1 To Define.gintLesson
                        If VB.Trim(Define.Lesson(Cnt).strZoku1) = VB.Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            chkSenPrn2(Cnt).CheckState = System.Windows.Forms.CheckState.Checked
                            prin.gintPrnOptLesson(Cnt).FLG = 1
                        End If
                    Next

                Case vbCancel
                    Exit Sub
            End Select
        End If

    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Call MainAndSub.subHELPOpen("html/0508235g.htm")
    End Sub
    ''' <summary>
    ''' The button index comes from the Tag: 0 is print, 1 is cancel, 2 is select all, 3 is unselect
    ''' all, 4 is next page and 6 is OK.
    ''' </summary>
    Private Sub comSenPrn2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn2_6.Click, _comSenPrn2_5.Click, _comSenPrn2_4.Click, _comSenPrn2_3.Click, _comSenPrn2_2.Click, _comSenPrn2_1.Click, _comSenPrn2_0.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim Chk As Integer
        Dim cIndex As Integer

        Select Case Index
            Case 0, 6 '0:print or 6:Ok
                For cIndex = 1 To Define.gintLesson
                    If chkSenPrn2(cIndex).CheckState = System.Windows.Forms.CheckState.Checked Then
                        Chk = 1
                    End If
                Next
                ' Print and OK refuse to close unless at least one lesson is checked, so
                ' FormClosing always has an order to number.
                If Chk = 0 Then
                    MsgBox("何も選択されていません。印刷対象のチェックボックスをクリックして選択してください。", vbOKOnly, "印刷対象を選択してください")
                    Exit Sub
                Else
                    If Index = 0 Then '0:print's Close
                        closetype = 1
                    Else '6:Ok's Close
                        closetype = 5
                    End If
                    Me.Close()
                End If
            Case 1 '1:Cancel
                closetype = 2
                Me.Close()

            Case 2 '2:Select All
                For cIndex = 1 To Define.gintLesson
                    chkSenPrn2(cIndex).CheckState = System.Windows.Forms.CheckState.Checked
                    prin.gintPrnOptLesson(cIndex).FLG = 1
                    ' Select all gives each lesson its own index as its order, so the orders run 1
                    ' to gintLesson with no gaps.
                    prin.gintPrnOptLesson(cIndex).iJUN = cIndex
                Next
            Case 3 '3:Unselect All
                For cIndex = 1 To Define.gintLesson
                    chkSenPrn2(cIndex).CheckState = System.Windows.Forms.CheckState.Unchecked
                    prin.gintPrnOptLesson(cIndex).FLG = 0
                    prin.gintPrnOptLesson(cIndex).iJUN = 0
                Next
            Case 4 '4:Diff Page
                Me.Visible = False
                ' Hides the current page's boxes and shows the next page's, wrapping to page 1
                ' after PageMax. For example, with PagePer 40, page 2 covers lessons 41 to 80. The
                ' form stays hidden during the swap, and DoEvents runs before it is shown again.
                For cIndex = ((PageNow - 1) * PagePer + 1) To (PageNow * PagePer)
                    If cIndex > Define.gintLesson Then Exit For
                    chkSenPrn2(cIndex).Visible = False
                Next
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1

                For cIndex = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If cIndex > Define.gintLesson Then Exit For
                    chkSenPrn2(cIndex).Visible = True
                Next cIndex
                System.Windows.Forms.Application.DoEvents()
                Me.Visible = True

        End Select
    End Sub

    Private Sub fmdcPrnFrm6_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cIndex, iTJI As Integer
        ' Preserve keeps selections already held in gintPrnOptLesson. Entry 0 is used for the
        ' lesson-name flag in FormClosing.
        ReDim Preserve prin.gintPrnOptLesson(Define.gintLesson + 1)
        ReDim chkSenPrn2(-1)
        ReDim comSenPrn2(6)
        comSenPrn2(0) = _comSenPrn2_0
        comSenPrn2(1) = _comSenPrn2_1
        comSenPrn2(2) = _comSenPrn2_2
        comSenPrn2(3) = _comSenPrn2_3
        comSenPrn2(4) = _comSenPrn2_4
        comSenPrn2(5) = _comSenPrn2_5
        comSenPrn2(6) = _comSenPrn2_6
        comSenPrn2(5).Visible = False
        ChkSjyugyo.Visible = False
        CntMake.CheckBoxARM(chkSenPrn2, Define.gintLesson)
        ' Slot 0 is the designer checkbox. It is not a lesson; PrnFrm6chkbox copies its width to
        ' every lesson box.
        chkSenPrn2(0) = _chkSenPrn2_0
        Combo2.Enabled = False
        MainAndSub.sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        closetype = 2
        ' Only print number 34 shows the lesson-name checkbox, and only 42 moves the help button
        ' and shows button 5.
        Select Case prin.gintPrnBANGO
            Case 2 '学年別科目表印刷
            Case 5
            Case 8 '学年別科目表印刷 WindowsXP対応版 2004/07/14
            Case 34 '学年別科目表印刷
                ChkSjyugyo.Visible = True
            Case 42
                Command1.Left = 360
                comSenPrn2(5).Visible = True
        End Select
        '-------------------------------------------------------
        '戻ろうボタンの文字を変える。
        '-------------------------------------------------------
        Text = prin.gstrPrnCapName
        comSenPrn2(0).Text = prin.gstrComCapName
        PageNow = 1


        ' Loads each lesson's saved order. An order above gintLesson, or one already used by a
        ' lower-numbered lesson, is cleared. For example, if lessons 1 and 3 both saved order 2,
        ' lesson 3 drops to 0.
        For cIndex = 1 To Define.gintLesson
            prin.gintPrnOptLesson(cIndex).iJUN = Define.Lesson(cIndex).intPRTJun
            If prin.gintPrnOptLesson(cIndex).iJUN > Define.gintLesson Then
                prin.gintPrnOptLesson(cIndex).iJUN = 0
                prin.gintPrnOptLesson(cIndex).FLG = 0
            Else
                If cIndex > 1 Then
                    For iTJI = 1 To cIndex - 1
                        If prin.gintPrnOptLesson(cIndex).iJUN = prin.gintPrnOptLesson(iTJI).iJUN Then
                            prin.gintPrnOptLesson(cIndex).iJUN = 0
                            prin.gintPrnOptLesson(cIndex).FLG = 0

                        End If
                    Next iTJI
                End If
            End If

            '順番で選択番号を求めます
            prin.WKintPrnOptLesson(prin.gintPrnOptLesson(cIndex).iJUN).iNum = cIndex


        Next


        'ワーク配列0を作成します
        prin.WKintPrnOptLesson(0).iJUN = 0


        ' Walks the orders upward. From the first order with no lesson, every later order's lesson
        ' is cleared, and gintPrnTjunMax keeps the last order before the gap. For example, with
        ' orders 1, 2 and 4 present, the max becomes 2 and the lesson holding 4 is cleared.
        For cIndex = 1 To Define.gintLesson
            If prin.gintPrnBANGO <> 54 Then
                If prin.WKintPrnOptLesson(cIndex).iNum = 0 Then
                    prin.WKintPrnOptLesson(0).iJUN = 1
                End If

                If prin.WKintPrnOptLesson(0).iJUN = 1 Then
                    prin.gintPrnOptLesson(prin.WKintPrnOptLesson(cIndex).iNum).iJUN = 0
                    prin.gintPrnOptLesson(prin.WKintPrnOptLesson(cIndex).iNum).FLG = 0
                Else
                    prin.gintPrnTjunMax = cIndex
                End If
            Else
                ' LessonRes is set to 1 just before the test, so print number 54 also takes the
                ' else branch, which is the same gap check as above.
                LessonRes = 1
                If LessonRes = 0 Then
                    prin.WKintPrnOptLesson(cIndex).iNum = 0
                    prin.gintPrnOptLesson(prin.WKintPrnOptLesson(cIndex).iNum).iJUN = 0
                    prin.gintPrnOptLesson(prin.WKintPrnOptLesson(cIndex).iNum).FLG = 0
                Else
                    If prin.WKintPrnOptLesson(cIndex).iNum = 0 Then
                        prin.WKintPrnOptLesson(0).iJUN = 1
                    End If

                    If prin.WKintPrnOptLesson(0).iJUN = 1 Then
                        prin.gintPrnOptLesson(prin.WKintPrnOptLesson(cIndex).iNum).iJUN = 0
                        prin.gintPrnOptLesson(prin.WKintPrnOptLesson(cIndex).iNum).FLG = 0
                    Else
                        prin.gintPrnTjunMax = cIndex
                    End If

                End If
            End If
        Next


        ' PrnFrm6chkbox is passed in as a Task together with the paging fields. The paging code in
        ' this class divides by PagePer, so PagePer must be nonzero before any of it runs.
        Call DialogDesigner.DialogDesign(Me, 554, 500, 500, 300, chkSenPrn2, _comSenPrn2_4, 10, Define.gintLesson, New Task(Sub() PrnFrm6chkbox()),
                                         PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

        ' The guide message is shown only the first time this form loads; MESfmdcPrnFrm6 records
        ' that it has been shown.
        If Define.MESfmdcPrnFrm6 = 0 Then
            Define.gstrGuideMES(1) = "チェックを付けて対象の科目を指定します。「全解除」や「全選択」などまとめての処理も可能です"
            Define.gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            Define.gintGuideNum = 0
            Define.MESfmdcPrnFrm6 = 1
        End If
        Me.Controls.AddRange(chkSenPrn2)
        ' The handler is attached last, so box changes made earlier in Load do not go through
        ' chkSenPrn2_CheckStateChanged.
        Call Handlers.ControlCheckStateChanged(chkSenPrn2, AddressOf chkSenPrn2_CheckStateChanged)
    End Sub
    ''' <summary>
    ''' Lays out, labels and checks each lesson box from its stored order. It uses 20 rows per
    ''' column, and only boxes on PageNow are visible.
    ''' </summary>
    Private Sub PrnFrm6chkbox()
        Dim cIndex As Integer
        For cIndex = 1 To Define.gintLesson
            If Define.gintRColorFlg = 0 Then
                chkSenPrn2(cIndex).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn2(cIndex).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Lesson(cIndex).lngColor)
            End If

            ' Row = ((cIndex - 1) Mod PagePer) Mod 20. With a ratio of 1, lesson 1 gets Top (280 +
            ' 500) / 15 = 52. Column = Int(((cIndex - 1) Mod PagePer) / 20), so lesson 21 with
            ' PagePer 40 gets Left (2 * 1700 - 1200) / 15 ≈ 147, while column 0 gets 33.
            chkSenPrn2(cIndex).Top = CInt(0.06666666666666667 * (280 * (((cIndex - 1) Mod PagePer) Mod 20 + 1) + 500) / Define.GSngSysFntHRatio)
            chkSenPrn2(cIndex).Left = CInt(0.06666666666666667 * ((Int(((cIndex - 1) Mod PagePer) / 20) + 1) * 1700 - 1200) / Define.GSngSysFntHRatio)

            chkSenPrn2(cIndex).Text = VB.Trim(Define.Lesson(cIndex).strName)
            ' The page is Int((cIndex - 1) / PagePer) + 1. For example, lesson 45 with PagePer 40
            ' is on page 2.
            chkSenPrn2(cIndex).Visible = ((Int((cIndex - 1) / PagePer)) + 1 = PageNow)
            chkSenPrn2(cIndex).TabIndex = cIndex
            chkSenPrn2(cIndex).Height = 15
            chkSenPrn2(cIndex).Width = chkSenPrn2(0).Width

            ' Only an order from 1 to gintLesson counts as selected. FLG is then used directly as
            ' the CheckState, where 0 is unchecked and 1 is checked.
            If prin.gintPrnOptLesson(cIndex).iJUN > 0 And prin.gintPrnOptLesson(cIndex).iJUN <= Define.gintLesson Then
                prin.gintPrnOptLesson(cIndex).FLG = 1
            Else
                prin.gintPrnOptLesson(cIndex).iJUN = 0
                prin.gintPrnOptLesson(cIndex).FLG = 0
            End If
            chkSenPrn2(cIndex).CheckState = prin.gintPrnOptLesson(cIndex).FLG
            ' Long names shrink: 6 or more characters lose 2 pt, and 9 or more lose a further 1.5
            ' pt, so a 9 pt font goes to 7 and then to 5.5.
            If Len(VB.Trim(Define.Lesson(cIndex).strName)) >= 6 Then
                chkSenPrn2(cIndex).Font = FenteRio.NFontSize(chkSenPrn2(cIndex).Font, chkSenPrn2(cIndex).Font.SizeInPoints - 2)
                If Len(VB.Trim(Define.Lesson(cIndex).strName)) >= 9 Then chkSenPrn2(cIndex).Font = FenteRio.NFontSize(chkSenPrn2(cIndex).Font, chkSenPrn2(cIndex).Font.SizeInPoints - 1.5)
            End If
        Next
    End Sub

    Private Sub fmdcPrnFrm6_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim i, j As Integer
        j = 0
        ' Cancel and close-box exits only reopen the settings form. PrnSet2 is used when the
        ' caption is "HTMLへ"; otherwise PrnSet or PrnSet1 is chosen by gintFileflg.
        If closetype = 2 Then '戻るボタンが押された場合
            If comSenPrn2(0).Text <> "HTMLへ" Then
                If prin.gintFileflg = 0 Then
                    PrnSet.Instance.Show()
                Else
                    PrnSet1.Instance.Show()
                End If
            Else
                PrnSet2.Instance.Show()
            End If
            Exit Sub

        End If

        '実行ボタンが押された場合
        '各学年のチェックされた順番を求める　＆　最大順番を求める
        For i = 1 To Define.gintLesson
            ' Checked lessons are renumbered 1, 2, 3 in lesson-index order, and any click order
            ' recorded by the handler is discarded. For example, with lessons 2, 5 and 7 checked,
            ' their orders are 1, 2 and 3, and the max is 3. Unchecked lessons keep their iJUN.
            If chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintPrnOptLesson(i).FLG = 1
                j = j + 1
                prin.gintPrnOptLesson(i).iJUN = j
                prin.gintPrnTjunMax = j
            Else
                prin.gintPrnOptLesson(i).FLG = 0
            End If
        Next
        '授業名出力フラグ
        prin.gintPrnOptLesson(0).FLG = ChkSjyugyo.CheckState

        'Defineの学年情報を設定
        For i = 1 To Define.gintLesson
            ' Every lesson's iJUN, including an unchecked one's, is saved as its print order in
            ' Define.Lesson.
            Define.Lesson(i).intPRTJun = prin.gintPrnOptLesson(i).iJUN
        Next

        'ワーク配列をクリアする
        ReDim prin.WKintPrnOptLesson(Define.gintLesson + 1)
        '順番配列よりワーク配列を作成する
        For i = 1 To Define.gintLesson
            If i > prin.gintPrnTjunMax Then
                'ワーク配列を初期化する
                prin.WKintPrnOptLesson(i).FLG = 0
                prin.WKintPrnOptLesson(i).iNum = 0
            Else
                ' For each order up to the max, the first lesson carrying that order is copied
                ' into the work slot, with iNum set to the lesson index.
                For j = 1 To Define.gintLesson
                    If prin.gintPrnOptLesson(j).iJUN = i Then
                        prin.WKintPrnOptLesson(i) = prin.gintPrnOptLesson(j).Clones
                        prin.WKintPrnOptLesson(i).iNum = j
                        Exit For
                    End If

                Next
            End If
        Next
        'WKintPrnOptLesson( 0 ).iNum = 学年の最大数
        prin.WKintPrnOptLesson(0).iNum = prin.gintPrnTjunMax
        '-------------------------------------------------------
        '印刷  画面制御
        '-------------------------------------------------------
        Me.Visible = False
        ' Print calls CDLinsatu. OK reopens the settings form and calls its paint or activated
        ' handler directly after DoEvents, so it shows the new selection.
        If closetype = 1 Then
            prin.CDLinsatu()
        Else
            If comSenPrn2(0).Text <> "HTMLへ" Then
                If prin.gintFileflg = 0 Then
                    PrnSet.Instance.Show()
                    System.Windows.Forms.Application.DoEvents()
                    PrnSet.Instance.PicPreView_Paint(PrnSet.Instance.PicPreview)
                Else
                    PrnSet1.Instance.Show()
                    System.Windows.Forms.Application.DoEvents()
                    PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
                End If
            Else
                PrnSet2.Instance.Show()
            End If
        End If

    End Sub

    Private Sub fmdcPrnFrm6_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposes every box in the array, including the designer box held in slot 0.
        Array.ForEach(chkSenPrn2, Sub(cbox As CheckBox) cbox.Dispose)
    End Sub
End Class

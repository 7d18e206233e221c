' Lets the user reorder subjects, each shown as a checkbox with a rank textbox and laid out in
' columns spread over pages. A typed rank, or a checkbox click under the chosen move mode (to the
' top, one earlier, one later, to the end), goes through txtSenPrin_Leave into gintPrnOptSENR.
' That routine shifts the other ranks, rebuilds Define.wkLesson in rank order and redraws through
' frmLSort_Paint and frmLSortchkbox. Load copies Define.Lesson into the working lists wkLesson and
' wkLesson2, and only a close with closetype other than 2 copies wkLesson back into Define.Lesson.
' The font ratio (7, 10 or 13), kept with SaveSetting/GetSetting, sets rows per column and the
' page count.
Option Strict Off
Option Explicit On

Public Class frmLSort
	'科目設定並び順指定フォーム
    Dim closetype As Integer = 2 '0:印刷 1:終了 2:閉じる

    ''' <summary>
    ''' The paging fields below are passed to DialogDesigner.DialogDesign together with this form;
    ''' PagePer is the number of subjects per page, LowPer the rows per column, PageNow the page
    ''' currently shown (1-based) and PageMax the last page.
    ''' </summary>
    Dim WidthMax%
    Dim PagePer%
    Dim PageMax%
    Dim PageLow% '20170306
    Dim PageNow% '20170306
    Dim LowPer% '20170306

    ''' <summary>
    ''' Sized 13 so the font ratio value itself (7, 10 or 13) indexes the matching radio button; the
    ''' other slots stay empty.
    ''' </summary>
    Public Option4(13) As RadioButton
	''' <summary>
	''' Filled in frmLSort_Load with one entry per subject, indexed 1 to Define.gintLesson, with the
	''' designer controls in slot 0 used as size and font templates.
	''' </summary>
	Public chkSenPrn3() As CheckBox 'チェックボックス
	Public txtSenPrin() As REMOVEcrlfTextBox 'テキストボックス
	
	''' <summary>
	''' One shared form, rebuilt only after it has been disposed, so Load can run several times on
	''' the same instance.
	''' </summary>
	Private Shared _instance As frmLSort
	Public Shared ReadOnly Property Instance As frmLSort
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmLSort
            Return _instance
        End Get
	End Property

    ''' <summary>
    ''' Moves subject iTD to the rank typed in its textbox and shifts only the rows with FLG = 1
    ''' that lie between the old and new rank. Example with five subjects, where item 4 is set to 2:
    ''' i = 2, j = 4, ranks 2 and 3 become 3 and 4, and item 4 becomes 2. Moving item 2 to 4 instead
    ''' turns ranks 3 and 4 into 2 and 3.
    ''' </summary>
    Private Sub gintPrnOptSENR(ByVal iTD As Integer)
        '順番の入力に変更がある場合に呼ばれます
        '----------------------------------------------------------------
        '指定番号未満で範囲指定
        Dim i As Integer, j As Integer, k As Integer
        ' Moving earlier: the rows from the new rank up to just below the old one each move down
        ' the list by one.
        If prin.gintPrnOptSen(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            '該当番号に設定
            i = (Val(txtSenPrin(iTD).Text))
            '開始時点の値を退避
            j = prin.gintPrnOptSen(iTD).iJUN
            For k = 1 To Define.gintLesson
                If prin.gintPrnOptSen(k).FLG = 1 Then
                    If prin.gintPrnOptSen(k).iJUN >= i And prin.gintPrnOptSen(k).iJUN < j Then
                        prin.gintPrnOptSen(k).iJUN = prin.gintPrnOptSen(k).iJUN + 1
                        '画面更新
                        txtSenPrin(k).Text = (prin.gintPrnOptSen(k).iJUN)
                    End If
                End If
            Next k
            prin.gintPrnOptSen(iTD).iJUN = (i)
        ElseIf prin.gintPrnOptSen(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            '開始時点の値を退避
            i = prin.gintPrnOptSen(iTD).iJUN
            '該当番号に設定
            j = (Val(txtSenPrin(iTD).Text))
            For k = 1 To Define.gintLesson
                If prin.gintPrnOptSen(k).FLG = 1 Then
                    If prin.gintPrnOptSen(k).iJUN > i And prin.gintPrnOptSen(k).iJUN <= j Then
                        prin.gintPrnOptSen(k).iJUN = prin.gintPrnOptSen(k).iJUN - 1
                        '画面更新
                        txtSenPrin(k).Text = (prin.gintPrnOptSen(k).iJUN)
                    End If
                End If
            Next k
            prin.gintPrnOptSen(iTD).iJUN = (j)
        End If

        '順位による並べ替え
        For k = 1 To Define.gintLesson
            ' Places each entry of wkLesson2 at its rank in wkLesson. Index 0 is never touched.
            Define.wkLesson(prin.gintPrnOptSen(k).iJUN) = Define.tLesClones(Define.wkLesson2(k))
        Next k
        ' Makes the sorted order the new baseline, so every rank equals its position again and the
        ' next edit starts from a consistent state.
        For k = 1 To Define.gintLesson
            Define.wkLesson2(k) = Define.tLesClones(Define.wkLesson(k))
            prin.gintPrnOptSen(k).iJUN = k
        Next k

        ' Redrawing rewrites every checkbox text and rank box by index, so after a move a given
        ' index shows a different subject.
        frmLSort_Paint(Me)
    End Sub
    Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        '科目がクリックされると順番を移動します
        Static inCheckChange As Boolean

        Dim Index As Integer = eventSender.Tag
        If inCheckChange Then Exit Sub

        inCheckChange = True
        If _Option1_0.Checked Then
            '先頭にを選択しているとき
            txtSenPrin(Index).Text = "1"
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
        ElseIf _Option1_1.Checked Then
            '前にを選択しているとき
            txtSenPrin(Index).Text = (CShort("0" & Trim(txtSenPrin(Index).Text)) - 1)
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
        ElseIf _Option1_2.Checked Then
            '後ろにを選択しているとき
            txtSenPrin(Index).Text = (CShort("0" & Trim(txtSenPrin(Index).Text)) + 1)
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
        ElseIf _Option1_3.Checked Then
            '一番後ろにを選択しているとき
            txtSenPrin(Index).Text = (Define.gintLesson)
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
        End If
        chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Indeterminate
        inCheckChange = False
    End Sub

    ''' <summary>
    ''' Checks every subject whose displayed name contains the search text, and each check starts a
    ''' move through chkSenPrn3_CheckStateChanged. Errors are ignored, and the static flag blocks a
    ''' second search while one is running.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Static inSearch As Boolean
        If inSearch Then Exit Sub

        inSearch = True
        On Error Resume Next

        If Define.gintLesson > 0 Then
            Dim str2 As String
            Dim i As Integer, j As Integer

            j = 0

            str2 = FenteRio.InhInputBox("検索する科目名称を入力してください" & Chr(13) & Chr(13) & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", "", -1, -1)
            If str2 <> "" Then
                ' A move toward the end shifts only rows after the moved one, and a move toward
                ' the front shifts only earlier rows. Scanning backward or forward to match leaves
                ' the rows not yet visited in place.
                If _Option1_2.Checked Or _Option1_3.Checked Then
                    For i = Define.gintLesson To 1 Step -1
                        ' InStr returns the match position, so any match counts as True.
                        If InStr(Trim(chkSenPrn3(i).Text), Trim(str2)) Then
                            j = 1
                            chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    Next i
                Else
                    For i = 1 To Define.gintLesson
                        If InStr(Trim(chkSenPrn3(i).Text), Trim(str2)) Then
                            j = 1
                            chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    Next i
                End If
                If j = 0 Then
                    MsgBox("[" & str2 & "]を含む科目が見つかりませんでした", MsgBoxStyle.Critical, "科目名称の検索")
                End If
            End If
        End If

        inSearch = False
    End Sub

    ''' <summary>
    ''' The shared handler for the buttons, told apart by Tag. Index 0 closes with closetype 1,
    ''' which commits the order; index 1 closes with 2, which discards it.
    ''' </summary>
    Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        Dim intI1 As Integer
        Select Case Index
            Case 0 '終了
                closetype = 1
                Me.Close()
            Case 1 'キャンセル
                closetype = 2
                Me.Close()
            Case 4 '表示頁切替(20170306)
                ' Hides the current page's items, moves to the next page and wraps to 1 after
                ' PageMax. With PagePer = 60 and PageNow = 2, items 61 to 120 are hidden, stopping
                ' at the last subject.
                For intI1 = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If intI1 > Define.gintLesson Then Exit For
                    chkSenPrn3(intI1).Visible = False
                    txtSenPrin(intI1).Visible = False
                Next intI1
                '次頁のセット(20170306)
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For intI1 = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If intI1 > Define.gintLesson Then Exit For
                    chkSenPrn3(intI1).Visible = True
                    txtSenPrin(intI1).Visible = True
                Next intI1

        End Select
    End Sub

    Private Sub frmLSort_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The dialog is shown again from the same instance: each opening starts as cancel.
        closetype = 2
        Me.SuspendLayout()
        ' Slot 0 and one spare slot are kept, so valid indexes run from 0 to gintLesson + 1.
        ReDim Preserve prin.gintPrnOptSen(Define.gintLesson + 1) 'ログファイルと合わせるため１ずつ多く
        ReDim Preserve Define.wkLesson(Define.gintLesson + 1)
        ReDim Preserve Define.wkLesson2(Define.gintLesson + 1)
        Option4(7) = _Option4_7
        Option4(10) = _Option4_10
        Option4(13) = _Option4_13
        CntMake.CheckBoxARM(chkSenPrn3, Define.gintLesson)
        CntMake.TextBoxARM(txtSenPrin, Define.gintLesson)
        chkSenPrn3(0) = _chkSenPrn3_0
        txtSenPrin(0) = _txtSenPrin_0
        ' Each handler is removed before it is added, so a reused instance never gets duplicate
        ' subscriptions.
        RemoveHandler _Option4_7.CheckedChanged, AddressOf Option4_CheckedChanged
        RemoveHandler _Option4_10.CheckedChanged, AddressOf Option4_CheckedChanged
        RemoveHandler _Option4_13.CheckedChanged, AddressOf Option4_CheckedChanged
        AddHandler _Option4_7.CheckedChanged, AddressOf Option4_CheckedChanged
        AddHandler _Option4_10.CheckedChanged, AddressOf Option4_CheckedChanged
        AddHandler _Option4_13.CheckedChanged, AddressOf Option4_CheckedChanged
        Define.gintFontRatioL = GetSetting("belneDexT", "SIZE", "FontRatioL", "10")

        ' Only the three supported ratios select a radio button; other stored values leave the
        ' radio buttons as they are.
        If Define.gintFontRatioL = 13 Or Define.gintFontRatioL = 10 Or Define.gintFontRatioL = 7 Then Option4(Define.gintFontRatioL).Checked = True
        RemoveHandler _comSenPrn3_0.Click, AddressOf comSenPrn3_Click
        RemoveHandler _comSenPrn3_1.Click, AddressOf comSenPrn3_Click
        RemoveHandler _comSenPrn3_4.Click, AddressOf comSenPrn3_Click
        AddHandler _comSenPrn3_0.Click, AddressOf comSenPrn3_Click
        AddHandler _comSenPrn3_1.Click, AddressOf comSenPrn3_Click
        AddHandler _comSenPrn3_4.Click, AddressOf comSenPrn3_Click
        '
        prin.gintPrnTjunMax = (Define.gintLesson)
        Dim i As Integer
        ' Both working lists start as copies of Define.Lesson, and each rank starts equal to its
        ' index.
        For i = 0 To Define.gintLesson
            Define.wkLesson(i) = Define.tLesClones(Define.Lesson(i))
            Define.wkLesson2(i) = Define.tLesClones(Define.Lesson(i))
            prin.gintPrnOptSen(i).iJUN = (i)
        Next i
        PageNow = 1 '20170306
        DialogDesigner.DialogDesign(Me, 554, 500, 800, 800, chkSenPrn3, _comSenPrn3_4, Define.gintFontRatioL, Define.gintLesson, New Task(AddressOf frmLSortchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True) '最後にBooleanでCmdを表示する非表示にする
        ' chkSenPrn3(0)
        Me.Controls.AddRange(chkSenPrn3)
        ' txtSenPrin(0)
        Me.Controls.AddRange(txtSenPrin)
        '20170306

        For i = 1 To Define.gintLesson
            txtSenPrin(i).BringToFront()
        Next i
        ' txtSenPrin_Enter and txtSenPrin_Leave return early while the form is disabled.
        Me.Enabled = True
        Me.ResumeLayout(True)
    End Sub
    ''' <summary>
    ''' Sets the position, size, font, text and page visibility of each subject's checkbox and rank
    ''' box. It is passed as a Task to DialogDesigner.DialogDesign.
    ''' </summary>
    Private Sub frmLSortchkbox()
        Dim i As Integer
        For i = 1 To Define.gintLesson
            'テキストボックスとチェックボックスのサイズと位置を設定
            ' chkSenPrn3(i)
            prin.prnLColorSet(chkSenPrn3(i), i)
            '20170306

            chkSenPrn3(i).Top = (CInt(((0.06666666666666667 * (((((i - 1) Mod PagePer) Mod LowPer) * 280) / LowPer * 20 + 1200)) / Define.GSngSysFntHRatio)))
            ' The column is Int(position / LowPer), and each column is 1700 units apart. At ratio
            ' 7 the comparison is True (-1), so the divisor is LowPer - 1. For i = 25 at ratio 10
            ' this gives 1700 + 650 = 2350 units, about 156.7.
            chkSenPrn3(i).Left = (CInt((0.06666666666666667 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (Define.gintFontRatioL = 7)) * 20 + 650)) / Define.GSngSysFntHRatio))
            chkSenPrn3(i).Text = Trim(Strings.Left(Define.wkLesson(i).strName, 12))
            ' Shown only when the item's page, Int((i - 1) / PagePer) + 1, is the current page.
            chkSenPrn3(i).Visible = (Int((i - 1) / PagePer) + 1 = PageNow) '20170306
            chkSenPrn3(i).TabIndex = i

            ' The handler is detached while the state is reset, so the reset does not trigger a
            ' move.
            RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            '
            chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Indeterminate

            '
            AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged


            ' txtSenPrin(i)
            txtSenPrin(i).Font = FenteRio.NFontSize(txtSenPrin(0).Font, txtSenPrin(0).Font.SizeInPoints * Define.gintFontRatioL / 10)
            txtSenPrin(i).Height = txtSenPrin(0).Height * Define.gintFontRatioL / 10
            txtSenPrin(i).Width = txtSenPrin(i).Font.SizeInPoints * 3 / Define.GSngSysFntHRatio * 1.1

            'チェックボックスのサイズ
            chkSenPrn3(i).Font = FenteRio.NFontSize(chkSenPrn3(0).Font, chkSenPrn3(0).Font.SizeInPoints * Define.gintFontRatioL / 10)
            chkSenPrn3(i).Height = chkSenPrn3(0).Height * Define.gintFontRatioL / 10
            ' A True comparison is -1, so the subtractions add to the width: 50 for ratios 7 and
            ' 13, plus 250 more at 13. With a template width of 100 at ratio 13: (1950 + 50 + 250)
            ' / 15 = 150.
            chkSenPrn3(i).Width = CInt(0.06666666666666667 * (15 * chkSenPrn3(0).Width * Define.gintFontRatioL / 10 - ((Define.gintFontRatioL <> 10)) * 50 - ((Define.gintFontRatioL = 13)) * 250))
            ' Longer names get smaller fonts: 2 points less from six characters, 1.5 more from
            ' nine.
            If Len(Trim(Define.wkLesson(i).strName)) >= 6 Then
                chkSenPrn3(i).Font = FenteRio.NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
                If Len(Trim(Define.wkLesson(i).strName)) >= 9 Then
                    chkSenPrn3(i).Font = FenteRio.NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5F)

                End If
            End If

            txtSenPrin(i).Top = chkSenPrn3(i).Top
            txtSenPrin(i).Left = chkSenPrn3(i).Left - txtSenPrin(i).Width
            txtSenPrin(i).Visible = (Int((i - 1) / PagePer) + 1 = PageNow) '20170306
            txtSenPrin(i).TabIndex = i
            RemoveHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
            RemoveHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
            ' Handlers are detached while the rank text is set and then attached again, once each.
            RemoveHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
            txtSenPrin(i).Text = (prin.gintPrnOptSen(i).iJUN)

            AddHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
            AddHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
            AddHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave

            prin.gintPrnOptSen(i).FLG = 1 '20170306

        Next i
    End Sub
    ''' <summary>
    ''' Reloads the stored font ratio, recomputes rows per column (7 gives 26, 10 gives 20, 13 gives
    ''' 14) and runs the layout again. Checking a radio button that was not checked raises
    ''' Option4_CheckedChanged, which calls this again; by then the button is already checked, so
    ''' the calls stop there.
    ''' </summary>
    Private Sub frmLSort_Paint(ByVal eventSender As System.Object)
        Define.gintFontRatioL = GetSetting("belneDexT", "SIZE", "FontRatioL", "10")
        If Define.gintFontRatioL = 13 Or Define.gintFontRatioL = 10 Or Define.gintFontRatioL = 7 Then Option4(Define.gintFontRatioL).Checked = True
        LowPer = 20 + 2 * (10 - Define.gintFontRatioL)
        DialogDesigner.DialogDesign(Me, 554, 500, 800, 800, chkSenPrn3, _comSenPrn3_4, Define.gintFontRatioL, Define.gintLesson, New Task(AddressOf frmLSortchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True) '最後にBooleanでCmdを表示する非表示にする
    End Sub

    ''' <summary>
    ''' Records each subject's checked state in FLG, then commits only when closetype is not 2. A
    ''' close through the title bar keeps the value set in Load and so discards the changes.
    ''' </summary>
    Private Sub frmLSort_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.SuspendLayout()
        Dim i As Integer
        For i = 1 To Define.gintLesson
            If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintPrnOptSen(i).FLG = 1
            Else
                prin.gintPrnOptSen(i).FLG = 0
            End If
        Next i
        Dim j As Integer '20170307
        If closetype = 2 Then GoTo EXI_TNA_SBJ2
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        Define.gintUpdateFlg = 1 '018 UPDATE FLAG ON
        ItteModosi.sItteL(0) 'コンボボックスにセットする
        ItteModosi.ItteCountMAX = ItteModosi.ItteCount '-----18.11.19 add
        ' Clones wkLesson into Define.Lesson so the live list does not share entries with the
        ' working copy.
        For j = 0 To Define.gintLesson
            '20170307
            Define.Lesson(j) = Define.tLesClones(Define.wkLesson(j))
        Next j
EXI_TNA_SBJ2:
    End Sub
    ''' <summary>
    ''' Tag holds the ratio (7, 10 or 13). PageMax here is the width of all columns plus a margin,
    ''' divided by the form width times 15, plus one. For 50 subjects at LowPer 20 and a width of
    ''' 554: 3 columns give 5100 + 1668 = 6768, 6768 / 8310 + 1 is about 1.81, so PageMax is 1.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'ラジオボタン選択時に文字サイズを変更して再配置
        ' Unchecking a radio button also raises this event; only the newly checked button acts.
        If eventSender.Checked Then
            Define.gintFontRatioL = eventSender.Tag

            SaveSetting("belneDexT", "SIZE", "FontRatioL", Define.gintFontRatioL)
            LowPer = 20 + 2 * (10 - Define.gintFontRatioL)
            PageMax = Int(((Int(Define.gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            frmLSort_Paint(Me)

        End If
    End Sub
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static inEnter As Boolean
        Dim Index As Integer = eventSender.Tag
        If Not Me.Enabled Then Exit Sub
        '*155初期値未設定対策
        If inEnter Then Exit Sub

        inEnter = True
        MainAndSub.Text_Sel(txtSenPrin(Index))
        inEnter = False
    End Sub
    ''' <summary>
    ''' Enter commits the typed rank. Esc puts back the stored rank and then commits, which leaves
    ''' the order unchanged. KeyChar 0 with Handled stops the key reaching the box.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        '------------------------------------------------------------------------------
        'Enterキー
        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            'Escキー
        ElseIf KeyAscii = 27 Then
            txtSenPrin(Index).Text = (prin.gintPrnOptSen(Index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the typed rank and then reorders. The static flag blocks re-entry while
    ''' gintPrnOptSENR redraws the boxes.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static inLeave As Boolean
        Dim Index As Integer = eventSender.Tag
        If Not Me.Enabled Then Exit Sub
        If inLeave Then Exit Sub

        inLeave = True



        ' Full-width digits become half-width here, so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)
        '＊＊＊＊＊074科目設定の順番

        If txtSenPrin(Index).Text = "" Then txtSenPrin(Index).Text = (prin.gintPrnTjunMax)
        If Val(txtSenPrin(Index).Text) > Define.gintLesson Then txtSenPrin(Index).Text = (prin.gintPrnTjunMax)
        If Val(txtSenPrin(Index).Text) <= 0 Then txtSenPrin(Index).Text = "1"
        gintPrnOptSENR(Index)


        inLeave = False

    End Sub

    ''' <summary>
    ''' Disposes every checkbox and rank box, the slot 0 template included, so the next Load
    ''' rebuilds them.
    ''' </summary>
    Private Sub frmLSort_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Array.ForEach(Me.chkSenPrn3, Sub(cBX) cBX.Dispose())
        Array.ForEach(Me.txtSenPrin, Sub(tBX) tBX.Dispose())
        GC.Collect()
    End Sub
End Class

''' <summary>
''' Shows one check box per teacher, with a rank box beside it, so the user can choose teachers and
''' put them in order. Checking a box gives that teacher the next free rank. Unchecking it closes
''' the gap in the ranks. Typing a number moves the teacher to that rank and shifts the others. The
''' search command and the two filter combos only tick boxes, so they go through the same check
''' handler. On close with the OK result, the chosen flags and ranks are copied into
''' `prin.WKintPrnOptTeach`, the lesson form is refreshed and `frmJLessonDSEL` is shown modally.
''' Text size and paging are recomputed through `DialogDesigner.DialogDesign` and
''' `frmJTeachDSELchkbox`.
''' </summary>
Public Class frmJTeachDSEL

    ''' <summary>
    ''' How the form is closing, read by FormClosing: 1 after OK hands the selection on, 2 (the
    ''' default, also used by the window's own close) only refreshes the lesson form and re-enables
    ''' the main window, and -1 cancels the next close attempt once.
    ''' </summary>
    Dim closetype As Integer = 2

    Private WidthMax As Integer      'チェックボックスの最大幅を示す為のカウンター
    Private PagePer As Integer       '生成されたチェックボックスが何本で１ページになるかを示す為
    Private PageMax As Integer       '全体で何ページ存在するかを示す
    Private PageLow As Integer       '生成されたカウンタボックスの最低本数（標準表示本数)
    Private PageNow As Integer       '現在何ページ目かを示す

    Dim LowPer As Integer                'チェックボックスの高さが標準の幅に対し何パーセントかを示す（文字サイズに応じ編可’）
    Dim teaRes As Integer ' 作成した教科書解答と挿入を指定された解答が先頭行からn行目と指定される場所の履行n-1
    ''' <summary>
    ''' Highest rank handed out so far; a newly checked teacher without a rank gets this plus one,
    ''' and typed ranks are clamped to it.
    ''' </summary>
    Dim intTjunMax As Integer ' 登録されている先生同士の最大指定順位が何であるかを示す全削除時に使用する

    Private Shared _instance As frmJTeachDSEL

    'UPGRADE_WARNING: Arrays in structure chkSenPrn1 may need to be initialized before they can be used. 
    Public chkSenPrn1() As System.Windows.Forms.CheckBox     '対象を指定する為のチェックボックス
    'UPGRADE_WARNING: Arrays in structure comSenPrn1 may need to be initialized before they can be used. 
    Public comSenPrn1() As System.Windows.Forms.Button       'OK・キャンセル・全選択・全抹消ボタンの配列（０から３までで設定している) 
    'UPGRADE_WARNING: Arrays in structure txtSenPrin may need to be initialized before they can be used. 
    Public txtSenPrin() As REMOVEcrlfTextBox           '使用順位表示ボックス
    'UPGRADE_WARNING: Arrays in structure Option4 may need to be initialized before they can be used. 
    Public Option4() As System.Windows.Forms.RadioButton       '文字サイズ指定スイッチ

    Public Shared ReadOnly Property Instance As frmJTeachDSEL
        Get
            ' A fresh form is built when none exists yet or the previous one was disposed after
            ' closing, so callers always get a usable instance.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmJTeachDSEL()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Moves teacher iTD from its stored rank to the number typed in its box and shifts only
    ''' checked teachers in between, keeping the ranks a gapless sequence. Example with ranks A1 B2
    ''' C3 D4 and D typed as 2: B and C become 3 and 4, then D becomes 2.
    ''' </summary>
    Private Sub gintSenTeachR(ByVal iTD As Integer)

        Dim iSTR As Integer
        Dim iFIN As Integer
        Dim o As Integer
        ' The teacher's own old rank lies outside each shifted range (excluded by the strict
        ' bound), so only the others move in the loop and its new rank is written afterwards.
        If prin.gintSenTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then '順位の数字が減った
            iSTR = CInt(Val(txtSenPrin(iTD).Text))
            iFIN = prin.gintSenTeach(iTD).iJUN
            For o = 1 To Define.gintTeach
                If prin.gintSenTeach(o).FLG = 1 Then
                    If prin.gintSenTeach(o).iJUN >= iSTR And prin.gintSenTeach(o).iJUN < iFIN Then
                        prin.gintSenTeach(o).iJUN = prin.gintSenTeach(o).iJUN + 1
                        txtSenPrin(o).Text = CStr(prin.gintSenTeach(o).iJUN)
                    End If
                End If
            Next o
            ' Raising a rank mirrors this: with A1 B2 C3 D4 and B typed as 4, C and D drop to 2
            ' and 3, then B becomes 4.
            prin.gintSenTeach(iTD).iJUN = iSTR
        ElseIf prin.gintSenTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then '順位の数字が増えた
            iSTR = prin.gintSenTeach(iTD).iJUN
            iFIN = CInt(Val(txtSenPrin(iTD).Text))
            For o = 1 To Define.gintTeach
                If prin.gintSenTeach(o).FLG = 1 Then
                    If prin.gintSenTeach(o).iJUN > iSTR And prin.gintSenTeach(o).iJUN <= iFIN Then
                        prin.gintSenTeach(o).iJUN = prin.gintSenTeach(o).iJUN - 1
                        txtSenPrin(o).Text = CStr(prin.gintSenTeach(o).iJUN)
                    End If
                End If
            Next o
            prin.gintSenTeach(iTD).iJUN = iFIN
        End If
    End Sub
    ''' <summary>
    ''' Takes teacher iTD out of the ranking: its rank and flag are cleared, every entry at or above
    ''' the removed rank drops by one, and intTjunMax is recomputed as the largest remaining rank.
    ''' Example: ranks 1, 2, 3 with rank 2 removed leave 1 and 2, and the maximum becomes 2.
    ''' </summary>
    Private Sub gintSenTeachD(ByVal iTD As Integer)
        Dim o As Integer
        Dim sTMP As Integer


        ' The old rank is saved before being zeroed, so the teacher itself is no longer caught by
        ' the shift below.
        sTMP = prin.gintSenTeach(iTD).iJUN
        prin.gintSenTeach(iTD).iJUN = 0
        prin.gintSenTeach(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        Dim intJUN As Integer = 0
        For o = 1 To Define.gintTeach
            ' Unlike the reorder, this shift does not look at FLG.
            If sTMP <= prin.gintSenTeach(o).iJUN Then
                prin.gintSenTeach(o).iJUN = prin.gintSenTeach(o).iJUN - 1
                txtSenPrin(o).Text = CStr(prin.gintSenTeach(o).iJUN)
            End If
            If prin.gintSenTeach(o).iJUN > intJUN Then
                intJUN = prin.gintSenTeach(o).iJUN
            End If
        Next o
        ' Because the maximum is rebuilt from the loop, the next checked teacher is numbered
        ' straight after the highest rank still in use.
        intTjunMax = intJUN   '新しい純位の最大値を登録
    End Sub

    ''' <summary>
    ''' Every check-box change, whether from a click or set in code by search, combo, select-all or
    ''' the rank box, ends here, which keeps the flag, the rank and the rank box in step.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer

        'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Index = eventSender.Tag
        ' Index 0 is the template box from the designer, not a teacher, so changes on it are
        ' ignored.
        If Index = 0 Then Exit Sub   '初期化による処理移行時にTAG未定で呼ばれることを回避
        With chkSenPrn1(Index)
            ' Re-checking a teacher that still holds a rank keeps that rank instead of appending a
            ' new one.
            If .CheckState = CheckState.Checked Then    '新しい順位の追加
                prin.gintSenTeach(Index).FLG = 1
                If prin.gintSenTeach(Index).iJUN > 0 Then
                    txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
                Else
                    ' Example: with ranks 1 to 3 in use, the newly checked teacher gets 4.
                    intTjunMax = intTjunMax + 1
                    prin.gintSenTeach(Index).iJUN = intTjunMax
                    txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
                End If

            Else                      '解除 
                gintSenTeachD(Index)
            End If
        End With
        System.Windows.Forms.Application.DoEvents() '00/09/18 追加

    End Sub

    ''' <summary>
    ''' Checks every teacher whose strZoku2 contains the chosen entry's text, after an OK/Cancel
    ''' confirmation; each check then assigns ranks in teacher order through the check handler.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Dim NetRes As Integer
        Dim pJUGYOsTEACH As Integer

        Dim rtn As Integer
        ' Load disables the combo while filling it and selecting the placeholder, so those
        ' programmatic selections do nothing here.
        If Combo1.Enabled = False Then Exit Sub 'この行が影響を及ぼしていて生成時の呼び出しが出来ないのか！　Combo生成時とイベントプロシージャ呼び出しの２回呼ばれている
        NetRes = 2
        ' Indexes 0 and 1 are not filters: Load inserts the placeholder caption at 1 and selects
        ' it.
        If Combo1.SelectedIndex > 1 Then
            rtn = MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
            Select Case rtn
                Case MsgBoxResult.Ok
                    NetRes = 0
                    For pJUGYOsTEACH = 1 To Define.gintTeach
                        ' The match is a case-insensitive substring test on the trimmed entry
                        ' text. Unlike the grade combo, this one also checks disabled boxes.
                        If InStr(1, Define.Teach(pJUGYOsTEACH).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then '対比
                            chkSenPrn1(pJUGYOsTEACH).CheckState = CheckState.Checked
                            NetRes = 1
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Same flow as the subject combo, but matching strZoku1, and only boxes that are enabled
    ''' (teachers used in a lesson) are checked.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim pJUGYOsTEACH As Integer
        Dim NetRes As Integer

        Dim rtn As Integer

        If Combo2.Enabled = False Then Exit Sub 'この行が影響を及ぼしていて生成時の呼び出しが出来ないのか！　Combo生成時とイベントプロシージャ呼び出しの２回呼ばれている
        NetRes = 2
        If Combo2.SelectedIndex > 1 And Combo2.Enabled Then
            rtn = MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
            Select Case rtn
                Case MsgBoxResult.Ok
                    NetRes = 0
                    For pJUGYOsTEACH = 1 To Define.gintTeach
                        If InStr(1, Define.Teach(pJUGYOsTEACH).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
                            If chkSenPrn1(pJUGYOsTEACH).Enabled = True Then
                                chkSenPrn1(pJUGYOsTEACH).CheckState = CheckState.Checked
                                NetRes = 1
                            End If
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If
        ' NetRes stays 2 on Cancel or on a placeholder entry, so the not-found notice appears only
        ' after an OK that matched no enabled teacher.
        If NetRes = 0 Then MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        'HTMLヘルプ対応(DATE:2005/12/02 VER:2003.50)
        Call MainAndSub.subHELPOpen("html/05045m9g.htm")
    End Sub
    ''' <summary>
    ''' Asks for a text and checks every teacher whose trimmed name contains it; each check goes
    ''' through the check handler, which assigns ranks.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Dim inpsen As String
        Dim NovFound As Integer
        Dim k As Integer
        ' Static flag blocks a second click from re-entering while the input box is open; every
        ' exit path passes through the label that clears it.
        Static fSelSENCount As Boolean   'クリック連続を防ぐ
        If fSelSENCount Then Exit Sub
        fSelSENCount = True

        On Error Resume Next

        If Define.gintTeach <= 0 Then GoTo exit_command5
        NovFound = 0
        inpsen = FenteRio.InhInputBox("検索する先生名称を入力してください" & Chr(13) & Chr(13) & "名称に検索文字列が含まれる先生にチェックをつけます", "先生名称の検索", "", -1, -1)
        If inpsen = "" Then
            GoTo exit_command5
        End If
        '
        For k = 1 To Define.gintTeach
            ' Teachers already checked are set to Checked again, which raises no change, so their
            ' ranks stay as they are.
            If (InStr(Trim(Define.Teach(k).strName), Trim(inpsen)) <> 0) Then
                NovFound = 1
                chkSenPrn1(k).CheckState = CheckState.Checked
            End If
        Next k
        '00/08/26 未検出に関する警報メッセージの追加
        If NovFound = 0 Then MsgBox("[" & inpsen & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
exit_command5:
        fSelSENCount = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' One handler serves all six buttons and uses each button's Tag as its role. Tag 5 has no case
    ''' here and only pumps messages.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
        Dim Index As Integer
        Dim nRtn As Integer
        Dim j As Integer
        Dim chkCount As Integer

        'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'

        Index = eventSender.Tag
        Select Case Index
            Case 0 'コマンドボタン０・次へボタン（ＯＫボタン)
                chkCount = 0
                For j = 1 To Define.gintTeach
                    If chkSenPrn1(j).CheckState = CheckState.Checked Then chkCount += 1
                Next j
                ' OK is refused when no box is checked; the same check is repeated in FormClosing
                ' for the OK path.
                If chkCount = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                End If

                ' Closing with type 1 makes FormClosing store the selection and open the next
                ' dialog.
                closetype = 1
                Me.Close()
            Case 1 'コマンドボタン１・取り消しボタン
                ' The prompt offers only Yes and No, so No leaves the form open with closetype -1,
                ' and Yes closes without handing on the selection.
                nRtn = MsgBox("授業の削除を終わりますか", MsgBoxStyle.YesNo, "授業の削除")
                Select Case nRtn
                    Case MsgBoxResult.No
                        closetype = -1
                    Case MsgBoxResult.Cancel
                        closetype = -1
                    Case MsgBoxResult.Ok
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                End Select

            Case 2 'コマンドボタン２・選別抽出項目すべて選択ボタン
                For j = 1 To Define.gintTeach
                    ' Select-all skips disabled boxes, so only teachers used in some lesson are
                    ' added; clear-all below unchecks every box.
                    If chkSenPrn1(j).Enabled = True Then chkSenPrn1(j).CheckState = CheckState.Checked
                Next j

            Case 3 'コマンドボタン３選別抽出すべて未選択ボタン
                For j = 1 To Define.gintTeach
                    chkSenPrn1(j).CheckState = CheckState.Unchecked
                Next j

            ' Pages through the boxes: hides the current page, advances, and shows the next.
            ' Example with PagePer 40: page 1 shows teachers 1 to 40 and page 2 shows 41 to 80;
            ' the last page stops at gintTeach.
            Case 4 'コマンドボタン４・余白（右上）ファンクションテストボタン(非表示)
                For j = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If j > Define.gintTeach Then Exit For
                    chkSenPrn1(j).Visible = False
                    txtSenPrin(j).Visible = False
                Next j
                PageNow = PageNow + 1
                ' Past the last page it wraps to page 1.
                If PageMax < PageNow Then PageNow = 1
                For j = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If j > Define.gintTeach Then Exit For
                    chkSenPrn1(j).Visible = True
                    txtSenPrin(j).Visible = True
                Next j
                System.Windows.Forms.Application.DoEvents() '00/09/15 追加
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub frmJTeachDSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim pJUGYOsTEACH As Integer
        ' Sized to 13 so that the font ratio values 7, 10 and 13 index their own radio buttons
        ' directly.
        ReDim Option4(13)
        Option4(7) = _Option4_7
        Option4(10) = _Option4_10
        Option4(13) = _Option4_13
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
        CntMake.CheckBoxARM(chkSenPrn1, Define.gintTeach)
        CntMake.TextBoxARM(txtSenPrin, Define.gintTeach)
        ' Slot 0 holds the designer's template controls, whose font, height and width are the base
        ' the layout scales from; teachers use slots 1 to gintTeach.
        chkSenPrn1(0) = _chkSenPrn1_0
        txtSenPrin(0) = _txtSenPrin_0
        ' ReDim without Preserve discards the flags and ranks left by an earlier showing, so every
        ' opening starts with nothing selected.
        ReDim prin.gintSenTeach(Define.gintTeach + 1)
        comSenPrn1(5).Visible = False
        ' Each combo is disabled while it is filled and set to its placeholder, so its selection
        ' handler ignores those changes, and it is re-enabled afterwards.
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
        ' The saved size comes from the registry, defaulting to 10; only 7, 10 and 13 tick a radio
        ' button.
        Define.gintFontRatioT = CShort(GetSetting("belneDexT", "SIZE", "FontRatioT", "10"))
        Select Case Define.gintFontRatioT
            Case 7, 10, 13 : Option4(Define.gintFontRatioT).Checked = True
        End Select
        ' In the layout LowPer serves as boxes per column: 26 at size 7, 20 at size 10, 14 at size
        ' 13.
        LowPer = 20 + 2 * (10 - Define.gintFontRatioT)

        Select Case prin.gintPrnBANGO
            Case 1  '順次番号講師
            Case 4  '順次番号講師

            Case 7
            Case 41
                ' Only for print number 41 is the extra button shown and the help button moved;
                ' the other cases listed do nothing.
                Command1.Left = 360
                comSenPrn1(5).Visible = True
        End Select
        PageNow = 1
        ' The layout values are passed along with a task that runs the per-box layout with
        ' firsttime True, which disables every box.
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New Task(Sub() frmJTeachDSELchkbox(True)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        ' Re-enables only the teachers that appear as CRLT(0).intT of some lesson; numbers outside
        ' 1 to gintTeach are skipped so they cannot index past the arrays.
        For pJUGYOsTEACH = 1 To Define.gintJyugyo  '03/02/14追加 修正のみ表示されていることを無効化
            If Define.JUGYO(pJUGYOsTEACH).CRLT(0).intT > 0 And Define.JUGYO(pJUGYOsTEACH).CRLT(0).intT <= Define.gintTeach Then
                chkSenPrn1(Define.JUGYO(pJUGYOsTEACH).CRLT(0).intT).Enabled = True    '03/02/14追加 修正のみ表示されていることを無効化
                txtSenPrin(Define.JUGYO(pJUGYOsTEACH).CRLT(0).intT).Enabled = True    '03/02/14追加 修正のみ表示されていることを無効化
            End If
        Next

        Me.Controls.AddRange(chkSenPrn1)
        Me.Controls.AddRange(txtSenPrin)

        ' Handlers are attached after the boxes are filled and laid out.
        Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
        Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)

    End Sub

    ''' <summary>
    ''' Lays out, sizes, colours and fills each teacher's check box and rank box for the current
    ''' page and text size. firsttime disables them, for Load to re-enable selectively. A repaint
    ''' passes False, so enabled states survive.
    ''' </summary>
    Private Sub frmJTeachDSELchkbox(ByVal firsttime As Boolean)
        Dim pJUGYOsTEACH As Integer

        For pJUGYOsTEACH = 1 To Define.gintTeach
            If Define.gintTColorFlg = 0 Then chkSenPrn1(pJUGYOsTEACH).ForeColor = System.Drawing.ColorTranslator.FromOle(CInt(&H80000012))
            If Define.gintTColorFlg <> 0 Then chkSenPrn1(pJUGYOsTEACH).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(pJUGYOsTEACH).lngColor)

            ' チェックボックスの表示位置を設定し直す修正に際し処理を変更する
            chkSenPrn1(pJUGYOsTEACH).Top = CInt((1 / 15) * ((((pJUGYOsTEACH - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 750) / Define.GSngSysFntHRatio)
            ' Column is the position on the page divided by LowPer. Since True is -1, size 7
            ' divides by LowPer - 1. Example at LowPer 20, column 1: (1700 + 700) / 15 = 160.
            chkSenPrn1(pJUGYOsTEACH).Left = CInt((1 / 15) * (Int(((pJUGYOsTEACH - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (Define.gintFontRatioT = 7)) * 20 + 700) / Define.GSngSysFntHRatio)
            chkSenPrn1(pJUGYOsTEACH).Text = Trim(Define.Teach(pJUGYOsTEACH).strName)
            ' A box is visible only when the page it falls on, Int((n - 1) / PagePer) + 1, is the
            ' current page.
            chkSenPrn1(pJUGYOsTEACH).Visible = (Int((pJUGYOsTEACH - 1) / PagePer) + 1 = PageNow) '書く部分をページ指定部分に保存
            If firsttime Then chkSenPrn1(pJUGYOsTEACH).Enabled = False '03/02/14追加"
            chkSenPrn1(pJUGYOsTEACH).TabIndex = pJUGYOsTEACH
            chkSenPrn1(pJUGYOsTEACH).Height = 13 '00/10/03 追加

            txtSenPrin(pJUGYOsTEACH).Font = FenteRio.NFontSize(txtSenPrin(pJUGYOsTEACH).Font, txtSenPrin(0).Font.SizeInPoints * Define.gintFontRatioT / 10) '04/08/03　挿入
            txtSenPrin(pJUGYOsTEACH).Height = CInt(txtSenPrin(0).Height * Define.gintFontRatioT / 10)
            txtSenPrin(pJUGYOsTEACH).Width = CInt(txtSenPrin(0).Width * (10 + Define.gintFontRatioT) / 20)
            chkSenPrn1(pJUGYOsTEACH).Font = FenteRio.NFontSize(chkSenPrn1(pJUGYOsTEACH).Font, chkSenPrn1(0).Font.SizeInPoints * Define.gintFontRatioT / 10) '04/08/03　挿入
            chkSenPrn1(pJUGYOsTEACH).Height = CInt(chkSenPrn1(0).Height * Define.gintFontRatioT / 10)
            ' True is -1, so these terms add 50 twips off size 10 and another 280 at size 13.
            ' Example with a base width of 100 at size 13: (1950 + 50 + 280) / 15 = 152.
            chkSenPrn1(pJUGYOsTEACH).Width = CInt((1 / 15) * (15 * chkSenPrn1(0).Width * Define.gintFontRatioT / 10 - (Define.gintFontRatioT <> 10) * 50 - (Define.gintFontRatioT = 13) * 280))
            ' Long names get a tooltip with the full name and a font 2 points smaller, and names
            ' of nine or more characters lose another 1.5 points.
            If Len(Trim(Define.Teach(pJUGYOsTEACH).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(pJUGYOsTEACH), Trim(Define.Teach(pJUGYOsTEACH).strName))
                chkSenPrn1(pJUGYOsTEACH).Font = FenteRio.NFontSize(chkSenPrn1(pJUGYOsTEACH).Font, chkSenPrn1(pJUGYOsTEACH).Font.SizeInPoints - 2)
                If Len(Trim(Define.Teach(pJUGYOsTEACH).strName)) >= 9 Then
                    chkSenPrn1(pJUGYOsTEACH).Font = FenteRio.NFontSize(chkSenPrn1(pJUGYOsTEACH).Font, chkSenPrn1(pJUGYOsTEACH).Font.SizeInPoints - 1.5)
                End If
            End If

            txtSenPrin(pJUGYOsTEACH).Top = CInt((1 / 15) * ((((pJUGYOsTEACH - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 750) / Define.GSngSysFntHRatio)
            ' Each rank box sits directly left of its check box, on the same row.
            txtSenPrin(pJUGYOsTEACH).Left = chkSenPrn1(pJUGYOsTEACH).Left - txtSenPrin(pJUGYOsTEACH).Width '00/10/03 追加
            txtSenPrin(pJUGYOsTEACH).Visible = (Int((pJUGYOsTEACH - 1) / PagePer) + 1 = PageNow) '00/09/12 追加
            If firsttime Then txtSenPrin(pJUGYOsTEACH).Enabled = False
            txtSenPrin(pJUGYOsTEACH).TabIndex = pJUGYOsTEACH
            ' This second height assignment overrides the one above.
            txtSenPrin(pJUGYOsTEACH).Height = CInt(15 * Define.gintFontRatioT / 10 / Define.GSngSysFntHRatio)


            ' A stored rank outside 1 to gintTeach is reset to 0 and shown blank.
            If prin.gintSenTeach(pJUGYOsTEACH).iJUN > 0 And prin.gintSenTeach(pJUGYOsTEACH).iJUN <= Define.gintTeach Then
                txtSenPrin(pJUGYOsTEACH).Text = CStr(prin.gintSenTeach(pJUGYOsTEACH).iJUN)
            Else
                prin.gintSenTeach(pJUGYOsTEACH).iJUN = 0
                txtSenPrin(pJUGYOsTEACH).Text = ""
            End If
            ' The check state comes from FLG (0 unchecked, 1 checked).
            chkSenPrn1(pJUGYOsTEACH).CheckState = prin.gintSenTeach(pJUGYOsTEACH).FLG
        Next pJUGYOsTEACH

    End Sub

    ''' <summary>
    ''' Reruns the full layout after a text-size change, keeping enabled states, with layout
    ''' suspended so the controls update in one pass.
    ''' </summary>
    Private Sub frmJTeachDSEL_Paint(ByVal eventSender As System.Object)
        Me.SuspendLayout()
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New Task(Sub() frmJTeachDSELchkbox(False)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Runs on every close. It first writes each box's state into FLG; only closetype 1 passes the
    ''' selection on.
    ''' </summary>
    Private Sub frmJTeachDSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim pJUGYOsTEACH As Integer
        Dim chkcount As Integer

        ' The cancel path gets one cancelled close, then reverts to the default type.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If
        chkcount = 0
        For pJUGYOsTEACH = 1 To Define.gintTeach
            If chkSenPrn1(pJUGYOsTEACH).CheckState = CheckState.Checked Then
                prin.gintSenTeach(pJUGYOsTEACH).FLG = 1
                chkcount += 1
            Else
                prin.gintSenTeach(pJUGYOsTEACH).FLG = 0
            End If
        Next pJUGYOsTEACH
        ' A plain close only redraws the lesson form and re-enables the main window.
        If closetype = 2 Then
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            mdi2020.Instance.Enabled = True
        Else
            ' Clearing every box after OK keeps the form open here as well.
            If chkcount = 0 Then
                MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                eventArgs.Cancel = True
                Exit Sub

            End If

            ' Teachers with a rank are cloned with iNum set to their own number; the others get
            ' flag and number 0.
            ReDim prin.WKintPrnOptTeach(Define.gintTeach + 1)
            For pJUGYOsTEACH = 1 To Define.gintTeach
                If prin.gintSenTeach(pJUGYOsTEACH).iJUN > 0 Then
                    prin.WKintPrnOptTeach(pJUGYOsTEACH) = prin.gintSenTeach(pJUGYOsTEACH).Clones()
                    prin.WKintPrnOptTeach(pJUGYOsTEACH).iNum = pJUGYOsTEACH
                Else
                    prin.WKintPrnOptTeach(pJUGYOsTEACH).FLG = 0
                    prin.WKintPrnOptTeach(pJUGYOsTEACH).iNum = 0
                End If
            Next
            Define.intTjunMaxMAX = intTjunMax
            ' Slot 0 of the copy carries the highest rank, as does intTjunMaxMAX.
            prin.WKintPrnOptTeach(0).iNum = intTjunMax '一旦退避する
            Me.Visible = False
            frmJyugyo.Instance.grdJyu_ALL()
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            ' The next dialog is modal, so this close finishes only after it returns.
            frmJLessonDSEL.Instance.ShowDialog(mdi2020.Instance)
        End If
        System.Windows.Forms.Application.DoEvents() 'この１行はエラー時の復帰の為　エラー検出時速やかに復帰する為
    End Sub
    ''' <summary>
    ''' The size buttons fire when one loses its check as well, hence the Checked test below.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
        'UPGRADE_WARNING: Control Option4 can be accessed with an index. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFD0B1-87B6-4EDD-92FB-25B55A50FDBF"'
        'UPGRADE_WARNING: Couldn't resolve default property of object Option4().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If eventSender.Checked Then
            'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            ' The button losing its check also fires this handler, but only the checked one gets
            ' here. Its Tag is the size itself.
            Define.gintFontRatioT = eventSender.Tag
            ' The chosen size is saved at once, so the next Load reads it back.
            SaveSetting("belneDexT", "SIZE", "FontRatioT", CStr(Define.gintFontRatioT))
            LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
            ' Pages needed for the column count at the new size. Example: 50 teachers at LowPer 20
            ' give 3 columns, (5100 + 1668) / (15 × 554) ≈ 0.81 for a form width of 554, and
            ' Int(0.81 + 1) = 1 page.
            PageMax = CInt(Int(((Int(Define.gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1))
            frmJTeachDSEL_Paint(Me)
        End If
    End Sub
    'UPGRADE_WARNING: Event txtSenPrin.Enter may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim Index As Integer = eventSender.Tag
        ' Static guard against re-entry while this handler's work raises further events.
        Static fSELECT As Boolean '03/10/18 追加
        If fSELECT = True Then Exit Sub
        fSELECT = True                 '03/10/18 追記
        ' Entering an empty rank box checks the teacher, which gives it the next rank through the
        ' check handler.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = CheckState.Checked
        End If
        ' Removing the default buttons lets Enter and Esc reach the rank box's KeyPress instead of
        ' pressing OK or cancel; Leave restores them.
        Me.AcceptButton = Nothing '00/10/03 追加
        Me.CancelButton = Nothing '00/10/03 追加
        MainAndSub.Text_Sel(txtSenPrin(Index))
        fSELECT = False                 '03/10/18 追記
        System.Windows.Forms.Application.DoEvents() '00/10/03 追加
    End Sub

    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim Index As Integer = eventSender.Tag
        ' Enter applies the typed rank at once via the Leave logic and moves focus to OK; the
        ' Leave raised by that focus change finds the rank already stored and changes nothing.
        If KeyAscii = 13 Then 'リターンキー
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        ElseIf KeyAscii = 27 Then 'エスケープキー
            txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        End If
        ' Setting the key to 0 and Handled stops Enter and Esc reaching the box as characters.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Validates the typed rank when the box loses focus and applies it through the reorder.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'UPGRADE_WARNING: Couldn't resolve default property of object eventSender.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim Index As Integer = eventSender.Tag
        Static fSELECT As Boolean '03/10/18 追加
        If fSELECT = True Then Exit Sub
        fSELECT = True                 '03/10/18 追記
        ' Narrow conversion turns full-width digits into ASCII so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow, 0)
        ' An emptied box unchecks the teacher, which removes its rank through the check handler.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            ' Example: with ranks up to 5, typing 9 becomes 5.
            If Val(txtSenPrin(Index).Text) > intTjunMax Then txtSenPrin(Index).Text = CStr(intTjunMax)
            ' A value below 1, or one that is not a number, puts back the stored rank.
            If Val(txtSenPrin(Index).Text) < 1 Then txtSenPrin(Index).Text = CStr(prin.gintSenTeach(Index).iJUN)
            ' Runs only after clamping, so the reorder always receives a rank between 1 and
            ' intTjunMax.
            gintSenTeachR(Index)
        End If

        Me.AcceptButton = comSenPrn1(0) '00/10/03 追加
        Me.CancelButton = comSenPrn1(1) '00/10/03 追加
        fSELECT = False                 '03/10/18 追記
        System.Windows.Forms.Application.DoEvents() '00/10/03 追加
    End Sub

    Private Sub frmJTeachDSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The arrays built in Load, template slot included, are disposed with the form, which is
        ' why Instance builds a new form the next time.
        Array.ForEach(Me.chkSenPrn1, Sub(cbox As CheckBox) cbox.Dispose())
        Array.ForEach(Me.txtSenPrin, Sub(tbox As REMOVEcrlfTextBox) tbox.Dispose())
    End Sub
End Class

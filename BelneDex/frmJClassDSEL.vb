' A dialog where the user ticks classes, and each ticked class gets an order number, before lesson
' records are deleted. Load builds one checkbox and one order textbox per class, lays them out in
' pages of PagePer, and shows the chosen teachers and lessons in LblTeach. Ticking, unticking and
' editing an order keep gintSenClass and intTjunMax in step, so the orders stay a run from 1 up to
' intTjunMax. The buttons set closetype, and FormClosing reads it to either just refresh the
' lesson grid or delete every JUGYO record whose class, lesson and teacher options are all
' flagged.
Option Strict Off
Option Explicit On

Public Class frmJClassDSEL
    Inherits System.Windows.Forms.Form
    Public chkSenPrn1() As System.Windows.Forms.CheckBox
    Public comSenPrn1() As System.Windows.Forms.Button
    Public txtSenPrin() As REMOVEcrlfTextBox

    ''' <summary>
    ''' 1 means Done was accepted and runs the deletion path in FormClosing. 2 closes with only a
    ''' grid refresh, which is also what happens when the window is closed directly. 3 makes
    ''' FormClosing cancel the close once and reset this to 2.
    ''' </summary>
    Dim closetype As Integer = 2

    ''' <summary>
    ''' These are passed to DialogDesigner.DialogDesign in Load. PageNow and PagePer then decide
    ''' which block of class indexes is visible, and PageMax is where page cycling wraps back to 1.
    ''' </summary>
    Dim WidthMax As Integer
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer

    Dim teaRes As Integer

    '会議用
    Dim intTjunMax As Integer
    ''' <summary>
    ''' Highest order number currently assigned; a newly ticked class without an order receives
    ''' intTjunMax + 1.
    ''' </summary>
    Dim kaigiCC As Integer
    Dim kaigiRR As Integer

    Private Shared _instance As frmJClassDSEL
    ''' <summary>
    ''' Returns the existing form unless it was never created or has been disposed, in which case a
    ''' new one is built.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmJClassDSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJClassDSEL()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Lists the selected teachers' names and then the selected lessons' names in LblTeach, joined
    ''' with "、". It enables a class's checkbox and textbox only when a JUGYO record for that class
    ''' has a teacher field equal to the teacher slot i and a lesson that is selected. Records whose
    ''' lesson or class index falls outside 1..gintLesson or 1..gintClass are skipped.
    ''' </summary>
    Private Sub subLblTeach()
        Dim i, k As Integer

        LblTeach.Text = " "

        For i = 1 To gintTeach
            If WKintPrnOptTeach(i).iNum > 0 Then
                LblTeach.Text = LblTeach.Text & Trim(Teach(WKintPrnOptTeach(i).iNum).strName) & "、"

                For k = 1 To gintJyugyo
                    If JUGYO(k).CRLT(0).intT = i Then
                        If JUGYO(k).CRLT(0).intL > 0 And JUGYO(k).CRLT(0).intL <= gintLesson Then
                            If WKintPrnOptLesson(JUGYO(k).CRLT(0).intL).iNum > 0 Then
                                If JUGYO(k).CRLT(0).intC > 0 And JUGYO(k).CRLT(0).intC <= gintClass Then
                                    chkSenPrn1(JUGYO(k).CRLT(0).intC).Enabled = True
                                    txtSenPrin(JUGYO(k).CRLT(0).intC).Enabled = True
                                End If
                            End If
                        End If
                    End If
                Next k
            End If
        Next i

        For i = 1 To gintLesson
            If WKintPrnOptLesson(i).iNum > 0 Then
                ' No separator is added after the lesson whose index equals the value stored in
                ' slot 0 of WKintPrnOptLesson.
                If i <> WKintPrnOptLesson(0).iNum Then
                    LblTeach.Text = LblTeach.Text & Trim(Lesson(WKintPrnOptLesson(i).iNum).strName) & "、"
                Else
                    LblTeach.Text = LblTeach.Text & Trim(Lesson(WKintPrnOptLesson(i).iNum).strName)
                End If
            End If
        Next i
    End Sub

    '画面上の順番を変更する
    Private Sub gintSenClassR(ByVal iTD As Integer)
        Dim j, intT1, intT2 As Integer

        ' Moves one class to the order typed in its box and shifts the classes in between by one.
        ' For example, with orders 1 to 4, moving the class at 4 to 2 turns 2 and 3 into 3 and 4.
        ' Moving a class from 1 to 3 turns 2 and 3 into 1 and 2. Only flagged classes are shifted,
        ' and their textboxes are rewritten to match.
        If gintSenClass(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            intT1 = Val(txtSenPrin(iTD).Text) '新しい値
            intT2 = gintSenClass(iTD).iJUN '元々の値

            For j = 1 To gintClass
                If gintSenClass(j).FLG = 1 Then
                    If gintSenClass(j).iJUN >= intT1 And gintSenClass(j).iJUN < intT2 Then
                        gintSenClass(j).iJUN = gintSenClass(j).iJUN + 1
                        txtSenPrin(j).Text = gintSenClass(j).iJUN
                    End If
                End If
            Next j
            gintSenClass(iTD).iJUN = intT1

        ElseIf gintSenClass(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            intT1 = gintSenClass(iTD).iJUN '元々の値
            intT2 = Val(txtSenPrin(iTD).Text) '新しい値

            For j = 1 To gintClass
                If gintSenClass(j).FLG = 1 Then
                    If gintSenClass(j).iJUN > intT1 And gintSenClass(j).iJUN <= intT2 Then
                        gintSenClass(j).iJUN = gintSenClass(j).iJUN - 1
                        txtSenPrin(j).Text = gintSenClass(j).iJUN
                    End If
                End If
            Next j
            gintSenClass(iTD).iJUN = intT2
        End If

    End Sub

    '変数の向こうに一個詰める
    Private Sub gintSenClassD(ByVal iTD As Integer)
        Dim iMax, i As Integer
        ' Removes a class from the ordering and closes the gap. With orders 1, 2, 3, removing 2
        ' turns 3 into 2. intTjunMax is then recomputed as the largest remaining order, here 2.
        iMax = gintSenClass(iTD).iJUN
        gintSenClass(iTD).iJUN = 0
        gintSenClass(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        intTjunMax = 0
        For i = 1 To gintClass
            If iMax <= gintSenClass(i).iJUN Then
                gintSenClass(i).iJUN = gintSenClass(i).iJUN - 1
                txtSenPrin(i).Text = gintSenClass(i).iJUN
            End If
            If gintSenClass(i).iJUN > intTjunMax Then
                intTjunMax = gintSenClass(i).iJUN
            End If
        Next i
    End Sub

    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The index comes from the control's Tag. Index 0 is the designer template and is ignored.
        Dim Index As Integer = eventSender.Tag
        If Index <> 0 Then
            'クラス用
            If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                gintSenClass(Index).FLG = 1
                ' A class that already has an order keeps it when re-ticked; otherwise it is
                ' appended after the current maximum.
                If gintSenClass(Index).iJUN > 0 Then
                    txtSenPrin(Index).Text = gintSenClass(Index).iJUN
                Else

                    '2000/01/25
                    intTjunMax = intTjunMax + 1

                    gintSenClass(Index).iJUN = intTjunMax

                    txtSenPrin(Index).Text = gintSenClass(Index).iJUN
                End If
            Else
                gintSenClassD(Index)
            End If

            Application.DoEvents()
        End If
    End Sub
    '選択された番号に該当する
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        ' Load disables Combo2 while it fills it and sets SelectedIndex, so this early exit stops
        ' the confirmation box from appearing during setup.
        If Not Combo2.Enabled Then Exit Sub

        Dim i, F As Integer
        F = 2
        ' Index 1 is the "学年指定" prompt inserted in Load, so only entries after it name a grade. F
        ' stays 2 when nothing is confirmed, which suppresses the not-found message; it becomes 0
        ' after OK and 1 once any class matches.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled Then
            Select Case MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case MsgBoxResult.Ok
                    F = 0  '見つかった場合の場合  '見つからなかったらはじく為
                    For i = 1 To gintClass
                        If Trim(Class_Renamed(i).strZoku1) = Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            ' Ticking here raises CheckStateChanged, so each matched class gets
                            ' the next order number. There is no Enabled test, so disabled classes
                            ' are ticked too.
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked  'チェックマークをより
                            F = 1 '2005/10/13
                        End If
                    Next i

                Case MsgBoxResult.Cancel

            End Select
        End If

        If F = 0 Then
            MsgBox("指定された学年の属性を持つクラスが見つかりませんでした。クラスの詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05045m9g.htm")
        Exit Sub

    End Sub
    '選択するをクリック時に同じ数のチェックボックスが選択されていない場合入力ができないのための対応
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click, _comSenPrn1_5.Click
        ' Button role is taken from Tag. 0 is Done, 1 is Cancel, 2 ticks all, 3 unticks all and 4
        ' cycles pages.
        Dim Index As Integer = eventSender.Tag
        Dim i, j As Integer

        Select Case Index
            Case 0
                '完了をおしたとき
                For j = 1 To gintClass
                    If chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked Then
                        i = i + 1 '見つかった場合
                    End If
                Next

                If i = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                End If

                ' closetype 1 sends FormClosing down the deletion path.
                closetype = 1
                '全て追加された時点で正常終了する
                Me.Close()
            Case 1
                'ｷｬﾝｾﾙを押したとき
                Dim cc As Integer

                cc = MsgBox("授業の削除を終わりますか", MsgBoxStyle.YesNo, "授業の削除")

                Select Case cc
                    Case MsgBoxResult.Ok
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Cancel
                        closetype = 3
                    Case MsgBoxResult.No
                        closetype = 3
                    Case MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                End Select

            Case 2
                '全て選択を押したとき
                For i = 1 To gintClass
                    If chkSenPrn1(i).Enabled Then
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next i
            Case 3
                '全て解除を押したとき
                For i = 1 To gintClass
                    ' Unticks every class, enabled or not; each untick goes through gintSenClassD
                    ' and renumbers the rest.
                    chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next i

            Case 4
                '表示頁切替を押したとき
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintClass Then
                        Exit For
                    End If
                    chkSenPrn1(i).Visible = False
                    txtSenPrin(i).Visible = False
                Next i

                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If

                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintClass Then
                        Exit For
                    End If
                    chkSenPrn1(i).Visible = True
                    txtSenPrin(i).Visible = True
                Next i

                Application.DoEvents()
        End Select

        Application.DoEvents()
    End Sub

    Private Sub frmJClassDSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ReDim chkSenPrn1(0)  'ﾁｪｯｸボックス
        ReDim comSenPrn1(5)    'ｺﾏﾝﾄﾞﾎﾞﾀﾝ
        ReDim txtSenPrin(0)   'テキストボックス

        CntMake.CheckBoxARM(chkSenPrn1, gintClass)
        CntMake.TextBoxARM(txtSenPrin, gintClass)


        ' Element 0 of each array is the designer-placed control. JClassDSELchkbox copies
        ' txtSenPrin(0)'s width to every order box.
        chkSenPrn1(0) = _chkSenPrn1_0
        comSenPrn1(0) = _comSenPrn1_0
        comSenPrn1(1) = _comSenPrn1_1
        comSenPrn1(2) = _comSenPrn1_2
        comSenPrn1(3) = _comSenPrn1_3
        comSenPrn1(4) = _comSenPrn1_4
        comSenPrn1(5) = _comSenPrn1_5
        txtSenPrin(0) = _txtSenPrin_0

        intTjunMax = 0

        ' A fresh gintSenClass array is made, so the orders start from what this new array holds
        ' on each load.
        ReDim gintSenClass(gintClass + 1)

        _comSenPrn1_5.Visible = False   '非表示

        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        '管理者のみ表示
        Select Case gintPrnBANGO

            Case 1
                '生徒用時間割
            Case 4
                '授業案作成用
            Case 7
                '座席表用

            Case 41
                ' Only when gintPrnBANGO is 41 is the sixth button shown, with Command1 moved to
                ' make room.
                Command1.Left = 360
                comSenPrn1(5).Visible = True  '表示
        End Select

        PageNow = 1
        DialogDesigner.DialogDesign(Me, 554, 500, 500, 800, chkSenPrn1, _comSenPrn1_4, 10, gintClass, New Task(Sub() JClassDSELchkbox()), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

        CntMake.ReduceTextLength(chkSenPrn1, 16)

        'チェックボックスと入力域を追加
        Me.Controls.AddRange(chkSenPrn1)
        Me.Controls.AddRange(txtSenPrin)

        ' The handlers are attached after the controls are added to the form.
        Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Handlers.ControlLeave(txtSenPrin, AddressOf txtSenPrin_Leave)
        Handlers.ControlEnter(txtSenPrin, AddressOf txtSenPrin_Enter)
        Handlers.ControlKeyPress(txtSenPrin, AddressOf txtSenPrin_KeyPress)


        teaRes = 1

        LblTeach.Text = " "

        subLblTeach()

        ' Reset last, so that the first class the user ticks gets order 1.
        intTjunMax = 0
    End Sub

    Private Sub JClassDSELchkbox()
        Dim i As Integer
        For i = 1 To gintClass
            '色設定
            If gintCColorFlg = 0 Then
                ' Uses one fixed colour unless gintCColorFlg asks for each class's own colour.
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(i).lngColor)
            End If
            'チェックボックスの
            chkSenPrn1(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer) Mod 20 + 1) * 280 + 1000) / GSngSysFntHRatio
            chkSenPrn1(i).Left = 0.06666666666666667 * ((Int(((i - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio
            chkSenPrn1(i).Text = Trim(Class_Renamed(i).strName)
            ' Visible only when the page containing index i is the current page.
            chkSenPrn1(i).Visible = (Int((i - 1) / PagePer) + 1) = PageNow
            chkSenPrn1(i).Enabled = False
            chkSenPrn1(i).TabIndex = i
            chkSenPrn1(i).Height = 13


            ' Names of 6 or more characters get a tooltip and a font 2 points smaller; names of 9
            ' or more shrink by a further 1.5 points.
            If Len(Trim(Class_Renamed(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Class_Renamed(i).strName))
                chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Class_Renamed(i).strName)) >= 9 Then
                    chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If
            End If

            'テキストボックスの
            txtSenPrin(i).Width = txtSenPrin(0).Width
            txtSenPrin(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer) Mod 20 + 1) * 280 + 1000) / GSngSysFntHRatio
            ' The order box sits directly to the left of its checkbox.
            txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width
            txtSenPrin(i).Visible = (Int((i - 1) / PagePer) + 1) = PageNow
            txtSenPrin(i).Enabled = False
            txtSenPrin(i).TabIndex = i
            txtSenPrin(i).Height = 13


            ' An order outside 1..gintClass is treated as no order and clears the flag.
            If gintSenClass(i).iJUN > 0 And gintSenClass(i).iJUN <= gintClass Then
                txtSenPrin(i).Text = gintSenClass(i).iJUN
                gintSenClass(i).FLG = 1
            Else
                gintSenClass(i).iJUN = 0
                gintSenClass(i).FLG = 0
                txtSenPrin(i).Text = ""
            End If

            ' FLG 0 or 1 maps directly onto Unchecked or Checked.
            chkSenPrn1(i).CheckState = gintSenClass(i).FLG
        Next i




    End Sub
    Private Sub frmJClassDSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim i, k, j, sw, intRmax As Integer
        sw = 0 '授業が1コマでも移動された場合 1にする

        intRmax = 0
        ' Flags are resynced from the checkboxes before closing, and intRmax counts how many are
        ' ticked.
        For i = 1 To gintClass
            If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                gintSenClass(i).FLG = 1
                intRmax = intRmax + 1
            Else
                gintSenClass(i).FLG = 0
            End If
        Next i

        If closetype = 2 Then
            mdi2020.Instance.Enabled = True '教科書選択をオンラインに

            frmJyugyo.Instance.grdJyu_ALL() '授業一覧設定

            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)

            Exit Sub
        ElseIf closetype = 3 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If

        If intRmax = 0 Then
            MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
            eventArgs.Cancel = True
            Exit Sub
        End If

        ' Choosing Cancel here still lets the form close, but only the grid is refreshed and
        ' nothing is deleted.
        If MsgBoxResult.Cancel = MsgBox("指定された条件の授業を削除します", MsgBoxStyle.OkCancel, "授業の削除") Then
            '教科選択ＯＬに
            mdi2020.Instance.Enabled = True
            frmJyugyo.Instance.grdJyu_ALL() '授業一覧設定
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            Exit Sub
        End If

        ' Classes with an order are copied into WKintPrnOptClass with iNum set to their class
        ' index. Slot 0 then carries the highest order.
        ReDim WKintPrnOptClass(gintClass + 1)
        For i = 1 To gintClass
            If gintSenClass(i).iJUN > 0 Then
                WKintPrnOptClass(i) = gintSenClass(i).Clones
                WKintPrnOptClass(i).iNum = i
            Else
                WKintPrnOptClass(i).FLG = 0
                WKintPrnOptClass(i).iNum = 0
            End If
        Next i

        If intTjunMax > intTjunMaxMAX Then intTjunMaxMAX = intTjunMax
        WKintPrnOptClass(0).iNum = intTjunMax


        TesuCNT = TesuCNT + 1   '２速性用

        ItteCount = ItteCount + 1
        'データ更新をしたかどうか
        gintUpdateFlg = 1


        sItteJ(0)

  
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""

        j = 0
        For k = 1 To gintJyugyo
            ' A record is deleted when its class, lesson and teacher option entries are all
            ' flagged. The records after it are shifted down one place, and k is stepped back so
            ' the record shifted into place is tested next. For example, with 5 records and record
            ' 2 matching, records 3 to 5 become 2 to 4 and the count drops to 4.
            If WKintPrnOptClass(JUGYO(k).CRLT(0).intC).FLG = 1 And WKintPrnOptLesson(JUGYO(k).CRLT(0).intL).FLG = 1 And WKintPrnOptTeach(JUGYO(k).CRLT(0).intT).FLG = 1 Then
                sw = 1

                If k < gintJyugyo Then
                    For j = k + 1 To gintJyugyo
                        JUGYO(j - 1) = tJYUGYOClones(JUGYO(j))
                    Next
                End If

                If k < gintJyugyo Then
                    gintJyugyo = gintJyugyo - 1
                    k = k - 1
                Else
                    gintJyugyo = gintJyugyo - 1
                    Exit For
                End If

            End If
        Next k

        ' The grid gets gintJyugyo + 2 rows.
        frmJyugyo.Instance.grdJyu.RowCount = gintJyugyo + 1  '表示部の行最大数を指定

        frmJyugyo.Instance.grdJyu.RowCount = frmJyugyo.Instance.grdJyu.RowCount + 1

        frmJyugyo.Instance.grdJyu_ALL() '授業一覧設定


        sJSSETALL(False)  '授業シンボル設定の変更
        sfrmPaintALL()

        mdi2020.Instance.Enabled = True '教科書選択をオンラインに
        ' sw stays 0 only when no record met all three conditions.
        If sw = 0 Then
            MsgBox("指定された条件を満たす授業が見つかりませんでした", MsgBoxStyle.OkOnly, "授業削除")

        End If

    End Sub


    Dim SenPrinEnterBusy As Boolean  'True:処理中(重複入力禁止)    False:処理終了
    '選択するチェックボックスを自動的にチェックし重複処理を禁止
    'このテキストボックスが入力できるようになったときに発生するイベント
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        ' Checking the box raises CheckStateChanged; SenPrinEnterBusy stops that chain from re-entering this
        ' handler.
        If SenPrinEnterBusy = True Then Exit Sub
        SenPrinEnterBusy = True
        ' An empty box gets an order by ticking its checkbox, which assigns the next number.
        If txtSenPrin(Index).Text = "" Then

            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
        'クラス用

        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing
        Text_Sel(txtSenPrin(Index))

        SenPrinEnterBusy = False

        Application.DoEvents()
    End Sub
    '文字数字以外はキー入力を無効 テキストボックスをキーが押された場合 
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        ' Enter commits the typed order through the Leave logic and moves focus to Done. Esc first
        ' restores the stored order. Setting KeyAscii to 0 marks the key handled so no character
        ' is inserted.
        If KeyAscii = 13 Then '(Enter) 13
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        ElseIf KeyAscii = 27 Then '(Esc)
            txtSenPrin(Index).Text = gintSenClass(Index).iJUN
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Dim SenPrinLeaveBusy As Boolean  'True:処理中(重複入力禁止)    False:処理終了

    'テキストボックスから使用されたときのイベント
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        ' This guards against re-entry while the handler is still running.
        If SenPrinLeaveBusy = True Then Exit Sub
        SenPrinLeaveBusy = True

        '2005/10/13
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow, &H0S)   'カナは半角

        ' An emptied box unticks the class, which removes its order through gintSenClassD.
        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            ' The typed order is clamped. With intTjunMax 4, typing 7 becomes 4, and typing 0
            ' reverts to the class's stored order. gintSenClassR then shifts the other classes
            ' around it.
            If Val(txtSenPrin(Index).Text) > intTjunMax Then
                txtSenPrin(Index).Text = intTjunMax
            ElseIf Val(txtSenPrin(Index).Text) < 1 Then
                txtSenPrin(Index).Text = gintSenClass(Index).iJUN
            End If
            Call gintSenClassR(Index)
        End If

        Me.AcceptButton = comSenPrn1(0)
        Me.CancelButton = comSenPrn1(1)

        SenPrinLeaveBusy = False

        Application.DoEvents()
    End Sub

    Private Sub frmJClassDSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Both arrays, including the designer template at index 0, are disposed when the form
        ' closes.
        Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
        Array.ForEach(txtSenPrin, Sub(tbox) tbox.Dispose())

    End Sub
End Class

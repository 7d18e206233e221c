' Lets the user choose which teachers to print and in what order. Each teacher's selection flag
' and order number are kept in prin.gintPrnOptTeach, and the highest assigned number in
' gintPrnTjunMax. Load builds one checkbox and one number box per teacher, repairs the stored
' order so the kept numbers start at 1 without gaps, and lays the controls out in pages. Ticking a
' box appends the teacher at max+1, unticking removes it and shifts the higher numbers down, and
' typing a number moves the teacher while the others shift to make room. Combos, buttons and a
' saved order file tick groups of teachers through the same path. On closing, the order is written
' back to the teacher records and into WKintPrnOptTeach for the next print step.
Option Strict Off
Option Explicit On

Public Class PrnFrm1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control arrays are filled in Load from the designer controls so the shared Click handlers
    ''' can index them by the sender's Tag.
    ''' </summary>
    Public Command3() As System.Windows.Forms.Button

    Public Command4() As System.Windows.Forms.Button

    ''' <summary>
    ''' One checkbox per teacher, indexed by teacher number 1..gintTeach; slot 0 holds the designer
    ''' checkbox.
    ''' </summary>
    Public chkSenPrn1() As System.Windows.Forms.CheckBox

    Public comSenPrn1() As System.Windows.Forms.Button

    ''' <summary>
    ''' Number boxes are paired with chkSenPrn1 by the same index; empty text means the teacher has
    ''' no print number.
    ''' </summary>
    Public txtSenPrin() As REMOVEcrlfTextBox

    ' 印刷を実行するときには 1 「取りやめる」ときは2が入る
    Dim closetype As Integer = 2
    ' 全ての画面幅(Xの最大)
    Dim WidthMax As Integer
    ' 現在表示されているチェックボックスの最初の番号
    Dim PageNow As Integer
    ' 表示できるチェックボックスの最小の値
    Dim PageLow As Integer
    ' 表示できるチェックボックスの最大の番号
    Dim PageMax As Integer
    ' 一度に表示できるチェックボックスの数
    Dim PagePer As Integer
    Dim teaRes As Integer
    ''' <summary>
    ''' Holds the path chosen for saving or loading the teacher order file. The last successful one
    ''' is remembered under the belneDexT Recent/TJFile setting.
    ''' </summary>
    Dim wkJfile As String

    '**********************************************************************************
    '*　処理概要                                                                      *
    '*　　先生順番号指定                                                              *
    '*　                                                                              *
    '*　<機能>                                                                        *
    '*　　・先生順番号の指定                                                          *
    '*　　                                                                            *
    '*　<未解決事項>                                                                  *
    '*　　なし                                                                        *
    '**********************************************************************************
    Dim tCount As Integer
    ''**********************************
    ''*  General宣言                   *
    ''**********************************

    Private Shared _instance As PrnFrm1

    ''' <summary>
    ''' Moves teacher iTD to the number typed in its box and shifts each other selected teacher
    ''' between the old and new positions by one, so selected teachers do not share a number. Moving
    ''' up, for orders A1 B2 C3 D4 with D set to 2: j=2 and k=4, so B and C (2&lt;=iJUN&lt;4) become
    ''' 3 and 4, and D takes 2. Moving down, with A set to 3: j=1 and k=3, so B and C
    ''' (1&lt;iJUN&lt;=3) become 1 and 2, and A takes 3. An unchanged number matches neither branch.
    ''' </summary>
    Private Sub gintPrnOptTeachR(ByVal iTD As Integer)

        Dim i As Integer

        Dim j As Integer

        Dim k As Integer


        '先生順を正順にする
        If prin.gintPrnOptTeach(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            '番号指定を前に移動

            j = CInt(Val(txtSenPrin(iTD).Text))

            k = prin.gintPrnOptTeach(iTD).iJUN

            For i = 1 To gintTeach
                ' Only selected teachers are shifted; unselected ones are left as they are.
                If prin.gintPrnOptTeach(i).FLG = 1 Then
                    With prin.gintPrnOptTeach(i)
                        If .iJUN >= j And .iJUN < k Then

                            .iJUN = .iJUN + 1

                            ' The shifted teacher's box is refreshed because its number changed as
                            ' a side effect of another teacher's move.
                            txtSenPrin(i).Text = .iJUN

                        End If
                    End With
                End If
            Next i

            prin.gintPrnOptTeach(iTD).iJUN = j

        ElseIf prin.gintPrnOptTeach(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then

            '番号指定を後ろに移動
            j = prin.gintPrnOptTeach(iTD).iJUN

            k = CInt(Val(txtSenPrin(iTD).Text))
            For i = 1 To gintTeach

                If prin.gintPrnOptTeach(i).FLG = 1 Then
                    With prin.gintPrnOptTeach(i)
                        If .iJUN > j And .iJUN <= k Then

                            .iJUN = .iJUN - 1

                            txtSenPrin(i).Text = .iJUN

                        End If
                    End With
                End If

            Next i

            prin.gintPrnOptTeach(iTD).iJUN = k
        End If
    End Sub
    ''' <summary>
    ''' Removes teacher iTD from the print order. It clears that teacher's number, flag and box,
    ''' moves each teacher numbered above it down by one, and recomputes gintPrnTjunMax as the
    ''' largest number left. Example: from A1 B2 C3 D4, removing B gives j=2, C and D drop to 2 and
    ''' 3, and the maximum becomes 3. A teacher that had no number (j=0) only causes the maximum to
    ''' be recomputed.
    ''' </summary>
    Private Sub gintPrnOptTeachD(ByVal iTD As Integer)

        Dim i As Integer

        Dim j As Integer

        Dim wMAX As Integer

        j = prin.gintPrnOptTeach(iTD).iJUN

        prin.gintPrnOptTeach(iTD).iJUN = 0

        prin.gintPrnOptTeach(iTD).FLG = 0

        txtSenPrin(iTD).Text = ""

        wMAX = 0

        On Error Resume Next

        For i = 1 To gintTeach
            ' The removed teacher already holds 0 here, so the j<=iJUN test excludes it. The
            ' iJUN>0 test excludes unnumbered teachers.
            If j > 0 And j <= prin.gintPrnOptTeach(i).iJUN Then
                If prin.gintPrnOptTeach(i).iJUN > 0 Then

                    prin.gintPrnOptTeach(i).iJUN = prin.gintPrnOptTeach(i).iJUN - 1

                    txtSenPrin(i).Text = prin.gintPrnOptTeach(i).iJUN
                End If
            End If
            ' The maximum is taken after the shift, so it reflects the renumbered values.
            If prin.gintPrnOptTeach(i).iJUN > wMAX Then

                wMAX = prin.gintPrnOptTeach(i).iJUN
            End If
        Next i
        prin.gintPrnTjunMax = wMAX
    End Sub

    ''' <summary>
    ''' Runs whenever a teacher checkbox changes state, including changes made in code by the
    ''' combos, buttons and file loading, which is how those paths get numbers assigned. A ticked
    ''' teacher that already has a number keeps it; otherwise it gets gintPrnTjunMax+1. Unticking
    ''' goes through gintPrnOptTeachD so the remaining numbers close up.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = CInt(eventSender.Tag)

        ' Keeps the gap warning from repeating for every box in a bulk tick; it is cleared once a
        ' number is appended successfully.
        Static iErrMsg As Integer

        If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then

            prin.gintPrnOptTeach(Index).FLG = 1

            If prin.gintPrnOptTeach(Index).iJUN > 0 Then

                txtSenPrin(Index).Text = prin.gintPrnOptTeach(Index).iJUN

            Else

                ' If the maximum already equals the teacher count while this teacher has no
                ' number, max+1 would exceed gintTeach. No number is assigned in that case, and
                ' the box stays ticked with an empty number.
                If prin.gintPrnTjunMax >= gintTeach Then

                    If iErrMsg = 0 Then

                        MsgBox("印刷の番号指定に欠番があります。一度[全解除]をおこなってから指定してください。", MsgBoxStyle.Exclamation, "印刷順のエラー")

                        iErrMsg = 1
                    End If

                Else

                    iErrMsg = 0

                    prin.gintPrnTjunMax = prin.gintPrnTjunMax + 1

                    prin.gintPrnOptTeach(Index).iJUN = prin.gintPrnTjunMax

                    txtSenPrin(Index).Text = prin.gintPrnOptTeach(Index).iJUN

                End If
            End If

        Else

            gintPrnOptTeachD(Index)
        End If

    End Sub

    ''' <summary>
    ''' Ticks every teacher whose strZoku2 text contains the selected item, using a case-insensitive
    ''' InStr. It only adds ticks, so repeated selections accumulate. The first two entries,
    ''' including the heading inserted at index 1, do nothing. The Enabled test lets Load fill the
    ''' list without triggering ticks.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Dim strSubSyokuSyusyoku As Integer

        Dim iTD As Integer

        If Combo1.Enabled = False Then Exit Sub

        '選択した項目を先生複数とＯＲ条件で一致する先生にチェックをつける
        strSubSyokuSyusyoku = 2

        If Combo1.SelectedIndex > 1 And Combo1.Enabled = True Then
            strSubSyokuSyusyoku = 0

            For iTD = 1 To gintTeach

                If InStr(1, Teach(iTD).strZoku2, Trim$(CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then

                    chkSenPrn1(iTD).CheckState = System.Windows.Forms.CheckState.Checked

                    strSubSyokuSyusyoku = 1
                End If
            Next iTD
        Else
        End If

    End Sub

    ''' <summary>
    ''' Works like Combo1's handler but matches against strZoku1.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim iTD As Integer

        If Combo2.Enabled = False Then Exit Sub

        '選択した項目を先生複数とＯＲ条件で一致する先生にチェックをつける
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            For iTD = 1 To gintTeach
                If InStr(1, Teach(iTD).strZoku1, Trim$(CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
                    chkSenPrn1(iTD).CheckState = System.Windows.Forms.CheckState.Checked
                End If
            Next iTD
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, matching against strZoku4.
    ''' </summary>
    Private Sub Combo3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo3.SelectedIndexChanged
        Dim strSubSyokuSyusyoku As Integer
        Dim iTD As Integer

        If Combo3.Enabled = False Then Exit Sub

        '選択した項目を先生複数とＯＲ条件で一致する先生にチェックをつける
        strSubSyokuSyusyoku = 2

        If Combo3.SelectedIndex > 1 And Combo3.Enabled = True Then
            strSubSyokuSyusyoku = 0

            For iTD = 1 To gintTeach

                If InStr(1, Teach(iTD).strZoku4, Trim$(CMBGetItemString(Combo3, Combo3.SelectedIndex)), CompareMethod.Text) > 0 Then

                    chkSenPrn1(iTD).CheckState = System.Windows.Forms.CheckState.Checked

                    strSubSyokuSyusyoku = 1
                End If
            Next iTD
        Else
        End If
    End Sub

    ''' <summary>
    ''' Opens the help page for this dialog.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Call subHELPOpen("html/0508233k.htm")
    End Sub

    ''' <summary>
    ''' Lets the user pick lessons and then classes in two modal dialogs. It then ticks every
    ''' teacher who teaches a chosen lesson in a chosen class, in fixed lessons (JUGYO, CRLT slot 0)
    ''' and in elective ones (Sentaku, CRLT slots 1..intCRLTMAX). Each tick appends the teacher to
    ''' the order through the CheckStateChanged handler, so the numbering follows class order and
    ''' then record order.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim iTC As Integer

        Dim i As Integer

        Dim j As Integer

        ' Erasing before ReDim Preserve discards earlier selections and leaves fresh arrays with
        ' indices 0..count+1.
        Erase gintSELClass
        Erase gintSELRoom
        Erase gintSELLesson
        Erase gintSELTeach
        System.Windows.Forms.Application.DoEvents()

        ReDim Preserve gintSELClass(gintClass + 1)

        ReDim Preserve gintSELRoom(gintRoom + 1)

        ReDim Preserve gintSELLesson(gintLesson + 1)

        ReDim Preserve gintSELTeach(gintTeach + 1)

        sFILFLG(gintSELRoom, gintRoom)
        sFILFLG(gintSELTeach, gintTeach)

        ' Slot 0's iNum is reset before each dialog and tested afterwards; if it is still 0,
        ' nothing further is ticked.
        gintSELLesson(0).iNum = 0

        frmAIL.Instance.ShowDialog(mdi2020.Instance)

        If gintSELLesson(0).iNum = 0 Then
            Exit Sub
        End If

        gintSELClass(0).iNum = 0

        frmAIC.Instance.ShowDialog(mdi2020.Instance)

        If gintSELClass(0).iNum = 0 Then
            Exit Sub
        End If

        '固定授業
        For iTC = 1 To gintClass

            If gintSELClass(iTC).FLG > 0 Then

                For j = 1 To gintJyugyo

                    If JUGYO(j).CRLT(0).intC = iTC Then

                        ' Lesson and teacher indices are range-checked, so zero or out-of-range
                        ' references are skipped instead of indexing the arrays.
                        If JUGYO(j).CRLT(0).intL > 0 And JUGYO(j).CRLT(0).intL <= gintLesson Then

                            If gintSELLesson(JUGYO(j).CRLT(0).intL).FLG > 0 Then

                                If JUGYO(j).CRLT(0).intT > 0 And JUGYO(j).CRLT(0).intT <= gintTeach Then

                                    chkSenPrn1(JUGYO(j).CRLT(0).intT).CheckState = System.Windows.Forms.CheckState.Checked

                                End If

                            End If

                        End If

                    End If

                Next j

                '選択授業
                For j = 1 To gintSJyugyo

                    ' An elective record lists several class/lesson/teacher triples, so each slot
                    ' is tested against the current class.
                    For i = 1 To Sentaku(j).intCRLTMAX

                        If Sentaku(j).CRLT(i).intC = iTC Then

                            If Sentaku(j).CRLT(i).intL > 0 And Sentaku(j).CRLT(i).intL <= gintLesson Then

                                If gintSELLesson(Sentaku(j).CRLT(i).intL).FLG > 0 Then

                                    If Sentaku(j).CRLT(i).intT > 0 And Sentaku(j).CRLT(i).intT <= gintTeach Then

                                        chkSenPrn1(Sentaku(j).CRLT(i).intT).CheckState = System.Windows.Forms.CheckState.Checked

                                    End If

                                End If

                            End If

                        End If

                    Next i

                Next j

            End If

        Next iTC

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Rebuilds the order by groups. It first unticks all (button 3), then ticks teachers group by
    ''' group, and finally ticks everyone still unticked (button 2). Because each tick appends at
    ''' the next number, teachers end up numbered group by group, with the rest after them. Index 0
    ''' groups by class names matched to strZoku3 and then by each Combo2 entry; index 1 groups by
    ''' each Combo1 entry.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command3_1.Click, _Command3_0.Click
        Dim Index As Integer = CInt(eventSender.Tag)

        Call comSenPrn1_Click(comSenPrn1(3), New System.EventArgs())

        '先生情報の所属学年順にチェックをつける

        Dim i As Integer

        Dim j As Integer

        Select Case Index
            Case 0

                ' The outer loop runs over classes, so teachers of earlier classes get lower
                ' numbers. A teacher that is already ticked raises no state change, so it keeps
                ' its first number.
                For i = 1 To gintClass

                    For j = 1 To gintTeach

                        If Trim$(Class_Renamed(i).strName) = Trim$(Teach(j).strZoku3) Then

                            chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked

                        End If
                    Next j

                Next i

                '学年でＣＯＭＢＯをセット
                For i = 1 To Combo2.Items.Count - 1

                    ' Selecting each entry in turn fires Combo2_SelectedIndexChanged, which does
                    ' the ticking; the handler ignores entry 1.
                    Combo2.SelectedIndex = i

                Next i

            Case 1

                For i = 1 To Combo1.Items.Count - 1

                    Combo1.SelectedIndex = i

                Next i
        End Select

        ' Ticks every enabled teacher not yet ticked, which appends them after the grouped ones.
        Call comSenPrn1_Click(comSenPrn1(2), New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Index 0 saves the current order to a file and index 1 loads one. A return of 0 means
    ''' success, and only then is the path stored as the most recent order file.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command4_0.Click, _Command4_1.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Select Case Index
            Case 0


                wkJfile = fstrGetPathName(-10, "先生順データ.txt")

                ' An empty path skips the save.
                If wkJfile <> "" Then
                    If subSenseiJyunPut(wkJfile) = 0 Then
                        SaveSetting("belneDexT", "Recent", "TJFile", wkJfile)
                    End If
                End If

            Case 1


                ' The remembered path, or an empty string if none was stored, is handed to
                ' fstrGetPathName.
                wkJfile = GetSetting("belneDexT", "Recent", "TJFile", "")

                wkJfile = fstrGetPathName(10, wkJfile)

                If wkJfile <> "" Then
                    If subSenseiJyunGet(wkJfile) = 0 Then
                        SaveSetting("belneDexT", "Recent", "TJFile", wkJfile)
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Handles the bottom-row buttons, told apart by Tag: 0 and 6 confirm, 1 cancels, 2 ticks all
    ''' enabled teachers, 3 unticks all, and 4 shows the next page of checkboxes.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_6.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
        Dim Index As Integer = CInt(eventSender.Tag)

        Dim ICK As Integer

        Dim i, j As Integer

        Select Case Index
            Case 0, 6

                For j = 1 To gintTeach
                    If chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked Then
                        ICK = 1
                    End If
                Next j

                ' Confirming with nothing ticked only shows a warning; the dialog stays open.
                If ICK = 0 Then

                    MsgBox("何も選択されていません。印刷対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")

                Else
                    ' closetype tells FormClosing what follows: 1 prints directly, 5 opens the
                    ' settings form, and 2 returns to the previous form.
                    If Index = 0 Then
                        closetype = 1
                    Else
                        closetype = 5
                    End If
                    Me.Close()
                End If

            Case 1

                closetype = 2
                Me.Close()

            Case 2

                For i = 1 To gintTeach

                    ' Disabled boxes, such as teachers excluded for print type 54, stay unticked.
                    If chkSenPrn1(i).Enabled = True Then
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If

                Next i

            Case 3

                For i = 1 To gintTeach

                    ' Each untick runs gintPrnOptTeachD through the CheckStateChanged handler, so
                    ' numbers are removed one by one.
                    chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked

                Next i

            Case 4

                ' Hides the current page, advances PageNow (wrapping to 1 past PageMax) and shows
                ' the new page. With PagePer 40 on page 1, boxes 1..40 are hidden and 41..80 are
                ' shown; both loops stop at gintTeach.
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer

                    If i > gintTeach Then Exit For

                    chkSenPrn1(i).Visible = False
                    txtSenPrin(i).Visible = False
                Next i

                PageNow = PageNow + 1

                If PageMax < PageNow Then

                    PageNow = 1
                End If

                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer

                    If i > gintTeach Then Exit For

                    chkSenPrn1(i).Visible = True
                    txtSenPrin(i).Visible = True
                Next i
        End Select
    End Sub

    ''******************************************************************************
    ''*　　処理概要                                                                *
    ''*　　Form_Load                                                               *
    ''*　                                                                          *
    ''*　<機能>                                                                    *
    ''*　　・各フォームのロード時の処理                                            *
    ''*　　                                                                        *
    ''*　<未解決事項>                                                              *
    ''*　　なし                                                                    *
    ''******************************************************************************

    Private Sub fmdcPrnFrm1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        ' Builds the control arrays, repairs the stored print order, fills the combos and sets the
        ' caption for the print type. It then lays out the checkboxes in pages, attaches the event
        ' handlers and decides what message to show.
        Dim I As Integer
        Dim J As Integer
        '処理対象無し
        '処理メイン
        ReDim Command3(1)

        ReDim Command4(1)

        ReDim chkSenPrn1(0)

        ReDim comSenPrn1(6)

        ReDim txtSenPrin(0)

        Command3(0) = _Command3_0

        Command3(1) = _Command3_1

        Command4(0) = _Command4_0

        Command4(1) = _Command4_1

        comSenPrn1(0) = _comSenPrn1_0

        comSenPrn1(1) = _comSenPrn1_1

        comSenPrn1(2) = _comSenPrn1_2

        comSenPrn1(3) = _comSenPrn1_3

        comSenPrn1(4) = _comSenPrn1_4

        comSenPrn1(5) = _comSenPrn1_5

        comSenPrn1(6) = _comSenPrn1_6

        '授業配列をふやす
        ReDim Preserve gintPrnOptTeach(gintTeach + 1)

        '印刷時に授業順をセットIDITから授業順取得
        ReDim WKintPrnOptTeach(gintTeach + 1)

        ' Slot 0 is assigned after the ARM calls; PrnFrm1chkbox copies the width of txtSenPrin(0)
        ' to every number box.
        CheckBoxARM(chkSenPrn1, gintTeach)
        chkSenPrn1(0) = _chkSenPrn1_0
        TextBoxARM(txtSenPrin, gintTeach)
        txtSenPrin(0) = _txtSenPrin_0
        tCount = 0
        comSenPrn1(5).Visible = False

        closetype = 2

        ' Numbers are loaded from Teach().intPRTJun and cleaned. Values above gintTeach, and
        ' values repeating an earlier teacher's number, become 0.
        gintPrnTjunMax = 0
        For I = 1 To gintTeach
            gintPrnOptTeach(I).iJUN = Teach(I).intPRTJun

            '印刷順の値の先生数より多くならないチェック
            If gintPrnOptTeach(I).iJUN > gintTeach Then

                'エラーならゼロ
                gintPrnOptTeach(I).iJUN = 0
                gintPrnOptTeach(I).FLG = 0

            Else
                'ダブりのチェック
                If I > 1 Then
                    For J = 1 To I - 1
                        If gintPrnOptTeach(I).iJUN = gintPrnOptTeach(J).iJUN Then
                            gintPrnOptTeach(I).iJUN = 0
                            gintPrnOptTeach(I).FLG = 0
                        End If
                    Next J
                End If
            End If
            ' Builds the inverse map from order number to teacher index. Teachers with number 0
            ' all write to slot 0.
            WKintPrnOptTeach(gintPrnOptTeach(I).iJUN).iNum = I
        Next I
        ' WKintPrnOptTeach(0).iJUN is reused as a flag meaning that a missing number has been
        ' found.
        WKintPrnOptTeach(0).iJUN = 0
        ' Walks numbers 1..gintTeach in order. The first number that no teacher holds sets the
        ' flag, and from then on every teacher with a higher number loses it. Example: stored
        ' numbers 1, 2 and 4 keep 1 and 2, clear 4, and leave gintPrnTjunMax at 2. Once the flag
        ' is set, an empty slot's iNum of 0 makes the clearing act on entry 0 rather than on a
        ' teacher.
        For I = 1 To gintTeach
            If gintPrnBANGO <> 54 Then
                If WKintPrnOptTeach(I).iNum = 0 Then
                    WKintPrnOptTeach(0).iJUN = 1
                End If
                If WKintPrnOptTeach(0).iJUN = 1 Then
                    gintPrnOptTeach(WKintPrnOptTeach(I).iNum).iJUN = 0
                    gintPrnOptTeach(WKintPrnOptTeach(I).iNum).FLG = 0
                Else
                    gintPrnTjunMax = I
                End If
            Else
                ' For print type 54, a teacher for whom fintCMPInHn returns 0 on its
                ' InTeach2020/HnTeach2020 pair loses its number and is dropped from the map. This
                ' branch neither sets the gap flag nor advances gintPrnTjunMax for that number.
                J = fintCMPInHn(InTeach2020(WKintPrnOptTeach(I).iNum), HnTeach2020(WKintPrnOptTeach(I).iNum))
                If J = 0 Then
                    gintPrnOptTeach(WKintPrnOptTeach(I).iNum).iJUN = 0
                    gintPrnOptTeach(WKintPrnOptTeach(I).iNum).FLG = 0
                    WKintPrnOptTeach(I).iNum = 0
                Else
                    If WKintPrnOptTeach(I).iNum = 0 Then
                        WKintPrnOptTeach(0).iJUN = 1
                    End If
                    If WKintPrnOptTeach(0).iJUN = 1 Then
                        gintPrnOptTeach(WKintPrnOptTeach(I).iNum).iJUN = 0
                        gintPrnOptTeach(WKintPrnOptTeach(I).iNum).FLG = 0
                    Else
                        gintPrnTjunMax = I
                    End If
                End If
            End If
        Next I

        ' Each combo is disabled while it is filled and its heading is selected, so its
        ' SelectedIndexChanged handler exits early. The heading inserted at index 1 is the
        ' no-filter choice.
        Combo2.Enabled = False

        sComb2Set(Combo2, "")

        Combo2.Items.Insert(1, "学年指定")

        Combo2.SelectedIndex = 1

        Combo2.Enabled = True

        Combo1.Enabled = False

        sComb1Set(Combo1, "")

        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")

        Combo1.SelectedIndex = 1

        Combo1.Enabled = True

        Combo3.Enabled = False

        sComb3Set(Combo3, "")

        Combo3.Items.Insert(1, "校務ほかの指定")

        Combo3.SelectedIndex = 1

        Combo3.Enabled = True

        'フォームにタイトルをセット
        Select Case gintPrnBANGO

            Case 1

            Case 4 '成績移し　
            Case 7 '調査書
            Case 14 '先生へ授業のお知らせ
            Case 41
                ' Print type 41 moves the help button and shows the extra button comSenPrn1(5);
                ' the other listed types change nothing here.
                Command1.Left = 360
                comSenPrn1(5).Visible = True
            Case Else

        End Select

        ' The caption and confirm-button text come from globals. FormClosing compares the button
        ' text with HTMLへ to choose which form to show next.
        Me.Text = gstrPrnCapName
        comSenPrn1(0).Text = gstrComCapName

        PageNow = 1
        ' Handlers are attached to every array element here, because the array elements are not
        ' designer fields and so cannot use Handles.
        ControlCheckStateChanged(chkSenPrn1, New System.EventHandler(AddressOf Me.chkSenPrn1_CheckStateChanged))

        ControlLeave(txtSenPrin, New System.EventHandler(AddressOf Me.txtSenPrin_Leave))

        ControlEnter(txtSenPrin, New System.EventHandler(AddressOf Me.txtSenPrin_Enter))

        ControlKeyPress(txtSenPrin, New System.Windows.Forms.KeyPressEventHandler(AddressOf Me.txtSenPrin_KeyPress))
        ' フォームサイズ設定
        DialogDesign(Me, 554, 500, 500, 500, chkSenPrn1, _comSenPrn1_4, 10, gintTeach, New Task(Sub() Call PrnFrm1chkbox()), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        ' CheckBoxのテキストの長さを縮める(16バイト分まで)
        ReduceTextLength(chkSenPrn1, 16)
        ' The per-teacher checkboxes and number boxes appear on the form only once they are added
        ' here.
        Me.Controls.AddRange(chkSenPrn1)
        Me.Controls.AddRange(txtSenPrin)
        ' tCount is set to 1 by PrnFrm1chkbox (passed to DialogDesign above) when at least one
        ' teacher is eligible. It decides between a no-target warning and the usage guide.
        If tCount = 0 Then
            If gintTeach > 0 Then
                MsgBox("印刷対象になる授業を変更された先生がいません。振り替えの作業を行ったあとで印刷を行ってください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "印刷対象がありません")
            Else
                MsgBox("先生が登録されていません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "印刷対象がありません")
            End If
        Else
            ' MESfmdcPrnFrm1 stops the guide from reappearing while it stays 1.
            If MESfmdcPrnFrm1 = 0 Then
                gstrGuideMES(1) = "チェックを付けて先生を指定します。チェックした順番になります。" & vbCr & vbCr &
                                  "番号を変更して順番を変えることもできます。「全解除」や「全選択」などまとめての処理も可能です。" & vbCr & vbCr &
                                  "「全解除」したあと、コンボボックスで対象のみにチェックを付けることもできます"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True

                gintGuideNum = 0
                MESfmdcPrnFrm1 = 1
            End If
        End If

        If tCount = 0 Then
            ' When nothing is eligible and nothing is ticked, the first teacher is ticked,
            ' provided the array (which includes slot 0) has more than two entries. gintPrnTjunMax
            ' is reset first so that teacher gets number 1.
            If Array.TrueForAll(chkSenPrn1, Function(cb) cb.CheckState = CheckState.Unchecked) Then
                If chkSenPrn1.Length > 2 Then
                    gintPrnTjunMax = 0
                    chkSenPrn1(1).CheckState = System.Windows.Forms.CheckState.Checked
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Positions, labels and initialises each teacher's checkbox and number box, and sets tCount.
    ''' Positions are computed in twips, multiplied by 1/15 (15 twips per pixel at 96 DPI) and
    ''' divided by GSngSysFntHRatio. Boxes fill 20 rows per column within a page. For teacher 1 at
    ''' ratio 1, Top = (280+500)/15 = 52 and Left = (1700-1000)/15 ≈ 47. With PagePer above 20,
    ''' teacher 21 starts a second column at Top 52 and Left 2400/15 = 160.
    ''' </summary>
    Private Sub PrnFrm1chkbox()
        tCount = 0
        For I = 1 To gintTeach
            If gintTColorFlg = 0 Then
                chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(I).lngColor)
            End If
            chkSenPrn1(I).Top = 0.066666666666666666666666666666667 * (((I - 1) Mod PagePer Mod 20 + 1) * 280 + 500) / GSngSysFntHRatio
            chkSenPrn1(I).Left = 0.066666666666666666666666666666667 * ((Int(((I - 1) Mod PagePer) / 20) + 1) * 1700.0# - 1000.0#) / GSngSysFntHRatio
            chkSenPrn1(I).Text = Trim$(Teach(I).strName)
            ' Only the page numbered PageNow is shown; with PagePer 40, teachers 41..80 are on
            ' page 2.
            chkSenPrn1(I).Visible = Int((I - 1) / PagePer) + 1 = PageNow
            chkSenPrn1(I).TabIndex = I
            chkSenPrn1(I).Height = 16 / GSngSysFntHRatio
            chkSenPrn1(I).Width = 80 / GSngSysFntHRatio
            ' Longer names get a smaller font: names of 6 or more characters lose 2 points, and
            ' names of 9 or more lose a further 1.5.
            If Len(Trim$(Teach(I).strName)) >= 6 Then
                chkSenPrn1(I).Font = NFontSize(chkSenPrn1(I).Font, chkSenPrn1(I).Font.SizeInPoints - 2)
                If Len(Trim$(Teach(I).strName)) >= 9 Then
                    chkSenPrn1(I).Font = NFontSize(chkSenPrn1(I).Font, chkSenPrn1(I).Font.SizeInPoints - 1.5)
                End If
            End If

            txtSenPrin(I).Height = 15 / GSngSysFntHRatio

            txtSenPrin(I).Width = txtSenPrin(0).Width
            txtSenPrin(I).Top = 0.066666666666666666666666666666667 * (((I - 1) Mod PagePer Mod 20 + 1) * 280 + 500) / GSngSysFntHRatio
            ' Each number box sits immediately left of its checkbox.
            txtSenPrin(I).Left = chkSenPrn1(I).Left - txtSenPrin(I).Width
            txtSenPrin(I).Visible = Int((I - 1) / PagePer) + 1 = PageNow
            txtSenPrin(I).TabIndex = I

            ' A number outside 1..gintTeach is cleared, and the tick follows whether a valid
            ' number exists.
            If gintPrnOptTeach(I).iJUN > 0 And gintPrnOptTeach(I).iJUN <= gintTeach Then

                txtSenPrin(I).Text = gintPrnOptTeach(I).iJUN
                gintPrnOptTeach(I).FLG = 1
            Else
                gintPrnOptTeach(I).iJUN = 0
                gintPrnOptTeach(I).FLG = 0
                txtSenPrin(I).Text = ""
            End If

            ' FLG values 0 and 1 map directly onto Unchecked and Checked.
            chkSenPrn1(I).CheckState = gintPrnOptTeach(I).FLG

            ' Outside print type 54 every teacher counts as eligible. In type 54, a teacher for
            ' whom fintCMPInHn returns 0 is unticked and both of its controls are disabled, so
            ' button 2 passes over it.
            If gintPrnBANGO <> 54 Then
                tCount = 1
            Else
                Dim wkexitflg As Long
                wkexitflg = fintCMPInHn(InTeach2020(I), HnTeach2020(I))
                If wkexitflg = 0 Then
                    chkSenPrn1(I).CheckState = False
                    txtSenPrin(I).Enabled = False
                    chkSenPrn1(I).Enabled = False
                Else
                    tCount = 1
                End If
            End If

        Next I
    End Sub

    ''' <summary>
    ''' closetype 2 returns to the settings form the dialog came from: PrnSet2 for the HTMLへ
    ''' caption, otherwise PrnSet or PrnSet1 depending on gintFileflg. Otherwise the ticks are
    ''' copied into FLG, the numbers are saved to Teach().intPRTJun, and WKintPrnOptTeach is rebuilt
    ''' as the print list. The dialog then prints directly (closetype 1) or opens the settings form
    ''' with its preview redrawn.
    ''' </summary>
    Private Sub fmdcPrnFrm1_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim I As Integer
        Dim j As Integer

        If closetype = 2 Then

            '取りやめる
            If comSenPrn1(0).Text <> "HTMLへ" Then
                If gintFileflg = 0 Then PrnSet.Instance.Show() Else PrnSet1.Instance.Show()
            Else
                PrnSet2.Instance.Show()
            End If

        Else
            '次の処理へ行く

            '印刷項目と印刷順を設定
            For I = 1 To gintTeach

                If chkSenPrn1(I).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintPrnOptTeach(I).FLG = 1
                Else
                    gintPrnOptTeach(I).FLG = 0
                End If

            Next I

            '印字文字数をセット
            If gintPrnBANGO = 4 Or gintPrnBANGO = 7 Or gintPrnBANGO = 14 Then

                gintPrnMojiNum = gintLetters

            End If

            For I = 1 To gintTeach

                ' Writing the numbers back means the next Load starts from this order.
                Teach(I).intPRTJun = gintPrnOptTeach(I).iJUN

            Next I

            '印刷順を１から順に配列に入れる
            ReDim WKintPrnOptTeach(gintTeach + 1)
            ' Slot n receives the record of the teacher holding number n, with that teacher's
            ' index in iNum; slots above gintPrnTjunMax are marked empty. Example: A=2, B=1 and
            ' max 2 give slot 1 = B and slot 2 = A.
            For I = 1 To gintTeach
                If I <= gintPrnTjunMax Then

                    For j = 1 To gintTeach

                        If gintPrnOptTeach(j).iJUN = I Then

                            WKintPrnOptTeach(I) = gintPrnOptTeach(j).Clones()
                            WKintPrnOptTeach(I).iNum = j
                            Exit For
                        End If
                    Next j

                Else
                    WKintPrnOptTeach(I).FLG = 0
                    WKintPrnOptTeach(I).iNum = 0
                End If
            Next I

            '印刷順の数をセット
            WKintPrnOptTeach(0).iNum = gintPrnTjunMax

            ' Slot 0's iNum carries the count of ordered teachers to the next step.
            Me.Visible = False

            ' A direct print hands over to CDLinsatu and shows no settings form.
            If closetype = 1 Then CDLinsatu() : Exit Sub

            If comSenPrn1(0).Text <> "HTMLへ" Then
                ' DoEvents after Show lets the settings form appear before its preview paint or
                ' Activated handler is invoked, so it draws with the new order.
                If gintFileflg = 0 Then PrnSet.Instance.Show() : Application.DoEvents() : PrnSet.Instance.PicPreView_Paint(PrnSet.Instance.PicPreview) Else PrnSet1.Instance.Show() : Application.DoEvents() : PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
            Else '改良用
                PrnSet2.Instance.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entering an empty number box ticks its teacher, which assigns the next number. AcceptButton
    ''' and CancelButton are removed while editing, so Enter and Esc reach txtSenPrin_KeyPress
    ''' instead of confirming or cancelling the dialog; Leave restores them. The static flag stops
    ''' re-entry while the tick runs.
    ''' </summary>
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = CInt(eventSender.Tag)

        Static S_flg As Boolean

        If S_flg = True Then Exit Sub

        S_flg = True

        If txtSenPrin(Index).Text = "" Then chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked

        Me.AcceptButton = Nothing

        Me.CancelButton = Nothing

        Text_Sel(txtSenPrin(Index))

        S_flg = False

        Application.DoEvents()

    End Sub

    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim c As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)

        ' Enter commits the number through the Leave logic and moves focus to the confirm button.
        ' Esc first puts the stored number back, so the Leave logic reapplies the current number.
        ' Either key is then swallowed by setting KeyChar to 0 and Handled.
        If c = 13 Then

            c = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()

        ElseIf c = 27 Then
            txtSenPrin(Index).Text = gintPrnOptTeach(Index).iJUN
            c = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        End If

        eventArgs.KeyChar = Chr(c)

        If c = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Normalises and applies the typed number. StrConv with vbNarrow turns full-width digits into
    ''' half-width ones so Val can read them. An empty box unticks the teacher, removing its number.
    ''' A value below 1 reverts to the stored number, and a value above gintPrnTjunMax is lowered to
    ''' it before gintPrnOptTeachR places the teacher.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = CInt(eventSender.Tag)
        Static S_flg As Boolean

        If S_flg = True Then Exit Sub

        S_flg = True

        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, vbNarrow)

        If txtSenPrin(Index).Text = "" Then

            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked

        Else

            If Val(txtSenPrin(Index).Text) < 1 Then txtSenPrin(Index).Text = gintPrnOptTeach(Index).iJUN
            If Val(txtSenPrin(Index).Text) > gintPrnTjunMax Then txtSenPrin(Index).Text = gintPrnTjunMax

            gintPrnOptTeachR(Index)

        End If

        ' Restores the default buttons that the Enter handler removed.
        Me.AcceptButton = comSenPrn1(0)

        Me.CancelButton = comSenPrn1(1)

        S_flg = False

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Disposes every control in the two per-teacher arrays when the form closes.
    ''' </summary>
    Private Sub fmdcPrnFrm1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Array.ForEach(chkSenPrn1, Sub(cbox As CheckBox)
                                      cbox.Dispose()
                                  End Sub)
        Array.ForEach(txtSenPrin, Sub(tbox As REMOVEcrlfTextBox)
                                      tbox.Dispose()
                                  End Sub)
    End Sub

    ''' <summary>
    ''' Writes the order file. It starts with a header record holding the tag TJunDATA: and the
    ''' count of non-empty number boxes, then writes one record per number from 1 up. Each record
    ''' holds the number, negated when the teacher is unticked, and the checkbox text as the teacher
    ''' key. Only the first teacher showing a given number is written. The function returns 0 on
    ''' success or the runtime error number, and Command4 uses that to decide whether to remember
    ''' the path.
    ''' </summary>
    Private Function subSenseiJyunPut(ByVal sFilename As String) As Integer
        Static S_flg As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim fn As Integer
        Dim putpathstr As String

        If S_flg = True Then Exit Function

        S_flg = True

        subSenseiJyunPut = 0

        putpathstr = CurDir()

        On Error GoTo ERR_OPEN_HANDLER

        fn = FreeFile()
        FileOpen(fn, sFilename, OpenMode.Output)

        'ＨＥＡＤＥＲ書き込み
        Dim iMAX As Integer = 0
        For i = 1 To gintTeach
            If txtSenPrin(i).Text <> "" Then
                iMAX = iMAX + 1
            End If
        Next i
        WriteLine(fn, "TJunDATA:", iMAX)

        For j = 1 To gintTeach
            For i = 1 To gintTeach

                If txtSenPrin(i).Text <> "" Then
                    ' Math.Abs lets a box holding a negative number still match its slot.
                    If j = Math.Abs(CShort(txtSenPrin(i).Text)) Then
                        If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                            WriteLine(fn, j, chkSenPrn1(i).Text)
                        Else
                            WriteLine(fn, -j, chkSenPrn1(i).Text)
                        End If
                        Exit For
                    End If
                End If

            Next i
        Next j

        'データーファイル・クローズ
        FileClose(fn)
        On Error GoTo 0

        S_flg = False

        Exit Function

' Every error lands here. The error number becomes the return value, and a message explains the
' usual file errors. For 70 and for 68/71 the user may retry, and Resume runs the failing
' statement again with the return value reset to 0.
ERR_OPEN_HANDLER:

        subSenseiJyunPut = Err.Number

        Select Case Err.Number

            Case 53
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 55
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 57
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 61
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 70
                gstrDESTPATH = gstrDataFileName
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    subSenseiJyunPut = 0
                    Resume
                End If
                Application.DoEvents()
            Case 68, 71
                gstrDESTPATH = gstrDataFileName
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    subSenseiJyunPut = 0
                    Resume
                End If
                Application.DoEvents()
            Case 75, 76
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName
                Application.DoEvents()

        End Select
        ' On every path that does not resume, the file is closed and the re-entry flag is cleared.
        FileClose(fn)
        S_flg = False
    End Function

    ''' <summary>
    ''' Reads a file written by subSenseiJyunPut. After checking the header tag, it unticks everyone
    ''' (button 3). For each record it finds the teacher whose trimmed checkbox text equals the
    ''' stored name, sets the tick from the sign, puts the absolute number in the box and runs the
    ''' Leave logic to place the teacher. Names that are not found are skipped, and with duplicate
    ''' names only the first teacher matches.
    ''' </summary>
    Private Function subSenseiJyunGet(ByVal sFilename As String) As Integer
        Static S_flg As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim fn As Integer
        Dim getpathstr As String
        Dim S As String
        Dim SS As String
        Dim L As Integer
        Dim M As Integer

        If S_flg = True Then Exit Function

        S_flg = True

        subSenseiJyunGet = 0

        getpathstr = CurDir()

        On Error GoTo ERR_OPEN_HANDLER

OPEN_RETRY:
        fn = FreeFile()
        FileOpen(fn, sFilename, OpenMode.Input)
        Input(fn, S)
        Input(fn, L)
        ' A wrong tag raises 1099, which the handler reports as a file that is not a teacher order
        ' file.
        If S <> "TJunDATA:" Then Err.Raise(1099)
        comSenPrn1_Click(comSenPrn1(3), New System.EventArgs())
        For j = 1 To L

            Input(fn, M)
            Input(fn, SS)

            For i = 1 To gintTeach
                If Trim$(SS) = Trim$(chkSenPrn1(i).Text) Then
                    If M > 0 Then
                        ' Ticking an unnumbered teacher first appends it at max+1; the number
                        ' written next and the Leave call then move it to its stored position. For
                        ' ticked records read in ascending order, the stored number equals the new
                        ' maximum, so the teacher stays where it was appended.
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    txtSenPrin(i).Text = Math.Abs(CDbl(CStr(M)))
                    txtSenPrin_Leave(txtSenPrin(i), New System.EventArgs())
                    Application.DoEvents()
                    Exit For
                End If

            Next i

        Next j
        'データーファイル・クローズ
        FileClose(fn)
        On Error GoTo 0

        S_flg = False

        Exit Function

ERR_OPEN_HANDLER:

        subSenseiJyunGet = Err.Number

        Select Case Err.Number

            Case 53
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 55
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 57
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case 61
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()

            Case 1099
                gstrDESTPATH = gstrDataFileName
                ' Retrying a bad header closes the file and restarts at OPEN_RETRY, reopening the
                ' file from the beginning, because a plain Resume would only repeat the failing
                ' Raise.
                If MsgBox("ファイルが壊れているか、先生順テキストファイルではありません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    subSenseiJyunGet = 0
                    FileClose(fn)
                    Resume OPEN_RETRY
                End If
                Application.DoEvents()
            Case 68, 71
                gstrDESTPATH = gstrDataFileName
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    subSenseiJyunGet = 0
                    Resume
                End If
                Application.DoEvents()
            Case 75, 76
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
                Application.DoEvents()
            Case Else
                MsgBox("読み込み中にエラーが起きました。エラー原因を取り除いてやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName
                Application.DoEvents()
        End Select

        FileClose(fn)
        S_flg = False
    End Function

    ''' <summary>
    ''' Returns the single form instance. A new one is created when none exists or the previous one
    ''' has been disposed, as happens after a form shown modelessly is closed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As PrnFrm1
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnFrm1()
            End If
            Return _instance
        End Get
    End Property

End Class

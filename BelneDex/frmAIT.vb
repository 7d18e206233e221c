' A dialog for choosing a set of teachers, with one checkbox per teacher number, that stores the
' choice in the shared gintSELTeach array when it closes. On load it builds and pages the checkbox
' array and disables every box. subLblTeach then re-enables only the boxes of teachers found in a
' JUGYO or Sentaku entry. The two combo boxes check every teacher whose attribute text contains
' the chosen item, and the Tag-indexed buttons confirm, cancel, check, clear or page. closetype,
' set by the confirm and cancel buttons, decides in FormClosing whether the flags and count are
' written or the count is zeroed.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class frmAIT
    ''' <summary>
    ''' Starts at 2, so closing the form by any route other than the confirm button is handled like
    ''' cancel in FormClosing.
    ''' </summary>
    Private closetype As Integer = 2

    Dim WidthMax As Integer
    ''' <summary>
    ''' 1-based page of checkboxes now shown; PagePer and PageMax act as boxes per page and last
    ''' page number in the paging button.
    ''' </summary>
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer
    Dim teaRes As Integer
    ''' <summary>
    ''' Indexed by teacher number 1..gintTeach, matching gintSELTeach; the CheckStateChanged handler
    ''' reads the sender's Tag as this index.
    ''' </summary>
    Public chkSenPrn1() As CheckBox
    ''' <summary>
    ''' Stays False during Load, so setting SelectedIndex on the combos there does not raise the
    ''' add-teachers prompt.
    ''' </summary>
    Private sFin As Boolean = False
    ''''''各ボタンの頭に「_」をつけてください
    Shared _instance As frmAIT
    Public Shared ReadOnly Property Instance As frmAIT
        Get
            ' Creates a new form when none exists or the last one was disposed, so callers always
            ' get a usable instance.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmAIT()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Enables teacher fi's box when fi is CRLT(0).intT of any JUGYO entry, or
    ''' CRLT(1..intCRLTMAX).intT of any Sentaku entry; for example JUGYO(3).CRLT(0).intT = 5 enables
    ''' box 5. It relies on Load having disabled every box first.
    ''' </summary>
    Private Sub subLblTeach()
        Dim fi As Integer
        Dim i As Integer

        For fi = 1 To gintTeach

            For i = 1 To gintJyugyo
                If JUGYO(i).CRLT(0).intT = fi Then
                    chkSenPrn1(JUGYO(i).CRLT(0).intT).Enabled = True
                End If
            Next
            For i = 1 To gintSJyugyo
                For Length As Integer = 1 To [Sentaku](i).intCRLTMAX
                    If [Sentaku](i).CRLT(Length).intT = fi Then
                        chkSenPrn1([Sentaku](i).CRLT(Length).intT).Enabled = True
                    End If
                Next

            Next
        Next fi

    End Sub

    ''' <summary>
    ''' Keeps gintSELTeach(cIndex).FLG in step with the box at once (1 checked, 0 otherwise); Load
    ''' passes this handler to TDialogCheckBoxD.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim cIndex As Integer = eventSender.Tag
        If chkSenPrn1(cIndex).CheckState = 1 Then
            gintSELTeach(cIndex).FLG = 1
        Else
            gintSELTeach(cIndex).FLG = 0
        End If
    End Sub
    ''' <summary>
    ''' コンボボックスを使用して科コメントを選択する場合に呼ばれる
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        If sFin = False Then Exit Sub
        If Combo1.Enabled = False Then Exit Sub

        Dim fi As Integer
        Dim tflg As Integer
        Dim MsgResult As MsgBoxResult
        tflg = 2

        ' Items 0 and 1 never prompt; item 1 is the prompt text inserted in Load.
        If Combo1.SelectedIndex > 1 Then
            MsgResult = MsgBox(CMBGetItemString(Combo1, Combo1.SelectedIndex) + "の先生を追加します",
                                       MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
            Select Case MsgResult
                Case MsgBoxResult.Ok
                    tflg = 0
                    For fi = 1 To gintTeach
                        ' Substring test via InStr; Option Compare Text makes it case-insensitive.
                        ' Boxes are checked whether enabled or not, and each check raises
                        ' CheckStateChanged, which sets FLG.
                        If InStr(1, Teach(fi).strZoku2, VB.Trim(CMBGetItemString(Combo1, Combo1.SelectedIndex))) > 0 Then
                            chkSenPrn1(fi).CheckState = System.Windows.Forms.CheckState.Checked
                            tflg = 1
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If

    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim fi As Integer
        Dim MsgResult As MsgBoxResult
        If sFin = False Then Exit Sub
        ' Same flow as Combo1, but matches the grade item against strZoku1.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            MsgResult = MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) + "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
            Select Case MsgResult
                Case MsgBoxResult.Ok
                    For fi = 1 To gintTeach

                        If InStr(1, Teach(fi).strZoku1, VB.Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex))) > 0 Then
                            chkSenPrn1(fi).CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    Next
                Case MsgBoxResult.Cancel
            End Select
        End If

    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/050711v4.htm")
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click
        Dim Index As Integer = eventSender.Tag
        Dim fi, fj, FL As Integer
        ' Index comes from the clicked button's Tag.
        Select Case Index
            Case 0
                ' Confirm needs at least one checked box; otherwise it warns and leaves the form
                ' open.
                FL = 0
                For fj = 1 To gintTeach
                    If chkSenPrn1(fj).CheckState = 1 Then
                        FL = 1
                    End If
                Next fj
                If FL = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。" & vbCrLf & vbCrLf & "先生を指定しないときは、全先生にチェックをつけてください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                Else

                    closetype = 1
                    Me.Close()
                End If


            Case 1
                '''' 「キャンセル」押下時の処理
                closetype = 2
                Me.Close()

            Case 2
                ' Only enabled boxes are checked; the clear case below unchecks every box.
                For fi = 1 To gintTeach
                    If chkSenPrn1(fi).Enabled = True Then
                        chkSenPrn1(fi).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next fi
            Case 3
                For fi = 1 To gintTeach
                    chkSenPrn1(fi).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next fi

            Case 4 '' 隠しボタン
                Dim i As Integer
                ' Hides the current page, advances and wraps to page 1 past PageMax, then shows
                ' the new page. For example, with PagePer 20 and gintTeach 45, page 3 runs 41..60
                ' but stops after 45, and the next click shows 1..20.
                For i = (PageNow - 1) * PagePer + 1 To (PageNow) * PagePer
                    If i > gintTeach Then
                        Exit For
                    End If
                    chkSenPrn1(i).Visible = False
                Next
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                For i = (PageNow - 1) * PagePer + 1 To (PageNow) * PagePer
                    If i > gintTeach Then
                        Exit For
                    End If
                    chkSenPrn1(i).Visible = True
                Next
        End Select
    End Sub

    Private Sub frmAIT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Sizes the array to 0..gintTeach while keeping existing flags; element 0 carries the
        ' selected count.
        ReDim Preserve gintSELTeach(gintTeach)
        _comSenPrn1_5.Visible = False
        'ラベル座標指定
        CntMake.CheckBoxARM(chkSenPrn1, gintTeach)
        ' Element 0 is set to the designer checkbox after the array is built.
        chkSenPrn1(0) = _chkSenPrn1_0

        ' Filling the combos while disabled makes their handlers exit early if SelectedIndex
        ' events fire.
        Combo2.Enabled = False
        Dim i As Integer
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        Combo1.Enabled = False
        sComb1Set(Combo1, "")
        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
        Combo1.SelectedIndex = 1
        Combo1.Enabled = True

        ' Only value 41 moves Command1 and shows the sixth button; 1, 4, 7 and all other values
        ' reach gt3 with no change.
        Select Case gintPrnBANGO
            Case 1
                GoTo gt1
            Case 4
                GoTo gt2
            Case 7
            Case 41
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
        End Select
        GoTo gt3
gt1:
        GoTo gt3
gt2:
gt3:

        PageNow = 1 ''ページ初期値

        Dim intPer As Integer = 20 ''引数で20を渡していたので、定数化 引数の動きはサブルーチン内で下記呼び出しているので。
        DialogDesigner.DialogDesign(Me, 554, 500, 500, 800, chkSenPrn1, _comSenPrn1_4, 10, gintTeach, New Task(Sub()
                                                                                                                DialogDesigner.TDialogCheckBoxD(500, 800, chkSenPrn1, gintSELTeach, 10, PageLow, intPer, PagePer, PageMax, WidthMax, 1, AddressOf chkSenPrn1_CheckStateChanged, Nothing, Nothing, Nothing, Nothing)
                                                                                                            End Sub), PageLow, intPer, PagePer, PageMax, WidthMax, PageNow, True)

        ' Every box starts disabled so that subLblTeach enables only teachers with classes.
        For i = 1 To gintTeach
            chkSenPrn1(i).Enabled = False
        Next

        Controls.AddRange(chkSenPrn1)

        subLblTeach()
        ' From here on, combo selections act.
        sFin = True
    End Sub

    Private Sub frmAIT_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim fi As Integer
        Dim tflg As Integer
        ' Cancel path: only the count is zeroed, and the per-teacher FLG values set by the handler
        ' remain.
        If closetype = 2 Then
            gintSELTeach(0).iNum = 0
        Else

            tflg = 0

            ' Rewrites FLG for each teacher, and iNum ends as the number of checked boxes; for
            ' example, boxes 2 and 7 checked give FLG 1 at 2 and 7 and iNum = 2.
            For fi = 1 To gintTeach
                If chkSenPrn1(fi).CheckState = 1 Then
                    gintSELTeach(fi).FLG = 1
                    tflg = tflg + 1
                    gintSELTeach(0).iNum = tflg
                Else
                    gintSELTeach(fi).FLG = 0
                End If
            Next fi
        End If
    End Sub

    Private Sub frmAIT_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        'CheckBox型配列のDispose	
        Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(cBox As CheckBox) cBox.Dispose())
    End Sub
End Class

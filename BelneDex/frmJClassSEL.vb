' Lets the user pick which classes take part in a new lesson and in what order, then creates one
' lesson record per class and teacher/lesson pairing when the dialog closes. Each class has a
' checkbox and an order box. Checking a class appends it to the order; unchecking removes it and
' closes the gap; typing a number moves it and shifts the others. After every change, sworkSet
' copies the ordered classes into prin.WKintPrnOptClass and subLblTeach rebuilds the summary
' label. closetype, set by the buttons, tells FormClosing whether to build lessons (1), discard
' (2) or stay open (3).
Option Strict Off
Option Explicit On
Public Class frmJClassSEL
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Option2(1) and Option2(2) start disabled. Load enables them when the longest lesson reaches
	''' 2 or 3 units, and FormClosing reads them as block sizes 2 and 3.
	''' </summary>
	Public Option2() As System.Windows.Forms.RadioButton
	Public chkSenPrn1() As System.Windows.Forms.CheckBox
	Public comSenPrn1() As System.Windows.Forms.Button
	''' <summary>
	''' Indexed like chkSenPrn1: slot 0 is the designer template and slots 1..gintClass hold one
	''' order box per class.
	''' </summary>
	Public txtSenPrin() As REMOVEcrlfTextBox

    ''' <summary>
    ''' Starts at 2, so closing without pressing Done (for example from the title bar) takes the
    ''' discard path in FormClosing.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    ''' <summary>
    ''' Highest gintKTANI value among the selected lessons, found by subLblTeach.
    ''' </summary>
    Dim MaxLtime As Integer
    Dim fMaxLtime As Integer
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer
    Dim teaRes As Integer
    ''' <summary>
    ''' Highest order number handed out so far. New checks append at intTjunMax + 1, and typed
    ''' numbers are clamped to it.
    ''' </summary>
    Dim intTjunMax As Integer
    Dim kaigiCC As Integer
    Dim kaigiRR As Integer
    Private Shared _instance As frmJClassSEL

    Public Shared ReadOnly Property Instance() As frmJClassSEL
        Get
            ' A disposed form is replaced, so callers always get a usable single instance.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJClassSEL()
            End If
            Return _instance
        End Get
    End Property

    ''クラスラベル 専科先生用：クラス複数先生は無し
    Private Sub subLblTeach()

        ' J walks the lesson list alongside teacher index i. When there are more teachers than
        ' lessons, J stops at the last lesson so later teachers reuse it.
        Dim i As Integer
        Dim J As Integer = 1
        Dim strR As String

        ''コントロールのテキストは無い場合は半角スペースを入れないと消えない
        LblTeach.Text = " "
        ' strR keeps the last room suffix. Teachers past the end of the room list therefore repeat
        ' the final room's name.
        strR = ""
        ''複数先生の場合専科先生の科目は一種類のみ
        For i = 1 To prin.WKintPrnOptTeach(0).iNum
            If i <= prin.WKintPrnOptRoom(0).iNum Then
                strR = ":" & Trim(Define.Room(prin.WKintPrnOptRoom(i).iNum).strName)
            End If

            If i <> prin.WKintPrnOptTeach(0).iNum Then
                LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName) & "(" & Trim(Define.Lesson(prin.WKintPrnOptLesson(J).iNum).strName) & strR & ")"
                LblTeach.Text = LblTeach.Text & "、"
            Else
                ' Only the last teacher collects every remaining lesson, starting from index i.
                If J < prin.WKintPrnOptLesson(0).iNum Then
                    LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName) & "("
                    For J = i To prin.WKintPrnOptLesson(0).iNum
                        ' Besides building the text, this keeps MaxLtime as the largest unit count
                        ' seen and sets fMaxLtime when the lessons' unit counts differ.
                        If MaxLtime <> gintKTANI(prin.WKintPrnOptLesson(J).iNum) Then
                            fMaxLtime = 1
                            If MaxLtime < gintKTANI(prin.WKintPrnOptLesson(J).iNum) Then
                                MaxLtime = gintKTANI(prin.WKintPrnOptLesson(J).iNum)
                            End If
                        End If
                        LblTeach.Text = LblTeach.Text & Trim(Define.Lesson(prin.WKintPrnOptLesson(J).iNum).strName)
                        If J < prin.WKintPrnOptLesson(0).iNum Then
                            LblTeach.Text = LblTeach.Text & strR & "、"
                        End If
                    Next
                    LblTeach.Text = LblTeach.Text & strR & ")"
                Else
                    LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName) & "(" & Trim(Define.Lesson(prin.WKintPrnOptLesson(J).iNum).strName) & strR & ")"
                End If
            End If
            ' J advances for the next teacher but never past the lesson count.
            If J < prin.WKintPrnOptLesson(0).iNum Then
                J = J + 1
            End If
            If MaxLtime <> gintKTANI(prin.WKintPrnOptLesson(J).iNum) Then
                fMaxLtime = 1
                If MaxLtime < gintKTANI(prin.WKintPrnOptLesson(J).iNum) Then
                    MaxLtime = gintKTANI(prin.WKintPrnOptLesson(J).iNum)
                End If
            End If
        Next

    End Sub


    '作業用
    Private Sub sworkSet()

        Dim i As Integer
        Dim J As Integer
        ' Order numbers above 32 are dropped from the work table, matching the 32-class limit
        ' checked by the Done button.
        Dim iMax As Integer = intTjunMax
        ' A fresh table, so positions beyond iMax keep default values. Slot 0 is used as a header
        ' holding the count.
        prin.WKintPrnOptClass = New prin.tprnTBL(gintClass + 1) {}
        If iMax > 32 Then
            iMax = 32
        End If
        For i = 1 To gintClass
            If i <= iMax Then
                For J = 1 To gintClass
                    ' Position i receives a copy of whichever class holds order number i. Example:
                    ' iJUN values 2,0,1 for classes 1..3 give WK(1)=class 3 and WK(2)=class 1.
                    If prin.gintSenClass(J).iJUN = i Then
                        prin.WKintPrnOptClass(i) = prin.gintSenClass(J).Clones
                        prin.WKintPrnOptClass(i).iNum = J
                        Exit For
                    End If
                Next
            Else
                prin.WKintPrnOptClass(i).FLG = 0
                prin.WKintPrnOptClass(i).iNum = 0
            End If
        Next
        ' Define.intTjunMaxMAX only ever grows here, recording the largest order count used.
        If iMax > Define.intTjunMaxMAX Then
            Define.intTjunMaxMAX = iMax
        End If
        ' Header: number of ordered entries.
        prin.WKintPrnOptClass(0).iNum = iMax
    End Sub
    ''上
    Private Sub gintSenClassR(ByVal iTD As Integer)

        Dim i As Integer
        Dim intStart As Integer
        Dim intEnd As Integer
        ' The box already holds the new number. Moving earlier shifts the classes in [new, old) up
        ' by one. Example: A=1,B=2,C=3 with C set to 1 gives A=2,B=3,C=1.
        If prin.gintSenClass(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            intStart = CInt(Val(txtSenPrin(iTD).Text))
            intEnd = prin.gintSenClass(iTD).iJUN
            For i = 1 To gintClass
                If prin.gintSenClass(i).FLG = 1 Then
                    If prin.gintSenClass(i).iJUN >= intStart And prin.gintSenClass(i).iJUN < intEnd Then
                        prin.gintSenClass(i).iJUN = prin.gintSenClass(i).iJUN + 1
                        txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
                    End If
                End If
            Next
            ' iTD itself was excluded from the shift because its old value equals intEnd, so it is
            ' set last.
            prin.gintSenClass(iTD).iJUN = intStart
        ElseIf prin.gintSenClass(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then

            intStart = prin.gintSenClass(iTD).iJUN
            intEnd = CInt(Val(txtSenPrin(iTD).Text))
            For i = 1 To gintClass
                If prin.gintSenClass(i).FLG = 1 Then
                    ' Moving later shifts the classes in (old, new] down by one. An unchanged
                    ' number matches neither branch and nothing moves.
                    If prin.gintSenClass(i).iJUN > intStart And prin.gintSenClass(i).iJUN <= intEnd Then
                        prin.gintSenClass(i).iJUN = prin.gintSenClass(i).iJUN - 1
                        txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
                    End If
                End If
            Next
            prin.gintSenClass(iTD).iJUN = intEnd
        End If

    End Sub
    ''下
    Private Sub gintSenClassD(ByVal iTD As Integer)

        Dim i As Integer
        Dim J As Integer
        Dim intStart As Integer
        ' Removal frees the class's number and pulls every number at or above it down by one.
        ' Example: A=1,B=2,C=3 with B removed gives C=2 and intTjunMax=2.
        intStart = prin.gintSenClass(iTD).iJUN
        prin.gintSenClass(iTD).iJUN = 0
        prin.gintSenClass(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        J = 0
        For i = 1 To gintClass
            ' Every box is rewritten in the same pass so the display matches the table. Zero shows
            ' as empty.
            If intStart <= prin.gintSenClass(i).iJUN Then
                prin.gintSenClass(i).iJUN = prin.gintSenClass(i).iJUN - 1
            End If
            If prin.gintSenClass(i).iJUN > J Then
                J = prin.gintSenClass(i).iJUN
            End If
            If prin.gintSenClass(i).iJUN > 0 Then
                txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
            Else
                txtSenPrin(i).Text = ""
            End If
        Next
        ' The maximum is recomputed rather than decremented, so the next appended class follows
        ' the highest remaining number.
        intTjunMax = J
    End Sub

    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Tag carries the array index. Index 0 is the hidden template and is ignored.
        Dim index As Integer = eventSender.Tag
        If index = 0 Then Exit Sub

        If chkSenPrn1(index).CheckState = System.Windows.Forms.CheckState.Checked Then
            prin.gintSenClass(index).FLG = 1
            ' Rechecking a class that still has an order number keeps it instead of appending a
            ' new one.
            If prin.gintSenClass(index).iJUN > 0 Then
                txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
            Else
                ' Appends the class at the end of the current order.
                intTjunMax = intTjunMax + 1
                prin.gintSenClass(index).iJUN = intTjunMax
                txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
            End If
        Else
            gintSenClassD(index)
        End If
        ''作業用
        sworkSet()
        ' Both the work table and the label are rebuilt after every check change, so they stay in
        ' step with the boxes.
        subLblTeach()
        System.Windows.Forms.Application.DoEvents()
    End Sub


    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged

        Dim i As Integer
        Dim ret As Integer

        ' Load keeps Combo2 disabled while it fills the list and selects index 1, so those changes
        ' raise no prompt here.
        If Not (Combo2.Enabled) Then Exit Sub

        ret = 2
        ' Indexes 0 and 1 are skipped; index 1 is the placeholder item inserted in Load.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case MsgBoxResult.Cancel
                Case MsgBoxResult.Ok
                    ret = 0
                    ' Every class whose strZoku1 matches the chosen item text is checked, and each
                    ' check appends that class to the order through the CheckStateChanged handler.
                    For i = 1 To Define.gintClass
                        If Trim(Define.Class_Renamed(i).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            ret = 1
                        End If
                    Next
            End Select
        End If
        ' ret stays 2 when the user cancels or no prompt was shown, so the not-found message
        ' appears only after OK with no match.
        If ret = 0 Then
            MsgBox("指定された学年の属性を持つクラスが見つかりませんでした。クラスの詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Opens the help page through subHELPOpen.
        subHELPOpen("html/05045m9e.htm")
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click

        ' All six buttons share this handler and are told apart by Tag.
        Dim index As Integer = eventSender.Tag
        Dim i As Integer
        Dim J As Integer

        Select Case index
            Case 0		'**************** 完　了 ***************
                ' Done counts checked classes first and refuses zero or more than 32. Closing with
                ' closetype 1 lets FormClosing build the lessons.
                i = 0
                For J = 1 To gintClass
                    If chkSenPrn1(J).CheckState = System.Windows.Forms.CheckState.Checked Then
                        i = i + 1
                    End If
                Next
                If i = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                ElseIf i > 32 Then
                    MsgBox("選択されているクラスの数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                End If
                ' FormClosing runs next and checks the selection again, since a close can also
                ' come from elsewhere.
                closetype = 1
                Me.Close()
            Case 1		'************** キャンセル *************
                Dim msg As Integer
                ' The box offers only Yes and No. No sets closetype 3 without closing, so the next
                ' close attempt is cancelled once and closetype returns to 2.
                msg = MsgBox("授業の登録をキャンセルしますか", MsgBoxStyle.YesNo, "授業の新規登録")
                Select Case msg
                    Case MsgBoxResult.Cancel
                        closetype = 3
                    Case MsgBoxResult.No
                        closetype = 3
                    Case MsgBoxResult.Ok
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                End Select
            Case 2		'*************** ゼンタク *************
                ' Select all and clear all set each CheckState, and each change runs the check
                ' handler, so order numbers follow class index.
                For J = 1 To gintClass
                    chkSenPrn1(J).CheckState = System.Windows.Forms.CheckState.Checked
                Next
            Case 3		'*************** ゼンカイジョ *********
                For J = 1 To gintClass
                    chkSenPrn1(J).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next
            Case 4		'************* ﾍﾟｰｼﾞ遷移 **************
                ' Hides the current page's controls, advances one page and wraps to page 1 after
                ' PageMax. Example with PagePer 40 and 90 classes: page 3 shows 81..90 and the
                ' next press returns to page 1.
                For J = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If J > gintClass Then
                        Exit For
                    Else
                        chkSenPrn1(J).Visible = False
                        txtSenPrin(J).Visible = False
                    End If
                Next J
                PageNow = PageNow + 1
                ' Indexes past gintClass are skipped by the Exit For checks, so a short last page
                ' causes no out-of-range access.
                If PageMax < PageNow Then PageNow = 1
                For J = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If J > gintClass Then
                        Exit For
                    Else
                        chkSenPrn1(J).Visible = True
                        txtSenPrin(J).Visible = True
                    End If
                Next J
                System.Windows.Forms.Application.DoEvents()
        End Select

        '***************************************************
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub frmJClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer
        Dim TName As String
        ' Option2 and comSenPrn1 are fixed designer controls. The checkbox and textbox arrays
        ' start empty and are sized by CntMake for Define.gintClass classes.
        Me.Option2 = New System.Windows.Forms.RadioButton() {_Option2_0, _Option2_1, _Option2_2}
        Me.chkSenPrn1 = New System.Windows.Forms.CheckBox() {}
        Me.comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
        Me.txtSenPrin = New REMOVEcrlfTextBox() {}
        CntMake.CheckBoxARM(Me.chkSenPrn1, Define.gintClass)
        CntMake.TextBoxARM(Me.txtSenPrin, Define.gintClass)

        ' Slot 0 of each array holds the designer template. Class controls use indexes
        ' 1..gintClass.
        Me.chkSenPrn1(0) = _chkSenPrn1_0
        Me.txtSenPrin(0) = _txtSenPrin_0
        intTjunMax = 0
        'フラグクリア
        prin.gintSenClass = New prin.tprnTBL(gintClass + 1) {}
        prin.WKintPrnOptClass = New prin.tprnTBL(gintClass + 1) {}
        ''作業用
        prin.gintSenClass(0).iNum = 0
        prin.WKintPrnOptClass(0).iNum = 0

        comSenPrn1(5).Visible = False
        ' Disabled while filling so the SelectedIndexChanged handler exits early.
        Combo2.Enabled = False
        ''コンボ２(学年分)
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        ' Only gintPrnBANGO 41 changes the layout: it moves Command1 and shows the sixth button.
        Select Case prin.gintPrnBANGO
            Case 1, 4
            Case 7
            Case 41
                Command1.Left = 360
                comSenPrn1(5).Visible = True
        End Select

        PageNow = 1
        With Me
            ' frmJClassSELchkbox is passed as a Task for the per-class layout. The paging values
            ' PageLow, PagePer, PageMax and PageNow are passed here as well.
            Call DialogDesign(Me, 554, 500, 500, 800, chkSenPrn1, _comSenPrn1_4, 10, Define.gintClass, New Task(AddressOf frmJClassSELchkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        End With
        LblTeach.Text = " "

        subLblTeach()
        ' subLblTeach has just computed MaxLtime, so block sizes are offered only up to the
        ' longest selected lesson.
        If MaxLtime >= 2 Then
            Option2(1).Enabled = True
        End If
        If MaxLtime >= 3 Then
            Option2(2).Enabled = True
        End If
        ' Reset again so the room-based preselection below numbers classes from 1.
        intTjunMax = 0
        CntMake.ReduceTextLength(chkSenPrn1, 16)
        ' The class controls are added and their handlers attached here, after the layout routine
        ' has already set their CheckState values.
        Me.Controls.AddRange(Me.chkSenPrn1)
        Me.Controls.AddRange(Me.txtSenPrin)
        ControlCheckStateChanged(Me.chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        ControlLeave(Me.txtSenPrin, AddressOf txtSenPrin_Leave)
        ControlEnter(Me.txtSenPrin, AddressOf txtSenPrin_Enter)
        ControlKeyPress(Me.txtSenPrin, AddressOf txtSenPrin_KeyPress)

        ' Preselects each class whose name equals a chosen room name. The check handler numbers
        ' them in room order.
        If prin.WKintPrnOptRoom(0).iNum > 0 Then
            For i = 1 To prin.WKintPrnOptRoom(0).iNum
                TName = Trim(Define.Room(prin.WKintPrnOptRoom(i).iNum).strName)
                For j = 1 To Define.gintClass
                    If TName = Trim(Define.Class_Renamed(j).strName) Then
                        chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked
                        Exit For
                    End If
                Next j
            Next
        End If

    End Sub

    Private Sub frmJClassSELchkbox()
        Dim i As Integer

        For i = 1 To gintClass
            ' With gintCColorFlg 0 every class uses the same system text color; otherwise each
            ' class uses its own lngColor.
            If gintCColorFlg = 0 Then
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(i).lngColor)
            End If
            ' Twips divided by 15 give pixels. Twenty rows per column, 250 twips apart, starting
            ' at 1500. Example: i=23 with PagePer 40 gives position 22 and row 2, so Top =
            ' (3*250+1500)/15 = 150 divided by GSngSysFntHRatio.
            chkSenPrn1(i).Top = CInt(1 / 15 * ((((i - 1) Mod PagePer) Mod 20 + 1) * 250 + 1500) / GSngSysFntHRatio)
            ' The column comes from position \ 20. Position 22 is column 1, so Left =
            ' (2*1700-1000)/15 = 160 divided by the same ratio.
            chkSenPrn1(i).Left = CInt(1 / 15 * ((Int(((i - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio)
            chkSenPrn1(i).Text = Trim(Class_Renamed(i).strName)
            ' Only controls whose page number equals PageNow are visible.
            chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn1(i).TabIndex = i
            chkSenPrn1(i).Height = 13

            ' Names of 6 or more characters get a tooltip and a font 2 points smaller; names of 9
            ' or more lose another 1.5 points.
            If Len(Trim(Class_Renamed(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Class_Renamed(i).strName))
                chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Class_Renamed(i).strName)) >= 9 Then
                    chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If
            End If

            txtSenPrin(i).Width = txtSenPrin(0).Width
            txtSenPrin(i).Top = CInt(1 / 15 * ((((i - 1) Mod PagePer) Mod 20 + 1) * 250 + 1500) / GSngSysFntHRatio)
            ' The order box sits immediately left of its checkbox, using the template's width.
            txtSenPrin(i).Left = chkSenPrn1(i).Left - txtSenPrin(i).Width
            txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            txtSenPrin(i).TabIndex = i
            txtSenPrin(i).Height = 13

            ' An order number outside 1..gintClass is treated as unassigned and cleared along with
            ' the flag.
            If prin.gintSenClass(i).iJUN > 0 And prin.gintSenClass(i).iJUN <= gintClass Then
                txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
                prin.gintSenClass(i).FLG = 1
            Else
                prin.gintSenClass(i).iJUN = 0
                prin.gintSenClass(i).FLG = 0
                txtSenPrin(i).Text = ""
            End If
            ' FLG 0 or 1 maps directly to Unchecked or Checked.
            chkSenPrn1(i).CheckState = prin.gintSenClass(i).FLG
        Next i

    End Sub

    Private Sub frmJClassSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        Dim K As Integer
        Dim J As Integer
        Dim N As Integer
        Dim s As Integer
        Dim cnt As Integer
        Dim cnt2 As Integer
        Dim seicho As Integer
        Dim wkstr As String
        Dim Wkint As Object
        Dim t As Integer
        Dim u As Integer
        Dim WKintS() As Integer
        Dim R As Integer
        Dim w As Integer
        Dim m As Integer
        Dim L As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim iRoom As Integer

        ' FLG is taken from the checkboxes and cnt counts the checked classes, before closetype is
        ' examined.
        cnt = 0
        For i = 1 To gintClass
            If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintSenClass(i).FLG = 1
                cnt = cnt + 1
            Else
                prin.gintSenClass(i).FLG = 0
            End If
        Next
        ' Discard path: re-enables the main window and refreshes the lesson grid without creating
        ' anything.
        If closetype = 2 Then
            mdi2020.Instance.Enabled = True
            frmJyugyo.Instance.grdJyu_ALL()
            frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            Exit Sub
        ElseIf closetype = 3 Then
            ' Cancels this close only once; closetype returns to 2, so the next attempt closes.
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If
        ' Without at least one checked class the close is refused.
        If cnt = 0 Then
            MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
            eventArgs.Cancel = True
            Exit Sub
        End If
        '****  作業域設定      **
        prin.WKintPrnOptClass = New prin.tprnTBL(gintClass + 1) {}
        ' Same rebuild as sworkSet, but here the 32 cap is also written back to intTjunMax.
        If intTjunMax > 32 Then
            intTjunMax = 32
        End If
        For i = 1 To gintClass
            If i <= intTjunMax Then
                For J = 1 To gintClass
                    If prin.gintSenClass(J).iJUN = i Then
                        prin.WKintPrnOptClass(i) = prin.gintSenClass(J).Clones
                        prin.WKintPrnOptClass(i).iNum = J
                        Exit For
                    End If
                Next
            Else
                prin.WKintPrnOptClass(i).FLG = 0
                prin.WKintPrnOptClass(i).iNum = 0
            End If
        Next
        If intTjunMax > Define.intTjunMaxMAX Then
            Define.intTjunMaxMAX = intTjunMax
        End If
        prin.WKintPrnOptClass(0).iNum = intTjunMax
        ''２－２
        seicho = 1
        ' seicho is the block size (1, 2 or 3) used below when assigning intHOPT codes to each
        ' unit.
        If Option2(1).Checked = True Then
            seicho = 2
        ElseIf Option2(2).Checked = True Then
            seicho = 3
        End If
        R = prin.WKintPrnOptTeach(0).iNum * prin.WKintPrnOptClass(0).iNum
        ' Increments the undo counters and sets gintUpdateFlg before any records are added.
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1 '元戻し変更可表示
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        gintUpdateFlg = 1

        Define.JUGYO(0).strName = ""
        Define.JUGYO(0).strName1 = ""
        Define.JUGYO(0).strName2 = ""
        gintUpdateFlg = 1
        ' L = larger of teacher count and lesson count, one pass per teacher/lesson pairing.
        L = prin.WKintPrnOptTeach(0).iNum
        If L < prin.WKintPrnOptLesson(0).iNum Then
            L = prin.WKintPrnOptLesson(0).iNum
        End If
        ' Splitting classes among teachers is asked only with several teachers, one lesson and
        ' several classes; otherwise one group holds every class.
        If prin.WKintPrnOptTeach(0).iNum > 1 And prin.WKintPrnOptLesson(0).iNum = 1 And prin.WKintPrnOptClass(0).iNum > 1 Then
            wkstr = FenteRio.InhInputBox("先生のクラス分担数をカンマで区切って指定してください。（例 3,3,4)", "受け持ち数の指定", "", -1, -1)
            ' Narrow conversion turns full-width digits and commas into ASCII before splitting.
            wkstr = StrConv(Trim(wkstr), VbStrConv.Narrow)
            If wkstr = "" Then
                ReDim WKintS(2)
                WKintS(1) = prin.WKintPrnOptClass(0).iNum
                WKintS(0) = 1
            Else
                ' WKintS(0) holds the group count and WKintS(1..) the group sizes. Example:
                ' "3,3,4" gives WKintS(0)=3 with sizes 3,3,4.
                Wkint = Split(wkstr, ",", 40, CompareMethod.Text)
                cnt2 = UBound(Wkint)
                ReDim WKintS(cnt2 + 2)
                w = 0
                For K = 0 To cnt2
                    ' An empty first or last field becomes 99; an empty middle field copies the
                    ' previous size.
                    If Wkint(K) = "" Then
                        If K = cnt2 Or K = 0 Then
                            Wkint(K) = "99"
                        Else
                            Wkint(K) = Wkint(K - 1)
                        End If
                    End If
                    WKintS(K + 1) = CInt(Val(Wkint(K)))
                    w = w + WKintS(K + 1)
                Next
                ' A shortfall becomes one more group. Example: 10 classes with input "3,3" adds a
                ' group of 4.
                If w < prin.WKintPrnOptClass(0).iNum Then
                    cnt2 = cnt2 + 1
                    WKintS(cnt2 + 1) = prin.WKintPrnOptClass(0).iNum - w
                End If
                WKintS(0) = cnt2 + 1
            End If
        Else
            ' Single group sized to the whole class count.
            ReDim WKintS(2)
            WKintS(1) = prin.WKintPrnOptClass(0).iNum
            WKintS(0) = 1
        End If
        ' N is the first class position of the current group and w the group index.
        N = 1
        w = 0
        For i = 1 To L
            ' Past the end of the teacher or lesson list, the last entry is reused.
            If i > prin.WKintPrnOptTeach(0).iNum Then
                t = prin.WKintPrnOptTeach(prin.WKintPrnOptTeach(0).iNum).iNum
            Else
                t = prin.WKintPrnOptTeach(i).iNum
            End If
            R = t
            If i > prin.WKintPrnOptLesson(0).iNum Then
                s = prin.WKintPrnOptLesson(prin.WKintPrnOptLesson(0).iNum).iNum
            Else
                s = prin.WKintPrnOptLesson(i).iNum
            End If
            gintJTANI = gintKTANI(s)

            '2009/03/13 複式対応
            w = w + 1
            ' After the last group, w and N restart. With one group, every pairing therefore gets
            ' every class.
            If w > WKintS(0) Then
                w = 1
                N = 1
            End If
            ' Example: 2 teachers, 1 lesson, 5 classes, input "2,3": i=1 covers classes 1-2 and
            ' i=2 covers classes 3-5.
            For u = N To N + WKintS(w) - 1

                '教室があるかないかの判定
                iRoom = 0
                ' A chosen room applies to pairing i; beyond the room list the lesson's default
                ' intRoom is used.
                If i > prin.WKintPrnOptRoom(0).iNum Then
                    iRoom = Define.Lesson(s).intRoom
                Else
                    iRoom = prin.WKintPrnOptRoom(i).iNum
                End If
                ' Stops when the last group's size (for example 99) runs past the number of
                ' ordered classes.
                If u > prin.WKintPrnOptClass(0).iNum Then Exit For
                m = prin.WKintPrnOptClass(u).iNum
                ' With no room at all, a room named like the class is searched. If none exists,
                ' the class index m is stored as the room.
                If iRoom = 0 Then
                    Y = 0
                    For X = 1 To gintRoom
                        If Trim(Define.Class_Renamed(m).strName) = Trim(Define.Room(X).strName) Then
                            Y = X
                            Exit For
                        End If
                    Next X
                    If Y = 0 Then
                        iRoom = m
                    Else
                        iRoom = Y
                    End If
                End If
                ''教室データ入力完了
                Call sItteJ(gintJyugyo + 1)
                gintJyugyo = gintJyugyo + 1
                ' JUGYO keeps one initialized spare entry past gintJyugyo after each append.
                ReDim Preserve JUGYO(gintJyugyo + 1)
                JUGYO(gintJyugyo + 1).Initialize()
                JUGYO(gintJyugyo) = New Define2.TblAllJYUGYO(True)
                'oPTの標準値も頭にいれておく
                JUGYO(gintJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                JUGYO(gintJyugyo).strName = Trim(Lesson(s).strName)
                JUGYO(gintJyugyo).strName1 = Trim(Lesson(s).strName1)
                JUGYO(gintJyugyo).strName2 = Trim(Lesson(s).strName2)
                ' CRLT(0) links the record to class m, room, lesson s and teacher R (R was
                ' reassigned to t above).
                JUGYO(gintJyugyo).CRLT(0).intC = m
                JUGYO(gintJyugyo).CRLT(0).intR = iRoom
                JUGYO(gintJyugyo).CRLT(0).intL = s
                JUGYO(gintJyugyo).CRLT(0).intT = R
                JUGYO(gintJyugyo).numMAX = gintJTANI
                For T = 1 To gintJTANI
                    ' Unit T is marked in jFlg, and its intJnum and intKnum both start as T.
                    Mid(JUGYO(gintJyugyo).CRLT(0).jFlg, T, 1) = "○"
                    JUGYO(gintJyugyo).intJnum(T) = CShort(T)
                    JUGYO(gintJyugyo).intKnum(T) = CShort(T)
                    JUGYO(gintJyugyo).intHOPT(T) = 10
                    ' For seicho > 1, units are grouped into blocks: 11 for the first unit of a
                    ' block, 12 for middle units, 13 for the last, and 10 for leftovers. Middle
                    ' and last units copy the previous intJnum. Example: 7 units with seicho 3
                    ' give 11,12,13,11,12,13,10 with intJnum 1,1,1,4,4,4,7.
                    If seicho <= 1 Then
                        JUGYO(gintJyugyo).intHOPT(T) = 10
                    ElseIf T > Int(JUGYO(gintJyugyo).numMAX / seicho) * seicho Then
                        JUGYO(gintJyugyo).intHOPT(T) = 10
                    ElseIf seicho > 1 Then
                        If T Mod seicho = 1 Then
                            JUGYO(gintJyugyo).intHOPT(T) = 11
                        ElseIf (T Mod seicho) = 0 Then
                            JUGYO(gintJyugyo).intHOPT(T) = 13
                            JUGYO(gintJyugyo).intJnum(T) = JUGYO(gintJyugyo).intJnum((T - 1))
                        Else
                            JUGYO(gintJyugyo).intHOPT(T) = 12
                            JUGYO(gintJyugyo).intJnum(T) = JUGYO(gintJyugyo).intJnum((T - 1))
                        End If
                    Else
                        JUGYO(gintJyugyo).intHOPT(u) = 10
                    End If
                Next T
            Next
            N = N + WKintS(w)
        Next
        ' The grid is sized to the new lesson count plus two, then repainted and scrolled to its
        ' last row if any rows are shown.
        frmJyugyo.Instance.grdJyu.RowCount = gintJyugyo + 2
        gintJNameJJ = gintJyugyo
        Call sfrmPaintALL()
        If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
            frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = frmJyugyo.Instance.grdJyu.RowCount - 1
        End If
        mdi2020.Instance.Enabled = True

    End Sub

    Private SenPrinEnterBusy As Boolean
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim index As Integer = eventSender.Tag
        ' SenPrinEnterBusy stops this handler from running again while the check below is still being handled.
        If SenPrinEnterBusy = True Then
            Exit Sub
        Else
            SenPrinEnterBusy = True
        End If
        ' Entering an empty box checks the class, which gives it the next order number.
        If txtSenPrin(index).Text = "" Then
            chkSenPrn1(index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
        ' Clearing AcceptButton and CancelButton lets Enter and Esc reach txtSenPrin_KeyPress;
        ' txtSenPrin_Leave restores them.
        AcceptButton = Nothing
        CancelButton = Nothing

        Text_Sel(txtSenPrin(index))
        SenPrinEnterBusy = False
        System.Windows.Forms.Application.DoEvents()
    End Sub


    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim index As Integer = eventSender.Tag
        ' Enter commits the typed number through txtSenPrin_Leave and moves focus to Done.
        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(index), New System.EventArgs())
            comSenPrn1(0).Focus()
        ElseIf KeyAscii = 27 Then
            ' Esc restores the stored order number before committing, so the edit is undone.
            txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(index), New System.EventArgs())
            comSenPrn1(0).Focus()
        End If
        ' A KeyChar of 0 with Handled set swallows Enter and Esc so the box does not receive them.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private SenPrinLeaveBusy As Boolean
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim index As Integer = eventSender.Tag

        ' SenPrinLeaveBusy stops nested runs, because unchecking below calls gintSenClassD, which rewrites the
        ' boxes.
        If SenPrinLeaveBusy = True Then
            Exit Sub
        Else
            SenPrinLeaveBusy = True
        End If

        ' Full-width digits become ASCII so Val can read them.
        txtSenPrin(index).Text = StrConv(txtSenPrin(index).Text, VbStrConv.Narrow)

        ' Clearing a box unchecks the class, and the check handler then removes its order number.
        If (txtSenPrin(index).Text = "") Then
            chkSenPrn1(index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            '上限超え
            If (Val(txtSenPrin(index).Text) > intTjunMax) Then
                ' Example: with four classes ordered, typing 9 becomes 4.
                txtSenPrin(index).Text = CStr(intTjunMax)
            ElseIf (Val(txtSenPrin(index).Text) < 1) Then
                ' Zero, negatives and non-numeric text (Val gives 0) restore the stored order
                ' number.
                txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
            End If
            ' Moves the class to the number now in the box, shifting the others.
            gintSenClassR(index)

        End If
        ' Restores Enter and Esc to Done and Cancel, which txtSenPrin_Enter had cleared.
        AcceptButton = comSenPrn1(0)
        CancelButton = comSenPrn1(1)

        ' The work table and label are refreshed after every committed edit, including an
        ' unchecked one.
        sworkSet()
        subLblTeach()

        '***************************************************
        SenPrinLeaveBusy = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub frmJClassSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyClass.FormClosed
        ' Disposes every element of both arrays, including slot 0, the designer templates.
        Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
        Array.ForEach(txtSenPrin, Sub(tbox) tbox.Dispose())
    End Sub

End Class

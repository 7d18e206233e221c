' Lets the user pick which classes take part in a lesson entry being built on frmSetteiWZ2, and in
' what order. Each class has a check box and an order box. Checking, unchecking and editing an
' order box keep prin.gintSenClass numbered 1..intTjunMax with no gaps. The button handler sets
' closetype and closes the form, and FormClosing then acts on closetype. On register it copies the
' chosen classes in order into prin.WKintPrnOptClass, builds one class-list string per teacher
' according to the Option1 choice, and appends one grid row per teacher or lesson to frmSetteiWZ2.
' Option1 and Option2 hold the grouping style and the unit-mark choice that closing reads.
Option Strict Off
Option Explicit On
Partial Public Class frmKClassSEL
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control arrays are filled in Load; Option1 and Option2 index matches each radio button's
    ''' designer suffix, which the Tag values used in Option1_CheckedChanged also follow.
    ''' </summary>
    Public Option1() As System.Windows.Forms.RadioButton
    Public Option2() As System.Windows.Forms.RadioButton
    Public chkSenPrn1() As System.Windows.Forms.CheckBox
    Public comSenPrn1() As System.Windows.Forms.Button
    ''' <summary>
    ''' Element 0 of chkSenPrn1 and txtSenPrin is the designer template; elements 1..gintClass are
    ''' the per-class controls, indexed like prin.gintSenClass and Class_Renamed.
    ''' </summary>
    Public txtSenPrin() As REMOVEcrlfTextBox

    ''' <summary>
    ''' Read by FormClosing: 1 registers the selection, 2 closes without registering, and -1 cancels
    ''' the next close once and resets itself to 2.
    ''' </summary>
    Dim closetype As Integer = 2
    ''' <summary>
    ''' MaxLtime is the largest unit count among the chosen lessons, and fMaxLtime becomes 1 when
    ''' those unit counts are not all equal; both are set by subLblTeach.
    ''' </summary>
    Dim WidthMax, MaxLtime, fMaxLtime As Integer
    ''' <summary>
    ''' Paging state for the class grid: PagePer controls per page, PageMax pages, PageNow the page
    ''' on screen.
    ''' </summary>
    Dim PageNow, PageLow, PageMax, PagePer As Integer
    ''' <summary>
    ''' intTjunMax is the highest order number handed out so far; the checked classes hold orders
    ''' 1..intTjunMax.
    ''' </summary>
    Dim teaRes, intTjunMax As Integer
    Dim kaigiCC, kaigiRR As Integer

    ''' <summary>
    ''' Shared instance backing the Instance property.
    ''' </summary>
    Private Shared _instance As frmKClassSEL

    Public Shared ReadOnly Property Instance() As frmKClassSEL


        Get
            ' A disposed form cannot be shown again, so a closed and disposed instance is replaced
            ' by a fresh one.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmKClassSEL()
            End If

            Return _instance
        End Get
    End Property

    'This table is used to show teach&lesson

    Private Sub subLblTeach()

        ' Builds the teacher(lesson) caption while scanning the lesson units into
        ' MaxLtime/fMaxLtime; MaxLtime must already hold the first lesson's units, which Load sets
        ' before calling this.
        Dim wintTEACH, wintLESSON As Integer

        wintLESSON = 1
        LblTeach.Text = " "
        ' Element 0 of WKintPrnOptTeach and WKintPrnOptLesson holds the count, and the entries run
        ' from 1. Teachers are paired with lessons by position.
        For wintTEACH = 1 To prin.WKintPrnOptTeach(0).iNum

            ' Every teacher but the last gets only the lesson at its own position, followed by the
            ' list separator.
            If wintTEACH <> prin.WKintPrnOptTeach(0).iNum Then
                LblTeach.Text = LblTeach.Text _
                & Trim(Teach(prin.WKintPrnOptTeach(wintTEACH).iNum).strName) & "(" _
                & Trim(Lesson(prin.WKintPrnOptLesson(wintLESSON).iNum).strName) & ")"
                LblTeach.Text = LblTeach.Text & "、"

            ElseIf wintLESSON < prin.WKintPrnOptLesson(0).iNum Then
                ' The last teacher takes every lesson still left, e.g. teachers A,B with lessons
                ' X,Y,Z give " A(X)、B(Y、Z)".
                LblTeach.Text = LblTeach.Text & Trim(Teach(prin.WKintPrnOptTeach(wintTEACH).iNum).strName) & "("
                ' This range starts at the teacher index, which matches the pending lesson index
                ' because both move up by one per teacher.
                For wintLESSON = wintTEACH To prin.WKintPrnOptLesson(0).iNum
                    ' Any lesson whose units differ from the running maximum marks the units as
                    ' mixed, and the maximum is raised when that lesson has more units.
                    If MaxLtime <> gintKTANI(prin.WKintPrnOptLesson(wintLESSON).iNum) Then
                        fMaxLtime = 1
                        If MaxLtime < gintKTANI(prin.WKintPrnOptLesson(wintLESSON).iNum) Then
                            MaxLtime = gintKTANI(prin.WKintPrnOptLesson(wintLESSON).iNum)
                        End If
                    End If
                    LblTeach.Text = LblTeach.Text _
                    & Trim(Lesson(prin.WKintPrnOptLesson(wintLESSON).iNum).strName)
                    If wintLESSON < prin.WKintPrnOptLesson(0).iNum Then LblTeach.Text = LblTeach.Text & "、"
                Next wintLESSON
                LblTeach.Text = LblTeach.Text & ")"
            Else
                LblTeach.Text = LblTeach.Text _
                & Trim(Teach(prin.WKintPrnOptTeach(wintTEACH).iNum).strName) & "(" _
                & Trim(Lesson(prin.WKintPrnOptLesson(wintLESSON).iNum).strName) & ")"

            End If
            ' Advance to the next lesson only while lessons remain, so extra teachers keep pairing
            ' with the last lesson.
            If wintLESSON < prin.WKintPrnOptLesson(0).iNum Then
                wintLESSON = wintLESSON + 1
            End If
            ' Checks the lesson that is now current against the running maximum, in the same way
            ' as the inner loop.
            If MaxLtime <> gintKTANI(prin.WKintPrnOptLesson(wintLESSON).iNum) Then
                fMaxLtime = 1
                If MaxLtime < gintKTANI(prin.WKintPrnOptLesson(wintLESSON).iNum) Then
                    MaxLtime = gintKTANI(prin.WKintPrnOptLesson(wintLESSON).iNum)
                End If
            End If


        Next wintTEACH
    End Sub

    ''' <summary>
    ''' Applies the order number typed into box iTD. The other checked classes between the old and
    ''' new positions shift by one, so the orders stay a gapless 1..n sequence.
    ''' </summary>
    Private Sub gintSenClassR(ByVal iTD As Integer)

        Dim iRE As Integer
        Dim wsjun, dsjun As Integer
        ' Moving earlier: e.g. A=1, B=2, C=3 and C typed as 1 gives wsjun 1, dsjun 3, so A becomes
        ' 2, B becomes 3 and C becomes 1.
        If prin.gintSenClass(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            wsjun = Val(txtSenPrin(iTD).Text)
            dsjun = prin.gintSenClass(iTD).iJUN
            ' Only checked classes (FLG 1) are shifted. iTD itself still holds its old order,
            ' which the range excludes.
            For iRE = 1 To gintClass
                If prin.gintSenClass(iRE).FLG = 1 Then
                    If prin.gintSenClass(iRE).iJUN >= wsjun And prin.gintSenClass(iRE).iJUN < dsjun Then
                        prin.gintSenClass(iRE).iJUN = prin.gintSenClass(iRE).iJUN + 1
                        txtSenPrin(iRE).Text = prin.gintSenClass(iRE).iJUN
                    End If
                End If
            Next iRE
            ' Box iTD's own order is written last so that the shift loop never sees the new value.
            prin.gintSenClass(iTD).iJUN = wsjun
        ElseIf prin.gintSenClass(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            ' Moving later: e.g. A=1, B=2, C=3 and A typed as 3, so B becomes 1, C becomes 2 and A
            ' becomes 3.
            wsjun = prin.gintSenClass(iTD).iJUN
            dsjun = Val(txtSenPrin(iTD).Text)
            For iRE = 1 To gintClass
                If prin.gintSenClass(iRE).FLG = 1 Then
                    If prin.gintSenClass(iRE).iJUN > wsjun And prin.gintSenClass(iRE).iJUN <= dsjun Then
                        prin.gintSenClass(iRE).iJUN = prin.gintSenClass(iRE).iJUN - 1
                        txtSenPrin(iRE).Text = prin.gintSenClass(iRE).iJUN
                    End If
                End If
            Next iRE
            ' Moving later stores the typed number, which is dsjun on this path.
            prin.gintSenClass(iTD).iJUN = dsjun
        End If
    End Sub

    ''' <summary>
    ''' Takes class iTD out of the ordering and closes the gap it leaves, then recomputes intTjunMax
    ''' from the orders that remain.
    ''' </summary>
    Private Sub gintSenClassD(ByVal iTD As Integer)
        Dim ii As Integer
        Dim wsJUN, wiRetu As Integer
        wsJUN = prin.gintSenClass(iTD).iJUN
        ' The removed class is cleared before the loop, so its zero order is below any threshold
        ' of 1 or more and it is not shifted.
        prin.gintSenClass(iTD).iJUN = 0
        prin.gintSenClass(iTD).FLG = 0
        txtSenPrin(iTD).Text = ""
        wiRetu = 0
        For ii = 1 To gintClass

            ' Every order at or above the removed one moves down, e.g. orders 1,2,3 with 2 removed
            ' become 1,2, and intTjunMax becomes 2.
            If wsJUN <= prin.gintSenClass(ii).iJUN Then
                prin.gintSenClass(ii).iJUN = prin.gintSenClass(ii).iJUN - 1
                txtSenPrin(ii).Text = prin.gintSenClass(ii).iJUN
            End If
            ' intTjunMax is recomputed as the highest order left, rather than just decremented.
            If prin.gintSenClass(ii).iJUN > wiRetu Then wiRetu = prin.gintSenClass(ii).iJUN
        Next ii
        intTjunMax = wiRetu
    End Sub

    ''' <summary>
    ''' Wired to every per-class check box in Load; the Tag carries the array index.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim i As Integer = eventSender.Tag
        ' Tag 0 is the template control, which has no class.
        If i = 0 Then Exit Sub

        If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
            prin.gintSenClass(i).FLG = 1
            ' A class that still holds an order keeps it. Otherwise it is appended after the
            ' current highest order.
            If prin.gintSenClass(i).iJUN > 0 Then
                txtSenPrin(i).Text = prin.gintSenClass(i).iJUN
            Else
                intTjunMax = intTjunMax + 1
                prin.gintSenClass(i).iJUN = intTjunMax
                txtSenPrin(i).Text = prin.gintSenClass(i).iJUN
            End If
        Else

            ' Unchecking, including the unchecking done when an order box is emptied, renumbers
            ' through gintSenClassD.
            gintSenClassD(i)

        End If


    End Sub

	''' <summary>
	''' Command1 opens help through subHELPOpen.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		subHELPOpen("")

    End Sub

    ''' <summary>
    ''' The Tag of each button selects the action: 0 register, 1 cancel, 2 check all, 3 uncheck all,
    ''' 4 next page.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click

        Dim j As Integer

        Select Case CInt(eventSender.Tag)
            Case 0 '*********************************（登録）
                ' Counts the checked classes before closing, so registration needs at least one
                ' class and at most 32.
                Dim CT As Integer = 0
                For j = 1 To gintClass
                    If chkSenPrn1(j).CheckState = CheckState.Checked Then
                        CT = CT + 1
                    End If
                Next j
                If CT = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", , "対象を選択してください")
                    Exit Sub
                ElseIf CT > 32 Then
                    MsgBox("選択されているクラスの数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", , "対象を選択してください")
                    Exit Sub
                Else
                    ' Setting closetype before Close is required, because FormClosing decides what
                    ' to do from it.
                    closetype = 1
                    Me.Close()
                End If
            Case 1 '********************************（キャンセル）
                ' A Yes answer closes without registering. A No answer sets -1, so the next close
                ' attempt is refused once.
                Select Case MsgBox("登録をキャンセルしますか", MsgBoxStyle.YesNo, "授業・選択授業の新規登録")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()

                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        closetype = -1

                End Select

            Case 2  '********************全部選択
                ' Disabled classes, those whose attribute does not match the current year key, are
                ' skipped when checking all.
                For j = 1 To gintClass
                    If chkSenPrn1(j).Enabled Then
                        chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next

            Case 3 '************ チェック解除
                ' Each uncheck fires the check-state handler, so the orders are removed one by one
                ' through gintSenClassD.
                For j = 1 To gintClass
                    chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next

            Case 4  '''''''＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊改行
                ' Hides the controls of the current page, e.g. PagePer 40 and page 2 covers
                ' classes 41..80, stopping early past gintClass.
                Dim FROMii, TOii As Integer
                FROMii = (PageNow - 1) * PagePer + 1
                TOii = PageNow * PagePer
                For j = FROMii To TOii
                    If j > gintClass Then Exit For
                    chkSenPrn1(j).Visible = False
                    txtSenPrin(j).Visible = False
                Next
                PageNow = PageNow + 1
                ' After the last page the view wraps back to page 1.
                If PageMax < PageNow Then PageNow = 1
                FROMii = (PageNow - 1) * PagePer + 1
                TOii = PageNow * PagePer
                For j = FROMii To TOii
                    If j > gintClass Then Exit For
                    chkSenPrn1(j).Visible = True
                    txtSenPrin(j).Visible = True
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Builds the control arrays, lays out the class grid, wires the handlers and fills the teacher
    ''' caption; the order of these steps matters as noted below.
    ''' </summary>
    Private Sub frmKClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Button and radio arrays are listed in designer suffix order, so an array index equals
        ' the suffix and the Tag.
        comSenPrn1 = New Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
        Option1 = New RadioButton() {_Option1_0, _Option1_1, _Option1_2, _Option1_3, _Option1_4, _Option1_5, _Option1_6}
        Option2 = New RadioButton() {_Option2_0, _Option2_1, _Option2_2}
        ' The per-class arrays are emptied so that CntMake builds them for this instance's
        ' gintClass.
        ReDim chkSenPrn1(-1)
        ReDim txtSenPrin(-1)

        CntMake.CheckBoxARM(chkSenPrn1, gintClass)
        CntMake.TextBoxARM(txtSenPrin, gintClass)

        ' Slot 0 takes the designer template controls, which serve as the width reference in
        ' layout and which the handlers skip by Tag.
        chkSenPrn1(0) = _chkSenPrn1_0
        txtSenPrin(0) = _txtSenPrin_0


        intTjunMax = 0

        MaxLtime = 0
        fMaxLtime = 0

        ' Makes sure prin.gintSenClass has an entry for every class index up to gintClass.
        ReDim Preserve prin.gintSenClass(gintClass + 1)

        comSenPrn1(5).Visible = False

        ' Only print mode 41 shows the sixth button and moves the help button.
        Select Case gintPrnBANGO
            Case 1

            Case 4
            Case 41
                Command1.Left = 360
                comSenPrn1(5).Visible = True
            Case Else

        End Select




        ' PageNow must be 1 before layout, because each control's visibility compares its page
        ' with PageNow.
        PageNow = 1
        ' frmKClassSELchkbox is passed as the layout routine; it positions the per-class controls
        ' using PagePer and PageNow.
        DialogDesign(Me, 554, 580, 500, 1900, chkSenPrn1, _comSenPrn1_4, 10, gintClass, New Task(AddressOf frmKClassSELchkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

        ' Handlers are wired only after DialogDesign. The check-state and text resets made before
        ' this point therefore never reach the order-keeping handlers.
        Handlers.ControlCheckStateChanged(Me.chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Handlers.ControlEnter(Me.txtSenPrin, AddressOf txtSenPrin_Enter)
        Handlers.ControlKeyPress(Me.txtSenPrin, AddressOf txtSenPrin_KeyPress)
        Handlers.ControlLeave(Me.txtSenPrin, AddressOf txtSenPrin_Leave)
        Me.Controls.AddRange(txtSenPrin)
        Me.Controls.AddRange(chkSenPrn1)


        ' Seeds the maximum with the first lesson's units so that subLblTeach compares the other
        ' lessons with it.
        MaxLtime = gintKTANI(prin.WKintPrnOptLesson(1).iNum)
        Call subLblTeach()

        ' The ② and ③ unit options become available only when some chosen lesson has at least 2 or
        ' 3 units.
        If MaxLtime >= 2 Then
            Option2(1).Enabled = True
        End If
        If MaxLtime >= 3 Then
            Option2(2).Enabled = True
        End If

        ' The ordering starts empty each time the form loads.
        intTjunMax = 0
    End Sub

	''' <summary>
	''' Lays out and resets every per-class control. The grid has 20 rows per column, and PagePer
	''' controls go on each page.
	''' </summary>
	Private Sub frmKClassSELchkbox()
        Dim ii As Integer

        Dim WPgTotal As Integer = 0
        ' WPgTotal numbers the enabled classes 1,2,3…; this sequence number (iNum) is what the
        ' lists written on close carry.
        For ii = 1 To gintClass

            If gintCColorFlg = 0 Then
                chkSenPrn1(ii).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(ii).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(ii).lngColor)
            End If

            ' Row = ((ii-1) mod PagePer) mod 20, in twips divided by 15 and by the font ratio. For
            ' ii=23 and PagePer 40: row 2, Top = (3*280+2000)/15 ≈ 189 before the ratio.
            chkSenPrn1(ii).Top = 1 / 15 * (((((ii - 1) Mod PagePer) Mod 20) + 1) * 280 + 2000) / GSngSysFntHRatio
            ' Column = Int(((ii-1) mod PagePer)/20), 1700 twips apart. For ii=23: column 1, Left =
            ' (2*1700-1000)/15 = 160 before the ratio.
            chkSenPrn1(ii).Left = 1 / 15 * ((Int(((ii - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio
            chkSenPrn1(ii).Text = Trim(Class_Renamed(ii).strName)

            ' Only controls whose page, Int((ii-1)/PagePer)+1, equals PageNow are shown.
            chkSenPrn1(ii).Visible = Int((ii - 1) / (PagePer)) + 1 = PageNow
            chkSenPrn1(ii).TabIndex = ii
            chkSenPrn1(ii).Height = 200 / 15 / GSngSysFntHRatio
            chkSenPrn1(ii).Width = chkSenPrn1(0).Width
            ' Long names get a tooltip and a smaller font: 2 points smaller at 6 characters, and
            ' 3.5 points smaller in total at 9 or more.
            If Len(Trim(Class_Renamed(ii).strName)) >= 6 Then

                ToolTip1.SetToolTip(chkSenPrn1(ii), Trim(Class_Renamed(ii).strName))

                chkSenPrn1(ii).Font = FenteRio.NFontSize(chkSenPrn1(ii).Font, chkSenPrn1(ii).Font.SizeInPoints - 2)
                If Len(Trim(Class_Renamed(ii).strName)) >= 9 Then
                    chkSenPrn1(ii).Font = FenteRio.NFontSize(chkSenPrn1(ii).Font, chkSenPrn1(ii).Font.SizeInPoints - 1.5)
                End If
            End If

            ' Order boxes share the check box rows and sit 400 twips to the left of them.
            txtSenPrin(ii).Top = 1 / 15 * (((((ii - 1) Mod PagePer) Mod 20) + 1) * 280 + 2000) / GSngSysFntHRatio
            txtSenPrin(ii).Left = 1 / 15 * ((Int(((ii - 1) Mod PagePer) / 20) + 1) * 1700 - 1400) / GSngSysFntHRatio
            txtSenPrin(ii).Visible = Int((ii - 1) / (PagePer)) + 1 = PageNow
            txtSenPrin(ii).TabIndex = ii
            txtSenPrin(ii).Height = 200 / 15 / GSngSysFntHRatio
            txtSenPrin(ii).Width = txtSenPrin(0).Width
            ' Every class starts unchecked and without an order, which matches intTjunMax being
            ' reset in Load.
            prin.gintSenClass(ii).iJUN = 0
            prin.gintSenClass(ii).FLG = 0
            txtSenPrin(ii).Text = ""
            chkSenPrn1(ii).CheckState = System.Windows.Forms.CheckState.Unchecked
            ' Only classes whose attribute matches JKantan.strKNEN can be selected; the others
            ' keep iNum 0.
            If Trim(Class_Renamed(ii).strZoku1) = Trim(JKantan.strKNEN) Then
                chkSenPrn1(ii).Enabled = True
                txtSenPrin(ii).Enabled = True
                WPgTotal = WPgTotal + 1
                prin.gintSenClass(ii).iNum = WPgTotal
            Else
                chkSenPrn1(ii).Enabled = False
                txtSenPrin(ii).Enabled = False
                prin.gintSenClass(ii).iNum = 0
            End If
        Next ii
    End Sub

    ''' <summary>
    ''' Acts on closetype: -1 refuses this close, 2 just hands control back, and 1 writes the
    ''' ordered selection and its grid rows to frmSetteiWZ2.
    ''' </summary>
    Private Sub frmKClassSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The cancel prompt was answered No, so this single close is refused and the default is
        ' restored.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If

        Dim ii, iRE, jj, k, s, i, s2, s4, s1 As Integer
        Dim NETclassCount As Integer = 0
        Dim sTn As Object
        Dim retW As Integer
        Dim wTID() As String
        Dim F21 As String
        Dim Pr1 As String
        '*********** 選択されている数を求める
        For ii = 1 To gintClass
            ' FLG is rebuilt from the check boxes themselves, and the checked ones are counted.
            If chkSenPrn1(ii).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintSenClass(ii).FLG = 1
                NETclassCount = NETclassCount + 1
            Else
                prin.gintSenClass(ii).FLG = 0
            End If
        Next ii


        ' Closing without registering only re-enables the main window; the frmSetteiWZ2 refresh
        ' below still runs.
        If closetype = 2 Then
            mdi2020.Instance.Enabled = True
        Else

            '*********** 登録
            If NETclassCount = 0 Then
                MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", , "対象を選択してください")
                eventArgs.Cancel = True
                Exit Sub
            End If

            ' Entry 0 will hold the count. Entries 1..intTjunMax are the selected classes in
            ' order, and the rest are zeroed.
            ReDim prin.WKintPrnOptClass(gintClass + 1)

            ' At most 50 ordered classes are carried over.
            If intTjunMax > 50 Then
                intTjunMax = 50
            End If
            For ii = 1 To gintClass
                If ii > intTjunMax Then
                    prin.WKintPrnOptClass(ii).FLG = 0
                    prin.WKintPrnOptClass(ii).iNum = 0
                Else
                    ' Finds the class holding order ii and stores its clone, so the list follows
                    ' the user's order and not the grid position.
                    For iRE = 1 To gintClass
                        If prin.gintSenClass(iRE).iJUN = ii Then

                            prin.WKintPrnOptClass(ii) = prin.gintSenClass(iRE).Clones
                            Exit For
                        End If
                    Next iRE
                End If
            Next ii

            ' intTjunMaxMAX keeps the largest class count ever registered.
            If intTjunMax > intTjunMaxMAX Then
                intTjunMaxMAX = intTjunMax
            End If

            prin.WKintPrnOptClass(0).iNum = intTjunMax


            s = prin.WKintPrnOptTeach(0).iNum * prin.WKintPrnOptClass(0).iNum

            ' Unless option 4 is set, a new selection group is created. A mixed-units warning is
            ' shown, the group counter is increased and strKSEN is grown. A blank name defaults to
            ' a fixed prefix plus the group number.
            If Option1(4).Checked = False Then
                If fMaxLtime = 1 Then
                    MsgBox("科目別の単位数は" & MaxLtime & " に統一されます。" & vbCr & vbCr & "単位を科目別に設定する場合は、授業の簡単設定を終わった後で、選択・合同・展開・ＴＴ授業で内容を変更してください。", , "科目によって、指定された単位数が異なっています")
                End If
                intKsenMAX = intKsenMAX + 1
                s2 = intKsenMAX
                ReDim Preserve strKSEN(intKsenMAX + 1)
                If gstrKJNAME = "" Then
                    gstrKJNAME = "選択" & intKsenMAX
                End If
                strKSEN(intKsenMAX) = Trim(gstrKJNAME)
            Else
                ' Option 4 creates no group: group index 0, no name, and per-lesson units.
                gstrKJNAME = ""
                s2 = 0
                fMaxLtime = 0

            End If


            ' One grid row is written for each teacher or lesson, whichever count is larger. wTID
            ' holds each row's class list, starting at index 1.
            s1 = prin.WKintPrnOptTeach(0).iNum
            If s1 < prin.WKintPrnOptLesson(0).iNum Then s1 = prin.WKintPrnOptLesson(0).iNum

            ReDim wTID(s1 + 1)

            ' With option 4, several teachers, one lesson and several classes, the classes are
            ' split among the teachers by the counts the user enters.
            If Option1(4).Checked = True And prin.WKintPrnOptTeach(0).iNum > 1 And prin.WKintPrnOptLesson(0).iNum = 1 And prin.WKintPrnOptClass(0).iNum > 1 Then
                F21 = ""
                For ii = 1 To prin.WKintPrnOptClass(0).iNum
                    retW = prin.WKintPrnOptClass(ii).iNum
                    ' F21 is the fallback used when no counts are given: every class,
                    ' comma-joined.
                    If F21 = "" Then
                        F21 = retW
                    Else
                        F21 = F21 & "," & retW
                    End If
                Next ii
                Pr1 = FenteRio.InhInputBox("先生のクラス分担数をカンマで区切って指定してください。（例 3,3,4)", "受け持ち数の指定", "", -1, -1)
                Pr1 = StrConv(Trim(Pr1), vbNarrow)
                ' Blank input gives every teacher all the classes.
                If Pr1 = "" Then
                    For ii = 1 To s1
                        wTID(ii) = F21
                    Next ii
                Else
                    ' Counts are split on commas into at most 40 parts, after full-width text is
                    ' narrowed.
                    sTn = Split(Pr1, ",", 40, CompareMethod.Text)
                    k = UBound(sTn)
                    Dim WSTCunti(k + 1) As Integer
                    Dim WSTCkei As Integer = 0
                    For i = 0 To k
                        ' An empty first or last part becomes 99. An empty middle part repeats the
                        ' count before it.
                        If sTn(i) = "" Then
                            If i = k Or i = 0 Then
                                sTn(i) = "99"
                            Else
                                sTn(i) = sTn(i - 1)
                            End If
                        End If
                        WSTCunti(i) = Val(sTn(i))
                        WSTCkei = WSTCkei + WSTCunti(i)
                    Next i
                    ' When the counts add up to fewer than the classes, the remainder is appended
                    ' as one more count. WSTCunti has one spare slot for this.
                    If WSTCkei < prin.WKintPrnOptClass(0).iNum Then
                        k = k + 1
                        WSTCunti(k) = prin.WKintPrnOptClass(0).iNum - WSTCkei
                    End If
                    i = 0
                    WSTCkei = 0
                    retW = prin.WKintPrnOptClass(0).iNum
                    ' Deals classes out in order. For classes 11..15 and input "2,3": teacher 1
                    ' gets "11,12" and teacher 2 gets "13,14,15".
                    For ii = 1 To retW
                        iRE = prin.WKintPrnOptClass(ii).iNum
                        wTID(i + 1) = wTID(i + 1) & CStr(iRE)
                        WSTCkei = WSTCkei + 1
                        If ii < prin.WKintPrnOptClass(0).iNum And WSTCkei < WSTCunti(i) Then
                            wTID(i + 1) = wTID(i + 1) & ","
                        End If
                        If WSTCkei = WSTCunti(i) Then
                            WSTCkei = 0
                            i = i + 1
                            ' Stops when the counts run out or every teacher has a list. Teachers
                            ' without a list get an empty string.
                            If i > k Or i >= s1 Then Exit For
                        End If
                    Next
                End If

            Else
                ' Otherwise one list string is built for all teachers, and the separators depend
                ' on the option chosen.
                F21 = ""
                retW = prin.WKintPrnOptClass(0).iNum
                For ii = 1 To retW
                    iRE = prin.WKintPrnOptClass(ii).iNum
                    If F21 = "" Then
                        F21 = iRE
                    Else
                        ' Option 0 joins all with "-", and options 3 and 6 join all with ",".
                        If Option1(0).Checked = True Then
                            F21 = F21 & "-" & iRE
                        ElseIf Option1(3).Checked = True Or Option1(6).Checked = True Then
                            F21 = F21 & "," & iRE
                        ElseIf Option1(1).Checked = True Or Option1(5).Checked = True Then
                            ' Options 1 and 5 make pairs: a-b,c-d,e…
                            If ii Mod 2 = 1 Then
                                F21 = F21 & "," & iRE
                            Else
                                F21 = F21 & "-" & iRE
                            End If
                        ElseIf Option1(2).Checked = True Then
                            ' Option 2 makes groups of three: a-b-c,d-e-f…
                            If ii Mod 3 = 1 Then
                                F21 = F21 & "," & iRE
                            Else
                                F21 = F21 & "-" & iRE
                            End If
                        ElseIf Option1(4).Checked = True Then
                            F21 = F21 & "," & iRE
                        End If
                    End If
                Next ii
                For ii = 1 To s1
                    wTID(ii) = F21
                Next
            End If

            ' Each row takes teacher ii and lesson ii. Past the end of either list, the last entry
            ' is repeated.
            For ii = 1 To s1

                frmSetteiWZ2.Instance.grdJyu.RowCount = frmSetteiWZ2.Instance.grdJyu.RowCount + 1
                ' After adding one row, the second-to-last index is filled, so one row always
                ' stays below the rows written here.
                jj = frmSetteiWZ2.Instance.grdJyu.RowCount - 2

                If ii > prin.WKintPrnOptTeach(0).iNum Then
                    iRE = prin.WKintPrnOptTeach(prin.WKintPrnOptTeach(0).iNum).iNum
                Else
                    iRE = prin.WKintPrnOptTeach(ii).iNum
                End If
                s4 = iRE
                frmSetteiWZ2.Instance.grdJyu.Item(3, jj).Value = CStr(s4)
                frmSetteiWZ2.Instance.grdJyu.Item(2, jj).Value = Trim(Teach(s4).strName)
                frmSetteiWZ2.Instance.grdJyu.Item(2, jj).Style.BackColor = System.Drawing.SystemColors.Window

                If ii > prin.WKintPrnOptLesson(0).iNum Then
                    iRE = prin.WKintPrnOptLesson(prin.WKintPrnOptLesson(0).iNum).iNum
                Else
                    iRE = prin.WKintPrnOptLesson(ii).iNum
                End If
                s4 = iRE
                frmSetteiWZ2.Instance.grdJyu.Item(1, jj).Value = CStr(s4)
                frmSetteiWZ2.Instance.grdJyu.Item(0, jj).Value = Trim(Lesson(s4).strName)
                frmSetteiWZ2.Instance.grdJyu.Item(0, jj).Style.BackColor = System.Drawing.SystemColors.Window

                ' Units are per lesson when all lessons agree. When they are mixed, MaxLtime is
                ' used. Option 6 multiplies by the number of lessons, e.g. 2 units × 3 lessons =
                ' 6.
                If fMaxLtime = 0 Then
                    If Option1(6).Checked = True Then
                        frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value = CStr(gintKTANI(s4) * prin.WKintPrnOptLesson(0).iNum)
                    Else
                        frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value = CStr(gintKTANI(s4))
                    End If
                Else

                    If Option1(6).Checked = True Then
                        frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value = CStr(MaxLtime * prin.WKintPrnOptLesson(0).iNum)
                    Else
                        frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value = CStr(MaxLtime)
                    End If
                End If
                ' The ② or ③ mark is added only when the units reach 2 or 3.
                If Option2(1).Checked And Val(frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value) >= 2 Then
                    frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value = frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value & "②"
                ElseIf Option2(2).Checked And Val(frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value) >= 3 Then
                    frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value = frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Value & "③"

                End If
                frmSetteiWZ2.Instance.grdJyu.Item(4, jj).Style.BackColor = System.Drawing.SystemColors.Window

                ' Column 5 holds the group name, column 6 the group index (0 when there is no
                ' group) and column 7 the row's class list.
                frmSetteiWZ2.Instance.grdJyu.Item(5, jj).Value = gstrKJNAME
                frmSetteiWZ2.Instance.TextName.Text = gstrKJNAME

                frmSetteiWZ2.Instance.grdJyu.Item(6, jj).Value = CStr(s2)
                frmSetteiWZ2.Instance.grdJyu.Item(7, jj).Value = Trim(wTID(ii))
                frmSetteiWZ2.Instance.grdJyu.Item(7, jj).Style.BackColor = System.Drawing.SystemColors.Window
                frmSetteiWZ2.Instance.grdJyu.Item(8, jj).Value = Trim(Lesson(s4).strName)
                frmSetteiWZ2.Instance.grdJyu.Item(8, jj).Style.BackColor = System.Drawing.SystemColors.Window
                ' Once the grid has scrolled past row 3 and rows remain below, it scrolls one more
                ' row to keep the new rows in view.
                If frmSetteiWZ2.Instance.grdJyu.FirstDisplayedScrollingRowIndex > 3 And frmSetteiWZ2.Instance.grdJyu.RowCount > (frmSetteiWZ2.Instance.grdJyu.FirstDisplayedScrollingRowIndex + 1) Then
                    If frmSetteiWZ2.Instance.grdJyu.DisplayedRowCount(True) > 0 Then frmSetteiWZ2.Instance.grdJyu.FirstDisplayedScrollingRowIndex += 1
                End If
            Next ii
        End If


        ' The refresh of frmSetteiWZ2 and re-enabling the main window run on both close paths.
        frmSetteiWZ2.Instance.sUpdateKantanN()
        frmSetteiWZ2.Instance.frmSetteiWZ2_Paint(frmSetteiWZ2.Instance)


        mdi2020.Instance.Enabled = True

    End Sub
    ''' <summary>
    ''' Runs when a grouping option is chosen, and again from Shown for the preset option. Tag 4
    ''' clears the group name; the other options ask for it.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_6.CheckedChanged, _Option1_5.CheckedChanged, _Option1_4.CheckedChanged, _Option1_3.CheckedChanged, _Option1_2.CheckedChanged, _Option1_1.CheckedChanged, _Option1_0.CheckedChanged

        ' Unchecking fires this too, so only the newly checked button is handled.
        If eventSender.Checked Then
            If eventSender.tag Is Nothing Then Exit Sub
            Dim i As Integer = CInt(eventSender.Tag)
            Select Case i
                Case 4
                    gstrKJNAME = ""


                Case Else
            End Select
            ' The prompt is seeded with the current name, so cancelling or accepting keeps it.
            If i <> 4 Then
                gstrKJNAME = Trim(InputBox("選択・合同・展開・ＴＴ授業名を入力してください", "入力", gstrKJNAME))
            End If
            Frame2.Text = ""
            If gstrKJNAME <> "" Then
                Frame2.Text = "選択・合同・展開・ＴＴ授業名：" & gstrKJNAME
            End If
            ' Option 6 presets the unit mark from the lesson count: 1 lesson ① (no mark), 2
            ' lessons ②, 3 lessons ③.
            If _Option1_6.Checked = True Then
                If prin.WKintPrnOptLesson(0).iNum <= 1 Then
                    _Option2_0.Checked = True
                ElseIf prin.WKintPrnOptLesson(0).iNum = 2 Then
                    _Option2_1.Checked = True
                ElseIf prin.WKintPrnOptLesson(0).iNum = 3 Then
                    _Option2_2.Checked = True
                End If
            End If


        End If
    End Sub


    ''' <summary>
    ''' Entering an empty order box checks its class, which gives it the next order through the
    ''' check-state handler.
    ''' </summary>
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim index As Integer = eventSender.Tag
        ' The static flag blocks re-entry while the check state changes and DoEvents runs.
        Static OnceFlag As Boolean
        If OnceFlag Then Exit Sub
        OnceFlag = True

        If txtSenPrin(index).Text = "" Then
            chkSenPrn1(index).CheckState = System.Windows.Forms.CheckState.Checked

        End If
        ' Accept and Cancel buttons are cleared so that Enter and Escape reach the box's KeyPress;
        ' Leave restores them.
        Me.AcceptButton = Nothing : Me.CancelButton = Nothing
        Text_Sel(txtSenPrin(index))

        OnceFlag = False
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Enter commits the typed order and Escape restores the stored one; both then move focus to
    ''' the register button.
    ''' </summary>
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim i As Integer = eventSender.Tag
        ' Keys.Return and Keys.Escape equal the character codes 13 and 27, so the key enum works
        ' against Asc.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(i), New System.EventArgs())
            comSenPrn1(0).Focus()

        ElseIf KeyAscii = System.Windows.Forms.Keys.Escape Then

            ' Escape puts back the stored order before Leave runs, so gintSenClassR finds no
            ' change.
            txtSenPrin(i).Text = prin.gintSenClass(i).iJUN
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(i), New System.EventArgs())
            comSenPrn1(0).Focus()

        End If

        ' A consumed key is returned as Chr(0) and marked handled, so no beep or character reaches
        ' the box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks and applies an edited order: an empty box unchecks the class, and a number is clamped
    ''' to 1..intTjunMax and then renumbered.
    ''' </summary>
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim index As Integer = eventSender.Tag

        ' Guards against re-entry while Leave is called directly from KeyPress and focus moves
        ' again.
        Static OnceFlag As Boolean
        If OnceFlag Then Exit Sub
        OnceFlag = True


        ' Full-width digits are narrowed so that Val reads them.
        txtSenPrin(index).Text = StrConv(txtSenPrin(index).Text, vbNarrow)

        If txtSenPrin(index).Text = "" Then
            chkSenPrn1(index).CheckState = System.Windows.Forms.CheckState.Unchecked

        Else
            ' Below 1 (including text Val reads as 0) reverts to the stored order, and above
            ' intTjunMax becomes the last position.
            If Val(txtSenPrin(index).Text) < 1 Then
                txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
            ElseIf Val(txtSenPrin(index).Text) > intTjunMax Then
                txtSenPrin(index).Text = CStr(intTjunMax)
            End If
            Call gintSenClassR(index)

        End If
        ' Restores the Accept and Cancel buttons that Enter cleared.
        Me.AcceptButton = _comSenPrn1_0
        Me.CancelButton = _comSenPrn1_1
        OnceFlag = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disposes every runtime control in the two arrays, slot 0 included.
    ''' </summary>
    Private Sub frmKClassSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Array.ForEach(txtSenPrin, Sub(tBox As REMOVEcrlfTextBox) tBox.Dispose())
        Array.ForEach(chkSenPrn1, Sub(cBox As CheckBox) cBox.Dispose())
    End Sub

    ''' <summary>
    ''' Replays the handler for the preset Option1 button, so the name prompt, caption and unit mark
    ''' are applied once the form is shown.
    ''' </summary>
    Private Sub frmKClassSEL_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        For Each RButton As RadioButton In Option1
            If Not RButton Is Nothing AndAlso RButton.Checked Then
                Option1_CheckedChanged(RButton, New System.EventArgs())
            End If
        Next RButton

    End Sub
End Class

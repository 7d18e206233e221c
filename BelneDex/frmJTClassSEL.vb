' Lets the user pick, among classes that already have a lesson record for the lessons chosen
' earlier, which classes get a bulk reset of those lessons' period settings, and applies that
' reset when the form closes. Each class checkbox fires chkSenPrn1_CheckStateChanged, which keeps
' a click order in gintSenClass.iJUN and rebuilds WKintPrnOptClass and the lesson label. The
' buttons in comSenPrn1 only set closetype and call Close, so FormClosing does the real work.
' There it rebuilds WKintPrnOptClass in class-number order and rewrites the period flags, numbers
' and options of each matching JUGYO record. The grouping of periods into blocks of one to three
' comes from Option2.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmJTClassSEL
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Close mode read by FormClosing: 1 applies the changes, 2 only repaints, -1 vetoes one close.
    ''' It starts at 2, so closing from the title bar applies nothing.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    ''' <summary>
    ''' Largest unit count among the selected lessons, found by subLblTeach; it decides which
    ''' Option2 block sizes are enabled.
    ''' </summary>
    Dim MaxLtime As Integer
    Dim fMaxLtime As Integer

    ''' <summary>
    ''' Paging state for the checkbox grid. These are passed to DialogDesign and CDialogCheckBoxD
    ''' with the checkboxes, and the page button reads PageNow, PagePer and PageMax.
    ''' </summary>
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer

    Private teaRes As Integer '******** 0 Teacher 1 Room 2 Lesson

    ''' <summary>
    ''' Number of classes currently in the click order, which is also the highest iJUN in use.
    ''' </summary>
    Private intTjunMax As Integer
    Private kaigiCC As Integer
    Private kaigiRR As Integer

    ''' <summary>
    ''' Takes class iTD out of the click order and closes the gap. For example, with orders A=1,
    ''' B=2, C=3, removing B gives iJ=2, so C drops to 2 and intTjunMax becomes 2.
    ''' </summary>
    Private Sub gintSenClassD(ByVal iTD As Integer)

        Dim i As Integer
        Dim ix As Integer
        Dim iJ As Integer
        iJ = gintSenClass(iTD).iJUN
        gintSenClass(iTD).iJUN = 0
        gintSenClass(iTD).FLG = 0
        ix = 0
        For i = 1 To gintClass
            ' Positions at or after the removed one move down by one, and the loop also tracks the
            ' new maximum.
            If iJ <= gintSenClass(i).iJUN Then gintSenClass(i).iJUN = gintSenClass(i).iJUN - 1
            If gintSenClass(i).iJUN > ix Then ix = gintSenClass(i).iJUN '*** MAX JUN
        Next i
        intTjunMax = ix
    End Sub
    '**** 科目リストを作る
    Private Sub subLblTeach()
        Dim i As Integer
        Dim [iS] As Integer
        [iS] = 1
        LblTeach.Text = " "
        Dim strSTR As String
        strSTR = ""

        LblTeach.Text = " "
        MaxLtime = 1
        For i = 1 To gintLesson
            If WKintPrnOptLesson(i).iNum > 0 Then
                LblTeach.Text = LblTeach.Text & Trim(Lesson(WKintPrnOptLesson(i).iNum).strName) & "(" & CStr(gintKTANI(WKintPrnOptLesson(i).iNum)) & ")"
                ' No separator follows the entry whose index equals the count held in slot 0 of
                ' WKintPrnOptLesson.
                If Not (i = WKintPrnOptLesson(0).iNum) Then LblTeach.Text = LblTeach.Text + "、"
                If MaxLtime < gintKTANI(WKintPrnOptLesson(i).iNum) Then MaxLtime = gintKTANI(WKintPrnOptLesson(i).iNum)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Rebuilds WKintPrnOptClass in click order. Slot j gets a clone of the class whose iJUN is j,
    ''' with iNum set to that class number, and slot 0 holds the count.
    ''' </summary>
    Private Sub sworkSet()
        ReDim WKintPrnOptClass(gintClass + 1)
        Dim j As Integer
        Dim j1 As Integer
        ' The order is capped at 32, the same limit the OK button enforces and the number of
        ' periods rewritten on close.
        If intTjunMax > 32 Then intTjunMax = 32

        For j = 1 To gintClass
            If j <= intTjunMax Then
                For j1 = 1 To gintClass
                    If gintSenClass(j1).iJUN = j Then
                        WKintPrnOptClass(j) = gintSenClass(j1).Clones()
                        WKintPrnOptClass(j).iNum = j1
                        Exit For
                    End If
                Next j1
            Else : WKintPrnOptClass(j).FLG = 0
                WKintPrnOptClass(j).iNum = 0
            End If
        Next j
        ' intTjunMaxMAX keeps the largest count seen across calls.
        If intTjunMax > intTjunMaxMAX Then intTjunMaxMAX = intTjunMax
        WKintPrnOptClass(0).iNum = intTjunMax
    End Sub

    ''' <summary>
    ''' Attached through CDialogCheckBoxD in Load rather than by Handles. The checkbox index comes
    ''' from its Tag, and slot 0 is ignored.
    ''' </summary>
    Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag


        If Index = 0 Then Exit Sub
        If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            gintSenClass(Index).FLG = 1
            ' Only a class with no position yet is appended to the end, so re-checking a box does
            ' not duplicate it in the order.
            If gintSenClass(Index).iJUN <= 0 Then
                intTjunMax = intTjunMax + 1
                gintSenClass(Index).iJUN = intTjunMax
            End If
        Else
            gintSenClassD(Index)
        End If

        sworkSet()
        subLblTeach()
    End Sub

    ''' <summary>
    ''' Checks every class whose grade attribute strZoku1 matches the chosen grade. Each check fires
    ''' the checkbox handler, so the click order updates too.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged  '**** 2001.08.21
        ' Load fills the combo while it is disabled, so this guard keeps the fill and the default
        ' selection from starting a grade prompt.
        If Not Combo2.Enabled Then Exit Sub
        Dim i As Integer
        Dim j2 As Integer
        ' j2 holds the outcome: 2 means nothing was tried (a low index or Cancel), 0 means
        ' confirmed with no match, and 1 means at least one class matched. Only 0 shows the
        ' not-found message.
        j2 = 2
        ' Items 0 and 1 are not grades; item 1 is the "学年指定" prompt inserted in Load.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled Then
            Dim buttonPressed As MsgBoxResult = MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")
            Select Case buttonPressed
                Case MsgBoxResult.Ok
                    j2 = 0
                    For i = 1 To gintClass
                        If Trim(Class_Renamed(i).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                            j2 = 1
                        End If
                    Next i

                Case MsgBoxResult.Cancel

            End Select

        Else
        End If

        If j2 = 0 Then
            MsgBox("指定された学年の属性を持つクラスが見つかりませんでした。クラスの詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05045m9e.htm")
    End Sub

    ''' <summary>
    ''' Buttons 0 to 4 are OK, Cancel, check all, clear all and next page, each identified by its
    ''' Tag.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click, _comSenPrn1_5.Click
        Dim Index As Integer = eventSender.Tag
        Dim iCnt As Integer
        Dim i As Integer
        Select Case Index
            Case 0
                iCnt = 0
                For i = 1 To gintClass
                    If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then iCnt = iCnt + 1
                Next i
                If iCnt = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                ElseIf iCnt > 32 Then '******* ver2.18.6
                    MsgBox("選択されているクラスの数が多すぎます。一度の授業登録は３０以下を目安にして登録してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                Else '**************************************
                    closetype = 1
                    Me.Close()
                End If
            Case 1
                Dim buttonPressed As MsgBoxResult = MsgBox("単位数の一括変更をキャンセルしますか", MsgBoxStyle.YesNo, "授業の単位数一括変更")
                Select Case buttonPressed
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    ' Answering No leaves closetype at -1 without closing. The next close attempt
                    ' is then refused once by FormClosing, which resets closetype to 2.
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        closetype = -1
                End Select
            Case 2
                '******* ver2.18.6
                For i = 1 To gintClass
                    ' Check all skips disabled boxes, that is, classes with no record for the
                    ' selected lessons.
                    If chkSenPrn1(i).Enabled = True Then
                        chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next i
                '***************
            Case 3
                For i = 1 To gintClass
                    chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next i
            Case 4
                ' Hides the current page of boxes, advances the page, wrapping after PageMax, and
                ' shows the new page. For example, with PagePer 20 and 45 classes, page 3 covers
                ' 41 to 60 but stops at 45.
                For i = (PageNow - 1) * (PagePer) + 1 To (PageNow) * (PagePer)
                    If i > gintClass Then Exit For
                    chkSenPrn1(i).Visible = False
                Next i
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For i = (PageNow - 1) * (PagePer) + 1 To (PageNow) * (PagePer)
                    If i > gintClass Then Exit For
                    chkSenPrn1(i).Visible = True
                Next i
        End Select
    End Sub

    ''' <summary>
    ''' Builds the control arrays, sizes the per-class arrays to gintClass+1 with slot 0 reserved,
    ''' lays out the checkbox grid, and enables a box only if some JUGYO record pairs that class
    ''' with a selected lesson.
    ''' </summary>
    Private Sub frmJTClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer
        Option2 = New System.Windows.Forms.RadioButton() {_Option2_0, _Option2_1, _Option2_2} '******** ver2.95
        ' Emptied before CheckBoxARM creates one box per class; slot 0 is then set to the
        ' designer's box.
        ReDim chkSenPrn1(-1)
        comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, _comSenPrn1_3, _comSenPrn1_4, _comSenPrn1_5}
        intTjunMax = 0
        ReDim gintSenClass(gintClass + 1)
        ReDim WKintPrnOptClass(gintClass + 1)
        CntMake.CheckBoxARM(chkSenPrn1, gintClass)
        chkSenPrn1(0) = _chkSenPrn1_0
        gintSenClass(0).iNum = 0
        WKintPrnOptClass(0).iNum = 0

        comSenPrn1(5).Visible = False
        ' The combo stays disabled while it is filled and preset to "学年指定" so that its change
        ' handler returns at once.
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定") '******** ver2.18.6
        Combo2.SelectedIndex = 1    '******** ver2.18.6
        Combo2.Enabled = True
        ' Only code 41 moves the help button and shows the sixth button; the other cases leave the
        ' layout as designed.
        Select Case gintPrnBANGO
            Case 1
            Case 4
            Case 7 '******* ver2.50
            Case 41 '******* ver2.50
                Command1.Left = 360
                comSenPrn1(5).Visible = True
            Case Else '******* ver2.50
        End Select '******* ver2.50

        DialogDesign(Me, 554, 500, 500, 1600, chkSenPrn1, _comSenPrn1_4, 10, gintClass, New Task(Sub() CDialogCheckBoxD(500, 1600, chkSenPrn1, gintSenClass, 10, PageLow, 20, PagePer, PageMax, WidthMax, PageNow, AddressOf chkSenPrn1_CheckStateChanged, Nothing, Nothing, Nothing)), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        For i = 1 To gintClass '***** 2002.05.03
            chkSenPrn1(i).Enabled = False
        Next i

        j = 1

        LblTeach.Text = " "
        For i = 1 To gintLesson
            If WKintPrnOptLesson(i).iNum > 0 Then
                LblTeach.Text = LblTeach.Text & Trim(Lesson(WKintPrnOptLesson(i).iNum).strName)
                If Not (i = WKintPrnOptLesson(0).iNum) Then LblTeach.Text = LblTeach.Text + "、"
                For j = 1 To gintJyugyo
                    If JUGYO(j).CRLT(0).intL = WKintPrnOptLesson(i).iNum Then
                        ' Class indexes outside 1..gintClass are skipped so that the chkSenPrn1
                        ' index stays in range.
                        If JUGYO(j).CRLT(0).intC > 0 And JUGYO(j).CRLT(0).intC <= gintClass Then
                            chkSenPrn1(JUGYO(j).CRLT(0).intC).Enabled = True
                        End If
                    End If
                Next j
            End If

        Next i
        ' This overwrites the plain name list built just above with names and unit counts, and
        ' sets MaxLtime.
        subLblTeach()
        If MaxLtime >= 2 Then
            Option2(1).Enabled = True
        End If
        If MaxLtime >= 3 Then
            Option2(2).Enabled = True
        End If
        ' Checking boxes during setup must not leave a click order, so the count is reset here.
        intTjunMax = 0
        Me.Controls.AddRange(chkSenPrn1)
    End Sub

    ''' <summary>
    ''' The close path decides whether to apply. -1 vetoes once, 2 syncs the FLG values and
    ''' repaints, and any other value writes the period settings after requiring at least one
    ''' checked class.
    ''' </summary>
    Private Sub frmJTClassSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If
        Dim min As Integer
        Dim inew As Integer
        Dim i As Integer
        Dim j As Integer
        Dim j1 As Integer
        Dim j2 As Integer
        Dim iCHK As Integer
        iCHK = 0
        ' FLG for every class is taken from the final checkbox states, whatever the click order
        ' said.
        For j = 1 To gintClass
            If chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked Then '***** 2001/08/27
                gintSenClass(j).FLG = 1
                iCHK = iCHK + 1
            Else
                gintSenClass(j).FLG = 0
            End If
        Next j
        If closetype = 2 Then
            Call sJSSETALL(0)
            Call sfrmPaintALL()
        Else
            If iCHK = 0 Then
                MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                eventArgs.Cancel = True
                Exit Sub
            End If
            ' On apply, WKintPrnOptClass is rebuilt in ascending class number, not click order,
            ' and slot 0 holds the count.
            ReDim WKintPrnOptClass(gintClass + 1)
            intTjunMax = 0

            For j = 1 To gintClass
                If gintSenClass(j).FLG = 1 Then
                    intTjunMax = intTjunMax + 1
                    WKintPrnOptClass(intTjunMax).FLG = 1
                    WKintPrnOptClass(intTjunMax).iNum = j
                End If
            Next j
            If intTjunMax > intTjunMaxMAX Then intTjunMaxMAX = intTjunMax
            WKintPrnOptClass(0).iNum = intTjunMax


            Dim iCNT As Integer '**** iCntClass in frmJTTeach Loadevents
            iCNT = 1
            ' iCNT is the block size for consecutive periods: 1, 2 or 3 from Option2.
            If Option2(1).Checked = True Then
                iCNT = 2
            ElseIf Option2(2).Checked = True Then
                iCNT = 3
            End If
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            sItteJ(0)
            ' JUGYO(0) acts as a template here. Its names are blanked, and its jFlg, intJnum,
            ' intKnum and intHOPT are copied into each updated record.
            JUGYO(0).strName = ""
            JUGYO(0).strName1 = ""
            JUGYO(0).strName2 = ""
            gintUpdateFlg = 1

            Dim WKN(2) As Integer
            WKN(1) = WKintPrnOptClass(0).iNum
            WKN(0) = 1
            min = 1
            inew = 0
            ' A record is rewritten only when its lesson is selected and its class is in
            ' WKintPrnOptClass. numMAX becomes the lesson's unit count.
            For j1 = 1 To gintJyugyo
                For j = 1 To WKintPrnOptLesson(0).iNum
                    If JUGYO(j1).CRLT(0).intL = WKintPrnOptLesson(j).iNum Then
                        '**** MAIN SUB 上位が持っている
                        gintJTANI = gintKTANI(JUGYO(j1).CRLT(0).intL)
                        For j2 = 1 To WKintPrnOptClass(0).iNum
                            If JUGYO(j1).CRLT(0).intC = WKintPrnOptClass(j2).iNum Then
                                JUGYO(j1).numMAX = gintJTANI
                                JUGYO(j1).CRLT(0).jFlg = CType(JUGYO(0).CRLT(0).jFlg.Clone(), Char())
                                ' Periods up to the unit count are marked "○" and numbered in
                                ' turn, and periods beyond it take the template's values.
                                For i = 1 To 32
                                    If i <= gintJTANI Then
                                        Mid$(JUGYO(j1).CRLT(0).jFlg, i, 1) = "○"
                                        JUGYO(j1).intJnum(i) = i
                                        JUGYO(j1).intKnum(i) = i
                                        JUGYO(j1).intHOPT(i) = 10

                                        If iCNT <= 1 Then
                                            JUGYO(j1).intHOPT(i) = 10
                                        ElseIf i > Int(JUGYO(j1).numMAX / iCNT) * iCNT Then '*
                                            JUGYO(j1).intHOPT(i) = 10
                                        ElseIf iCNT > 1 Then
                                            If i Mod iCNT = 1 Then
                                                JUGYO(j1).intHOPT(i) = 11
                                            ElseIf i Mod iCNT = 0 Then
                                                JUGYO(j1).intHOPT(i) = 13
                                                JUGYO(j1).intJnum(i) = JUGYO(j1).intJnum(i - 1)
                                            Else
                                                JUGYO(j1).intHOPT(i) = 12 '* 
                                                JUGYO(j1).intJnum(i) = JUGYO(j1).intJnum(i - 1)
                                            End If
                                        Else
                                            JUGYO(j1).intHOPT(j2) = 10 '* 
                                        End If

                                    Else
                                        JUGYO(j1).intJnum(i) = JUGYO(0).intJnum(i)
                                        JUGYO(j1).intKnum(i) = JUGYO(0).intKnum(i)
                                        JUGYO(j1).intHOPT(i) = JUGYO(0).intHOPT(i)
                                    End If
                                Next i
                            End If
                        Next j2
                    End If
                Next j

            Next j1


            Call sJSSETALL(0)
            Call sfrmPaintALL()
        End If

        ' The main window instance is re-enabled and pending messages are pumped before the form
        ' goes away.
        mdi2020.Instance.Enabled = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub frmJTClassSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Every checkbox in the array is disposed, including slot 0 from the designer.
        Array.ForEach(Of CheckBox)(Me.chkSenPrn1, Sub(cbox As CheckBox) cbox.Dispose())
    End Sub

    Private Shared _instance As frmJTClassSEL

    ''' <summary>
    ''' Single shared instance, created again on access after the previous one has been disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmJTClassSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJTClassSEL
            End If
            Return _instance
        End Get
    End Property
End Class

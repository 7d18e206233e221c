' Context-menu handlers on the main MDI form edit four tables: class entries (Class_Renamed with
' InClass2020), timetable rows in JUGYO, lesson entries (Lesson with InLesson2020) and room
' entries (Room with InRoom2020), and forward grid-row commands to frmSetteiWZ2. popupDEF1 carries
' the state shared between the handlers: the index the menu was opened on, the selected row range
' MultiJINDEXf..MultiJINDEXt, the copied or cut items, and a cut flag per table that the class and
' lesson paste and insert handlers read and then reset to 0. Handlers that change data first add
' one to TesuCNT and ItteCount and set gintUpdateFlg to 1, and most call the matching sItteC,
' sItteJ, sItteL or sItteR routine before entries change. Lesson and room slots are shifted one
' place inside arrays whose last used index is gintLesson or gintRoom, then renumbered, and the
' views are repainted through sfrmPaintALL.
Option Strict Off
Option Explicit On
Partial Public Class mdi2020
	Inherits System.Windows.Forms.Form
	
	'**********************************************
	'**************** popupクラス の処理 *********
    '新規挿入________
    Public Sub popCPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popCPASTE.Click
        ' Same preamble as the other editing handlers: both counters go up by one, the update flag
        ' is raised, and sItteC gets the target index before that slot is overwritten.
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteC(popupDEF1.popCINDEX)
        ' The slot's current number is kept so that a copy can take it back after the whole entry
        ' is replaced by the clipboard clone.
        Dim saveINUM As Integer = Class_Renamed(popupDEF1.popCINDEX).intNum '番号保留
        Class_Renamed(popupDEF1.popCINDEX) = popupDEF1.popClass.Clones
        ' A cutCFLG of 1 means the clipboard came from a cut, which brings its InClass2020 data
        ' along. Any other value is treated as a copy: the old number is restored, "(複写)" is
        ' appended, and InClass2020 for the slot starts blank.
        If popupDEF1.cutCFLG <> 1 Then '複写(挿入）の場合
            Class_Renamed(popupDEF1.popCINDEX).intNum = saveINUM '番号戻す
            Class_Renamed(popupDEF1.popCINDEX).strName = Trim(Class_Renamed(popupDEF1.popCINDEX).strName) & "(複写)"
            InClass2020(popupDEF1.popCINDEX) = New TblIN2020(True)
        Else
            '移動の場合(cut=1）
            InClass2020(popupDEF1.popCINDEX) = popupDEF1.popInClass.Clones
        End If
        popCCUT.Enabled = True
        popCINS.Text = "新規挿入"
        ' Clearing the flag means a second paste of the same clipboard is handled as a copy.
        popupDEF1.cutCFLG = 0
        '移動の場合でなければ・・・

        If Class_Renamed(popupDEF1.popCINDEX).intNum <> saveINUM Then
            InClass2020(Class_Renamed(popupDEF1.popCINDEX).intNum) = New TblIN2020(True)
            ReNumClass()
        End If
        sfrmPaintALL()
        updateCJAJS()
    End Sub


    Public Sub popITIRAN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popITIRAN.Click

    End Sub
    Public Sub popITIRANK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popITIRANK.Click

    End Sub
    Public Sub popITIRANN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popITIRANN.Click


    End Sub
    Public Sub popJCINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJCINS.Click
        ' PopJUGYOS is filled only by popJCOPY or popJCUT. Without rows there is nothing to
        ' insert.
        If popupDEF1.PopJUGYOS Is Nothing OrElse popupDEF1.PopJUGYOS.Length = 0 Then
            MsgBox("行のデータが格納されていません。基本授業または選択授業で行のコピー操作を行ってください。")
            Exit Sub
        End If

        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteJ(0)
        ' JUGYO is wrapped in an ArrayList so that the clipboard range can be inserted at
        ' MultiJINDEXf in one call. It is then turned back into a typed array.
        Dim hA As New ArrayList(New TblAllJYUGYO() {})
        hA.AddRange(JUGYO)
        ' Copies, so rows inserted twice do not share their arrays.
        hA.InsertRange(popupDEF1.MultiJINDEXf, Array.ConvertAll(popupDEF1.PopJUGYOS, Function(row) row.Clones))
        JUGYO = CType(hA.ToArray(GetType(TblAllJYUGYO)), TblAllJYUGYO())

        ' The row count grows by the clipboard size. For example, 3 copied rows with gintJyugyo at
        ' 10 gives 13.
        gintJyugyo = gintJyugyo + popupDEF1.PopJUGYOS.Length
        popupDEF1.cutJFLG = 0
        popJCUT.Enabled = True
        popupDEF1.cutJFLG = 0
        ' After renumbering, the frmJyugyo grid is rebuilt and repainted before the rest of the
        ' views are painted.
        ReNumJyugyo()
        sJSSETALL(True)
        frmJyugyo.Instance.grdJyu_ALL()
        frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
        sfrmPaintALL()
    End Sub
    Public Sub popJCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJCOPY.Click
        ' AndAlso binds tighter than OrElse, so a start row inside the used rows is enough. For
        ' example, with gintJyugyo 10 and a selection 11..12, the second part also fails and the
        ' message is shown.
        If popupDEF1.MultiJINDEXf <= gintJyugyo OrElse popupDEF1.MultiJINDEXt <= gintJyugyo AndAlso popupDEF1.popJINDEX <= gintJyugyo Then
            ' The upper bound t-f gives one slot per selected row: 3..5 gives 3 slots. Every slot
            ' is then replaced with a fresh blank row before the clones are stored.
            ReDim Preserve popupDEF1.PopJUGYOS(popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf)
            popupDEF1.PopJUGYOS = Array.ConvertAll(popupDEF1.PopJUGYOS, Function(item) New TblAllJYUGYO(True))
            popJPASTE.Enabled = True
            popJCINS.Enabled = True
            Dim kk As Integer = 0
            ' kk counts from 0, so clipboard slot 0 holds the row at MultiJINDEXf.
            For i = popupDEF1.MultiJINDEXf To popupDEF1.MultiJINDEXt
                popupDEF1.PopJUGYOS(kk) = JUGYO(i).Clones
                kk = kk + 1
            Next i

            popJCUT.Enabled = True
            ' A cutJFLG of 0 marks the clipboard as a copy, not a cut.
            popupDEF1.cutJFLG = 0
        Else
            MsgBox("空白の授業はコピーできません", , "授業のコピー")
        End If
    End Sub

    Private Sub popupJyugyo_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popupJyugyo.Opening
        ' Paste and insert-paste are offered only while the clipboard holds rows.
        If popupDEF1.PopJUGYOS Is Nothing OrElse popupDEF1.PopJUGYOS.Length = 0 Then
            popJPASTE.Enabled = False
            popJCINS.Enabled = False
        Else
            popJPASTE.Enabled = True
            popJCINS.Enabled = True
        End If

        ' A click below the last used row has no row to delete or cut.
        If popupDEF1.popJINDEX > gintJyugyo Then
            popJDEL.Enabled = False
            popJCUT.Enabled = False
        Else
            popJDEL.Enabled = True
            popJCUT.Enabled = True
        End If
    End Sub
    Public Sub popJCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJCUT.Click
        ' The clipboard is sized and blanked the same way as in popJCOPY.
        ReDim Preserve popupDEF1.PopJUGYOS(popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf)
        popupDEF1.PopJUGYOS = Array.ConvertAll(popupDEF1.PopJUGYOS, Function(item) New TblAllJYUGYO(True))
        popJPASTE.Enabled = True
        popJCINS.Enabled = True
        Dim kk As Integer = 0

        Dim i As Integer

        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteJ(0)

        popJPASTE.Enabled = True
        popJCINS.Enabled = True
        popupDEF1.cutJFLG = 1
        ' Each row is cloned into the clipboard, and sOutJ and sfrmPaintCRLT run while the row is
        ' still at its original index, before the range is removed below.
        For i = popupDEF1.MultiJINDEXf To popupDEF1.MultiJINDEXt
            popupDEF1.PopJUGYOS(kk) = JUGYO(i).Clones
            komaCHK.sOutJ(i)
            Dim syug As TblAllJYUGYO
            syug = tJYUGYOClones(JUGYO(i))
            sfrmPaintCRLT(syug)
            kk = kk + 1
        Next i
        Dim hA As New ArrayList(New TblAllJYUGYO() {})
        hA.AddRange(JUGYO)
        ' The count is t-f+1, so a selection 4..6 removes rows 4, 5 and 6, and gintJyugyo drops by
        ' 3.
        hA.RemoveRange(popupDEF1.MultiJINDEXf, popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf + 1) 'Select 授業 の範囲指定で削除

        JUGYO = CType(hA.ToArray(GetType(TblAllJYUGYO)), TblAllJYUGYO())
        gintJyugyo = gintJyugyo - (popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf + 1)
        sJSSETALL(True)
        frmJyugyo.Instance.grdJyu_ALL()
        frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)

        sfrmPaintALL()

    End Sub

    Public Sub popJDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJDEL.Click
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteJ(0)
        ' RemoveJYUGYO takes the start row and the count, t-f+1. The count is then clamped so that
        ' it never goes below 0.
        RemoveJYUGYO(popupDEF1.MultiJINDEXf, popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf + 1)
        gintJyugyo = gintJyugyo - (popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf + 1)
        If gintJyugyo < 0 Then
            gintJyugyo = 0
        End If
        sJSSETALL(True)
        sfrmPaintALL()
    End Sub
    Public Sub popJEDIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJEDIT.Click
        Dim rtnFORM As Object

        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteJ(popupDEF1.popJINDEX)
        ' The first CRLT of the target row is cloned into sjCRLT. sjEditFlg records the row in iJJ
        ' with the other flags at 0, and frmOTeachSEL reads them from there.
        sjCRLT = JUGYO(popupDEF1.popJINDEX).CRLT(0).Clones
        sjEditFlg.iSJFlg = 0
        sjEditFlg.iJJ = popupDEF1.popJINDEX
        sjEditFlg.iSS = 0
        sjEditFlg.iRFlg = 0

        If frmJyugyo.Instance.Visible = True Then
            ' The grid row is selected only when the timetable form is visible and has that many
            ' rows. Column 1 is the cell marked.
            If frmJyugyo.Instance.grdJyu.RowCount > popupDEF1.popJINDEX Then
                frmJyugyo.Instance.grdJyu.ClearSelection()
                frmJyugyo.Instance.grdJyu(1, popupDEF1.popJINDEX).Selected = True
            End If
        End If
        ' The dialog is modal, so the repaint below runs only after it closes.
        rtnFORM = frmOTeachSEL.Instance.ShowDialog(Me)

        sfrmPaintALL()
    End Sub
    Public Sub popJNINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJNINS.Click
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteJ(0)
        Dim hA As New ArrayList(New TblAllJYUGYO() {})
        hA.AddRange(JUGYO)
        ' Each blank row goes in at the next higher index, so the blanks stay together. For
        ' example, 2..4 inserts at 2, 3 and 4, and the old row 2 ends up at index 5.
        For i As Integer = popupDEF1.MultiJINDEXf To popupDEF1.MultiJINDEXt
            hA.Insert(i, New TblAllJYUGYO(True))
        Next i
        JUGYO = CType(hA.ToArray(GetType(TblAllJYUGYO)), TblAllJYUGYO())
        gintJyugyo = gintJyugyo + (popupDEF1.MultiJINDEXt - popupDEF1.MultiJINDEXf + 1)
        popJCUT.Enabled = True
        popupDEF1.cutJFLG = 0
        ReNumJyugyo()
        sJSSETALL(True)
        frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
        sfrmPaintALL()
    End Sub
    Public Sub popJPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popJPASTE.Click

        If popupDEF1.PopJUGYOS Is Nothing OrElse popupDEF1.PopJUGYOS.Length = 0 Then
            MsgBox("行のデータが格納されていません。")
            Exit Sub
        End If
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        '※この機能は同じ機能の挿入と動作は同じ です

        AddJyuGyoRange(popupDEF1.PopJUGYOS, popupDEF1.popJINDEX)
        ' The clipboard rows go in at popJINDEX, the row the menu was opened on, and not at
        ' MultiJINDEXf as in popJCINS.
        sJSSETALL(True)
        popJCUT.Enabled = True
        popupDEF1.cutJFLG = 0
        frmJyugyo.Instance.grdJyu_ALL()
        frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
        sfrmPaintALL()
    End Sub


    Public Sub popkbun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popkbun.Click

        Dim lmojiretsu As String
        ' The answer is used only if it is numeric and greater than 0. Otherwise nothing happens.
        lmojiretsu = FenteRio.InhInputBox("何クラス毎に分割しますか？", "行の分割", "", -1, -1)
        If IsNumeric(lmojiretsu) Then
            If lmojiretsu = "" Or CShort(lmojiretsu) <= 0 Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        ' The checked text itself, not a converted number, is handed on to grdjyu_BUN.
        frmSetteiWZ2.Instance.grdjyu_BUN(lmojiretsu)

    End Sub
    Public Sub popKCINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popKCINS.Click

        ' Insert runs before paste, so the clipboard goes into a newly inserted row rather than
        ' over an existing one.
        frmSetteiWZ2.Instance.grdjyu_INS()
        frmSetteiWZ2.Instance.grdjyu_PASTE()
        popKCUT.Enabled = True

    End Sub
    Public Sub popKCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popKCOPY.Click
        frmSetteiWZ2.Instance.grdjyu_COPY()
    End Sub
    Public Sub popKCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popKCUT.Click
        ' The row is copied first, then deleted, so the cut data survives in the grid's clipboard.
        frmSetteiWZ2.Instance.grdjyu_COPY()
        frmSetteiWZ2.Instance.grdjyu_DEL()
    End Sub

    Public Sub popKDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popKDEL.Click
        frmSetteiWZ2.Instance.grdjyu_DEL()
    End Sub

    Public Sub popKNINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popKNINS.Click

        frmSetteiWZ2.Instance.grdjyu_INS()

        popKCUT.Enabled = True

    End Sub

    Public Sub popKPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popKPASTE.Click
        frmSetteiWZ2.Instance.grdjyu_PASTE()
        popKCUT.Enabled = True
    End Sub
    Public Sub popLCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popLCOPY.Click
        popLPASTE.Enabled = True
        ' Both the Lesson entry and its InLesson2020 data are cloned, so later edits to the slot
        ' do not change the clipboard.
        popupDEF1.popLesson = Lesson(popupDEF1.popLINDEX).Clones
        popupDEF1.popInLesson = InLesson2020(popupDEF1.popLINDEX).Clones
        popLCUT.Enabled = True
        popLINS.Text = "挿入"
        ' Flag 2 (a copy; 1 is a cut) makes the next 挿入 place this lesson instead of a blank one.
        popupDEF1.cutLFLG = 2
    End Sub
    Public Sub popLCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popLCUT.Click

        ' Unlike a copy, a cut removes the lesson at once. The clipboard is filled before the
        ' slots shift over it.
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        popLPASTE.Enabled = True
        popupDEF1.popLesson = Lesson(popupDEF1.popLINDEX).Clones
        popupDEF1.popInLesson = InLesson2020(popupDEF1.popLINDEX).Clones
        popupDEF1.cutLFLG = 1
        Dim x As Integer
        Dim s As Object
        Try
            ' Later slots move down one place. For example, with gintLesson 5 and the cut at 2,
            ' slot 2 takes 3, 3 takes 4 and 4 takes 5, and gintLesson becomes 4. sItteL is called
            ' for every slot that changes.
            If popupDEF1.popLINDEX < gintLesson Then

                For x = (popupDEF1.popLINDEX + 1) To gintLesson
                    sItteL(x - 1)
                    Lesson(x - 1) = Lesson(x).Clones
                    InLesson2020(x - 1) = InLesson2020(x).Clones
                Next x
                sItteL(gintLesson)
                gintLesson = gintLesson - 1
            Else
                sItteL(gintLesson)
                gintLesson = gintLesson - 1
            End If

            ' cutLFLG stays at 1, so the next 挿入 or paste places the cut lesson.
            popLCUT.Enabled = False
            popLINS.Text = "挿入"
            ' If the current position is now past the last lesson, the Command3 handler of
            ' frmLessonA is invoked.
            If popupDEF1.gcurPoint > gintLesson Then
                frmLessonA.Instance.Command3_Click(frmLessonA.Instance._Command3_1, New System.EventArgs())
            End If
            ' s is Object, and with Option Strict Off, Form_DblClick is resolved at run time on
            ' each open frmLessonS child.
            For Each s In Me.MdiChildren
                If "frmLessonS" = s.Name Then
                    s.Form_DblClick()
                End If
            Next
            sfrmPaintALL()
        Catch er As Exception
        End Try

    End Sub

    Public Sub popLDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popLDEL.Click
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        Dim x As Integer
        Try
            ' Same one-place shift as a cut. Deleting also clears the cut flag and renumbers the
            ' lessons.
            If popupDEF1.popLINDEX < gintLesson Then
                For x = (popupDEF1.popLINDEX + 1) To gintLesson
                    sItteL(x - 1)
                    Lesson(x - 1) = Lesson(x).Clones
                    InLesson2020(x - 1) = InLesson2020(x).Clones
                    InLesson2020(x - 1) = InLesson2020(x).Clones
                Next x
                sItteL(gintLesson)
                gintLesson = gintLesson - 1
            Else
                sItteL(gintLesson)
                gintLesson = gintLesson - 1
            End If

            popLCUT.Enabled = True
            popLINS.Text = "新規挿入"
            popupDEF1.cutLFLG = 0
            If popupDEF1.gcurPoint > gintLesson Then
                frmLessonA.Instance.Command3_Click(frmLessonA.Instance._Command3_1, New System.EventArgs())
            End If

            ReNumLesson()

            sfrmPaintALL()

        Catch er As Exception
        End Try

    End Sub
    Public Sub popLINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popLINS.Click
        Try
            TesuCNT = TesuCNT + 1
            ItteCount += 1
            gintUpdateFlg = 1

            Dim x As Integer
            ' gintLesson is raised first, and both arrays are grown to one slot past it.
            ' InitTbLesson and InitTbINand2 then run on the grown arrays.
            sItteL(gintLesson + 1)
            gintLesson = gintLesson + 1
            ReDim Preserve Lesson(gintLesson + 1)
            InitTbLesson(Lesson)
            ReDim Preserve InLesson2020(gintLesson + 1)
            InitTbINand2(InLesson2020)

            If popupDEF1.popLINDEX < gintLesson Then
                ' Step -1 walks from the end, so each slot is read before it is overwritten. For
                ' example, with gintLesson now 6 and the insert at 2, slot 6 takes 5 down to slot
                ' 3 taking 2, which frees slot 2.
                For x = gintLesson To (popupDEF1.popLINDEX + 1) Step -1
                    sItteL(x - 1)
                    Lesson(x) = Lesson(x - 1).Clones
                    InLesson2020(x) = InLesson2020(x - 1).Clones
                    InLesson2020(x) = InLesson2020(x - 1).Clones
                Next x
            End If

            ' cutLFLG is 1 after a cut and 2 after a copy, so 挿入 then places the clipboard lesson,
            ' a copy as "(複写)" with a number of its own. With 0 it places a blank 新規 lesson instead.
            If popupDEF1.cutLFLG > 0 Then
                Lesson(popupDEF1.popLINDEX) = popupDEF1.popLesson.Clones
                InLesson2020(popupDEF1.popLINDEX) = popupDEF1.popInLesson.Clones
                If popupDEF1.cutLFLG = 2 Then
                    ' A copied lesson is numbered gintLesson, the new highest number.
                    Lesson(popupDEF1.popLINDEX).intNum = gintLesson
                    Lesson(popupDEF1.popLINDEX).strName = Trim(Lesson(popupDEF1.popLINDEX).strName) & "(複写)"
                End If
                popupDEF1.cutLFLG = 0
            Else
                ' A blank lesson takes the school flag and a cloned copy of gintKihon.iNM, so
                ' editing its options does not change the defaults.
                Lesson(popupDEF1.popLINDEX) = New tblLesson(True)
                Lesson(popupDEF1.popLINDEX).intNum = gintLesson
                Lesson(popupDEF1.popLINDEX).strsCHOOL = gstrGakkoFLG
                Lesson(popupDEF1.popLINDEX).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                Lesson(popupDEF1.popLINDEX).intLEN = 1
                Lesson(popupDEF1.popLINDEX).strName = "新規"
                Lesson(popupDEF1.popLINDEX).strName1 = "新規"
                Lesson(popupDEF1.popLINDEX).strName2 = "新規"
                InLesson2020(popupDEF1.popLINDEX) = New TblIN2020(True)
            End If

            popLCUT.Enabled = True
            popLINS.Text = "新規挿入"
            popupDEF1.cutLFLG = 0


            ' Numbers are compacted after every insert, whichever branch placed the lesson.
            ReNumLesson()
            sfrmPaintALL()
        Catch ert As Exception
        End Try

    End Sub
    Public Sub popLOPEN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popLOPEN.Click
        ' The open command reuses the double-click handler, passing the picture at the menu's
        ' index as the sender.
        frmLessonA.Instance.Picture1_DoubleClick(frmLessonA.Instance.Picture1(popupDEF1.popLINDEX), New System.EventArgs())
    End Sub
    Public Sub popLPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popLPASTE.Click
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        Dim saveINUM As Integer
        ' The steps are the same as in popCPASTE, but for lessons: a cut keeps its number and
        ' InLesson2020 data, and a copy keeps the slot's number and gets blank InLesson2020 data.
        sItteL(popupDEF1.popLINDEX)
        saveINUM = Lesson(popupDEF1.popLINDEX).intNum '番号保留
        Lesson(popupDEF1.popLINDEX) = popupDEF1.popLesson.Clones
        If popupDEF1.cutLFLG <> 1 Then
            Lesson(popupDEF1.popLINDEX).intNum = saveINUM '番号戻す
            Lesson(popupDEF1.popLINDEX).strName = Trim(Lesson(popupDEF1.popLINDEX).strName) & "(複写)"
            InLesson2020(popupDEF1.popLINDEX) = New TblIN2020(True)
        Else
            InLesson2020(popupDEF1.popLINDEX) = popupDEF1.popInLesson.Clones
        End If
        popLCUT.Enabled = True

        popLINS.Text = "新規挿入"
        popupDEF1.cutLFLG = 0
        If Lesson(popupDEF1.popLINDEX).intNum <> saveINUM Then
            ' Only a pasted cut reaches this line. Its own number is the pasted value, so
            ' InLesson2020 at that number is blanked before renumbering.
            InLesson2020(popupDEF1.popLesson.intNum) = New TblIN2020(True)
        End If
        ReNumLesson()
        sfrmPaintALL()
    End Sub
    Public Sub popRCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popRCOPY.Click

        popRPASTE.Enabled = True
        ' The room and its InRoom2020 data are cloned, so they do not follow later edits to the
        ' slot.
        popupDEF1.popROOM = Room(popupDEF1.popRINDEX).Clones
        popupDEF1.popInROOM = InRoom2020(popupDEF1.popRINDEX).Clones
        popRCUT.Enabled = True
        popRINS.Text = "挿入"
        ' Flag 2 (a copy; 1 is a cut) makes the next 挿入 place this room instead of a blank one.
        popupDEF1.cutRFLG = 2

    End Sub
    Public Sub popRCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popRCUT.Click
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        popRPASTE.Enabled = True
        popupDEF1.popROOM = Room(popupDEF1.popRINDEX).Clones
        popupDEF1.popInROOM = InRoom2020(popupDEF1.popRINDEX).Clones
        popupDEF1.cutRFLG = 1
        Dim x As Integer
        Dim s As Object
        Try
            ' The same one-place shift as the lesson cut. For example, gintRoom 4 with the cut at
            ' 1 moves 2, 3 and 4 down one place and leaves gintRoom at 3.
            If popupDEF1.popRINDEX < gintRoom Then
                For x = (popupDEF1.popRINDEX + 1) To gintRoom
                    sItteR(x - 1)
                    Room(x - 1) = Room(x).Clones
                    InRoom2020(x - 1) = InRoom2020(x).Clones
                Next x
                sItteR(gintRoom)
                gintRoom = gintRoom - 1
            Else
                sItteR(gintRoom)
                gintRoom = gintRoom - 1
            End If

            ' cutRFLG stays at 1, and the cut menu item stays disabled until a delete enables it
            ' again.
            popRCUT.Enabled = False
            popRINS.Text = "挿入"
            If popupDEF1.gcurPoint > gintRoom Then
                frmRoomA.Instance.Command3_Click(frmRoomA.Instance._Command3_1, New System.EventArgs())
            End If
            For Each s In Me.MdiChildren
                If "frmRoomS" = s.Name Then
                    s.Form_DblClick()
                End If
            Next

            ' frmRoomA is repainted explicitly before the general repaint.
            frmRoomA.Instance.frmRoomA_Paint(frmRoomA.Instance)
            sfrmPaintALL()
        Catch ee As Exception
        End Try

    End Sub
    Public Sub popRDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popRDEL.Click
        TesuCNT = TesuCNT + 1
        ItteCount += 1
        gintUpdateFlg = 1
        Dim x As Integer
        Try
            ' Deleting shifts rooms like a cut but keeps no clipboard. It clears cutRFLG and
            ' renumbers the rooms afterwards.
            If popupDEF1.popRINDEX < gintRoom Then
                For x = (popupDEF1.popRINDEX + 1) To gintRoom
                    sItteR(x - 1)
                    Room(x - 1) = Room(x).Clones
                    InRoom2020(x - 1) = InRoom2020(x).Clones
                Next x
                sItteR(gintRoom)
                gintRoom = gintRoom - 1
            Else
                sItteR(gintRoom)
                gintRoom = gintRoom - 1
            End If
            popRCUT.Enabled = True
            popRINS.Text = "新規挿入"
            popupDEF1.cutRFLG = 0
            If popupDEF1.gcurPoint > gintRoom Then
                frmRoomA.Instance.Command3_Click(frmRoomA.Instance._Command3_1, New System.EventArgs())
            End If
            ReNumRoom()
            sfrmPaintALL()
        Catch er As Exception

        End Try

    End Sub


End Class

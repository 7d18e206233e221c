' Handles the MDI parent's context-menu items for the class list and for a selected timetable
' cell. Cell items read the current selection from the shared TeMigi fields and refuse the action
' when the proposal mask or a teacher mask covers the cell. Otherwise they open the proposal form,
' build the related-entries table TenatblV for a viewer form, toggle a teacher's 90 marker, or
' hand the cell to TsjTuKaku. Class items shift the parallel arrays Class_Renamed and InClass2020
' around popupDEF1.popCINDEX, with gintClass as the count. A cut class reaches the insert item
' through popupDEF1.popClass, popInClass and cutCFLG. The cut, insert and 禁制 items raise TesuCNT
' and ItteCount and call sItteC or sItteT on the entries they touch before repainting with
' sfrmPaintALL.
Option Strict Off
Option Explicit On
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each pop2 item reuses its pop1 handler, passing the pop1 item as sender, so both menus run
    ''' the same code.
    ''' </summary>
    Public Sub pop2Jyugyou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop2Jyugyou.Click
        pop1Jyugyou_Click(pop1Jyugyou, New System.EventArgs())
    End Sub

    Public Sub pop2Kanren_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop2Kanren.Click
        pop1Kanren_Click(pop1Kanren, New System.EventArgs())
    End Sub

    Public Sub pop2Koma_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop2Koma.Click
        ' VB's And evaluates every operand, so gintMASK.iNM(i, j) below is read even when i or j
        ' is 0; clamping negative sDD and sHH to 0 stops that index from going negative.
        If TeMigi.sDD < 0 Then TeMigi.sDD = 0
        Dim i As Integer = TeMigi.sDD
        If TeMigi.sHH < 0 Then TeMigi.sHH = 0
        Dim j As Integer = TeMigi.sHH
        Dim k As Integer = TeMigi.sCC
        Dim l As Integer = TeMigi.sRR
        Dim m As Integer = TeMigi.sLL
        Dim n As Integer = TeMigi.sTT
        Dim o As Integer = TeMigi.sJJ
        Dim p As Integer = TeMigi.sJJ


        ' The proposal mask applies only when its switch iNM(0, 0) is 1 and the selected cell's
        ' own entry is 1; a cell with day or period 0 is never blocked here.
        If gintMASK.iNM(0, 0) = 1 And gintMASK.iNM(i, j) = 1 And i > 0 And j > 0 Then
            MsgBox("提案マスクが有効なため、提案できません", , "マスクされています")
            Exit Sub
        End If

        ' Blocked when the global teacher mask is on and teacher n has optMASK set, or when
        ' fTeachMASKCheck returns nonzero for the first number and option held in teacher n's slot
        ' at (i, j).
        If (gintTeachMASK > 0) And (Teach(n).optMASK > 0) Then
            MsgBox("先生マスクが有効なため、提案できません", , "マスクされています")
            Exit Sub
        End If
        If fTeachMASKCheck(InTeach2020(n).DDHH(i)(j).intNum(1), InTeach2020(n).DDHH(i)(j).intHOPT(1), 0) <> 0 Then
            MsgBox("先生マスクが有効なため、提案できません", , "マスクされています")
            Exit Sub
        End If

        ' Proceeds only when the cell has a class number k and an sLL value m, with sTT and sRR
        ' positive unless gSPFlg or gSPFlg2 is 5; otherwise the click does nothing.
        If k > 0 And (n > 0 Or gSPFlg = 5) And (l > 0 Or gSPFlg2 = 5) And m > 0 Then

            ' TeachTeNaMode and the tena fields are set before the sOPT check, so they stay set
            ' even when the case below refuses or no case matches.
            TeachTeNaMode = 5
            tenaNUM = o
            tenaJnum = TeMigi.sjNUM
            tenaKnum = TeMigi.sKnum

            ' sOPT 0, 10–13 and 30–33 copy the cell's position and length and open frmTEIAN owned
            ' by this form. 20–23 and 40–43 are 確定 lessons and only get a message, whose OK/Cancel
            ' answer is not read. Any other value does nothing.
            Select Case TeMigi.sOPT
                Case 0, 10, 11, 12, 13, 30, 31, 32, 33
                    TenaSJ = TeMigi.sSJ
                    tenaLen = TeMigi.sLEN
                    TenaDD = TeMigi.sDD
                    TenaHH = TeMigi.sHH
                    frmTEIAN.Instance.Show(Me)
                Case 20, 21, 22, 23, 40, 41, 42, 43
                    MsgBox("確定授業は提案できません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
            End Select
        End If
    End Sub


    Public Sub popCCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popCCOPY.Click
        CopyClass(False)
    End Sub

    Public Sub popCCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popCCUT.Click
        Dim w As Object

        ' The counters and gintUpdateFlg change outside the Try, so they stay changed even if the
        ' shift below throws.
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        popCPASTE.Enabled = True
        ' The cut class is kept as clones in popupDEF1. cutCFLG 1 marks a cut, which popCINS
        ' pastes unchanged; 2 marks a copy, which popCINS renumbers and renames.
        popupDEF1.popClass = Class_Renamed(popupDEF1.popCINDEX).Clones()
        popupDEF1.popInClass = InClass2020(popupDEF1.popCINDEX).Clones
        popupDEF1.cutCFLG = 1

        Try
            ' Example: gintClass 5 and popCINDEX 2 move entries 3, 4 and 5 down to 2, 3 and 4.
            ' Picture 5 is hidden, sItteC(5) is called and the count becomes 4. Cutting the last
            ' entry only hides its picture and lowers the count. The old top slot keeps its data
            ' but lies past the new count.
            If popupDEF1.popCINDEX < gintClass Then
                frmClassA.Instance.Picture1(gintClass).Visible = False
                For i As Integer = popupDEF1.popCINDEX + 1 To gintClass
                    sItteC(i - 1)
                    Class_Renamed(i - 1) = Class_Renamed(i).Clones()
                    InClass2020(i - 1) = InClass2020(i).Clones()
                    InClass2020(i - 1) = InClass2020(i).Clones
                Next i
                sItteC(gintClass)
                gintClass = gintClass - 1
            Else
                frmClassA.Instance.Picture1(gintClass).Visible = False
                sItteC(gintClass)
                gintClass = gintClass - 1
            End If
            ' While a cut class waits, cut is disabled and the insert item reads 挿入; popCINS
            ' restores 新規挿入 and re-enables cut after pasting.
            popCCUT.Enabled = False
            popCINS.Text = "挿入"

            ' If gcurPoint now lies past the last class, frmClassA's Command3 handler is run with
            ' its _Command3_1 button as sender.
            If popupDEF1.gcurPoint > gintClass Then
                frmClassA.Instance.Command3_Click(frmClassA.Instance._Command3_1, New System.EventArgs())
            End If

            ' w is an Object, so Name and Form_DblClick are resolved late-bound, which Option
            ' Strict Off allows.
            For Each w In Me.MdiChildren
                If "frmClassS" = w.Name Then
                    w.Form_DblClick()
                End If
            Next w

            sfrmPaintALL()
            updateCJAJS()

        Catch cc As Exception
        End Try
    End Sub

    Public Sub popCDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popCDEL.Click
        DELClass()

    End Sub

    Public Sub popCINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popCINS.Click
        Dim i As Integer

        Try
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1

            ' The count grows first, and both arrays are kept with an upper bound of gintClass +
            ' 2, so the new top slot exists before the shift writes into it.
            sItteC(gintClass + 1)
            gintClass = gintClass + 1
            ReDim Preserve Class_Renamed(gintClass + 2)
            ReDim Preserve InClass2020(gintClass + 2)
            ReDim Preserve InClass2020(gintClass + 2)

            If popupDEF1.popCINDEX < gintClass Then
                ' The copy runs top-down so each slot is read before it is overwritten. Example:
                ' count now 5 and popCINDEX 2 give 5←4, 4←3 and 3←2, freeing slot 2. When
                ' popCINDEX equals the count, nothing shifts.
                For i = gintClass To (popupDEF1.popCINDEX + 1) Step -1
                    sItteC(i - 1)
                    Class_Renamed(i) = Class_Renamed(i - 1).Clones()
                    InClass2020(i) = InClass2020(i - 1).Clones()
                Next i
            End If

            ' A pending cut or copy is pasted at the index, a copy as "(複写)" with a number of its
            ' own. Otherwise a default class named 新規 is created.
            If popupDEF1.cutCFLG > 0 Then
                Class_Renamed(popupDEF1.popCINDEX) = popupDEF1.popClass.Clones
                InClass2020(popupDEF1.popCINDEX) = popupDEF1.popInClass.Clones
                ' A copy takes the new count as its intNum and gets 複写 appended to its name, so it
                ' can be told from its source.
                If popupDEF1.cutCFLG = 2 Then
                    Class_Renamed(popupDEF1.popCINDEX).intNum = gintClass
                    Class_Renamed(popupDEF1.popCINDEX).strName = Trim(Class_Renamed(popupDEF1.popCINDEX).strName) & "(複写)"
                End If
                popupDEF1.cutCFLG = 0
            Else
                Class_Renamed(popupDEF1.popCINDEX) = New tblClass(True)
                Class_Renamed(popupDEF1.popCINDEX).intNum = gintClass
                Class_Renamed(popupDEF1.popCINDEX).strsCHOOL = gstrGakkoFLG
                ' The base timetable gintKihon.iNM is cloned, so the new class owns its own
                ' Integer array and later edits don't reach the base.
                Class_Renamed(popupDEF1.popCINDEX).iOPT.iNM = CType(gintKihon.iNM.Clone(), Integer(,))
                Class_Renamed(popupDEF1.popCINDEX).intLEN = 1
                Class_Renamed(popupDEF1.popCINDEX).strName = "新規"
                Class_Renamed(popupDEF1.popCINDEX).strName1 = "新規"
                Class_Renamed(popupDEF1.popCINDEX).strName2 = "新規"
                InClass2020(popupDEF1.popCINDEX) = New TblIN2020(True)
            End If
            popCCUT.Enabled = True
            popCINS.Text = "新規挿入"
            ' cutCFLG is cleared after either branch, so a cut or copied class is pasted at most
            ' once.
            popupDEF1.cutCFLG = 0

            ReNumClass()
            sfrmPaintALL()
            updateCJAJS()

        Catch cc As Exception
        End Try
    End Sub

    Public Sub popCOPEN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popCOPEN.Click
        frmClassA.Instance.P1DblClick(gintCNO)
    End Sub
    ''' <summary>
    ''' Builds TenatblV as pairs of crltV and crltNumV: code 4 carries a T number, 3 an L number, 1
    ''' a C number and 2 an R number. Because the counter is raised before each write, entries start
    ''' at index 1. What gets collected depends on TeMigi.sSJ.
    ''' </summary>
    Public Sub pop1Kanren_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Kanren.Click
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim d As Integer
        Dim w As Integer
        Dim z As Integer
        Dim aa As Integer
        Dim iLEN As Integer
        Dim j2 As Integer
        Dim k2 As Integer
        Dim y As Integer

        TenatblVCnt = 0
        Erase TenatblV

        ' The option checked on frmTenall2 picks the seed: T, C or R of the selection. Only one of
        ' w, z and aa can be nonzero, and with no option checked nothing matches below.
        If TeMigi.sSJ = 0 Then
            w = 0
            z = 0
            aa = 0
            If frmTenall2.Instance.Option1(0).Checked Then
                TenatblReDim(TenatblVCnt + 1)
                TenatblVCnt = TenatblVCnt + 1
                TenatblV(TenatblVCnt).crltV = 4
                TenatblV(TenatblVCnt).crltNumV = TeMigi.sTT
                w = TeMigi.sTT
            ElseIf frmTenall2.Instance.Option1(1).Checked Then
                TenatblReDim(TenatblVCnt + 1)
                TenatblVCnt = TenatblVCnt + 1
                TenatblV(TenatblVCnt).crltV = 1
                TenatblV(TenatblVCnt).crltNumV = TeMigi.sCC
                z = TeMigi.sCC
            ElseIf frmTenall2.Instance.Option1(2).Checked Then
                TenatblReDim(TenatblVCnt + 1)
                TenatblVCnt = TenatblVCnt + 1
                TenatblV(TenatblVCnt).crltV = 2
                TenatblV(TenatblVCnt).crltNumV = TeMigi.sRR
                aa = TeMigi.sRR
            End If
            ' Each JUGYO whose CRLT(0) matches the seed appends its other numbers: L always, C
            ' unless C was the match, and T and R only when positive. Example: seed T 7 and an
            ' entry with T 7, L 3, C 2, R 0 add (3,3) and (1,2).
            For j = 1 To gintJyugyo
                If w > 0 And JUGYO(j).CRLT(0).intT = w Then
                    ' TenatblReDim is asked for room for four more entries before the up to four
                    ' appends that follow.
                    TenatblReDim(TenatblVCnt + 4)
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 3
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intL
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 1
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intC
                    If JUGYO(j).CRLT(0).intR > 0 Then
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 2
                        TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intR
                    End If
                ElseIf z > 0 And JUGYO(j).CRLT(0).intC = z Then
                    TenatblReDim(TenatblVCnt + 4)
                    If JUGYO(j).CRLT(0).intT > 0 Then
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 4
                        TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intT
                    End If
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 3
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intL
                    If JUGYO(j).CRLT(0).intR > 0 Then
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 2
                        TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intR
                    End If
                ElseIf aa > 0 And JUGYO(j).CRLT(0).intR = aa Then
                    TenatblReDim(TenatblVCnt + 4)
                    If JUGYO(j).CRLT(0).intT > 0 Then
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 4
                        TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intT
                    End If
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 3
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intL
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 1
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j).CRLT(0).intC
                End If
            Next j
            ' sTenatblV runs once after the JUGYO pass and again after all branches.
            sTenatblV()
            ' Sentaku entries are matched the same way, but over CRLT(1) to CRLT(intCRLTMAX),
            ' while JUGYO uses only CRLT(0).
            For k = 1 To gintSJyugyo
                iLEN = Sentaku(k).intCRLTMAX
                For j = 1 To iLEN
                    If w > 0 And Sentaku(k).CRLT(j).intT = w Then
                        TenatblReDim(TenatblVCnt + 4)
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 3
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intL
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 1
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intC
                        If Sentaku(k).CRLT(j).intR > 0 Then
                            TenatblVCnt = TenatblVCnt + 1
                            TenatblV(TenatblVCnt).crltV = 2
                            TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intR
                        End If
                    ElseIf z > 0 And Sentaku(k).CRLT(j).intC = z Then
                        TenatblReDim(TenatblVCnt + 4)
                        If Sentaku(k).CRLT(j).intT > 0 Then
                            TenatblVCnt = TenatblVCnt + 1
                            TenatblV(TenatblVCnt).crltV = 4
                            TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intT
                        End If
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 3
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intL
                        If Sentaku(k).CRLT(j).intR > 0 Then
                            TenatblVCnt = TenatblVCnt + 1
                            TenatblV(TenatblVCnt).crltV = 2
                            TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intR
                        End If
                    ElseIf aa > 0 And Sentaku(k).CRLT(j).intR = aa Then
                        TenatblReDim(TenatblVCnt + 4)
                        If Sentaku(k).CRLT(j).intT > 0 Then
                            TenatblVCnt = TenatblVCnt + 1
                            TenatblV(TenatblVCnt).crltV = 4
                            TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intT
                        End If
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 3
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intL
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 1
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k).CRLT(j).intC
                    End If
                Next j
            Next k

        ElseIf TeMigi.sSJ = 1 Then
            ' With sSJ 1, only the selected JUGYO entry sJJ is used.
            j2 = TeMigi.sJJ
            ' An sLEN of 0 is replaced by the number of intJnum slots equal to sjNUM and written
            ' back to TeMigi, so later readers see it. Example: intJnum 4, 4, 6 with sjNUM 4 gives
            ' 2.
            If TeMigi.sLEN = 0 Then
                For d = 1 To JUGYO(TeMigi.sJJ).numMAX
                    If TeMigi.sjNUM = JUGYO(TeMigi.sJJ).intJnum(d) Then
                        TeMigi.sLEN = TeMigi.sLEN + 1
                    End If
                Next d
            End If

            ' The same CRLT(0) numbers are appended once per counted length, so sLEN 2 lists them
            ' twice.
            For i = 1 To TeMigi.sLEN
                TenatblReDim(TenatblVCnt + 5)
                If JUGYO(j2).CRLT(0).intT > 0 Then
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 4
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j2).CRLT(0).intT
                End If
                TenatblVCnt = TenatblVCnt + 1
                TenatblV(TenatblVCnt).crltV = 3
                TenatblV(TenatblVCnt).crltNumV = JUGYO(j2).CRLT(0).intL

                TenatblVCnt = TenatblVCnt + 1
                TenatblV(TenatblVCnt).crltV = 1
                TenatblV(TenatblVCnt).crltNumV = JUGYO(j2).CRLT(0).intC
                If JUGYO(j2).CRLT(0).intR > 0 Then
                    TenatblVCnt = TenatblVCnt + 1
                    TenatblV(TenatblVCnt).crltV = 2
                    TenatblV(TenatblVCnt).crltNumV = JUGYO(j2).CRLT(0).intR
                End If

            Next i
        Else
            ' Any other sSJ reads the selected Sentaku entry sJJ and counts its length the same
            ' way.
            k2 = TeMigi.sJJ
            If TeMigi.sLEN = 0 Then
                For d = 1 To Sentaku(TeMigi.sJJ).numMAX
                    If TeMigi.sjNUM = Sentaku(TeMigi.sJJ).intJnum(d) Then
                        TeMigi.sLEN = TeMigi.sLEN + 1
                    End If
                Next d
            End If
            For i = 1 To TeMigi.sLEN

                ' y walks consecutive positions from sjNUM, so sjNUM 3 with sLEN 2 checks
                ' positions 3 and 4. A CRLT entry contributes only where its jFlg has ○ at that
                ' position, and Mid$ returns an empty string past the end of a shorter flag.
                y = TeMigi.sjNUM + i - 1
                iLEN = Sentaku(k2).intCRLTMAX
                For j = 1 To iLEN

                    If Mid$(Sentaku(k2).CRLT(j).jFlg, y, 1) = "○" Then

                        TenatblReDim(TenatblVCnt + 5)
                        If Sentaku(k2).CRLT(j).intT > 0 Then
                            TenatblVCnt = TenatblVCnt + 1
                            TenatblV(TenatblVCnt).crltV = 4
                            TenatblV(TenatblVCnt).crltNumV = Sentaku(k2).CRLT(j).intT
                        End If
                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 3
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k2).CRLT(j).intL

                        TenatblVCnt = TenatblVCnt + 1
                        TenatblV(TenatblVCnt).crltV = 1
                        TenatblV(TenatblVCnt).crltNumV = Sentaku(k2).CRLT(j).intC
                        If Sentaku(k2).CRLT(j).intR > 0 Then
                            TenatblVCnt = TenatblVCnt + 1
                            TenatblV(TenatblVCnt).crltV = 2
                            TenatblV(TenatblVCnt).crltNumV = Sentaku(k2).CRLT(j).intR
                        End If
                    End If

                Next j
            Next i

        End If

        sTenatblV()

        ' TenatblVI gets clones of slots 0 through the count, with an upper bound one higher.
        TenatblVICnt = TenatblVCnt
        ReDim TenatblVI(TenatblVICnt + 1)
        For i = 0 To TenatblVICnt
            TenatblVI(i) = TenatblV(i).Clones
        Next i
        ' gintSPv3 chooses the viewer. Its Paint method is called directly so it draws the new
        ' table, then the form is brought forward and restored from minimized.
        If gintSPv3 = 0 Then
            frmJohoV.Instance.Show()
            frmJohoV.Instance.frmJohoV_Paint(frmJohoV.Instance)
            frmJohoV.Instance.BringToFront()
            frmJohoV.Instance.WindowState = FormWindowState.Normal
        Else
            frmTenav3.Instance.Show()
            frmTenav3.Instance.frmTenav3_Paint(frmTenav3.Instance)
            frmTenav3.Instance.BringToFront()
            frmTenav3.Instance.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Toggles teacher sTT's iNM at (sDD, sHH) between the marker 90 and that cell's value in
    ''' gintKihon.
    ''' </summary>
    Public Sub pop1Kinsei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Kinsei.Click
        Dim R As Integer

        Dim i As Integer
        Dim j As Integer

        Dim k As Integer
        Dim k2 As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer


        R = TeMigi.sDD
        i = TeMigi.sHH
        j = TeMigi.sCC
        k = TeMigi.sRR
        k2 = TeMigi.sLL
        l = TeMigi.sTT
        m = TeMigi.sJJ
        n = TeMigi.sJJ

        ' These are the same mask checks as in pop2Koma_Click, worded as refusing a change. Here a
        ' negative sDD or sHH is not clamped.
        If gintMASK.iNM(0, 0) = 1 And gintMASK.iNM(R, i) = 1 And R > 0 And i > 0 Then
            MsgBox("提案マスクが有効なため、変更できません", , "マスクされています")
            Exit Sub
        End If

        If (gintTeachMASK > 0) And (Teach(l).optMASK > 0) Then
            MsgBox("先生マスクが有効なため、変更できません", , "マスクされています")
            Exit Sub
        End If

        If fTeachMASKCheck(InTeach2020(l).DDHH(R)(i).intNum(1), InTeach2020(l).DDHH(R)(i).intHOPT(1), 0) <> 0 Then
            MsgBox("先生マスクが有効なため、変更できません", , "マスクされています")
            Exit Sub
        End If


        ' When a lesson occupies the cell, the toggle is refused unless the value is already 90 or
        ' 91, so an existing marker can still be cleared.
        If j > 0 And l > 0 And (k > 0 Or gSPFlg2 = 5) And k2 > 0 Then
            If Teach(l).iOPT.iNM(R, i) <> 90 And Teach(l).iOPT.iNM(R, i) <> 91 Then
                MsgBox("この時限には授業があります", , "禁制の変更ができません")
                Exit Sub
            End If
        End If
        ' The counters rise and sItteT is called on the teacher before the value changes.
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteT(l)
        ' Example: a value of 2 becomes 90, and a 91 becomes whatever gintKihon holds for that day
        ' and period.
        Select Case Teach(l).iOPT.iNM(R, i)
            Case 90, 91
                Teach(l).iOPT.iNM(R, i) = gintKihon.iNM(R, i)
            Case Else
                Teach(l).iOPT.iNM(R, i) = 90
        End Select

        sfrmPaintALL()
    End Sub

    Public Sub pop1KinseiK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1KinseiK.Click
        pop1Kinsei_Click(pop1Kinsei, New System.EventArgs())
    End Sub

    Public Sub pop1TuKaku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1TuKaku.Click
        Dim R As Integer

        Dim i As Integer
        Dim j As Integer

        Dim k As Integer
        Dim k2 As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer


        R = TeMigi.sDD
        i = TeMigi.sHH
        j = TeMigi.sCC
        k = TeMigi.sRR
        k2 = TeMigi.sLL
        l = TeMigi.sTT
        m = TeMigi.sJJ
        n = TeMigi.sJJ

        ' These are the same mask checks as in pop2Koma_Click, without clamping sDD or sHH.
        If gintMASK.iNM(0, 0) = 1 And gintMASK.iNM(R, i) = 1 And R > 0 And i > 0 Then
            MsgBox("提案マスクが有効なため、提案できません", , "マスクされています")
            Exit Sub
        End If

        If (gintTeachMASK > 0) And (Teach(l).optMASK > 0) Then
            MsgBox("先生マスクが有効なため、提案できません", , "マスクされています")
            Exit Sub
        End If
        If fTeachMASKCheck(InTeach2020(l).DDHH(R)(i).intNum(1), InTeach2020(l).DDHH(R)(i).intHOPT(1), 0) <> 0 Then
            MsgBox("先生マスクが有効なため、提案できません", , "マスクされています")
            Exit Sub
        End If

        ' Runs only under the same occupancy rule as pop2Koma_Click, and repaints only when
        ' TsjTuKaku was called.
        If j > 0 And (l > 0 Or gSPFlg = 5) And (k > 0 Or gSPFlg2 = 5) And k2 > 0 Then
            TsjTuKaku(l, R, i, 1)
            sfrmPaintALL()
        End If
    End Sub

    Public Sub pop1TuKakuK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1TuKakuK.Click
        pop1TuKaku_Click(pop1TuKaku, New System.EventArgs())
    End Sub

End Class

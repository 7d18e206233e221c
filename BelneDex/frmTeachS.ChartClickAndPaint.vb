' Draws one teacher's timetable as a grid of day columns and hour rows, and turns clicks on that
' grid into edits or adjustment actions. Picture1_Paint sizes the cells into pXX and pYY and
' paints every cell from Teach(tNO) and InTeach2020(tNO). Picture1_MouseUp divides the click
' position by those sizes to find the cell, so a paint must come first. Depending on JyuFLG and
' TenaFLG, a click toggles the cell's option code, opens frmTEIAN, or calls TsjOut or TsjTuKaku,
' and then repaints. Option Strict Off lets Picture2_Paint reach Tag and Image through a plain
' Object.
Option Strict Off
Partial Public Class frmTeachS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Re-entry guard for Picture1_MouseUp. It is True from just after the cell is validated until
    ''' the handler's last line.
    ''' </summary>
    Dim Picture1MouseUpBusy As Boolean

    ''' <summary>
    ''' Finds the clicked cell and acts on it. With JyuFLG 0 the cell toggles between a blocked code
    ''' and its base value. Otherwise masks are checked first, and then the action depends on
    ''' TenaFLG and on whether the cell holds a lesson.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        ' MouseButtons.Left is &H100000, so this integer division gives 1 for left, 2 for right
        ' and 4 for middle.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' A True comparison converts to -1 in VB, so Abs gives 1 when Shift is held and 0 when it
        ' is not.
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If Picture1.Image Is Nothing Then Exit Sub

        ' DwnFlg must already be nonzero. Clearing it here means one press yields at most one
        ' action, even if later checks exit.
        If DwnFlg = 0 Or X < 0 Or Y < 0 Then Exit Sub
        DwnFlg = 0
        ' Picture1MouseUpBusy blocks re-entry: MsgBox and the DoEvents at the end pump messages, so a second
        ' MouseUp can arrive mid-handler. pXX and pYY stay 0 until Picture1_Paint has run, and the
        ' division below needs them nonzero.
        If Picture1MouseUpBusy Or pXX = 0 Or pYY = 0 Then Exit Sub
        Try
            Dim wT As Integer
            Dim DD, HH As Integer
            ' Cells are 1-based. With pXX = 100 and X = 250, Int(2.5) + 1 gives DD = 3. With pYY =
            ' 50 and Y = 120, HH = 3.
            DD = Int(X / pXX) + 1
            HH = Int(Y / pYY) + 1
            ' Clicks in the slack beyond the last column or row give an index above gintDay or
            ' gintHour and are ignored.
            If DD <= gintDay And HH <= gintHour And DD > 0 And HH > 0 Then
            Else
                Exit Sub
            End If
            Picture1MouseUpBusy = True

            Dim tNO_Acopy As Integer
            If JyuFLG = 0 Then

                ' The step counters and sItteT run before the cell's code is changed.
                TesuCNT = TesuCNT + 1
                ItteCount += 1
                sItteT(tNO)
                ' Codes 90 and 91 go back to the base value from gintKihon. Any other code becomes
                ' 90.
                Select Case Teach(tNO).iOPT.iNM(DD, HH)
                    Case 90, 91
                        Teach(tNO).iOPT.iNM(DD, HH) = gintKihon.iNM(DD, HH)
                        wT = gintKihon.iNM(DD, HH)
                    Case Else
                        ' An occupied cell is only turned to 90 after confirmation. TsjOut mode 2
                        ' then takes its lesson out. On Cancel the cell is left unchanged.
                        If InTeach2020(tNO).DDHH(DD)(HH).intNum(0) > 0 Then
                            If MsgBox("この時間に配置されている授業を残り駒にして禁制時間にしますか？", MsgBoxStyle.OkCancel, "確認") = MsgBoxResult.Ok Then
                                Teach(tNO).iOPT.iNM(DD, HH) = 90
                                TsjOut(tNO, DD, HH, 2)
                                wT = 41
                            Else
                                wT = gintKihon.iNM(DD, HH)
                            End If
                        Else
                            Teach(tNO).iOPT.iNM(DD, HH) = 90
                            wT = 41
                        End If
                End Select
                ' Redraws this grid so the new code shows. When gTeachAFLG is 1, sfrmPaintALLnMe
                ' also refreshes the other views.
                Call Picture1_Paint(Picture1)
                tNO_Acopy = tNO
                If gTeachAFLG = 1 Then
                    Call sfrmPaintALLnMe(Me)
                End If
            Else
                ' The masks are tested in a fixed order: proposal, teacher, class, lesson. The
                ' first one that matches shows its message and stops the click.
                If gintMASK.iNM(0, 0) = 1 And gintMASK.iNM(DD, HH) = 1 And DD > 0 And HH > 0 Then
                    MsgBox("提案マスクが有効なため、提案できません", , "マスクされています")
                ElseIf gintTeachMASK > 0 And Teach(tNO).optMASK > 0 Then
                    MsgBox("先生マスクが有効なため、提案できません", , "マスクされています")
                ElseIf fTeachMASKCheck(InTeach2020(tNO).DDHH(DD)(HH).intNum(1), InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1), InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)) Then
                    MsgBox("先生マスクが有効なため、提案できません", , "マスクされています")
                ElseIf fClassMASKCheck(InTeach2020(tNO).DDHH(DD)(HH).intNum(1), InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1), InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)) Then
                    MsgBox("クラスマスクが有効なため、提案できません", , "マスクされています")
                ElseIf fLessonMASKCheck(InTeach2020(tNO).DDHH(DD)(HH).intNum(1), InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1), InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)) Then
                    MsgBox("科目マスクが有効なため、提案できません", , "マスクされています")
                Else
                    ' intNum(0) is the number of entries in the cell. The branches below read only
                    ' entry 1.
                    If InTeach2020(tNO).DDHH(DD)(HH).intNum(0) > 0 Then
                        Dim jNO As Integer
                        Dim cNo, rNo, lNo As Integer
                        Dim sksNO As Integer
                        ' Codes under 29 index JUGYO and read CRLT(0). Other codes index Sentaku
                        ' and read CRLT(1). Either way, sksNO stays 0 for JUGYO.
                        If InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1) < 29 Then
                            jNO = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                            cNo = JUGYO(jNO).CRLT(0).intC
                            rNo = JUGYO(jNO).CRLT(0).intR
                            lNo = JUGYO(jNO).CRLT(0).intL
                            sksNO = 0
                        Else
                            sksNO = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                            cNo = Sentaku(sksNO).CRLT(1).intC
                            rNo = Sentaku(sksNO).CRLT(1).intR
                            lNo = Sentaku(sksNO).CRLT(1).intL
                        End If
                        ' sRendo takes the lesson before the room, unlike the order the values
                        ' were read in.
                        sRendo(cNo, lNo, rNo)
                        ' Modes 1 and 2 differ only in TeachTeNaMode and in the refusal text. Both
                        ' record the cell's entry in the tena globals for frmTEIAN.
                        Select Case TenaFLG
                            Case 1 'パターン変更モード
                                TeachTeNaMode = 1
                                tenaNUM = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                                tenaJnum = InTeach2020(tNO).DDHH(DD)(HH).intJnum(1)
                                tenaKnum = InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)
                                ' Codes 10–13 refer to JUGYO and 30–33 to Sentaku. Codes 20–23 and
                                ' 40–43 are refused. Any other code does nothing.
                                Select Case InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1)
                                    Case 10, 11, 12, 13
                                        TenaSJ = 1
                                        tenaLen = 0
                                        ' tenaLen counts the slots from 1 to numMAX whose intJnum
                                        ' equals tenaJnum. For example, intJnum = 5, 5, 7 with
                                        ' tenaJnum 5 gives 2. The loop reuses X, the click
                                        ' position, as its counter.
                                        For X = 1 To JUGYO(tenaNUM).numMAX
                                            If tenaJnum = JUGYO(tenaNUM).intJnum(X) Then
                                                tenaLen = tenaLen + 1
                                            End If
                                        Next
                                        TenaDD = DD
                                        TenaHH = HH
                                        ' The form is restored from minimised or maximised before
                                        ' frmTEIAN opens, owned by the mdi2020 instance.
                                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                                        frmTEIAN.Instance.Show(mdi2020.Instance)
                                    Case 30, 31, 32, 33
                                        TenaSJ = 2
                                        tenaLen = 0
                                        For X = 1 To Sentaku(tenaNUM).numMAX
                                            If tenaJnum = Sentaku(tenaNUM).intJnum(X) Then
                                                tenaLen = tenaLen + 1
                                            End If
                                        Next
                                        TenaDD = DD
                                        TenaHH = HH
                                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                                        frmTEIAN.Instance.Show(mdi2020.Instance)

                                    Case 20, 21, 22, 23, 40, 41, 42, 43
                                        MsgBox("確定授業は振替提案できません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
                                End Select

                            Case 2 '入れ替えモード
                                TeachTeNaMode = 2
                                tenaNUM = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                                tenaJnum = InTeach2020(tNO).DDHH(DD)(HH).intJnum(1)
                                tenaKnum = InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)
                                Select Case InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1)
                                    Case 10, 11, 12, 13
                                        TenaSJ = 1
                                        tenaLen = 0
                                        For X = 1 To JUGYO(tenaNUM).numMAX
                                            If tenaJnum = JUGYO(tenaNUM).intJnum(X) Then
                                                tenaLen = tenaLen + 1
                                            End If
                                        Next
                                        TenaDD = DD
                                        TenaHH = HH
                                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                                        frmTEIAN.Instance.Show(mdi2020.Instance)
                                    Case 30, 31, 32, 33
                                        TenaSJ = 2
                                        tenaLen = 0
                                        For X = 1 To Sentaku(tenaNUM).numMAX
                                            If tenaJnum = Sentaku(tenaNUM).intJnum(X) Then
                                                tenaLen = tenaLen + 1
                                            End If
                                        Next
                                        TenaDD = DD
                                        TenaHH = HH
                                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                                        frmTEIAN.Instance.Show(mdi2020.Instance)

                                    Case 20, 21, 22, 23, 40, 41, 42, 43
                                        MsgBox("確定授業は移動提案できません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
                                End Select

                            ' Codes 10–13 and 30–33 go to TsjOut in mode 1, and 20–23 and 40–43
                            ' are refused. sfrmPaintALL then runs whatever the code was.
                            Case 3 '駒入れモード
                                Select Case InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1)
                                    Case 10, 11, 12, 13, 30, 31, 32, 33
                                        TsjOut(tNO, DD, HH, 1)
                                    Case 20, 21, 22, 23, 40, 41, 42, 43
                                        MsgBox("確定授業は駒はずしできません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
                                End Select
                                sfrmPaintALL()

                            ' TsjTuKaku is called for any occupied cell in this mode, with no
                            ' check on its code.
                            Case 4 '手確定モード
                                TsjTuKaku(tNO, DD, HH, 1)
                                sfrmPaintALL()

                            Case 5 '駒入れ直し
                                MsgBox("上の残り駒をクリックしてください", , "残り駒の駒入れ")

                            Case 6 : ' 禁制直し
                                MsgBox("この時限には授業があります", , "禁制の変更ができません")
                            Case Else
                                MsgBox("手直しモードを指定してください", , "手直しモードが未指定です")
                        End Select
                    Else
                        ' On an empty cell only mode 6 acts. It toggles like the JyuFLG 0 branch
                        ' but asks nothing, because no lesson has to be removed.
                        If TenaFLG = 6 Then
                            TesuCNT = TesuCNT + 1
                            ItteCount += 1
                            sItteT(tNO)
                            Select Case Teach(tNO).iOPT.iNM(DD, HH)
                                Case 90, 91
                                    Teach(tNO).iOPT.iNM(DD, HH) = gintKihon.iNM(DD, HH)
                                    wT = gintKihon.iNM(DD, HH)
                                Case Else
                                    Teach(tNO).iOPT.iNM(DD, HH) = 90
                                    wT = 41
                            End Select
                            Call Picture1_Paint(Picture1)
                            tNO_Acopy = tNO
                            If gTeachAFLG = 1 Then
                                ' This branch repaints frmTeachA directly, where the JyuFLG 0
                                ' branch calls sfrmPaintALLnMe.
                                frmTeachA.Instance.frmTeachA_Paint(frmTeachA.Instance)
                            End If
                        End If


                    End If
                End If
            End If

        Catch ex As System.Exception

        End Try
        ' Only Exit Sub statements before Picture1MouseUpBusy is set leave early, and errors are swallowed by the
        ' Catch, so every later path reaches here and releases the guard.
        System.Windows.Forms.Application.DoEvents()
        ' The form is brought back to the front in case frmTEIAN or a message box covered it.
        Me.BringToFront()
        Picture1MouseUpBusy = False
    End Sub

    ''' <summary>
    ''' Works out the cell geometry and then paints each cell. First the background comes from ClsO.
    ''' With JyuFLG 1, mask marks, status borders, the cell's texts and an entry-count badge follow.
    ''' </summary>
    Public Sub Picture1_Paint(ByVal eventSender As Object)
        Dim wNUm As Integer
        Dim stZN As New TENAOSI.tblTEIAN
        Dim stKEKA As New AIgogo.tblHYOUKA
        Dim no As Integer
        Dim wStr As String

        ' pX and pY are the painted size of a cell: 91% of the column width and 82% of the row
        ' height. pXX and pYY are the full cell pitch taken from the client size. For example,
        ' Height 400 with gintHour 8 gives pY = 41.
        pX = Picture1.Width / gintDay * 0.91
        ' pXX and pYY are set before the ClsP exit below, so MouseUp still gets its divisors when
        ' nothing is drawn.
        pXX = Picture1.ClientSize.Width / gintDay
        pY = Picture1.Height / gintHour * 0.82
        pYY = Picture1.ClientSize.Height / gintHour
        ' The font is half the cell height turned from pixels to points, capped at pX/4.5. With pY
        ' 41 and pX 91, the result is 15.4, under the cap of 20.2.
        fonSZ = pY / 2 / 1.333
        If fonSZ > pX / 4.5 Then
            fonSZ = pX / 4.5
        End If
        ' fonSZW is the vertical offset of a cell's second text line.
        fonSZW = pY / 2
        ' A grid with no height (a window at its smallest) has no image to draw on.
        If Not ClsP(Picture1) Then Exit Sub
        Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1.Image)
        Dim DD, HH As Integer
        Dim X, Y As Single
        Dim jNO As Integer
        Dim cNo, lNo As Integer

        Picture1.Font = CFontSize(Picture1.Font, fonSZ)
        For DD = 1 To gintDay
            X = pXX * (DD - 1) + pXX * 0.05
            For HH = 1 To gintHour
                ' StatFLG is reset for each cell, so a border from fWatchJ or fWatchS belongs only
                ' to the cell being drawn.
                stKEKA.StatFLG = 0
                Y = pYY * (HH - 1) + pYY * 0.05

                no = Teach(tNO).iOPT.iNM(DD, HH)
                lNo = 0 : wNUm = 0
                ' Codes 90 and 91 are shown as ClsO entry 41, and 99 as 49.
                Select Case no
                    Case 90, 91 : no = 41
                    Case 99 : no = 49
                End Select
                If JyuFLG = 1 Then

                    ' In this view the entry's code decides the look instead. lNo is 1 for JUGYO
                    ' codes, 2 for Sentaku codes and 0 otherwise, and it feeds sItteModosiTZN
                    ' below. Codes 0–9 and 24–29 keep the earlier value of no.
                    Select Case InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1)
                        Case 0, 1, 2, 3
                        Case 4, 5, 6, 7, 8, 9
                        Case 10
                            no = 2 : lNo = 1
                        Case 11, 12, 13
                            no = 58 : lNo = 1
                        Case 20
                            no = 6 : lNo = 1
                        Case 21, 22, 23
                            no = 62 : lNo = 1
                        Case 24, 25, 26, 27, 28, 29
                        Case 30
                            no = 3 : lNo = 2
                        Case 31, 32, 33
                            no = 59 : lNo = 2
                        Case 40
                            no = 4 : lNo = 2
                        Case 41, 42, 43
                            no = 60 : lNo = 2
                        Case 90, 91
                            no = 41
                        Case 99
                            no = 49
                    End Select
                End If

                stZN.intDDD = DD
                stZN.intDHH = HH
                stZN.intJnum = InTeach2020(tNO).DDHH(DD)(HH).intJnum(1)
                stZN.intKnum = InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)
                stZN.intNum = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                stZN.intLEN = 1
                ' Occupied cells are scored. Codes 1–28 go through fWatchJ and the rest through
                ' fWatchS. wNUm flags the cell whose entry matches the current sjFlg and intSSJJ
                ' selection.
                If InTeach2020(tNO).DDHH(DD)(HH).intNum(0) > 0 Then
                    If InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1) > 0 And InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1) < 29 Then
                        stZN.intSJ = 1
                        Call fWatchJ(stZN, stKEKA)
                        If sjFlg = 1 And intSSJJ = InTeach2020(tNO).DDHH(DD)(HH).intNum(1) Then
                            wNUm = 1
                        End If
                    Else
                        stZN.intSJ = 2
                        Call fWatchS(stZN, stKEKA)
                        If sjFlg = 2 And intSSJJ = InTeach2020(tNO).DDHH(DD)(HH).intNum(1) Then
                            wNUm = 1
                        End If
                    End If
                End If
                PRcaMaker(ClsO(no), G, X, Y, pX, pY)
                If JyuFLG = 1 Then
                    ' Each mask marks the cell with a red POLNMaker call. The proposal mask uses
                    ' top-left to bottom-right, the teacher mask the other diagonal, and class and
                    ' lesson masks both use the horizontal midline.
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(DD, HH) > 0 Then
                        POLNMaker(G, X, Y, (X + pX + 1.333), (Y + pY + 1.333), RGB(255, 0, 0), 2)
                    End If
                    If (gintTeachMASK > 0 And Teach(tNO).optMASK > 0) Or fTeachMASKCheck(InTeach2020(tNO).DDHH(DD)(HH).intNum(1), InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1), InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)) Then
                        POLNMaker(G, (X + pX + 1.333), Y, (X), (Y + pY + 1.333), RGB(255, 0, 0), 2)
                    End If

                    If fClassMASKCheck(InTeach2020(tNO).DDHH(DD)(HH).intNum(1), InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1), InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)) Then
                        POLNMaker(G, (X + pX + 1.333), (Y + pY / 2), (X), (Y + pY / 2), RGB(255, 0, 0), 2)
                    End If
                    If fLessonMASKCheck(InTeach2020(tNO).DDHH(DD)(HH).intNum(1), InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1), InTeach2020(tNO).DDHH(DD)(HH).intKnum(1)) Then
                        POLNMaker(G, (X + pX + 1.333), (Y + pY / 2), (X), (Y + pY / 2), RGB(255, 0, 0), 2)
                    End If
                End If
                jNO = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                ' The result of sItteModosiTZN replaces no. When it is positive and gintItteView
                ' is set, the cell gets a blue PRLNMaker rectangle.
                no = sItteModosiTZN(lNo, jNO, 0, DD, HH, False, 0)

                If JyuFLG = 1 Then
                    If gintItteView > 0 And no > 0 Then
                        PRLNMaker(G, X, Y, (X + pX), (Y + pY), RGB(0, 0, 255), 2)
                    End If
                    ' StatFLG 4–6 gives a yellow rectangle and 7–9 a red one. These are shown only
                    ' when gintJOHOV is 0.
                    If gintJOHOV = 0 Then
                        Select Case stKEKA.StatFLG
                            Case 4, 5, 6
                                PRLNMaker(G, X, Y, (X + pX), (Y + pY), RGB(255, 240, 0), 2)
                            Case 7, 8, 9
                                PRLNMaker(G, X, Y, (X + pX), (Y + pY), RGB(255, 10, 0), 2)
                        End Select
                    End If
                    ' For codes above 29, intNum(1) is a Sentaku index, and its name and detail
                    ' are drawn on two lines. Otherwise it is a JUGYO index, and the lesson name
                    ' and class name are drawn. Each text uses its own colour only when its colour
                    ' flag is set.
                    If InTeach2020(tNO).DDHH(DD)(HH).intHOPT(1) > 29 Then
                        cNo = InTeach2020(tNO).DDHH(DD)(HH).intNum(1)
                        jNO = InTeach2020(tNO).DDHH(DD)(HH).intJnum(1)
                        If gintSColorFlg = 0 Then
                            ' An OLE colour of 0 is black, which is used whenever the colour flag
                            ' is 0.
                            Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(Sentaku(cNo).lngColor)
                        End If
                        wStr = fstrSSName(cNo, InTeach2020(tNO).DDHH(DD)(HH).intJnum(1), tNO, False, False)
                        PSTRMaker(X + 1.333, Y + 1.333, Picture1.Font, Picture1.ForeColor, G, wStr)
                        picPrnSentakuT(Picture1, cNo, InTeach2020(tNO).DDHH(DD)(HH).intJnum(1), 4, tNO, InTeach2020(tNO).DDHH(DD)(HH).intKnum(1), X + 1.333, (Y + fonSZW + 1.333), G)
                    Else
                        cNo = InTeach2020(tNO).DDHH(DD)(HH).intNum(1) '授業番号を求める
                        If gintLColorFlg = 0 Then
                            Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(JUGYO(cNo).CRLT(0).intL).lngColor)
                        End If
                        PSTRMaker(X + 1.333, Y + 1.333, Picture1.Font, Picture1.ForeColor, G, Trim(Lesson(JUGYO(cNo).CRLT(0).intL).strName)) '教科名
                        If gintCColorFlg = 0 Then
                            Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(JUGYO(cNo).CRLT(0).intC).lngColor)
                        End If
                        PSTRMaker(X + 1.333, (Y + fonSZW + 1.333), Picture1.Font, Picture1.ForeColor, G, Trim(Class_Renamed(JUGYO(cNo).CRLT(0).intC).strName)) 'クラス名
                    End If
                    ' ForeColor is reset to black so the count badge below is not drawn in the
                    ' last text colour.
                    Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    ' With gintOPTDBLV 0, a cell with more than one entry shows the count,
                    ' right-aligned in two characters, in a 60% font near the cell's right edge.
                    ' For example, 3 gives " 3". The font is restored afterwards.
                    If InTeach2020(tNO).DDHH(DD)(HH).intNum(0) > 1 And gintOPTDBLV = 0 Then
                        Dim fSIZE, tx, ty As Double
                        fSIZE = fonSZ
                        tx = pXX * DD - 20 - fonSZW
                        ty = pYY * (HH - 1) + fonSZW
                        Picture1.Font = CFontSize(Picture1.Font, fSIZE * 0.6)
                        PSTRMaker(tx, ty, Picture1.Font, Picture1.ForeColor, G, VB.Right("  " & InTeach2020(tNO).DDHH(DD)(HH).intNum(0), 2))
                        Picture1.Font = CFontSize(Picture1.Font, fSIZE)
                    End If
                    ' With gintOPTDBLV 1, filled strips are drawn along the right and bottom edges
                    ' and the count is written. A count above 9 is shown as "*".
                    If InTeach2020(tNO).DDHH(DD)(HH).intNum(0) > 1 And gintOPTDBLV = 1 Then
                        Dim str As String
                        PRFLMaker(G, X + pX, Y, (X + pX + 1.333), Y + pY + 1.333, RGB(0, 0, 0))
                        PRFLMaker(G, X, Y + pY, (X + pX + 1.333), Y + pY + 1.333, RGB(0, 0, 0))
                        str = Trim(InTeach2020(tNO).DDHH(DD)(HH).intNum(0))
                        If InTeach2020(tNO).DDHH(DD)(HH).intNum(0) > 9 Then
                            str = "*"
                        End If
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        PSTRMaker(pXX * DD - 20 - fonSZW, pYY * (HH - 1) + fonSZW, Picture1.Font, Picture1.ForeColor, G, str)
                    End If
                End If
                If wNUm > 0 And JyuFLG = 1 Then
                    PRLNMaker(G, X, Y, (X + pX), (Y + pY), RGB(255, 0, 240), 2)
                End If
            Next HH
        Next DD
        ' The Graphics is released before Refresh, so the finished image is shown.
        G.Dispose()
        Picture1.Refresh()
    End Sub
    ''' <summary>
    ''' Fills an entire picture box with the ClsO entry whose index is stored in the box's Tag.
    ''' </summary>
    Private Sub Picture2_Paint(ByVal eventSender As Object)
        Dim I As Integer
        I = eventSender.Tag
        Call ClsP(eventSender)
        Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(eventSender.Image)
        Call PRcaMaker(ClsO(I), G, 0, 0, eventSender.ClientRectangle.Width, eventSender.ClientRectangle.Height)
        G.Dispose()
    End Sub

    ''' <summary>
    ''' Enter commits the text through Text1_Leave. A double quote is stored as a single quote, and
    ''' one more character code is remapped. A code of 0 marks the key as handled.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13
                Call Text1_Leave(eventSender, New System.EventArgs())
            Case 34 : KeyAscii = 39
            Case &H8168S : KeyAscii = &H8166S
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

End Class

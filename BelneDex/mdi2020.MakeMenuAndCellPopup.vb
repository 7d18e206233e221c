Option Strict Off
Option Explicit On
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

#Region "作成と手直し"

    '作成（最初から）
    Public Sub menuSMake_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSMake.Click
        ' Mode 0 is the whole fSakusei run: every piece but the fixed ones is taken off first.
        BGIndex = 0
        frmTenall2.Instance.TimerP = True
        BGWork(AddressOf fSakusei)
    End Sub

    '作成（確定のみ）（確定＋選択授業のみ）（確定＋選択+連続授業のみ）
    Public Sub menuSMake2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        _menuSMake2_1.Click, _
        _menuSMake2_2.Click, _
        _menuSMake2_3.Click

        ' The clicked item's Tag is the fSakusei mode: 1 stops after the preparation (only the
        ' fixed pieces stay), 2 after the electives, 3 after the linked lessons.
        BGIndex = CInt(eventSender.Tag)
        frmTenall2.Instance.TimerP = True
        BGWork(AddressOf fSakusei)
    End Sub

    '作成（続き＋選択+連続授業のみ）
    Public Sub menuSMake3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSMake3.Click
        ' menuSMake3 is passed as the sender, so its Tag 4 (like 3, but the placed pieces are not
        ' taken off first) becomes BGIndex.
        menuSMake2_Click(menuSMake3, New System.EventArgs())
    End Sub

    '作成（続き　赤駒の自動振替）
    Public Sub menuSMake4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSMake4.Click
        ' BGIndex 0: fTudukiAK runs over all subjects, without frmMLessonSEL.
        BGIndex = 0
        frmTenall2.Instance.TimerP = True
        BGWork(AddressOf fTudukiAK)
    End Sub

    Private Sub menuMake_DropDownOpening(sender As Object, e As EventArgs) Handles menuMake.DropDownOpening
        ' --- 授業が未登録の時、作成・駒はずし・確定の使用不能

        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            menuMakes.Enabled = False
            menuchekSJ.Enabled = False
            menuKomaHazushi.Enabled = False
            menuSHITEIsousa.Enabled = False
            menuSHITEIssousa.Enabled = False
        Else
            menuMakes.Enabled = True
            menuchekSJ.Enabled = True
            menuKomaHazushi.Enabled = True
            menuSHITEIsousa.Enabled = True
            menuSHITEIssousa.Enabled = True
        End If
    End Sub

    '指定選択授業を駒入れ
    Public Sub menuSHITEIs6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIs6.Click
        If fSChoice(6) = 0 Then Exit Sub
        ' gintShiteFLG = 2 limits the run to the electives flagged in gintPrnOptSen and skips the
        ' regular lessons. It is cleared again for the runs that follow.
        gintShiteFLG = 2
        BGIndex = 0
        frmTenall2.Instance.TimerP = True
        BGWork()
        gintShiteFLG = 0
    End Sub

    '指定授業を駒入れ
    Public Sub menuSHITEI6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEI6.Click
        ' The teachers, subjects, classes and rooms are chosen in turn (frmAIT, frmAIL, frmAIC,
        ' frmAIR; each leaves a count of 0 when cancelled). gintShiteFLG = 1 then limits the run to
        ' the lessons and electives whose teacher, subject, class and room are all chosen (fJMatch,
        ' fSMatch). It is cleared again for the runs that follow.
        ReDim Preserve gintSELClass(gintClass + 1)
        ReDim Preserve gintSELRoom(gintRoom + 1)
        ReDim Preserve gintSELLesson(gintLesson + 1)
        ReDim Preserve gintSELTeach(gintTeach + 1)
        gintSELTeach(0).iNum = 0
        frmAIT.Instance.ShowDialog(Me)
        If gintSELTeach(0).iNum = 0 Then Exit Sub
        gintSELLesson(0).iNum = 0
        frmAIL.Instance.ShowDialog(Me)
        If gintSELLesson(0).iNum = 0 Then Exit Sub
        gintSELClass(0).iNum = 0
        frmAIC.Instance.ShowDialog(Me)
        If gintSELClass(0).iNum = 0 Then Exit Sub
        gintSELRoom(0).iNum = 0
        frmAIR.Instance.ShowDialog(Me)
        If gintSELRoom(0).iNum = 0 Then Exit Sub
        gintShiteFLG = 1
        BGIndex = 0
        frmTenall2.Instance.TimerP = True
        BGWork()
        gintShiteFLG = 0
    End Sub

    '指定授業を確定授業に
    Public Sub menuSHITEI3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEI3.Click
        sShiteiJ(3)
    End Sub

    '指定授業を確定解除
    Public Sub menuSHITEI4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEI4.Click
        sShiteiJ(4)
    End Sub

    '指定授業を駒はずし
    Public Sub menuSHITEI5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEI5.Click
        sShiteiJ(5)
    End Sub

    '指定選択授業を確定授業に
    Public Sub menuSHITEIs3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIs3.Click
        sShiteiS(3)
    End Sub

    '指定選択授業を確定解除
    Public Sub menuSHITEIs4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIs4.Click
        sShiteiS(4)
    End Sub

    '指定選択授業を駒はずし
    Public Sub menuSHITEIs5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIs5.Click
        sShiteiS(5)
    End Sub

    ''' <summary>
    ''' The lessons ticked in frmJyuSen (prin.gintPrnOptJyu) are fixed (iFLG 3: placed 10–13 become
    ''' 20–23), unfixed (4: 20–23 become 10–13) or taken off the timetable (5: sOutJ).
    ''' </summary>
    Private Sub sShiteiJ(ByVal iFLG As Integer)
        Dim j, i As Integer

        If gintJyugyo = 0 Then
            MsgBox("登録されている授業がありません", MsgBoxStyle.Information, "授業未登録")
            Exit Sub
        End If
        If frmJyuSen.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        If prin.gintPrnOptJyu(0).iNum = 0 Then Exit Sub

        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        For j = 1 To gintJyugyo
            If prin.gintPrnOptJyu(j).FLG = 1 Then
                sItteJ(j)
                If iFLG = 5 Then
                    komaCHK.sOutJ(j)
                Else
                    For i = 1 To JUGYO(j).numMAX
                        If JUGYO(j).intDnum(i) > 0 And JUGYO(j).intHnum(i) > 0 Then
                            If iFLG = 3 And JUGYO(j).intHOPT(i) >= 10 And JUGYO(j).intHOPT(i) <= 13 Then
                                JUGYO(j).intHOPT(i) = JUGYO(j).intHOPT(i) + 10
                            ElseIf iFLG = 4 And JUGYO(j).intHOPT(i) >= 20 And JUGYO(j).intHOPT(i) <= 23 Then
                                JUGYO(j).intHOPT(i) = JUGYO(j).intHOPT(i) - 10
                            End If
                        End If
                    Next i
                End If
            End If
        Next j

        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Same for the electives ticked in frmSChoicee (gintPrnOptSen): 30–33 and 40–43, and
    ''' sJOutSen over all slots for iFLG 5.
    ''' </summary>
    Private Sub sShiteiS(ByVal iFLG As Integer)
        Dim j, i As Integer

        If fSChoice(iFLG) = 0 Then Exit Sub

        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        For j = 1 To gintSJyugyo
            If gintPrnOptSen(j).FLG = 1 Then
                sItteS(j)
                If iFLG = 5 Then
                    komaCHK.sJOutSen(j, 1, Sentaku(j).numMAX, 2)
                Else
                    For i = 1 To Sentaku(j).numMAX
                        If Sentaku(j).intDnum(i) > 0 And Sentaku(j).intHnum(i) > 0 Then
                            If iFLG = 3 And Sentaku(j).intHOPT(i) >= 30 And Sentaku(j).intHOPT(i) <= 33 Then
                                Sentaku(j).intHOPT(i) = CShort(Sentaku(j).intHOPT(i) + 10)
                            ElseIf iFLG = 4 And Sentaku(j).intHOPT(i) >= 40 And Sentaku(j).intHOPT(i) <= 43 Then
                                Sentaku(j).intHOPT(i) = CShort(Sentaku(j).intHOPT(i) - 10)
                            End If
                        End If
                    Next i
                End If
            End If
        Next j

        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Opens frmSChoicee in mode iFLG (3 to 6; 5 and 6 strike out the electives with nothing to
    ''' remove or to place) and returns how many electives were ticked, 0 when cancelled.
    ''' </summary>
    Private Function fSChoice(ByVal iFLG As Integer) As Integer
        If gintSJyugyo = 0 Then
            MsgBox("登録されている選択・合同・展開・ＴＴ授業がありません", MsgBoxStyle.Information, "選択授業未登録")
            Return 0
        End If
        giSChoiceFLG = iFLG
        ' frmSChoicee writes FLG for electives 1 to gintSJyugyo, and the array may still be sized
        ' for another list.
        ReDim gintPrnOptSen(gintSJyugyo + 1)
        frmSChoicee.Instance.ShowDialog(Me)
        Return gintPrnOptSen(0).iNum
    End Function

    '全授業を確定授業に
    Public Sub menuSHITEIA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIA.Click
        sKakuteiALL(1)
    End Sub

    '全授業を確定解除
    Public Sub menuSHITEIB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIB.Click
        sKakuteiALL(2)
    End Sub

    '単駒すべて確定解除
    Public Sub menuSHITEIC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menuSHITEIC.Click
        sKakuteiALL(3)
    End Sub

    ''' <summary>
    ''' Fixes (iFLG 1) or unfixes (2) every placed piece, or unfixes only the single regular pieces
    ''' (3: HOPT 20, as menuHAZUSHIT takes only 10). Masked pieces are skipped with the tests of
    ''' menuHAZUSHIZ_Click.
    ''' </summary>
    Private Sub sKakuteiALL(ByVal iFLG As Integer)
        Dim i, j, ii As Integer
        Dim gintHutuMATI As Integer = 0

        TesuCNT = TesuCNT + 1
        '最初の手数に設定
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        If iFLG <> 3 Then sItteS(0)
        sItteJ(0)

        Try
            If iFLG <> 3 Then
                For j = 0 To gintSJyugyo
                    For ii = 1 To Sentaku(j).numMAX
                        If Sentaku(j).intDnum(ii) > 0 And Sentaku(j).intHnum(ii) > 0 Then
                            If fMaskS(j, ii) = 1 Then
                                gintHutuMATI = 1
                            ElseIf iFLG = 1 And Sentaku(j).intHOPT(ii) >= 30 And Sentaku(j).intHOPT(ii) <= 33 Then
                                Sentaku(j).intHOPT(ii) = CShort(Sentaku(j).intHOPT(ii) + 10)
                            ElseIf iFLG = 2 And Sentaku(j).intHOPT(ii) >= 40 And Sentaku(j).intHOPT(ii) <= 43 Then
                                Sentaku(j).intHOPT(ii) = CShort(Sentaku(j).intHOPT(ii) - 10)
                            End If
                        End If
                    Next
                Next
            End If

            For i = 0 To gintJyugyo
                For ii = 1 To JUGYO(i).numMAX
                    If JUGYO(i).intDnum(ii) > 0 And JUGYO(i).intHnum(ii) > 0 Then
                        If fMaskJ(i, ii) = 1 Then
                            gintHutuMATI = 1
                        ElseIf iFLG = 1 And JUGYO(i).intHOPT(ii) >= 10 And JUGYO(i).intHOPT(ii) <= 13 Then
                            JUGYO(i).intHOPT(ii) = JUGYO(i).intHOPT(ii) + 10
                        ElseIf iFLG = 2 And JUGYO(i).intHOPT(ii) >= 20 And JUGYO(i).intHOPT(ii) <= 23 Then
                            JUGYO(i).intHOPT(ii) = JUGYO(i).intHOPT(ii) - 10
                        ElseIf iFLG = 3 And JUGYO(i).intHOPT(ii) = 20 Then
                            JUGYO(i).intHOPT(ii) = 10
                        End If
                    End If
                Next
            Next

            Call sJSSETALL(True)

            Call sfrmPaintALL()

            If gintHutuMATI = 1 Then
                If iFLG = 1 Then
                    MsgBox("マスクされた授業は確定授業にできませんでした。オプションのマスクを無効にしてから作業して下さい", MsgBoxStyle.Information, "マスクが有効です")
                Else
                    MsgBox("マスクされた授業は確定解除できませんでした。オプションのマスクを無効にしてから作業して下さい", MsgBoxStyle.Information, "マスクが有効です")
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ' The mask tests of menuHAZUSHIT_Click / menuHAZUSHIZ_Click for slot ii: 1 when masked.
    Private Function fMaskJ(ByVal i As Integer, ByVal ii As Integer) As Integer
        fMaskJ = 0
        ''学級のマスク
        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(JUGYO(i).intDnum(ii), JUGYO(i).intHnum(ii)) > 0 Then fMaskJ = 1
        '先生のマスク
        If gintTeachMASK = 1 Then
            If Teach(JUGYO(i).CRLT(0).intT).optMASK = 1 Then fMaskJ = 1
        End If
        If gintClassMASK = 1 Then
            If Class_Renamed(JUGYO(i).CRLT(0).intC).optMASK = 1 Then fMaskJ = 1
        End If
        If gintLessonMASK = 1 Then
            If Lesson(JUGYO(i).CRLT(0).intL).optMASK = 1 Then fMaskJ = 1
        End If
    End Function

    Private Function fMaskS(ByVal j As Integer, ByVal ii As Integer) As Integer
        Dim iii As Integer
        fMaskS = 0
        ''学級のマスク
        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(Sentaku(j).intDnum(ii), Sentaku(j).intHnum(ii)) > 0 Then fMaskS = 1
        For iii = 1 To Sentaku(j).intCRLTMAX
            If Mid(Sentaku(j).CRLT(iii).jFlg, ii, 1) = "○" Then
                '先生のマスク
                If gintTeachMASK = 1 Then
                    If Teach(Sentaku(j).CRLT(iii).intT).optMASK = 1 Then fMaskS = 1
                End If
                If gintClassMASK = 1 Then
                    If Class_Renamed(Sentaku(j).CRLT(iii).intC).optMASK = 1 Then fMaskS = 1
                End If
                If gintLessonMASK = 1 Then
                    If Lesson(Sentaku(j).CRLT(iii).intL).optMASK = 1 Then fMaskS = 1
                End If
            End If
        Next
    End Function

#End Region

#Region "コンテキストメニュー"

    '振替提案
    Public Sub pop1Huri_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Huri.Click
        pop1Teian(1)
    End Sub

    Public Sub pop1HuriK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1HuriK.Click
        pop1Huri_Click(pop1Huri, New System.EventArgs())
    End Sub

    '移動提案
    Public Sub pop1ido_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1ido.Click
        pop1Teian(2)
    End Sub

    Public Sub pop1idoK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1idoK.Click
        pop1ido_Click(pop1ido, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Opens frmTEIAN for the right-clicked piece TeMigi in TeachTeNaMode 1 (振替) or 2 (移動), as
    ''' frmTeachS does for TenaFLG 1 and 2. Fixed pieces only get the message.
    ''' </summary>
    Private Sub pop1Teian(ByVal iMode As Integer)
        Dim X As Integer
        Dim R As Integer = TeMigi.sDD
        Dim i As Integer = TeMigi.sHH
        Dim j As Integer = TeMigi.sCC
        Dim k As Integer = TeMigi.sRR
        Dim k2 As Integer = TeMigi.sLL
        Dim l As Integer = TeMigi.sTT

        If fPop1Mask(R, i, l, "提案") Then Exit Sub

        If j > 0 And (l > 0 Or gSPFlg = 5) And (k > 0 Or gSPFlg2 = 5) And k2 > 0 Then
            TeachTeNaMode = iMode
            tenaNUM = TeMigi.sJJ
            tenaJnum = TeMigi.sjNUM
            tenaKnum = TeMigi.sKnum
            ' tenaLen is the block length: the slots of the lesson that share its intJnum.
            Select Case TeMigi.sOPT
                Case 10, 11, 12, 13
                    TenaSJ = 1
                    tenaLen = 0
                    For X = 1 To JUGYO(tenaNUM).numMAX
                        If tenaJnum = JUGYO(tenaNUM).intJnum(X) Then tenaLen = tenaLen + 1
                    Next
                    TenaDD = R
                    TenaHH = i
                    frmTEIAN.Instance.Show(Me)
                Case 30, 31, 32, 33
                    TenaSJ = 2
                    tenaLen = 0
                    For X = 1 To Sentaku(tenaNUM).numMAX
                        If tenaJnum = Sentaku(tenaNUM).intJnum(X) Then tenaLen = tenaLen + 1
                    Next
                    TenaDD = R
                    TenaHH = i
                    frmTEIAN.Instance.Show(Me)
                Case 20, 21, 22, 23, 40, 41, 42, 43
                    If iMode = 1 Then
                        MsgBox("確定授業は振替提案できません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
                    Else
                        MsgBox("確定授業は移動提案できません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
                    End If
            End Select
        End If
    End Sub

    '駒はずし（この駒を削除 Pop1komaDel_Click からも呼ばれる）
    Public Sub pop1Hazusi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Hazusi.Click
        Dim R As Integer = TeMigi.sDD
        Dim i As Integer = TeMigi.sHH
        Dim j As Integer = TeMigi.sCC
        Dim k As Integer = TeMigi.sRR
        Dim k2 As Integer = TeMigi.sLL
        Dim l As Integer = TeMigi.sTT

        If fPop1Mask(R, i, l, "駒はずし") Then Exit Sub

        If j > 0 And (l > 0 Or gSPFlg = 5) And (k > 0 Or gSPFlg2 = 5) And k2 > 0 Then
            ' TsjOut takes its own undo step. The piece stays a remaining piece.
            Select Case TeMigi.sOPT
                Case 10, 11, 12, 13, 30, 31, 32, 33
                    TsjOut(l, R, i, 1)
                Case 20, 21, 22, 23, 40, 41, 42, 43
                    MsgBox("確定授業は駒はずしできません。通常授業に変えてから作業して下さい", MsgBoxStyle.OkCancel, "確定授業です")
            End Select
            sfrmPaintALL()
        End If
    End Sub

    Public Sub pop1HazusiK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1HazusiK.Click
        pop1Hazusi_Click(pop1Hazusi, New System.EventArgs())
    End Sub

    ' The mask tests of pop1TuKaku_Click: True, after the message, when the piece is masked.
    Private Function fPop1Mask(ByVal R As Integer, ByVal i As Integer, ByVal l As Integer, ByVal strSousa As String) As Boolean
        If gintMASK.iNM(0, 0) = 1 And gintMASK.iNM(R, i) = 1 And R > 0 And i > 0 Then
            MsgBox("提案マスクが有効なため、" & strSousa & "できません", , "マスクされています")
            Return True
        End If
        If (gintTeachMASK > 0) And (Teach(l).optMASK > 0) Then
            MsgBox("先生マスクが有効なため、" & strSousa & "できません", , "マスクされています")
            Return True
        End If
        If fTeachMASKCheck(InTeach2020(l).DDHH(R)(i).intNum(1), InTeach2020(l).DDHH(R)(i).intHOPT(1), 0) <> 0 Then
            MsgBox("先生マスクが有効なため、" & strSousa & "できません", , "マスクされています")
            Return True
        End If
        Return False
    End Function

    '授業設定を開く（pop2Jyugyou_Click からも呼ばれる）
    Public Sub pop1Jyugyou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Jyugyou.Click
        Try
            ' sSJ 1 is a regular lesson, shown at its row sJJ of the lesson editor; 2 is an
            ' elective, chosen by sJJ in the elective editor's group list.
            If TeMigi.sSJ = 1 Then
                frmJyugyo.Instance.Show()
                frmJyugyo.Instance.BringToFront()
                frmJyugyo.Instance.WindowState = FormWindowState.Normal
                If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                    frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = TeMigi.sJJ
                End If
            ElseIf TeMigi.sSJ = 2 Then
                frmSJyugyo.Instance.Show()
                frmSJyugyo.Instance.BringToFront()
                frmSJyugyo.Instance.WindowState = FormWindowState.Normal
                System.Windows.Forms.Application.DoEvents()
                frmSJyugyo.Instance.ComboS.SelectedIndex = TeMigi.sJJ
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub pop1JyugyouK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1JyugyouK.Click
        pop1Jyugyou_Click(pop1Jyugyou, New System.EventArgs())
    End Sub

    '自習監督を設定
    Public Sub pop1Jisyu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Jisyu.Click
        ' The right-clicked cell goes to frmJiTeachSEL in the Jisyu fields, as frmKMKakikae hands
        ' them on. Its 設定 button runs subMakeJisyu: sSJ 0 (an empty class cell) gets a new 補充
        ' lesson, 1 and 2 get the chosen teacher for that period.
        If TeMigi.sCC > 0 And TeMigi.sDD > 0 And TeMigi.sHH > 0 Then
            JisyuTT = TeMigi.sTT
            JisyuCC = TeMigi.sCC
            JisyuLL = TeMigi.sLL
            JisyuRR = TeMigi.sRR
            JisyuSJ = TeMigi.sSJ
            JisyuJNO = TeMigi.JNO
            JisyuJJ = TeMigi.sJJ
            JisyuJnum = TeMigi.sjNUM
            JisyuKnum = TeMigi.sKnum
            JisyuHOPT = TeMigi.sOPT
            JisyuHH = TeMigi.sHH
            JisyuDD = TeMigi.sDD

            frmJiTeachSEL.Instance.ShowDialog(Me)
        End If
    End Sub

    '駒書き換え（スクールパックのみ表示）
    Public Sub pop1Kakikae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop1Kakikae.Click
        ' frmKMKakikae reads the picked piece from TeDDS and rewrites it when it closes.
        frmKMKakikae.Instance.ShowDialog(Me)
    End Sub

    Public Sub pop2Kakikae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pop2Kakikae.Click
        pop1Kakikae_Click(pop1Kakikae, New System.EventArgs())
    End Sub

#End Region

End Class

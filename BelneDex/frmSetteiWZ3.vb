' Edits a grid of marks in gintJDEL, one per day and hour, where each cell cycles through 0, 1
' (行事) and 2 (授業カット), and then writes those marks into the shared timetable arrays. A click on the
' main grid changes one cell, and a click on the day or hour header changes a whole column or row.
' Each change redraws the affected cells with the cell geometry that Picture1_Paint computes, so
' Picture1_Paint has to run before any click is handled. Command4 then finds or adds a Lesson and
' a Sentaku entry for the 行事, confirms through frmSName, removes pieces that collide with marked
' cells and stores the new cells. SFin keeps the change handlers idle until the load routine has
' filled the controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmSetteiWZ3
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Mark grid indexed (day, hour) from 1: 0 is unmarked, 1 is 行事 and 2 is 授業カット. It belongs to
    ''' this form instance, so each new instance starts with an empty grid.
    ''' </summary>
    Dim gintJDEL As New tbl1416(True)
    Dim L2 As Short
    Dim l0 As Short
    Dim L1 As Short
    Dim L3 As Short
    Dim JNO As Short
    Dim Jnum As Short
    ''' <summary>
    ''' Xsize and Ysize are the drawn cell size, XOsize and YOsize the cell pitch, and XGsize and
    ''' YGsize the offset that centres a cell in its pitch. Picture1_Paint sets all six, and every
    ''' click and redraw routine reads them.
    ''' </summary>
    Dim Xsize As Single
    Dim Ysize As Single
    Dim XOsize As Single
    Dim YOsize As Single
    Dim XGsize As Single
    Dim YGsize As Single
    ''' <summary>
    ''' Index in Sentaku of the chosen 行事 entry, or 0 when there is none. ComboS falls back to this
    ''' index when a non-行事 entry is picked.
    ''' </summary>
    Dim iGYFlg As Short
    ''' <summary>
    ''' Set on mouse-down over a header strip and cleared on mouse-up, so a header toggles only when
    ''' the press also began on it.
    ''' </summary>
    Dim iMBDown As Short
    ''' <summary>
    ''' Stays False while the load routine fills the controls, so ComboS_TextChanged and
    ''' Option1_CheckedChanged ignore the changes that setup causes.
    ''' </summary>
    Dim SFin As Boolean = False
    Private Shared _instance As frmSetteiWZ3

    ''' <summary>
    ''' Returns one shared form and builds a new one when none exists yet or the previous one has
    ''' been disposed, which Close does to a form shown modelessly.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmSetteiWZ3
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSetteiWZ3()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Fills ComboS so that item i stands for Sentaku(i), with item 0 as the "参照しない" entry. It also
    ''' sets iGYFlg to the highest index whose JName(0) is "行事", or to 0 if there is none.
    ''' </summary>
    Private Sub SentakuCHG()

        Dim i_Renamed As Integer
        iGYFlg = 0
        ComboS.Enabled = False
        ComboS.Items.Clear()
        ComboS.Items.Insert(0, "参照しない")

        If gintSJyugyo > 0 Then

            ' CShort of a True comparison is -1 in VB, so the last entry is left out when
            ' gintSNameSFlg is 0. With gintSJyugyo = 5 the loop covers 1 to 4 in that case and 1
            ' to 5 otherwise.
            For i_Renamed = 1 To gintSJyugyo + CShort(gintSNameSFlg = 0)
                ComboS.Items.Insert(i_Renamed, Trim(Sentaku(i_Renamed).strName))
                If Trim(Sentaku(i_Renamed).JName(0)) = "行事" Then
                    iGYFlg = i_Renamed
                End If
            Next
        End If
        ComboS.SelectedIndex = 0
        ComboS.Visible = True
        ComboS.Enabled = True
    End Sub

    ''' <summary>
    ''' Only 行事 entries may be chosen. Any other pick, including item 0 when Sentaku(0) is not a 行事,
    ''' shows an error and returns to the last valid index kept in iGYFlg.
    ''' </summary>
    Private Sub ComboS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboS.TextChanged
        If SFin = False Then Exit Sub
        If Sentaku(ComboS.SelectedIndex).JName(0) <> "行事" Then
            MsgBox("行事を選択してください。行事以外は指定できません。", MsgBoxStyle.Critical, "行事以外が選択されています")
            ComboS.SelectedIndex = iGYFlg
        Else
            iGYFlg = ComboS.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Closes without saving: this form writes the shared timetable arrays only in Command4_Click.
    ''' The main window is re-enabled before the form closes.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Hide()
        mdi2020.Instance.Enabled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears every mark back to 0 and repaints the whole grid. The shared arrays are not touched.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        '入力された行事
        Dim iD, iH As Short

        For iD = 1 To gintDay
            For iH = 1 To gintHour
                gintJDEL.iNM(iD, iH) = 0
            Next
        Next
        Picture1_Paint()

    End Sub

    ''' <summary>
    ''' Registers the marked cells. It requires a name, counts the 1 and 2 marks, saves the undo
    ''' counters, finds or creates a Lesson and a Sentaku 行事 entry, and confirms through frmSName.
    ''' It then strips pieces that collide with marked cells and writes the new cells. If the dialog
    ''' is cancelled, TesuCNT, ItteCount and ItteCountMAX are restored from the values saved here.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Dim L, i_Renamed, J, K, Lno, Jnum As Short
        Dim lt, [iS], nstart As Short
        Dim GT, ii, JT, KT, iL, M_Sve, k9, Kmax, ik As Short
        Dim iS1, i895 As Short
        Dim iD, iH, iD2, iH2 As Short
        Dim TTCh As Short
        Dim GHh, GYm, GYk, GYk2, gyct, iHz As Short

        If Trim(Text1.Text) = "" Then
            MsgBox("行事名を入力してください", MsgBoxStyle.Critical, "行事の名称が必要です")
            Exit Sub
        End If

        '選択された行事・授業カットの数を数える
        Dim GYCnt, GyouJyouCnt, GyouJyouCntM As Short
        ' GYCnt counts 行事 cells and becomes numMAX of a new entry; GyouJyouCnt counts 授業カット cells.
        ' Marking only cut cells, with no 行事 cell, goes ahead only after the user confirms.
        GYCnt = 0
        GyouJyouCnt = 0
        For iD = 1 To gintDay
            For iH = 1 To gintHour
                If gintJDEL.iNM(iD, iH) = 1 Then GYCnt = GYCnt + 1
                If gintJDEL.iNM(iD, iH) = 2 Then GyouJyouCnt = GyouJyouCnt + 1
            Next iH
        Next iD
        If GYCnt = 0 And GyouJyouCnt = 0 Then
            MsgBox("行事の時間をクリックして設定してください", MsgBoxStyle.Critical, "行事時間の指定がありません")
            Exit Sub
        End If
        If GYCnt = 0 And GyouJyouCnt > 0 Then
            '行事の指定がなく、GyouJyouCnt>0なので授業カットのみの設定を確認する。
            '［いいえ］なら処理中止
            If MsgBox("行事時間の指定が有りません。授業カットのみ設定しますか？", MsgBoxStyle.YesNo, "行事時間の指定がありません") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If


        ' From here on, a runtime error moves straight to the next statement instead of stopping
        ' the registration part way through.
        On Error Resume Next

        ' The counters are saved before the increments below, so both return paths can put them
        ' back exactly.
        Dim GTh, KTh, GKM As Short
        GTh = TesuCNT
        KTh = ItteCount
        GKM = ItteCountMAX

        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        ' 一手戻し（戻り地点）設定
        sItteK()
        ' These calls come before any Lesson, Sentaku or class and teacher grid is changed below.
        sItteJ(0)
        sItteS(0)

        ' Reuses a Lesson whose trimmed name equals the entered name. If none matches, Lno stays 0
        ' and a new Lesson is appended at index gintLesson + 1.
        For L = 1 To gintLesson
            If Trim(Lesson(L).strName) = Trim(Text1.Text) Then
                Lno = L
                Exit For
            End If
        Next L
        If Lno = 0 Then
            sItteL(0)
            gintLesson = gintLesson + 1
            Lno = gintLesson
            Lesson(Lno) = Lesson(0).Clones()
            ' These arrays are kept one slot longer than the count, so the next append finds its
            ' index already allocated.
            ReDim Preserve Lesson(gintLesson + 1)
            ReDim Preserve InLesson2020(gintLesson + 1)
            ReDim Preserve InLesson2020(gintLesson + 1)
            On Error Resume Next
            Lesson(gintLesson) = New tblLesson(True)
            Lesson(gintLesson).intNum = gintLesson
            Lesson(gintLesson).strName = Trim(Text1.Text)
            Lesson(gintLesson).strName1 = Trim(Text1.Text)
            Lesson(gintLesson).strName2 = Trim(Text1.Text)
            Lesson(gintLesson).strsCHOOL = gstrGakkoFLG
            Lesson(gintLesson).intLEN = 1
            Lesson(gintLesson).iOPT.iNM = gintKihon.iNM.Clone
            InLesson2020(gintLesson) = New TblIN2020(True)
        End If
        gintUpdateFlg = 1

        ' Option1(0) appends a new Sentaku entry for this 行事. Otherwise the entry at iGYFlg,
        ' chosen in ComboS, is reused, and only its 行事 markers and the gstrSNAME names are
        ' refreshed.
        If Option1(0).Checked = True Then

            'NEW
            gintSJyugyo = gintSJyugyo + 1
            ReDim Preserve Sentaku(gintSJyugyo + 1)
            Sentaku(0).strName = ""
            Sentaku(0).strName1 = ""
            Sentaku(0).strName2 = ""

            Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
            Sentaku(gintSJyugyo).intNum = gintSJyugyo
            Sentaku(gintSJyugyo).iOPT = gintKihon.iNM.Clone
            Sentaku(gintSJyugyo).strName = Trim(Text1.Text)
            Sentaku(gintSJyugyo).strName1 = Trim(Text1.Text)
            Sentaku(gintSJyugyo).strName2 = Trim(Text1.Text)
            Sentaku(gintSJyugyo).JName(0) = "行事"
            Sentaku(gintSJyugyo).JName1(0) = "行事"
            Sentaku(gintSJyugyo).JName2(0) = "行事"
            Sentaku(gintSJyugyo).numMAX = GYCnt
            Sentaku(gintSJyugyo).JName(1) = Trim(Text1.Text)
            Sentaku(gintSJyugyo).JName1(1) = Trim(Text1.Text)
            Sentaku(gintSJyugyo).JName2(1) = Trim(Text1.Text)

            ' The first piece links to lesson Lno through CRLT(1).intL and gets intHOPT 40, the
            ' same code the placement loop below gives a lone 行事 cell.
            Sentaku(gintSJyugyo).intHOPT(1) = 40
            Sentaku(gintSJyugyo).intJnum(1) = 1
            Sentaku(gintSJyugyo).intKnum(1) = 1
            Sentaku(gintSJyugyo).CRLT(1).intL = Lno

            gstrSNAME = Trim(Sentaku(gintSJyugyo).strName)
            gstrSNAME1 = Trim(Sentaku(gintSJyugyo).strName1)
            gstrSNAME2 = Trim(Sentaku(gintSJyugyo).strName2)
            If gintSTANI <= 0 Or gintSTANI > 32 Then gintSTANI = 4
            ' gintSNameSS holds the Sentaku index that was used, and gintSNameSFlg is 9 on the
            ' new-entry path and 10 on the reuse path.
            gintSNameSS = gintSJyugyo
            gintSNameSFlg = 9

        Else
            'OLD
            Sentaku(iGYFlg).JName(0) = "行事"
            Sentaku(iGYFlg).JName1(0) = "行事"
            Sentaku(iGYFlg).JName2(0) = "行事"
            gstrSNAME = Trim(Sentaku(iGYFlg).strName)
            gstrSNAME1 = Trim(Sentaku(iGYFlg).strName1)
            gstrSNAME2 = Trim(Sentaku(iGYFlg).strName2)
            gintSNameSS = iGYFlg
            gintSNameSFlg = 10

        End If

        gintSTANI = GYCnt '単位にも有効行事がある場合でも行事にも無理矢理登録するための修正
        ' GYOJIFLG is cleared before the dialog. Any other value afterwards sends control to the
        ' branch at the end that only restores the counters, and no piece is placed.
        GYOJIFLG = 0
        ' Any result other than OK calls sJSSETALL, restores the three counters and returns. The
        ' form stays open.
        If frmSName.Instance.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.OK Then
            sJSSETALL(False)
            TesuCNT = GTh
            ItteCount = KTh
            ItteCountMAX = GKM
            Exit Sub
        End If

        ' Resized to the current counts, so the selection flags can be read for every class,
        ' teacher, room and lesson index, including a lesson added above.
        ReDim Preserve gintSenClass(gintClass)
        ReDim Preserve gintSenTeach(gintTeach)
        ReDim Preserve gintSenRoom(gintRoom)
        ReDim Preserve gintSenLesson(gintLesson)

        If GYOJIFLG = 0 Then
            '行事処理

            '授業
            If gintJyugyo > 0 Then
                GT = gintJyugyo
                For J = 1 To GT
                    If JUGYO(J).numMAX > 0 Then
                        ' Walks the pieces from numMAX down to 1. A piece is unplaced only when
                        ' its cell is marked 1 or 2 and its class or teacher in CRLT(0) is
                        ' flagged.
                        For Jnum = JUGYO(J).numMAX To 1 Step -1
                            If gintJDEL.iNM(JUGYO(J).intDnum(Jnum), JUGYO(J).intHnum(Jnum)) > 0 And _
                            (gintSenClass(JUGYO(J).CRLT(0).intC).FLG = 1 Or _
                               gintSenTeach(JUGYO(J).CRLT(0).intT).FLG = 1) Then
                                '行事とかぶってるセルは駒はずし
                                JUGYO(J).intDnum(Jnum) = 0
                                JUGYO(J).intHnum(Jnum) = 0
                                K = JUGYO(J).intJnum(Jnum)
                                iS1 = JUGYO(J).intKnum(Jnum)

                                ' For these intHOPT codes, every piece with the same intJnum is
                                ' cleared as well, so the whole group goes and not only the
                                ' overlapping cell.
                                Select Case JUGYO(J).intHOPT(Jnum)
                                    Case 11, 12, 13, _
                                         21, 22, 23
                                        'ユニット数
                                        Kmax = JUGYO(J).numMAX
                                        For ik = 1 To Kmax
                                            If K = JUGYO(J).intJnum(ik) Then
                                                JUGYO(J).intDnum(ik) = 0
                                                JUGYO(J).intHnum(ik) = 0
                                            End If
                                        Next ik
                                End Select
                            End If
                        Next Jnum
                    End If
                Next J
            End If

            '選択科目
            If gintSJyugyo > 0 Then
                GT = gintSJyugyo
                For J = 1 To GT
                    ' Entries already marked "行事" are skipped, so a new event never unplaces an
                    ' earlier one.
                    If Sentaku(J).numMAX > 0 And Trim(Sentaku(J).JName(0)) <> "行事" Then
                        For Jnum = Sentaku(J).numMAX To 1 Step -1
                            lt = 0
                            ' A piece counts as affected when a CRLT row has "○" at position Jnum
                            ' of its jFlg and that row's class or teacher is flagged. For example,
                            ' piece 3 is checked against a row only if the third character of that
                            ' row's jFlg is "○".
                            For ii = 1 To Sentaku(J).intCRLTMAX
                                If Mid(Sentaku(J).CRLT(ii).jFlg, Jnum, 1) = "○" Then
                                    If gintSenClass(Sentaku(J).CRLT(ii).intC).FLG = 1 Or _
                                           gintSenTeach(Sentaku(J).CRLT(ii).intT).FLG = 1 Then
                                        lt = 1
                                        Exit For
                                    End If
                                End If
                            Next ii
                            If lt = 1 And _
                               gintJDEL.iNM(Sentaku(J).intDnum(Jnum), Sentaku(J).intHnum(Jnum)) > 0 Then
                                '行事とかぶってるセルは駒はずし
                                Sentaku(J).intDnum(Jnum) = 0
                                Sentaku(J).intHnum(Jnum) = 0
                                K = Sentaku(J).intJnum(Jnum)
                                iS1 = Sentaku(J).intKnum(Jnum)

                                ' Same group clearing as for JUGYO, here for intHOPT 31 to 33 and
                                ' 41 to 43.
                                Select Case Sentaku(J).intHOPT(Jnum)
                                    Case 31, 32, 33, _
                                         41, 42, 43
                                        'ユニット数
                                        Kmax = Sentaku(J).numMAX
                                        For ik = 1 To Kmax
                                            If K = Sentaku(J).intJnum(ik) Then
                                                Sentaku(J).intDnum(ik) = 0
                                                Sentaku(J).intHnum(ik) = 0
                                            End If
                                        Next ik
                                End Select
                            End If
                        Next Jnum
                    End If
                Next J
            End If
            ' On the new-entry path this is the entry appended above, otherwise the chosen entry.
            If Option1(0).Checked = True Then J = gintSJyugyo Else J = iGYFlg
            ' Sets the 行事 markers again on the target entry before its cells are written.
            Sentaku(J).JName(0) = "行事"
            Sentaku(J).JName1(0) = "行事"
            Sentaku(J).JName2(0) = "行事"
			Jnum = 0
			K = 0

			Dim ct As Short
			' sItteC and sItteT run for each flagged class and teacher before their iOPT grids are
			' changed below.
			For ct = 1 To gintClass
				If gintSenClass(ct).FLG = 1 Then sItteC(ct)
			Next

			Dim tct As Short
			For tct = 1 To gintTeach
				If gintSenTeach(tct).FLG = 1 Then sItteT(tct)
			Next

			' Walks the grid day by day, then hour by hour, and numbers the 行事 cells K = 1, 2, ...
			' in that order.
			For iD = 1 To gintDay
				For iH = 1 To gintHour
					If gintJDEL.iNM(iD, iH) = 1 Then
						K = K + 1
						Jnum = K
						' Hour 1 always starts a new group, because the previous hour belongs to
						' another day.
						If iH = 1 Then
							Sentaku(J).intDnum(K) = iD
							Sentaku(J).intHnum(K) = iH
							Sentaku(J).intJnum(K) = Jnum
							Sentaku(J).intKnum(K) = K
							Sentaku(J).intHOPT(K) = 40

						Else
							Sentaku(J).intDnum(K) = iD
							Sentaku(J).intHnum(K) = iH
							Sentaku(J).intJnum(K) = Jnum
							Sentaku(J).intKnum(K) = K

							Sentaku(J).intHOPT(K) = 40
							' Joins consecutive marked hours of one day into a group. The previous
							' piece becomes 41 if it was a lone 40 and 42 otherwise, and this
							' piece becomes 43 and takes the previous intJnum. For example, hours
							' 2, 3 and 4 of one day get codes 41, 42 and 43, all with the intJnum
							' of the first.
							If gintJDEL.iNM(iD, iH - 1) = 1 Then

								If Sentaku(J).intHOPT(K - 1) = 40 Then
									Sentaku(J).intHOPT(K - 1) = 41
								Else
									Sentaku(J).intHOPT(K - 1) = 42
								End If

								Sentaku(J).intHOPT(K) = 43
								Sentaku(J).intJnum(K) = Sentaku(J).intJnum(K - 1)
							End If

						End If
						' Each 行事 cell is set to 1 in gintKihon and in the iOPT grid of every
						' flagged class and teacher.
						gintKihon.iNM(iD, iH) = 1
						For ct = 1 To gintClass
							If gintSenClass(ct).FLG = 1 Then Class_Renamed(ct).iOPT.iNM(iD, iH) = 1
						Next
						For tct = 1 To gintTeach
							If gintSenTeach(tct).FLG = 1 Then Teach(tct).iOPT.iNM(iD, iH) = 1
						Next
					Else
						' A 授業カット cell sets the iOPT of flagged classes to 0 and of flagged
						' teachers to 90. gintKihon is left unchanged.
						If gintJDEL.iNM(iD, iH) = 2 Then
                            For ct = 1 To gintClass
                                If gintSenClass(ct).FLG = 1 Then Class_Renamed(ct).iOPT.iNM(iD, iH) = 0
                            Next
                            For tct = 1 To gintTeach
                                If gintSenTeach(tct).FLG = 1 Then Teach(tct).iOPT.iNM(iD, iH) = 90
                            Next
                        End If
                    End If
                Next iH
            Next iD

            sJSSETALL(False)
            ' Shows frmSJyugyo with the entry that was just written selected.
            frmSJyugyo.Instance.ComboS.SelectedIndex = J
            frmSJyugyo.Instance.Visible = True
            sfrmPaintALLnMe(Me)


        Else
            ' Reached when GYOJIFLG changed during the dialog; the counters are restored as on
            ' cancel.
            sJSSETALL(False)
            TesuCNT = GTh
            ItteCount = KTh
            ItteCountMAX = GKM
        End If

        ' The placement branch and the GYOJIFLG branch both end here. The cancel path has already
        ' returned with the form still open.
        mdi2020.Instance.Enabled = True
        Me.Close()
    End Sub

    Private Sub frmSetteiWZ3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Rebuilds the control arrays from the designer controls. Picture2 fills only slots 1, 7
        ' and 24, and its other slots stay Nothing.
        ReDim Label1(2)
        Label1(0) = _Label1_0
        Label1(1) = _Label1_1
        Label1(2) = _Label1_2

        ReDim Label3(2)
        Label3(0) = _Label3_0
        Label3(1) = _Label3_1
        Label3(2) = _Label3_2
        ReDim Option1(1)
        Option1(0) = _Option1_0
        Option1(1) = _Option1_1
        ReDim Picture2(24)
        Picture2(1) = _Picture2_1
        Picture2(7) = _Picture2_7
        Picture2(24) = _Picture2_24
        Me.Width = 340
        Me.Height = 414

        ' The reuse option is enabled only when SentakuCHG found a 行事 entry (iGYFlg > 0). Both
        ' branches start on the new-entry option with Text1 shown.
        SentakuCHG()
        If iGYFlg > 0 Then
            Option1(0).Enabled = True
            Option1(1).Enabled = True
            Option1(0).Checked = True
            Text1.Visible = True
            ComboS.Visible = False
        Else
            Option1(0).Checked = True
            Option1(0).Enabled = True
            Option1(1).Enabled = False
            Text1.Visible = True
            ComboS.Visible = False
        End If
        ' The handlers become active only from here, after the options and ComboS have been set.
        SFin = True

        ' Only the swatch for slot 24 is painted. Picture1_Paint runs here, before any grid click
        ' can arrive, because it sets the cell sizes the click handlers divide by.
        Picture2_Paint(Picture2(24))
        Picture1_Paint()
        PicY_Paint()
        PicJ_Paint()
        'メッセージbox追加
        If (MESfrmSetteiWZ3 = 0) Then
            gstrGuideMES(1) = "クリックして行事の時間と授業カットの時間を指定します。続けてクリックすると[行事]-[授業カット]-[通常時間割]の順に変更できます。" + vbCr _
                            + vbCr _
                            + "行事と授業カットの時間を指定したら「指定の行事を設定する」ボタンをクリックします。続いて対象の先生、クラスを指定します。" + vbCr _
                            + vbCr _
                            + "指定された先生の授業カット時間には先制禁制が設定され、指定されたクラスの授業カット時間は授業なしに設定されます。" + vbCr _
                            + vbCr _
                            + "行事は「選択合同展開ＴＴ授業」の確定授業として登録されます。" + vbCr _
                            + vbCr _
                            + "「一手戻し」で元に戻せます。"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0

            MESfrmSetteiWZ3 = 1
        End If

    End Sub


    ''' <summary>
    ''' Re-enables the main window however the form closes, including through the title-bar close
    ''' box.
    ''' </summary>
    Private Sub frmSetteiWZ3_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mdi2020.Instance.Enabled = True
    End Sub

    ''' <summary>
    ''' This event fires for both buttons when one is checked and the other unchecked; only the
    ''' newly checked one acts. Choosing reuse shows ComboS at iGYFlg, and choosing new shows Text1.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_1.CheckedChanged, _Option1_0.CheckedChanged
        If SFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Short = CShort(eventSender.Tag)
            If Option1(0).Checked = True Then
                ComboS.Visible = False
                Text1.Visible = True
            Else
                ComboS.SelectedIndex = iGYFlg
                ComboS.Visible = True
                Text1.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the release point to a cell, cycles its mark 0, 1, 2, 0, and redraws only that cell.
    ''' For example, a width of 600 with 6 days gives XOsize 100, so X = 250 gives iD = 3. A point
    ''' in the gap around a cell still maps to the cell whose pitch contains it.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim iD, iH As Short
        ' MouseButtons.Left is &H100000 and Right is &H200000, so this gives 1 for left and 2 for
        ' right.
        Dim iButton As Short = eventArgs.Button \ &H100000
        Dim iShift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        iD = Int(X / XOsize) + 1
        iH = Int(Y / YOsize) + 1

        ' Ignores releases before the image exists and outside the grid. A release at X equal to
        ' the full width gives gintDay + 1 and is ignored.
        If Picture1.Image Is Nothing = False AndAlso _
            iD > 0 AndAlso iH > 0 AndAlso iD <= gintDay AndAlso iH <= gintHour Then
            Select Case gintJDEL.iNM(iD, iH)
                Case 0
                    gintJDEL.iNM(iD, iH) = 1
                Case 1
                    gintJDEL.iNM(iD, iH) = 2
                Case 2
                    gintJDEL.iNM(iD, iH) = 0
            End Select
            Dim Cno As Short
            With System.Drawing.Graphics.FromImage(Picture1.Image)
                ' An unmarked cell shows the ClsO image chosen by gintKihon. A 1 uses ClsO(7), and
                ' a 2 uses ClsO(24) with a red cross drawn corner to corner.
                Cno = gintKihon.iNM(iD, iH)
                If gintJDEL.iNM(iD, iH) = 1 Then
                    Cno = 7
                ElseIf gintJDEL.iNM(iD, iH) = 2 Then
                    Cno = 24
                End If
                .DrawImage(ClsO(Cno), _
                     XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize, Xsize, Ysize)
                If Cno = 24 Then
                    .DrawLine(System.Drawing.Pens.Red, _
                              XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize, _
                              XOsize * (iD - 1) + XGsize + Xsize, YOsize * (iH - 1) + YGsize + Ysize)
                    .DrawLine(System.Drawing.Pens.Red, _
                              XOsize * (iD - 1) + XGsize + Xsize, YOsize * (iH - 1) + YGsize, _
                              XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize + Ysize)
                End If
                .Dispose()
            End With
            sfrmPaintALLnMe(Me)
            Picture1.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub
    ''' <summary>
    ''' Recomputes the cell geometry from the current size and redraws the whole grid. Each cell is
    ''' drawn at width/(gintDay+1), centred in a pitch of width/gintDay. For example, a width of 600
    ''' with 5 days gives Xsize 100, XOsize 120 and XGsize 10.
    ''' </summary>
    Private Sub Picture1_Paint()

        Dim iD, iH, No As Short

        ' Errors are skipped, so a failure in ClsP or a missing image leaves the grid partly drawn
        ' without raising.
        On Error Resume Next

        ClsP(Picture1)
        With System.Drawing.Graphics.FromImage(Picture1.Image)
            Xsize = Picture1.ClientRectangle.Width / (gintDay + 1)
            XOsize = Picture1.ClientRectangle.Width / gintDay
            XGsize = (XOsize - Xsize) / 2
            Ysize = Picture1.ClientRectangle.Height / (gintHour + 1)
            YOsize = Picture1.ClientRectangle.Height / gintHour
            YGsize = (YOsize - Ysize) / 2
            For iD = 1 To gintDay
                For iH = 1 To gintHour
                    No = gintKihon.iNM(iD, iH)
                    If gintJDEL.iNM(iD, iH) = 1 Then
                        No = 7
                    ElseIf gintJDEL.iNM(iD, iH) = 2 Then
                        No = 24
                    End If
                    .DrawImage(ClsO(No), _
                         XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize, Xsize, Ysize)
                    If No = 24 Then
                        .DrawLine(System.Drawing.Pens.Red, _
                                  XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize, _
                                  XOsize * (iD - 1) + XGsize + Xsize, YOsize * (iH - 1) + YGsize + Ysize)
                        .DrawLine(System.Drawing.Pens.Red, _
                                  XOsize * (iD - 1) + XGsize + Xsize, YOsize * (iH - 1) + YGsize, _
                                  XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize + Ysize)
                    End If
                Next
            Next
            .Dispose()
        End With
    End Sub


    ''' <summary>
    ''' Paints one legend swatch. The Tag gives both the Picture2 slot and the ClsO image, and slot
    ''' 24 also gets the red cross. The slot's Image first takes its BackgroundImage as the drawing
    ''' surface.
    ''' </summary>
    Private Sub Picture2_Paint(ByVal eventSender As System.Object)
        Dim Index As Short = CShort(eventSender.Tag)
        Picture2(Index).Image = Picture2(Index).BackgroundImage
        With System.Drawing.Graphics.FromImage(eventSender.Image)
            .DrawImage(ClsO(Index), 0, 0, Picture2(Index).ClientRectangle.Width, Picture2(Index).ClientRectangle.Height)
            If Index = 24 Then
                .DrawLine(System.Drawing.Pens.Red, 0, 0, Picture2(Index).ClientRectangle.Width, Picture2(Index).ClientRectangle.Height)
                .DrawLine(System.Drawing.Pens.Red, 0, Picture2(Index).ClientRectangle.Height, Picture2(Index).ClientRectangle.Width, 0)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Arms the hour strip for a release; see iMBDown.
    ''' </summary>
    Private Sub PicJ_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseDown
        Dim iButton As Short = eventArgs.Button \ &H100000
        Dim iShift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If Y >= 0 And Y <= PicJ.Height Then
            iMBDown = 1
        End If
    End Sub
    ''' <summary>
    ''' A right-button release does nothing. A left release toggles the whole hour row under the
    ''' pointer. For example, a height of 400 with 8 hours gives 50-pixel rows, so Y = 120 gives
    ''' Int(119 / 50) = 2, plus 1, which is hour 3.
    ''' </summary>
    Private Sub PicJ_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseUp
        Dim iButton As Short = eventArgs.Button \ &H100000
        Dim iShift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim iH As Short
        If iButton = 2 Then
            Exit Sub
        End If
        If iButton = 1 Then
            Dim Cno1 As Short
            Cno1 = 0

            If Y >= 0 And Y <= PicJ.Height And iMBDown = 1 Then
                iH = Int((Y - 1) / (PicJ.Height / gintHour)) + 1
                sGYOJICHGH(iH)
            End If
        End If
        ' The full repaint redraws the row with the edge-to-edge cross, replacing the inset cross
        ' that sGYOJICHGH drew.
        Picture1_Paint()
        iMBDown = 0
    End Sub

    ''' <summary>
    ''' Draws hour labels only when there are 1 to 16 hours. The glyph unit Ysizet is one twentieth
    ''' of a row height, capped at one twentieth of the strip width. wstart centres each label in
    ''' its row when the cap applies.
    ''' </summary>
    Private Sub PicJ_Paint()

        Dim iH As Short
        Dim Y0, Ysizeg, Ysizet As Single
        Dim wstart As Single
        '時間軸表示
        If gintHour > 0 And gintHour < 17 Then
            ClsP(PicJ)
            With System.Drawing.Graphics.FromImage(PicJ.Image)

                Ysizet = (PicJ.Height / gintHour) / 20
                Ysizeg = Ysizet
                If Ysizet > PicJ.Width / 20 Then
                    Ysizet = PicJ.Width / 20
                End If
                PicJ.Font = CFontSize(PicJ.Font, (Ysizet * 20) / 1.333!)
                For iH = 1 To gintHour
                    wstart = (Ysizeg * 20) * (iH - 1) + (Ysizeg - Ysizet) * 10
                    ' A label longer than one character, with room in the strip, shows its first
                    ' character and then either its second character or, when gintOBIFLG > 0, the
                    ' hour number. Otherwise a single character or the number is drawn.
                    If Len(gstrHour(iH)) > 1 And PicJ.Width - (32 * Ysizet) > 10 Then
                        Y0 = PicJ.Width - (32 * Ysizet)
                        .DrawString(VB.Left(gstrHour(iH), 1), PicJ.Font, System.Drawing.Brushes.Black, Y0, wstart)
                        Y0 = PicJ.Width - (19 * Ysizet)
                        If gintOBIFLG > 0 Then
                            .DrawString(iH, PicJ.Font, System.Drawing.Brushes.Black, Y0, wstart)
                        Else
                            .DrawString(Mid(gstrHour(iH), 2, 1), PicJ.Font, System.Drawing.Brushes.Black, Y0, wstart)
                        End If
                    Else
                        Y0 = PicJ.Width - 20 * Ysizet
                        If gintOBIFLG > 0 Then
                            .DrawString(iH, PicJ.Font, System.Drawing.Brushes.Black, Y0, wstart)
                        Else
                            .DrawString(VB.Left(gstrHour(iH), 1), PicJ.Font, System.Drawing.Brushes.Black, Y0, wstart)
                        End If
                    End If
                Next
            End With
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Arms the day strip for a release; see iMBDown.
    ''' </summary>
    Private Sub PicY_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseDown
        Dim iButton As Short = eventArgs.Button \ &H100000
        Dim iShift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If X >= 0 And X <= PicY.Width Then
            iMBDown = 1
        End If
    End Sub

    ''' <summary>
    ''' Works like the hour strip but by column: X picks the day using a day width of PicY.Width /
    ''' gintDay. Then the grid is repainted and sfrmPaintALL is called.
    ''' </summary>
    Private Sub PicY_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseUp
        Dim iButton As Short = eventArgs.Button \ &H100000
        Dim iShift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If iButton = 2 Then Exit Sub
        Dim iD As Short
        If iButton = 1 Then
            Dim Cno1 As Short
            Cno1 = 0
            If X >= 0 And X <= PicY.Width And iMBDown = 1 Then
                iD = Int((X - 1) / (PicY.Width / gintDay)) + 1
                sGYOJICHGY(iD)
            End If
        End If
        iMBDown = 0
        Picture1_Paint()
        sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Draws day labels only when there are 1 to 12 days and gintOBIFLG &lt;= 0. With gintOBIFLG
    ''' &gt; 0 the fonts are still set, but the loop draws nothing.
    ''' </summary>
    Private Sub PicY_Paint()

        Dim iD As Short
        Dim Xsizeg, Xsizet, xstart, ystart As Single

        ClsP(PicY)
        With System.Drawing.Graphics.FromImage(PicY.Image)

            If gintDay <= 12 And gintDay > 0 Then
                Xsizet = PicY.Width / gintDay
                Xsizet = Xsizet / 20
                Xsizeg = Xsizet
                If Xsizet > PicY.Height / 20 Then
                    Xsizet = PicY.Height / 20
                End If
                PicY.Font = CFontSize(PicY.Font, (Xsizet * 20) / 1.333!)
                ystart = PicY.Height - 20 * Xsizet
                If gintOBIFLG > 0 Then
                    If gintHour * gintDay > 99 Then
                        PicY.Font = CFontSize(PicY.Font, Xsizet * 0.6 * 20)
                        ystart = PicY.Height - 14 * Xsizet
                    End If
                End If
                For iD = 1 To gintDay
                    xstart = Xsizeg * 20 * (iD - 1) + (Xsizeg - Xsizet) * 10
                    If gintOBIFLG <= 0 Then
                        ' A label starting with a weekday character shows that one character
                        ' centred. Any other label shows its first three characters, starting 10
                        ' pixels into the column.
                        Select Case VB.Left(gstrDay(iD), 1)
                            Case "月", "火", "水", "木", "金", "土", "日"
                                .DrawString(VB.Left(gstrDay(iD), 1), PicY.Font, System.Drawing.Brushes.Black, xstart, ystart)
                                GoTo LENext2
                        End Select

                        xstart = Xsizeg * 20 * (iD - 1) + 10
                        .DrawString(VB.Left(gstrDay(iD), 3), PicY.Font, System.Drawing.Brushes.Black, xstart, ystart)
                    End If
LENext2:
                Next
            End If

        End With

    End Sub
    ''' <summary>
    ''' Toggles a whole day column, with the first marked hour from the top deciding the new state
    ''' for every hour. If none is marked, every hour becomes 1; a first 1 makes every hour 2; a
    ''' first 2 clears them all. A mixed column therefore becomes uniform: marks 0, 2, 1 give wF =
    ''' 2, and all three become 0.
    ''' </summary>
    Private Sub sGYOJICHGY(ByRef iD As Short)
        Dim iH As Short
        Dim wF, No As Short

        wF = 0
        For iH = 1 To gintHour
            If gintJDEL.iNM(iD, iH) = 1 Then
                wF = 1
                Exit For
            ElseIf gintJDEL.iNM(iD, iH) = 2 Then
                wF = 2
                Exit For
            End If
        Next iH
        ' Creates the grid image if it does not exist yet, so the drawing below has a target.
        If Picture1.Image Is Nothing = True Then
            ClsP(Picture1)
        End If
        Dim gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1.Image)

        For iH = 1 To gintHour
            Select Case wF
                Case 0
                    gintJDEL.iNM(iD, iH) = 1
                Case 1
                    gintJDEL.iNM(iD, iH) = 2
                Case 2
                    gintJDEL.iNM(iD, iH) = 0
            End Select

            No = gintKihon.iNM(iD, iH)
            If gintJDEL.iNM(iD, iH) = 1 Then
                No = 7
            ElseIf gintJDEL.iNM(iD, iH) = 2 Then
                No = 24
            End If

            gr.DrawImage(ClsO(No), _
                    XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize, Xsize, Ysize)
            ' This cross is drawn inset from the cell edges; the caller's full repaint straight
            ' afterwards replaces it.
            If No = 24 Then
                gr.DrawLine(System.Drawing.Pens.Red, _
                XOsize * (iD - 1) + XGsize + 10, YOsize * (iH - 1) + YGsize + 11, _
                XOsize * (iD - 1) + XGsize + Xsize - 10, YOsize * (iH - 1) + YGsize + Ysize - 10)
                gr.DrawLine(System.Drawing.Pens.Red, _
                XOsize * (iD - 1) + XGsize + Xsize - 10, YOsize * (iH - 1) + YGsize + 11, _
                XOsize * (iD - 1) + XGsize + 10, YOsize * (iH - 1) + YGsize + Ysize - 10)
            End If
        Next iH
        gr.Dispose()

    End Sub
    ''' <summary>
    ''' Same toggle as sGYOJICHGY, applied to one hour across all days, with the first marked day
    ''' from the left deciding the new state.
    ''' </summary>
    Private Sub sGYOJICHGH(ByRef iH As Short)
        Dim iD As Short
        Dim wF, No As Short

        wF = 0
        For iD = 1 To gintDay
            If gintJDEL.iNM(iD, iH) = 1 Then
                wF = 1
                Exit For
            ElseIf gintJDEL.iNM(iD, iH) = 2 Then
                wF = 2
                Exit For
            End If
        Next iD
        If Picture1.Image Is Nothing = True Then
            ClsP(Picture1)
        End If

        For iD = 1 To gintDay
            Select Case wF
                Case 0
                    gintJDEL.iNM(iD, iH) = 1
                Case 1
                    gintJDEL.iNM(iD, iH) = 2
                Case 2
                    gintJDEL.iNM(iD, iH) = 0
            End Select
            No = gintKihon.iNM(iD, iH)
            If gintJDEL.iNM(iD, iH) = 1 Then
                No = 7
            ElseIf gintJDEL.iNM(iD, iH) = 2 Then
                No = 24
            End If

            System.Drawing.Graphics.FromImage(Picture1.Image).DrawImage(ClsO(No), _
                      XOsize * (iD - 1) + XGsize, YOsize * (iH - 1) + YGsize, Xsize, Ysize)
            If No = 24 Then
                System.Drawing.Graphics.FromImage(Picture1.Image).DrawLine(System.Drawing.Pens.Red, _
                XOsize * (iD - 1) + XGsize + 10, YOsize * (iH - 1) + YGsize + 11, _
                XOsize * (iD - 1) + XGsize + Xsize - 10, YOsize * (iH - 1) + YGsize + Ysize - 10)
                System.Drawing.Graphics.FromImage(Picture1.Image).DrawLine(System.Drawing.Pens.Red, _
                XOsize * (iD - 1) + XGsize + Xsize - 10, YOsize * (iH - 1) + YGsize + 10, _
                XOsize * (iD - 1) + XGsize + 11, YOsize * (iH - 1) + YGsize + Ysize - 10)
            End If
        Next iD

    End Sub
End Class

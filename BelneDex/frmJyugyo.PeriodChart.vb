' Runs the day-by-period chart for the lesson row selected in grdJyu, and the teacher-name list
' that can replace the grid. Picture1_Paint works out a picture code for each day and period from
' the lesson's own cell state, the class, room, subject and teacher availability tables, and the
' class's and teacher's other lessons, then draws the matching ClsO image. It also stores the cell
' pitch in pXX and pYY. Picture1_MouseUp uses that pitch to turn a click into a day and period,
' then fixes, releases or converts the lesson's block there. It updates the JUGYO arrays and the
' grid marks, and finally asks sJSSETALL and sfrmPaintALL to refresh everything. Picture3_GotFocus
' places Picture3 over the grid and lays the teacher names out in as many columns as fit.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Math
Imports System

Partial Public Class frmJyugyo
    Inherits System.Windows.Forms.Form

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        ' MouseButtons values are bit flags, so dividing by &H100000 turns Left (&H100000) into 1,
        ' Right (&H200000) into 2 and Middle (&H400000) into 4. Shift comes out as 1 while the
        ' Shift key is held and 0 otherwise.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim k As Integer
        Dim XX As Integer
        Dim yy As Integer

        Dim TmpJ As Integer
        Dim TmpS As Integer
        Dim NumS As Integer
        Dim TmpSNO As Integer


        Dim intRetu As Integer
        Dim intGyou As Integer


        Dim BBB As Integer
        Dim CCC As Integer
        Dim SenNo As Integer

        Dim tmpJD As Integer

        Dim TMPBNFO As String
        Dim TMPCNFO As String

        ' Acts only when DwnFlg is nonzero. The flag is cleared at once, so a single press gives
        ' at most one placement.
        If DwnFlg = 0 Then
            Exit Sub
        End If


        DwnFlg = 0

        On Error Resume Next

        With grdJyu
            ' The first selected cell supplies both the lesson row and the grid column that is
            ' later read as a slot number.
            If .SelectedCells.Count > 0 Then
                intGyou = .SelectedCells(0).RowIndex
                intRetu = .SelectedCells(0).ColumnIndex
            Else
                Exit Sub
            End If
        End With
        '@Up_Over:
        If intGyou > gintJyugyo Or intGyou <= 0 Then
            Exit Sub
        End If
        ' The grid row number is used directly as the lesson index. Row 0 and rows past gintJyugyo
        ' were rejected just above, and a lesson with no slots (numMAX <= 0) is ignored.
        JNO = intGyou
        If JUGYO(JNO).numMAX <= 0 Then
            Exit Sub
        End If
        ' Every exit taken after this call first calls ResumeLayout, so layout is never left
        ' suspended.
        Picture1.SuspendLayout()
        If JCNO > 0 And JCNO < 32 Then
        End If
        ' Converts pixels to 1-based day and period using the pitch from Picture1_Paint. For
        ' example, with pXX = 117.6 and X = 250, Int(2.13) + 1 gives day 3. Clicks beyond gintDay
        ' or gintHour, or at period 0 or below, are dropped.
        XX = CInt(Int(X / pXX) + 1)
        yy = CInt(Int(Y / pYY) + 1)
        '@Up_XY:
        If XX <= gintDay And yy <= gintHour And XX > 0 Then
            If yy <= 0 Then
                Picture1.ResumeLayout()
                Exit Sub
            End If
        Else
            Picture1.ResumeLayout()
            Exit Sub
        End If

        '@Up_Fix:
        If JUGYO(JNO).CRLT(0).intC <> 0 And (JUGYO(JNO).CRLT(0).intR <> 0 Or gSPFlg2 >= 5) And JUGYO(JNO).CRLT(0).intL <> 0 And (JUGYO(JNO).CRLT(0).intT <> 0 Or gSPFlg >= 5) Then
        Else
            ' Shown unless the class, subject, teacher and room are all set. The teacher test is
            ' waived when gSPFlg >= 5, and the room test when gSPFlg2 >= 5.
            MsgBox("授業を駒入れするために必要な設定項目が不足しています。設定を確認してください。", MsgBoxStyle.OkOnly, "イデアのＡＩ時間割 2021 Pro 体験版　")
            Picture1.ResumeLayout()
            Return
        End If

        '@Up_N9909:
        If JUGYO(JNO).iOPT(XX, yy) > 1 And JUGYO(JNO).iOPT(XX, yy) <> 9 Then
            TmpS = 1
            TmpSNO = JUGYO(JNO).numMAX
            '@Up_NS_LoopHEAD:
            For k = 1 To TmpSNO
                If JUGYO(JNO).intDnum(k) = XX And JUGYO(JNO).intHnum(k) = yy Then
                    TmpS = k
                    Exit For 'k
                End If
            Next k

        Else
            ' Grid columns 7 and up stand for slots 1 and up, so column 9 means slot 3. A column
            ' past numMAX falls back to slot 1.
            If intRetu > 6 Then
                TmpS = intRetu - 6
                If JUGYO(JNO).numMAX < TmpS Then TmpS = 1
            Else
                TmpS = 1
            End If
        End If

        ' Counts the slots that share the chosen slot's intJnum and moves TmpS to the first of
        ' them. For example, with intJnum = 5, 5, 7 and TmpS = 2, the result is TmpS = 1 and NumS
        ' = 2, a two-period block. X is reused as the loop counter here because the click position
        ' has already been converted.
        NumS = 0
        TmpJ = JUGYO(JNO).intJnum(TmpS)
        '@Up_NS_LoopOK:
        For X = 1 To JUGYO(JNO).numMAX
            If JUGYO(JNO).intJnum(X) = TmpJ Then
                If NumS = 0 Then
                    TmpS = X
                End If
                NumS += 1
            End If
        Next X

        '1:配置できる授業 9:先生の未設定授業　57:LHRで他の授業をおこうとしたとき →確定になる
        '９はこの時点で空き時間
        Select Case JUGYO(JNO).iOPT(XX, yy)
            ' States 1, 9 and 57 place the block as fixed. 57 is accepted only when the lesson's
            ' subject name is one of the LHR spellings or GSTRLHRname.
            Case 1, 9, 57

                If JUGYO(JNO).iOPT(XX, yy) = 57 And Trim(Lesson(JUGYO(JNO).CRLT(0).intL).strName) <> "LHR" And Trim(Lesson(JUGYO(JNO).CRLT(0).intL).strName) <> "ＬＨＲ" And Trim(Lesson(JUGYO(JNO).CRLT(0).intL).strName) <> "学活" And Trim(Lesson(JUGYO(JNO).CRLT(0).intL).strName) <> "がっかつ" And Trim(Lesson(JUGYO(JNO).CRLT(0).intL).strName) <> GSTRLHRname Then
                    MsgBox("ＬＨＲの時間に他の授業を配置することはできません", MsgBoxStyle.OkOnly, "確定授業の配置エラー")

                Else
                    ' fschkCRLT returns a code. 0 to 9 and 55 to 59 go ahead; 10, 20, 30 and 40
                    ' each show their own refusal; any other code does nothing.
                    Select Case fschkCRLT(JUGYO(JNO).CRLT(0), TmpS, NumS, XX, yy)
                        Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 55, 56, 57, 58, 59

                            TMPBNFO = ""
                            TMPCNFO = ""
                            ' Checks every period the block will cover, skipping any that run past
                            ' gintHour. It collects the class's and the teacher's existing fixed
                            ' lessons (20-23) and fixed electives (40-43) into two messages, and
                            ' adds "など" once more for each further hit.
                            For BBB = yy To yy + NumS - 1
                                If BBB <= gintHour Then

                                    'クラスとの重複を探す
                                    If InClass2020(JUGYO(JNO).CRLT(0).intC).DDHH(XX)(BBB).intNum(0) > 0 Then
                                        For CCC = 1 To InClass2020(JUGYO(JNO).CRLT(0).intC).DDHH(XX)(BBB).intNum(0)
                                            TmpSNO = InClass2020(JUGYO(JNO).CRLT(0).intC).DDHH(XX)(BBB).intNum(CCC)
                                            Select Case InClass2020(JUGYO(JNO).CRLT(0).intC).DDHH(XX)(BBB).intHOPT(CCC)
                                                Case 20, 21, 22, 23
                                                    If TMPBNFO = "" Then
                                                        TMPBNFO = Trim(Class_Renamed(JUGYO(JNO).CRLT(0).intC).strName) & "クラスに" & Trim(Teach(JUGYO(TmpSNO).CRLT(0).intT).strName) & "先生の" & Trim(Lesson(JUGYO(TmpSNO).CRLT(0).intL).strName) & "の確定授業"
                                                    Else
                                                        TMPBNFO &= "など"
                                                    End If
                                                Case 40, 41, 42, 43
                                                    '2020追加
                                                    tmpJD = 1
                                                    ' For an elective, picks the CRLT entry whose class
                                                    ' matches this lesson's class to name the teacher
                                                    ' and subject, and uses entry 1 when none matches.
                                                    For SenNo = 1 To Sentaku(TmpSNO).intCRLTMAX
                                                        If JUGYO(JNO).CRLT(0).intC = Sentaku(TmpSNO).CRLT(SenNo).intC Then
                                                            tmpJD = SenNo
                                                            Exit For 'SenNo
                                                        End If
                                                    Next SenNo
                                                    If TMPBNFO = "" Then
                                                        TMPBNFO = Trim(Class_Renamed(JUGYO(JNO).CRLT(0).intC).strName) & "クラスに" & Trim(Teach(Sentaku(TmpSNO).CRLT(tmpJD).intT).strName) & "先生の" & Trim(Lesson(Sentaku(TmpSNO).CRLT(tmpJD).intL).strName) & "の確定の" & "選択授業"
                                                    Else
                                                        TMPBNFO &= "など"
                                                    End If
                                            End Select
                                        Next CCC
                                    End If
                                    ' Same scan from the teacher's side, matching the elective's
                                    ' entry by teacher instead of by class.
                                    If InTeach2020(JUGYO(JNO).CRLT(0).intT).DDHH(XX)(BBB).intNum(0) > 0 Then
                                        For CCC = 1 To InTeach2020(JUGYO(JNO).CRLT(0).intT).DDHH(XX)(BBB).intNum(0)
                                            TmpSNO = InTeach2020(JUGYO(JNO).CRLT(0).intT).DDHH(XX)(BBB).intNum(CCC)
                                            Select Case InTeach2020(JUGYO(JNO).CRLT(0).intT).DDHH(XX)(BBB).intHOPT(CCC)
                                                Case 20, 21, 22, 23
                                                    If TMPCNFO = "" Then
                                                        TMPCNFO = Trim(Teach(JUGYO(JNO).CRLT(0).intT).strName) & "先生に" & Trim(Class_Renamed(JUGYO(TmpSNO).CRLT(0).intC).strName) & "クラスの" & Trim(Lesson(JUGYO(TmpSNO).CRLT(0).intL).strName) & "の確定授業"
                                                    Else
                                                        TMPCNFO &= "など"
                                                    End If
                                                Case 40, 41, 42, 43
                                                    '2020追加
                                                    tmpJD = 1
                                                    For SenNo = 1 To Sentaku(TmpSNO).intCRLTMAX
                                                        If JUGYO(JNO).CRLT(0).intT = Sentaku(TmpSNO).CRLT(SenNo).intT Then
                                                            tmpJD = SenNo
                                                            Exit For 'SenNo
                                                        End If
                                                    Next SenNo
                                                    If TMPCNFO = "" Then
                                                        TMPCNFO = Trim(Teach(JUGYO(JNO).CRLT(0).intT).strName) & "先生に" & Trim(Class_Renamed(Sentaku(TmpSNO).CRLT(tmpJD).intC).strName) & "クラスの" & Trim(Lesson(Sentaku(TmpSNO).CRLT(tmpJD).intL).strName) & "の確定の" & "選択授業"
                                                    Else
                                                        TMPCNFO &= "など"
                                                    End If
                                            End Select
                                        Next CCC
                                    End If
                                End If
                            Next BBB


                            ' ----------------１時間ごとの重複の確認　同時間に確定の重複がないとき ------------------------------


                            TmpSNO = 0
                            ' TmpSNO is reused to hold the dialog result. It stays 0 when nothing
                            ' clashes, and 0 is not Cancel, so the placement goes ahead without
                            ' asking.
                            If TMPCNFO <> "" And TMPBNFO <> "" Then
                                TmpSNO = MsgBox(TMPBNFO & "と、" & TMPCNFO & "がすでに配置されています。同じ時間に重複して授業を配置してよろしいですか？", MsgBoxStyle.OkCancel, "確定授業の重複配置")
                            Else
                                If TMPCNFO <> "" Or TMPBNFO <> "" Then
                                    TmpSNO = MsgBox(TMPBNFO & TMPCNFO & "がすでに配置されています。同じ時間に重複して授業を配置してよろしいですか？。", MsgBoxStyle.OkCancel, "確定授業の重複配置")
                                End If
                            End If

                            ' Room capacity is tested only at the first period of the block. The
                            ' question is asked once the room's count has reached intLEN and at
                            ' least one occupant there is fixed.
                            If TmpSNO <> MsgBoxResult.Cancel And InRoom2020(JUGYO(JNO).CRLT(0).intR).DDHH(XX)(yy).intNum(0) > 0 Then
                                If Not InRoom2020(JUGYO(JNO).CRLT(0).intR).DDHH(XX)(yy).intNum(0) < Room(JUGYO(JNO).CRLT(0).intR).intLEN Then
                                    For CCC = 1 To InRoom2020(JUGYO(JNO).CRLT(0).intR).DDHH(XX)(yy).intNum(0)
                                        Select Case InRoom2020(JUGYO(JNO).CRLT(0).intR).DDHH(XX)(yy).intHOPT(CCC)
                                            Case 20, 21, 22, 23, 40, 41, 42, 43
                                                TmpSNO = MsgBox(Trim(Room(JUGYO(JNO).CRLT(0).intR).strName) & "の教室の同時収容数がすでに一杯です。同じ時間に重複して授業を配置してよろしいですか？。", MsgBoxStyle.OkCancel, "確定授業の重複配置")
                                                Exit For 'CCC
                                        End Select
                                    Next CCC
                                End If
                            End If
                            ' A Cancel from any of the dialogs stops here before anything is
                            ' changed.
                            If TmpSNO <> MsgBoxResult.Cancel Then
                            Else
                                Picture1.ResumeLayout()
                                Exit Sub
                            End If

                            ' The step counters and the sItteJ call come before the placement
                            ' changes the data.
                            TesuCNT += 1

                            '配置済み 数にプラス
                            ItteCount += 1

                            Call sItteJ(JNO) 'イッテモドシ

                            ' Marks the slots TmpS through TmpS + NumS - 1 as fixed from day XX,
                            ' period yy.
                            Call sSetKakutei(2, JNO, TmpS, NumS, XX, yy)

                            grdJyu.Item(0, JNO).Value = ""
                            ' Fills the block's grid columns. For example, TmpS = 1 and NumS = 2
                            ' fills columns 7 and 8 with "確".
                            For k = TmpS + 6 To TmpS + NumS + 5
                                grdJyu.Item(k, JNO).Value = "確"
                            Next

                        ' Refusal messages from fschkCRLT, each using the Exclamation style.
                        Case 10
                            MsgBox("先生の禁制時間があるので確定授業を配置できません", MsgBoxStyle.Exclamation, "確定授業")
                        Case 20
                            MsgBox("科目の禁制時間から始まる確定授業を配置できません", MsgBoxStyle.Exclamation, "確定授業")
                        Case 30
                            MsgBox("クラスや教室の授業時間からはみ出します", MsgBoxStyle.Exclamation, "確定授業")
                        Case 40
                            MsgBox("他の確定授業が配置されています", MsgBoxStyle.Exclamation, "確定授業")

                    End Select

                    ' Runs whatever fschkCRLT returned. It moves the selection to the column just
                    ' after the block, or back to column 7 when the block ends at the last slot,
                    ' and keeps the old column in JCNO so Paint can outline that slot.
                    If TmpS + NumS - 1 <= 32 Then
                        If TmpS + NumS - 1 < JUGYO(JNO).numMAX Then
                            grdJyu.ClearSelection()
                            grdJyu.Item(TmpS + NumS + 6, intGyou).Selected = True
                        Else
                            grdJyu.ClearSelection()
                            grdJyu.Item(7, intGyou).Selected = True
                        End If
                        JCNO = intRetu
                    End If
                    If grdJyu.Enabled = True Then

                        grdJyu.Focus()
                    End If

                End If

            ' States 10 to 13 go through sOutKakutei on the same block and mark its columns with
            ' "○" instead of "確", keeping the same step counting and selection handling.
            Case 10, 11, 12, 13

                TesuCNT += 1

                '配置済み 数にプラス
                ItteCount += 1

                Call sItteJ(JNO) 'イッテモドシ

                Call sOutKakutei(2, JNO, TmpS, NumS, XX, yy)
                grdJyu.Item(0, JNO).Value = ""
                For k = TmpS + 6 To TmpS + NumS + 5
                    grdJyu.Item(k, JNO).Value = "○"
                Next

                If TmpS + NumS - 1 <= 32 Then
                    If TmpS + NumS - 1 < JUGYO(JNO).numMAX Then
                        grdJyu.ClearSelection()
                        grdJyu.Item(TmpS + NumS + 6, intGyou).Selected = True
                    Else
                        grdJyu.ClearSelection()
                        grdJyu.Item(7, intGyou).Selected = True
                    End If
                    JCNO = intRetu
                End If

                If grdJyu.Enabled = True Then

                    grdJyu.Focus()
                End If

            ' States 20 to 23 are changed in place. Each period of the block has 10 subtracted
            ' from both the cell state and the slot's intHOPT, so 21 becomes 11. The selection is
            ' not moved in this case.
            Case 20, 21, 22, 23
                TesuCNT += 1
                '配置済み 数にプラス
                ItteCount += 1
                Call sItteJ(JNO) 'イッテモドシ

                For k = 1 To NumS
                    ' Assumes the block's periods run down from yy on the same day.
                    JUGYO(JNO).iOPT(XX, yy + k - 1) = JUGYO(JNO).iOPT(XX, yy + k - 1) - 10
                    JUGYO(JNO).intHOPT(TmpS + k - 1) = JUGYO(JNO).intHOPT(TmpS + k - 1) - 10
                Next k
                grdJyu.Item(0, JNO).Value = ""
                For k = TmpS + 6 To TmpS + NumS + 5
                    grdJyu.Item(k, JNO).Value = "○"
                Next

                If TmpS + NumS - 1 <= 32 Then
                    If TmpS + NumS - 1 < JUGYO(JNO).numMAX Then
                    Else
                    End If
                End If
                If grdJyu.Enabled = True Then

                    grdJyu.Focus()
                End If
            Case 17
                MsgBox("振替先に授業を配置することはできません", MsgBoxStyle.OkOnly, "確定授業の配置エラー")
            ' These states are passed through to the refresh below without any change.
            Case 14, 15, 16, 18, 19


        End Select
        ' Every path that reaches here, including refusals, ends with a full recompute and repaint
        ' before layout resumes.
        Call sJSSETALL(True)

        Call sfrmPaintALL()


        Picture1.ResumeLayout(True)

    End Sub

    ''' <summary>
    ''' Redraws Picture1 for the selected lesson into Picture1.Image. It also sets pXX and pYY,
    ''' which Picture1_MouseUp needs, so this must have run before a click can map to a cell.
    ''' </summary>
    Private Sub Picture1_Paint(ByVal eventSender As System.Object)

        Dim PaintCnf As Integer
        Dim k As Integer
        Dim j As Integer
        Dim JYUNO As Integer

        Dim X As Single
        Dim Y As Single
        Dim xDX As Single
        Dim yDY As Single

        Dim P As Integer
        Dim S As Integer

        Dim PX As Single
        Dim PY As Single
        Dim w As Single = 2

        ClsP(Picture1)

        With grdJyu
            If .SelectedCells.Count > 0 Then
                JYUNO = .SelectedCells(0).RowIndex
            Else
                Exit Sub
            End If

            If JYUNO > gintJyugyo Or JYUNO <= 0 Then
                Exit Sub
            End If
        End With


        ' Leaves before the divisions below when there are no days or periods.
        If gintDay = 0 Or gintHour = 0 Then Exit Sub

        ' An unset lesson leaves the chart blank. A missing teacher is allowed when gSPFlg is
        ' nonzero.
        If JUGYO(JYUNO).numMAX = 0 Or JUGYO(JYUNO).CRLT(0).intC = 0 Or JUGYO(JYUNO).CRLT(0).intL = 0 Or (JUGYO(JYUNO).CRLT(0).intT = 0 And gSPFlg = 0) Then
            ClsP(Picture1)
            Exit Sub
        End If
        Dim g1 As Graphics = Graphics.FromImage(Picture1.Image)
        Picture1.SuspendLayout()
        ' pXX and pYY are the cell pitch; PY is the image width and PX the image height. For
        ' example, with a width of 600 and 5 days, pXX = 117.6 and PY = 100, and each image starts
        ' 11.76 pixels into its cell.
        PY = Picture1.ClientRectangle.Width / (gintDay + 1)
        pXX = Picture1.ClientRectangle.Width / gintDay * 0.98
        PX = Picture1.ClientRectangle.Height / (gintHour + 1)
        pYY = Picture1.ClientRectangle.Height / gintHour * 0.98

        For k = 1 To gintDay
            X = CSng((pXX * (k - 1)) + (pXX * 0.1))

            For j = 1 To gintHour
                Y = pYY * (j - 1) + pYY * 0.1F
                S = 0
                ' Starts from the lesson's own cell state and maps fixed, locked and blocked
                ' states onto image indexes. Unmapped states are used as the index directly.
                PaintCnf = JUGYO(JYUNO).iOPT(k, j)

                Select Case JUGYO(JYUNO).iOPT(k, j)
                    Case 10
                        PaintCnf = 2
                    Case 11, 12, 13
                        PaintCnf = 58
                    Case 20
                        PaintCnf = 6
                    Case 21, 22, 23
                        PaintCnf = 62
                    Case 40
                        PaintCnf = 4
                    Case 41, 42, 43
                        PaintCnf = 60
                    Case 90, 91
                        PaintCnf = 41
                    Case 99
                        PaintCnf = 49
                End Select

                ' 確定不可能な駒にナッテイナーイ処理　配置可能な駒になっていない時(クラス禁止時間)の処理
                If JUGYO(JYUNO).iOPT(k, j) < 90 And PaintCnf > 0 And JUGYO(JYUNO).numMAX > 0 Then
                    ' Finds which slot number sits in this cell so it can be drawn on top of the
                    ' image. S stays 0 for cells in states 90 and up.
                    For P = 1 To JUGYO(JYUNO).numMAX
                        If k = JUGYO(JYUNO).intDnum(P) And j = JUGYO(JYUNO).intHnum(P) Then
                            S = P
                            Exit For
                        End If
                    Next P
                End If

                ' Later checks overwrite earlier ones, so their order decides the final image.
                ' Class, room, subject or teacher availability of 0 blanks the cell outright.
                Select Case Class_Renamed(JUGYO(JYUNO).CRLT(0).intC).iOPT.iNM(k, j)
                    Case 0, 90, 99
                        PaintCnf = 0
                End Select

                ' Other lessons in the class at this cell change a free cell (1 or 9) into a clash
                ' image: 30 for fixed, 27 for 30-33, 31 for fixed electives.
                If InClass2020(JUGYO(JYUNO).CRLT(0).intC).DDHH(k)(j).intNum(0) > 0 Then
                    For P = 1 To InClass2020(JUGYO(JYUNO).CRLT(0).intC).DDHH(k)(j).intNum(0)
                        Select Case InClass2020(JUGYO(JYUNO).CRLT(0).intC).DDHH(k)(j).intHOPT(P)
                            Case 20, 21, 22, 23
                                If PaintCnf = 1 Or PaintCnf = 9 Then
                                    PaintCnf = 30
                                End If
                            Case 30, 31, 32, 33
                                If PaintCnf = 1 Or PaintCnf = 9 Or PaintCnf = 30 Then
                                    PaintCnf = 27
                                End If
                            Case 40, 41, 42, 43
                                If PaintCnf = 1 Or PaintCnf = 9 Or PaintCnf = 30 Then
                                    PaintCnf = 31
                                End If
                        End Select
                    Next P
                End If

                Select Case Room(JUGYO(JYUNO).CRLT(0).intR).iOPT.iNM(k, j)
                    Case 0, 90, 99
                        PaintCnf = 0
                End Select


                ' Subject times 90, 91 and 99 mark only visible cells (1 to 49) as 33, or as 49
                ' when already 33 or 41.
                Select Case Lesson(JUGYO(JYUNO).CRLT(0).intL).iOPT.iNM(k, j)
                    Case 0
                        PaintCnf = 0
                    Case 90, 91, 99
                        If PaintCnf < 50 And PaintCnf > 0 Then
                            If PaintCnf = 33 Or PaintCnf = 41 Then
                                PaintCnf = 49
                            Else
                                PaintCnf = 33
                            End If
                        End If
                End Select


                ' Unlike the subject check, teacher times 90, 91 and 99 set 41 (or 49 after 33 or
                ' 41) even on a cell that was blanked.
                Select Case Teach(JUGYO(JYUNO).CRLT(0).intT).iOPT.iNM(k, j)

                    Case 0
                        PaintCnf = 0
                    Case 90, 91, 99
                        If PaintCnf = 33 Or PaintCnf = 41 Then
                            PaintCnf = 49
                        Else
                            PaintCnf = 41
                        End If
                End Select
                ' The teacher's other lessons turn free or subject-blocked cells into 26, 27 or
                ' 28.
                If InTeach2020(JUGYO(JYUNO).CRLT(0).intT).DDHH(k)(j).intNum(0) > 0 Then
                    For P = 1 To InTeach2020(JUGYO(JYUNO).CRLT(0).intT).DDHH(k)(j).intNum(0)
                        Select Case InTeach2020(JUGYO(JYUNO).CRLT(0).intT).DDHH(k)(j).intHOPT(P)
                            Case 20, 21, 22, 23
                                If PaintCnf = 1 Or PaintCnf = 9 _
                                 Or PaintCnf = 33 Then
                                    PaintCnf = 26
                                End If
                            Case 30, 31, 32, 33
                                If PaintCnf = 1 Or PaintCnf = 9 _
                                Or PaintCnf = 30 Or PaintCnf = 33 Then
                                    PaintCnf = 27
                                End If
                            Case 40, 41, 42, 43
                                If PaintCnf = 1 Or PaintCnf = 9 _
                                Or PaintCnf = 30 Or PaintCnf = 33 Then
                                    PaintCnf = 28
                                End If
                        End Select
                    Next P

                End If
                ' PaintCnf is always an index into ClsO at this point.
                g1.DrawImage(ClsO(PaintCnf), X, Y, PY, PX)

                If S > 0 Then
                    xDX = X
                    yDY = Y
                    Using br As New SolidBrush(Picture1.ForeColor)
                        g1.DrawString(CStr(S), Picture1.Font, br, xDX, yDY)
                    End Using
                    ' JCNO holds a grid column, so subtracting 6 gives the slot number. The
                    ' matching slot gets a blue outline.
                    If JCNO - 6 = S Then
                        Using pn As New Pen(ColorTranslator.FromOle(RGB(0, 128, 255)), w)
                            g1.DrawRectangle(pn, X, Y, PY, PX)
                        End Using
                    End If

                End If

            Next j

        Next k
        g1.Dispose()
        Picture1.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Covers grdJyu with Picture3, hides the grid, and draws the teacher names in row-major order
    ''' into Picture3.Image.
    ''' </summary>
    Private Sub Picture3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Picture3.GotFocus

        Picture3.Top = grdJyu.Top
        Picture3.Left = grdJyu.Left
        Picture3.Height = grdJyu.Height
        Picture3.Width = grdJyu.Width

        grdJyu.Visible = False
        Dim X As Single
        Dim y As Single
        Dim ii As Integer
        Dim jj As Integer

        Dim TxBuf As Single

        ' Reduces to 7 * Height / Width, the number of rows given to each column.
        TxBuf = 15 * (Picture3.Height / (15 * Picture3.Width) * 7)

        ' TxX keeps its value between calls, so each search starts from the last column count, or
        ' from 6 the first time.
        If TxX = 0 Then TxX = 6

        ' Adds columns until TxX * TyY holds gintTeach, then drops columns while more than 2 rows
        ' would be spare and one fewer column still fits. For example, with Height 400, Width 700
        ' and 30 teachers, TxBuf is 4, TxX goes 6, 5, 4, 3, and the loop stops with 12 rows
        ' because 12 - 10 = 2.
        Do
            TyY = CInt((TxX * TxBuf))

            Picture3.Font = CFontSize(Picture3.Font, CSng(((Picture3.Width / 7) / TxX * 0.75)))

            If TxX * TyY < gintTeach Then
                TxX += 1
            Else
                If ((TyY - Int(gintTeach / TxX)) > 2) And ((TxX - 1) * Int(((TxX - 1) * TxBuf))) > gintTeach Then
                    TxX -= 1
                Else
                    Exit Do
                End If
            End If
        Loop

        ' Column width and row height come from the chosen font size, scaled by GSngSysFntHRatio.
        TxSize = Picture3.Font.SizeInPoints * 7 / GSngSysFntHRatio
        TySize = Picture3.Font.SizeInPoints * 1.3F / GSngSysFntHRatio

        ClsP(Picture3)


        Dim g1 As Graphics = Graphics.FromImage(Picture3.Image)
        g1.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        For ii = 1 To TyY

            y = CSng((ii - 1) * TySize)

            For jj = 1 To TxX

                ' Teacher index jj + (ii - 1) * TxX runs left to right, then down. Past gintTeach
                ' the inner loop ends, and every later row ends at once as well.
                If jj + ((ii - 1) * TxX) <= gintTeach Then

                    If gintTColorFlg > 0 Then
                        Picture3.ForeColor = ColorTranslator.FromOle(Teach(jj + ((ii - 1) * TxX)).lngColor)
                    Else
                        Picture3.ForeColor = ColorTranslator.FromOle(0)
                    End If


                    X = (jj - 1) * TxSize + 6.6F
                    ' Each name is cut to its first 6 characters and drawn in the teacher's
                    ' colour, or black when gintTColorFlg is 0 or less.
                    PSTRMaker(X, y, Picture3.Font, Picture3.ForeColor, g1, Trim(Strings.Left(Teach(jj + ((ii - 1) * TxX)).strName, 6)))
                Else
                    Exit For 'jj

                End If
            Next 'jj
        Next 'ii
        g1.Dispose()



    End Sub

End Class

' Handles the mouse release on the timetable picture box Pic1 at the end of a drag. The pointer
' position becomes a destination cell, and the shared record TeDDD is filled from whichever view
' is selected: teacher, room or class. TeDDD is then compared with the source record TeDDS, which
' this handler reads but does not fill from the pointer. Mask checks can stop the drop before any
' data changes. If the row is unchanged, only the time moves, through STeianGONext. Otherwise,
' after a Yes, the source lesson's teacher, class or room is reassigned with sJchange or sSchange,
' splitting the lesson first when needed. A final Select reads the code TenaARI holds for the
' destination cell, then either applies the push list TeOSI built by sOsiMAKE or shows a reason.
' Both records are then cleared and every form is repainted.
Option Strict Off
Option Explicit On
Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Handles a drop on the timetable grid. The right button opens the popup menu. The left button
    ''' reads the destination cell into TeDDD and runs the mask checks. It then either moves the
    ''' block in time through STeianGONext or, after a Yes, gives it another teacher, class or room.
    ''' </summary>
    Private Sub Pic1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseUp
        ' MouseButtons values are multiples of &H100000, so this division turns them into small
        ' numbers: Left (&H100000) gives 1 and Right (&H200000) gives 2; only the value 2 is
        ' tested below.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim NJUGYO As Integer
        'クラスの授業内容修正
        Dim NC As Integer
        Dim NS, NH, JN, ND, NO As Integer
        Dim NJIG, SWKIN As Integer
        Dim KKK As Integer
        Dim TENACNT, III, IIKO, NNN, SIKOBAK As Integer

        ' The current NewIcn object is disposed before anything else runs, on every path including
        ' the right-button one.
        If Not (NewIcn Is Nothing) Then
            NewIcn.Dispose()
        End If

        ' Integer division of the pixel position by the cell size gives the grid column and row,
        ' e.g. X = 130 with Xdiff = 40 gives column 3; a release left of or above the box gives
        ' -1, and these unclamped values are kept in the form fields.
        curOptLesx = CInt(Int(X / Xdiff))
        curOptLesy = CInt(Int(Y / Ydiff))
        ' For a right release the same event is first passed to Pic1_MouseDown, so whatever that
        ' handler sets for the clicked cell is in place before popITIRAN opens at the pointer;
        ' nothing after this block runs for the right button.
        If Button = 2 Then 'Right ボタン
            Cursor.Current = Cursors.Default
            Pic1_MouseDown(eventSender, eventArgs)  '一旦マウスイベントを呼び出す
            '2013 10 31 右クリックメニュー追加
            mdi2020.Instance.popITIRAN.Show(eventSender, CInt(X), CInt(Y))
            mdi2020.Instance.popITIRAN.BringToFront()
            Exit Sub
        End If
        '2013 10 31 ここまでRight
        '正常でない時
        If TENAOSI.TeDDS.sCC = 0 AndAlso TENAOSI.TeDDS.sTT = 0 _
                AndAlso TENAOSI.TeDDS.sRR = 0 AndAlso TENAOSI.TeDDS.sLL = 0 _
                AndAlso TENAOSI.TeDDS.sTC = 0 _
                 AndAlso TENAOSI.TeDDD.sCC = 0 AndAlso TENAOSI.TeDDD.sTT = 0 _
                AndAlso TENAOSI.TeDDD.sRR = 0 AndAlso TENAOSI.TeDDD.sTC = 0 Then
            ' When every listed field of TENAOSI's source and destination records is 0, the
            ' release is ignored before Pic1 is disabled, so the grid stays usable.
            Exit Sub
        End If

        ' Pic1 stays disabled while the drop is processed; each exit path below re-enables it, and
        ' any new exit must do the same or the grid stops taking clicks.
        Pic1.Enabled = False

        ' A column of -1 is clamped to 0, which the index formula below maps to 0. A row of -1 is
        ' clamped to 0 in the same way and then goes through each view's own range check.
        curOptLesxM = CInt(Int(X / Xdiff)) : If curOptLesxM < 0 Then curOptLesxM = 0
        curOptLesyM = CInt(Int(Y / Ydiff)) : If curOptLesyM < 0 Then curOptLesyM = 0
        ' CShort(True) is -1, so the index is curOptLesxM + Xstart - 1 for a nonzero column and 0
        ' for column 0; e.g. column 3 with Xstart = 0 gives (1 - 3 - 0) * -1 = 2. NH is read from
        ' intNarabiD and ND from intNarabiH, and NH is the value stored as the day below.
        NH = intNarabiD((1 - curOptLesxM - Xstart) * CShort(curOptLesxM <> 0))
        ND = intNarabiH((1 - curOptLesxM - Xstart) * CShort(curOptLesxM <> 0))

        'ＡＩマスクチェック
        NO = 1
        ' The destination day and hour are fixed here, before the mask checks and the view
        ' branches, so every later lookup indexes DDHH by TeDDD.sDD and TeDDD.sHH.
        TeDDD.sDD = NH : TeDDD.sHH = ND
        ' A source with only one of day or hour set is reset to 0/0. Later code treats that as a
        ' block not yet on the grid and sends it to STeianGONext.
        If TeDDS.sDD > 0 AndAlso TeDDS.sHH > 0 Then
        Else
            TeDDS.sDD = 0 : TeDDS.sHH = 0
        End If
        ' gintMASK.iNM(0, 0) acts as the on switch for this cell mask; with it set, a positive
        ' entry at (day, hour) rejects the drop, clearing TeDDD.sTT and the source record so no
        ' lesson data changes.
        If gintMASK.iNM(0, 0) <> 0 Then
            If gintMASK.iNM(NH, ND) > 0 Then
                MsgBox("提案マスクされています", , "理由表示")
                TeDDD.sTT = 0
                sTeTCRTClear(TeDDS)
                Pic1.Enabled = True
                Exit Sub
            End If
        End If

        TENACNT = 0 : IIKO = 0 : NNN = 0 : III = 0
        ' A default cursor at release means no drag cursor was set by the earlier steps, so the
        ' drop is dropped: the records are cleared and Disp0(0) redraws the grid.
        If Cursor.Current = Cursors.Default Then
            TeDDD.sTT = 0
            sTeTCRTClear(TeDDS)
            Disp0(0)
            Pic1.Enabled = True
            Exit Sub
        End If
        ' From here the pointer shows the default cursor on every path.
        Cursor.Current = Cursors.Default

        If _Option1_0.Checked = True Then '先生の場合
            TeDDD.sTC = TeDDS.sTC       '初めての按配置
            ' The row index uses the same formula as the column, e.g. row 4 with Ystart = 1 gives
            ' (1 - 4 - 1) * -1 = 4; row 0 yields 0, which fails the 1 to gintTeach range check and
            ' ends the drop with the source cleared.
            TeDDD.sTT = (1 - curOptLesyM - Ystart) * CShort(curOptLesyM <> 0)
            If TeDDD.sTT < 1 OrElse TeDDD.sTT > gintTeach Then
                TeDDD.sTT = 0
                sTeTCRTClear(TeDDS)
                Pic1.Enabled = True
                Exit Sub
            End If
            ' A nonzero intNum(0) marks an occupied cell, read as a Boolean under Option Strict
            ' Off; intHOPT(1) below 29 takes the lesson from JUGYO (sSJ = 1), and any other value
            ' takes it from Sentaku (sSJ = 2).
            If InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) Then
                If InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) < 29 Then　'普通の授業
                    TeDDD.sJJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                    TeDDD.sjNUM = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                    TeDDD.sKnum = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                    ' An ordinary lesson holds a single assignment in CRLT(0), so the class, room
                    ' and subject of the destination come straight from it.
                    TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                    TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                    TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                    TeDDD.sSJ = 1
                Else                                    '選択授業
                    TeDDD.sJJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                    TeDDD.sjNUM = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                    TeDDD.sKnum = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                    ' The loop looks for the first assignment entry whose teacher is the
                    ' destination row's teacher and whose jFlg has "○" at position sKnum.
                    For NC = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                        If TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(NC).intT AndAlso Mid(Sentaku(TeDDD.sJJ).CRLT(NC).jFlg, TeDDD.sKnum, 1) = "○" Then
                            Exit For
                        End If
                    Next
                    ' With no match the loop ends one past the last entry, e.g. NC = 4 when
                    ' intCRLTMAX is 3, and NC falls back to entry 1.
                    If NC > Sentaku(TeDDD.sJJ).intCRLTMAX Then NC = 1
                    TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(NC).intC
                    TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(NC).intR
                    TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(NC).intL
                    TeDDD.sSJ = 2
                End If
            Else
                ' An empty destination cell has no lesson (sJJ = 0, sSJ = 0); it takes the
                ' source's class and room, so the view-row comparisons further down work only on
                ' the teacher.
                TeDDD.sJJ = 0
                TeDDD.sCC = TeDDS.sCC
                TeDDD.sRR = TeDDS.sRR
                TeDDD.sLL = 0
                TeDDD.sSJ = 0
            End If
            ' NJUGYO and NJIG describe the source lesson and its intHOPT; SWKIN and IIKO describe
            ' the destination; these four pairs feed the three mask checks. When TeDDS was reset
            ' to 0/0 above, NJIG is read from the day-0, hour-0 entry.
            NJUGYO = TeDDS.sJJ
            NJIG = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
            SWKIN = TeDDD.sJJ
            IIKO = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1)
        ElseIf _Option1_2.Checked = True Then '教室の場合
            TeDDD.sTC = TeDDS.sTC       '初めての按配置
            NS = (1 - curOptLesyM - Ystart) * CShort(curOptLesyM <> 0)
            ' Each room row maps through vRoomNo to a room number and a slot index NO; NO replaces
            ' the default 1 in every intNum, intJnum, intKnum and intHOPT read for this view.
            TeDDD.sRR = vRoomNo(1, NS) : NO = vRoomNo(2, NS)
            ' Unlike the teacher view, an out-of-range room clears TeDDD rather than TeDDS before
            ' leaving.
            If TeDDD.sRR < 1 OrElse TeDDD.sRR > gintRoom Then
                '教室の移動に空きがないとき。使用する教室を空き時間に戻す
                sTeTCRTClear(TeDDD)
                Pic1.Enabled = True
                Exit Sub
            End If

            ' Same two-way choice as the teacher view, but read at slot NO; for an elective the
            ' matching entry must have this room and a "○" at the cell's intKnum(NO).
            If InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) Then
                If InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(NO) < 29 Then
                    TeDDD.sJJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(NO)
                    TeDDD.sjNUM = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(NO)
                    TeDDD.sKnum = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(NO)
                    TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                    TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                    TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                    TeDDD.sSJ = 1
                Else
                    TeDDD.sJJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(NO)
                    TeDDD.sjNUM = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(NO)
                    TeDDD.sKnum = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(NO)
                    For NC = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                        If TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(NC).intR AndAlso _
                                        Mid(Sentaku(TeDDD.sJJ).CRLT(NC).jFlg, InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(NO), 1) = "○" Then
                            Exit For
                        End If
                    Next
                    If NC > Sentaku(TeDDD.sJJ).intCRLTMAX Then NC = 1
                    TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(NC).intC
                    TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(NC).intL
                    TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(NC).intT
                    TeDDD.sSJ = 2
                End If
            Else
                ' An empty room cell carries over the source's class and teacher, leaving the room
                ' as the only field that differs.
                TeDDD.sJJ = 0
                TeDDD.sCC = TeDDS.sCC
                TeDDD.sLL = 0
                TeDDD.sTT = TeDDS.sTT
                TeDDD.sSJ = 0
            End If
            NJUGYO = TeDDS.sJJ
            ' Source and destination intHOPT values are read at the same slot NO, although NO was
            ' derived from the destination row.
            NJIG = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(NO)
            SWKIN = TeDDD.sJJ
            IIKO = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(NO)
        Else 'クラスの場合
            TeDDD.sTC = TeDDS.sTC
            ' The class row uses the same row formula; an out-of-range class clears TeDDD,
            ' repaints this form and leaves.
            TeDDD.sCC = (1 - curOptLesyM - Ystart) * CShort(curOptLesyM <> 0)
            If TeDDD.sCC < 1 OrElse TeDDD.sCC > gintClass Then
                sTeTCRTClear(TeDDD)
                frmTenall2_Paint(Me)
                Pic1.Enabled = True
                Exit Sub
            End If
            ' The class view always reads slot 1; an elective destination must match on class and
            ' on the "○" at the cell's intKnum(1).
            If InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) Then
                If InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) < 29 Then
                    TeDDD.sJJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                    TeDDD.sjNUM = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                    TeDDD.sKnum = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                    TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                    TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                    TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                    TeDDD.sSJ = 1
                Else
                    TeDDD.sJJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                    TeDDD.sjNUM = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                    TeDDD.sKnum = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                    For NC = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                        If TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(NC).intC AndAlso _
                            Mid(Sentaku(TeDDD.sJJ).CRLT(NC).jFlg, InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next
                    If NC > Sentaku(TeDDD.sJJ).intCRLTMAX Then NC = 1
                    TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(NC).intR
                    TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(NC).intL
                    TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(NC).intT
                    TeDDD.sSJ = 2
                End If
            Else
                ' An empty class cell carries over the source's room and teacher, so only the
                ' class can differ.
                TeDDD.sJJ = 0
                TeDDD.sRR = TeDDS.sRR
                TeDDD.sLL = 0
                TeDDD.sTT = TeDDS.sTT
                TeDDD.sSJ = 0
            End If
            NJUGYO = TeDDS.sJJ
            NJIG = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
            SWKIN = TeDDD.sJJ
            IIKO = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1)

        End If

        'ＡＩマスクチェック
        If gintTeachMASK = 1 Then
            ' The teacher mask applies only when gintTeachMASK is 1; it rejects the drop if the
            ' check is positive for the source lesson, for the destination lesson, or if the
            ' destination teacher's own optMASK is 1.
            If fTeachMASKCheck(NJUGYO, NJIG, TeDDS.sKnum) > 0 OrElse fTeachMASKCheck(SWKIN, IIKO, TeDDD.sKnum) > 0 OrElse Teach(TeDDD.sTT).optMASK = 1 Then
                MsgBox("先生マスクされています", , "理由表示")
                TeDDD.sTT = 0
                sTeTCRTClear(TeDDS)
                Pic1.Enabled = True
                Exit Sub
            End If
        End If
        If gintClassMASK = 1 Then
            ' The same three-way test is applied to classes when gintClassMASK is 1, clearing
            ' TeDDD.sCC on rejection.
            If fClassMASKCheck(NJUGYO, NJIG, TeDDS.sKnum) > 0 OrElse fClassMASKCheck(SWKIN, IIKO, TeDDD.sKnum) > 0 OrElse Class_Renamed(TeDDD.sCC).optMASK = 1 Then
                MsgBox("クラスマスクされています", , "理由表示")
                TeDDD.sCC = 0
                sTeTCRTClear(TeDDS)
                Pic1.Enabled = True
                Exit Sub
            End If
        End If
        If gintLessonMASK = 1 Then
            ' The same test for subjects, keyed on TeDDD.sLL, runs only when gintLessonMASK is 1.
            If fLessonMASKCheck(NJUGYO, NJIG, TeDDS.sKnum) > 0 OrElse fLessonMASKCheck(SWKIN, IIKO, TeDDD.sKnum) > 0 OrElse Lesson(TeDDD.sLL).optMASK = 1 Then
                MsgBox("科目マスクされています", , "理由表示")
                TeDDD.sLL = 0
                sTeTCRTClear(TeDDS)
                Pic1.Enabled = True
                Exit Sub
            End If
        End If
        '      画面クリア（ディスプレイ)は、処理が終了した後のディスプレイの最後
        TeDDD.sLEN = 0

        ' sLEN counts the periods of the destination lesson that share its block number, e.g.
        ' intJnum = {1, 1, 2} with sjNUM = 1 gives 2; it stays 0 for an empty destination.
        If TeDDD.sJJ <> 0 Then
            If TeDDD.sSJ = 1 Then
                For III = 1 To JUGYO(TeDDD.sJJ).numMAX
                    If TeDDD.sjNUM = JUGYO(TeDDD.sJJ).intJnum(III) Then
                        TeDDD.sLEN = TeDDD.sLEN + 1
                    End If
                Next III
            Else
                For III = 1 To Sentaku(TeDDD.sJJ).numMAX
                    If TeDDD.sjNUM = Sentaku(TeDDD.sJJ).intJnum(III) Then
                        TeDDD.sLEN = TeDDD.sLEN + 1
                    End If
                Next III
            End If
        End If
        ' Dropping a block onto the same cell with the same lesson, block and period is a no-op:
        ' the source is cleared and the form repainted without touching data.
        If TeDDS.sDD = TeDDD.sDD AndAlso TeDDS.sHH = TeDDD.sHH Then
            If TeDDS.sJJ = TeDDD.sJJ AndAlso TeDDS.sjNUM = TeDDD.sjNUM AndAlso TeDDS.sKnum = TeDDD.sKnum Then
                sTeTCRTClear(TeDDS)
                frmTenall2_Paint(Me)
                Pic1.Enabled = True
                Exit Sub
            End If
        End If

        ' Same row as the source means only the time changes. The three branches differ only in
        ' which field must match (teacher, class or room). Each fills TEACHTeNA with destination
        ' 0/0, sets TeachTeNaMode to 2 and calls STeianGONext.
        If (_Option1_0.Checked = True) AndAlso (TeDDS.sTC = TeDDD.sTC AndAlso TeDDS.sTT = TeDDD.sTT) Then
            '教室の中の同じ先生
            TeachTeNaMode = 2
            ' TEACHTeNA carries the source lesson, block, period, length and position; the
            ' destination fields stay 0 at this point.
            TEACHTeNA.intSJ = TeDDS.sSJ
            TEACHTeNA.intNum = TeDDS.sJJ
            TEACHTeNA.intJnum = TeDDS.sjNUM
            TEACHTeNA.intKnum = TeDDS.sKnum
            TEACHTeNA.intLEN = TeDDS.sLEN
            TEACHTeNA.intSDD = TeDDS.sDD
            TEACHTeNA.intSHH = TeDDS.sHH
            TEACHTeNA.intDDD = 0
            TEACHTeNA.intDHH = 0
            ' gintSIKO is forced to 1 for the STeianGONext call only and restored from SIKOBAK right
            ' after. Keep that save and restore around any new call.
            SIKOBAK = gintSIKO
            gintSIKO = 1
            ' STeianGONext receives TenaARI and the two AnnNo values; after it returns, control
            ' falls through to the Select Case below, which reads TenaARI at TeDDD's day and hour.
            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
            gintSIKO = SIKOBAK
        ElseIf (_Option1_1.Checked = True) AndAlso (TeDDS.sTC = TeDDD.sTC AndAlso TeDDS.sCC = TeDDD.sCC) Then
            'クラスの中の同じクラス
            TeachTeNaMode = 2
            TEACHTeNA.intSJ = TeDDS.sSJ
            TEACHTeNA.intNum = TeDDS.sJJ
            TEACHTeNA.intJnum = TeDDS.sjNUM
            TEACHTeNA.intKnum = TeDDS.sKnum
            TEACHTeNA.intLEN = TeDDS.sLEN
            TEACHTeNA.intSDD = TeDDS.sDD
            TEACHTeNA.intSHH = TeDDS.sHH
            TEACHTeNA.intDDD = 0
            TEACHTeNA.intDHH = 0
            SIKOBAK = gintSIKO
            gintSIKO = 1
            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
            gintSIKO = SIKOBAK
        ElseIf (_Option1_2.Checked = True) AndAlso (TeDDS.sTC = TeDDD.sTC AndAlso TeDDS.sRR = TeDDD.sRR) Then
            '教室の中の同じ教室
            TeachTeNaMode = 2
            TEACHTeNA.intSJ = TeDDS.sSJ
            TEACHTeNA.intNum = TeDDS.sJJ
            TEACHTeNA.intJnum = TeDDS.sjNUM
            TEACHTeNA.intKnum = TeDDS.sKnum
            TEACHTeNA.intLEN = TeDDS.sLEN
            TEACHTeNA.intSDD = TeDDS.sDD
            TEACHTeNA.intSHH = TeDDS.sHH
            TEACHTeNA.intDDD = 0
            TEACHTeNA.intDHH = 0
            SIKOBAK = gintSIKO
            gintSIKO = 1
            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
            gintSIKO = SIKOBAK
        Else
            ' Answering No clears both records and repaints, leaving every lesson as it was.
            If MsgBox("授業の受け持ち先生や対象クラスまたは使用教室を変更しますか？", MsgBoxStyle.YesNo, "ＡＩ手直し") = MsgBoxResult.No Then
                sTeTCRTClear(TeDDS)
                sTeTCRTClear(TeDDD)
                Pic1.Enabled = True
                frmTenall2_Paint(Me)
                Exit Sub
            End If
            ' Only a different sTC leaves all three branches below unmatched; control then reaches
            ' the final Select Case with no reassignment made.
            If (_Option1_0.Checked = True) AndAlso (TeDDS.sTC = TeDDD.sTC) AndAlso (TeDDS.sTT <> TeDDD.sTT) Then
                '教室の中の違う先生

                '入れ替える
                If TeDDS.sSJ = 1 Then '普通の授業の時
                    ' Both counters go up by one for this edit, and sItteJ is given the source
                    ' lesson before any of its fields change.
                    TesuCNT += 1
                    ItteCount += 1
                    Call sItteJ(TeDDS.sJJ)
                    '確定授業でないとき確定にしてしまう
                    If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                        For III = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                            JUGYO(TeDDS.sJJ).intDnum(III) = TeDDD.sDD
                            JUGYO(TeDDS.sJJ).intHnum(III) = TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(III) - JUGYO(TeDDS.sJJ).intJnum(III)
                        Next
                    End If
                    ' NNN is only counted when the source matches CRLT(0) on class, room, subject
                    ' and teacher; it counts "○" marks on periods outside the dragged block and
                    ' adds one when the dragged period's intHOPT is 11, 12 or 13.
                    NNN = 0
                    If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC AndAlso _
                        TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR AndAlso _
                        TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL AndAlso _
                        TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                        For III = 1 To JUGYO(TeDDS.sJJ).numMAX
                            If JUGYO(TeDDS.sJJ).intJnum(III) <> TeDDS.sjNUM Then
                                If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, III, 1) = "○" Then
                                    NNN = NNN + 1
                                End If
                            End If
                        Next
                        If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 OrElse JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 OrElse JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                            NNN = NNN + 1
                        End If
                    End If

                    '置き換えて見る
                    If Not (gSPFlgS <> 0 AndAlso TeDDS.Shift <> 0 AndAlso TeDDS.sTT <> TeDDD.sTT) OrElse NNN = 0 Then
                        ' The kind argument to sJchange is 4 in the teacher branch, 1 in the class
                        ' branch and 2 in the room branch, followed by the old and new value.
                        Call sJchange(CShort(TeDDS.sJJ), 4, CShort(TeDDS.sTT), CShort(TeDDD.sTT))
                    Else
                        '分割して見る
                        If TeDDS.Shift = 1 Then
                            ' With Shift 1 the split is made by block number (fJSplit with sjNUM);
                            ' any other nonzero Shift splits by period (fJSplit2 with sKnum).
                            Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                        Else
                            Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                        End If

                        'すべて置き換えてみる
                        Call sJchange(CShort(TeDDS.sJJ), 4, CShort(TeDDS.sTT), CShort(TeDDD.sTT))
                    End If
                Else
                    '選択科目の時
                    TesuCNT += 1
                    ItteCount += 1


                    '入れ替える
                    Call sItteS(TeDDS.sJJ)
                    '確定授業でないとき確定にしてしまう
                    If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                        For III = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                            Sentaku(TeDDS.sJJ).intDnum(III) = TeDDD.sDD
                            Sentaku(TeDDS.sJJ).intHnum(III) = TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(III) - Sentaku(TeDDS.sJJ).intJnum(III)
                        Next
                    End If
                    NNN = 0
                    ' For an elective, the assignment entry that was dragged is TeDDS.JNO, and all
                    ' later entry tests use this NC.
                    NC = TeDDS.JNO
                    If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(NC).intC AndAlso _
                        TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(NC).intR AndAlso _
                        TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(NC).intL AndAlso _
                        TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(NC).intT Then
                        For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                            If Sentaku(TeDDS.sJJ).intJnum(III) <> TeDDS.sjNUM Then
                                If Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "○" Then
                                    NNN = NNN + 1
                                End If
                            End If
                        Next   '科目が重複している
                        If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 OrElse Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 OrElse Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                            'このコマにどこかに入っているか
                            KKK = 0
                            ' KKK counts all "○" marks in entry NC; with more than one, an intHOPT
                            ' of 31, 32 or 33 on the dragged period adds one to NNN.
                            For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "○" Then
                                    KKK = KKK + 1
                                End If
                            Next
                            If KKK > 1 Then
                                NNN = NNN + 1
                            End If
                        End If
                    End If

                    '置き換えて見る
                    If Not (gSPFlgS <> 0 AndAlso TeDDS.Shift <> 0 AndAlso TeDDS.sTT <> TeDDD.sTT) OrElse NNN = 0 Then
                        ' With no other marked periods but both split flags set, only entry NC is
                        ' changed, and only if its teacher is the source teacher.
                        If NNN = 0 AndAlso TeDDS.Shift <> 0 AndAlso gSPFlgS <> 0 Then
                            If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(NC).intT Then
                                Call sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, NC)
                            End If
                        Else
                            '科目の中のすべてを取り替える
                            For NC = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                ' Otherwise every entry of the elective taught by the source
                                ' teacher is reassigned, which resets NC to one past the last
                                ' entry.
                                If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(NC).intT Then
                                    Call sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, NC)
                                End If
                            Next
                        End If
                    Else
                        '分割して見る

                        '入れ替える
                        If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(NC).intT Then

                            ' An elective holds at most 50 assignment entries; at 50 or more, the
                            ' split is abandoned, a count above 50 is pulled back to 50, and the
                            ' tables are rebuilt and repainted without changes.
                            If Sentaku(TeDDS.sJJ).intCRLTMAX >= 50 Then
                                MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                                Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                sTeTCRTClear(TeDDS)
                                sTeTCRTClear(TeDDD)
                                Call sJSSETALL(False)
                                Call sfrmPaintALL()
                                Pic1.Enabled = True
                                Exit Sub
                            End If
                            ' A new last entry starts from entry NC via Clones and takes its three
                            ' names, so both entries describe the same teacher, class, room and
                            ' subject.
                            Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                            Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(NC).Clones()
                            Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(NC)
                            Sentaku(TeDDS.sJJ).JName1(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName1(NC)
                            Sentaku(TeDDS.sJJ).JName2(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName2(NC)
                            '2013 9 30 追加 一部でこれだけにする
                            For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If TeDDS.Shift = 1 Then
                                    If Sentaku(TeDDS.sJJ).intJnum(III) = TeDDS.sjNUM Then
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "　"
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "○"
                                    Else
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "　"
                                    End If
                                ElseIf TeDDS.Shift > 1 Then
                                    If Sentaku(TeDDS.sJJ).intKnum(III) = TeDDS.sKnum Then
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "　"
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "○"
                                    Else
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "　"
                                    End If
                                End If
                            Next

                            '見るだけじゃなく、移動もする
                            Call sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, Sentaku(TeDDS.sJJ).intCRLTMAX)
                        End If

                    End If
                End If
                '移動する

                If TeDDS.sDD = 0 AndAlso TeDDS.sHH = 0 Then
                    ' A block not yet on the grid (day and hour 0) is placed by STeianGONext after the
                    ' reassignment.
                    TeachTeNaMode = 2
                    TEACHTeNA.intSJ = TeDDS.sSJ
                    TEACHTeNA.intNum = TeDDS.sJJ
                    TEACHTeNA.intJnum = TeDDS.sjNUM
                    TEACHTeNA.intKnum = TeDDS.sKnum
                    TEACHTeNA.intLEN = TeDDS.sLEN
                    TEACHTeNA.intSDD = TeDDS.sDD
                    TEACHTeNA.intSHH = TeDDS.sHH
                    TEACHTeNA.intDDD = 0
                    TEACHTeNA.intDHH = 0
                    SIKOBAK = gintSIKO
                    gintSIKO = 1
                    Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                    gintSIKO = SIKOBAK
                Else
                    ' For a block already on the grid, TenaARI at the destination is set to 99 and
                    ' the handler returns here, so the Select Case below does not run for this
                    ' drop.
                    TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    Call sJSSETALL(False)
                    Call sfrmPaintALL()
                    Pic1.Enabled = True
                    Exit Sub

                End If
            ElseIf (_Option1_1.Checked = True) AndAlso (TeDDS.sTC = TeDDD.sTC) AndAlso (TeDDS.sCC <> TeDDD.sCC) Then
                '教室の中の違うクラス
                '入れ替える
                If TeDDS.sSJ = 1 Then '普通の授業の時
                    ' The class branch repeats the teacher branch step for step, comparing and
                    ' replacing class numbers with kind 1.
                    TesuCNT += 1
                    ItteCount += 1
                    Call sItteJ(TeDDS.sJJ)
                    '確定授業でないとき確定にしてしまう
                    If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                        For III = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                            JUGYO(TeDDS.sJJ).intDnum(III) = TeDDD.sDD
                            JUGYO(TeDDS.sJJ).intHnum(III) = TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(III) - JUGYO(TeDDS.sJJ).intJnum(III)
                        Next
                    End If
                    NNN = 0
                    If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC AndAlso _
                        TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR AndAlso _
                        TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL AndAlso _
                        TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                        For III = 1 To JUGYO(TeDDS.sJJ).numMAX
                            If JUGYO(TeDDS.sJJ).intJnum(III) <> TeDDS.sjNUM Then
                                If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, III, 1) = "○" Then
                                    NNN = NNN + 1
                                End If
                            End If
                        Next
                        If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 OrElse JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 OrElse JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                            NNN = NNN + 1
                        End If
                    End If

                    '置き換えて見る
                    If Not (gSPFlgS <> 0 AndAlso TeDDS.Shift <> 0 AndAlso TeDDS.sCC <> TeDDD.sCC) OrElse NNN = 0 Then
                        ' The old and new class are passed, so sJchange replaces the source class
                        ' with the destination class.
                        Call sJchange(CShort(TeDDS.sJJ), 1, CShort(TeDDS.sCC), CShort(TeDDD.sCC))
                    Else
                        '分割して見る
                        If TeDDS.Shift = 1 Then
                            Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                        Else       '分割して見る
                            Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                        End If

                        'すべて置き換えてみる
                        Call sJchange(CShort(TeDDS.sJJ), 1, CShort(TeDDS.sCC), CShort(TeDDD.sCC))
                    End If
                Else
                    '選択科目の時
                    TesuCNT += 1
                    ItteCount += 1


                    '入れ替える
                    Call sItteS(TeDDS.sJJ)
                    '確定授業でないとき確定にしてしまう
                    If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                        For III = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                            Sentaku(TeDDS.sJJ).intDnum(III) = TeDDD.sDD
                            Sentaku(TeDDS.sJJ).intHnum(III) = TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(III) - Sentaku(TeDDS.sJJ).intJnum(III)
                        Next
                    End If
                    NNN = 0
                    ' As in the teacher branch, the dragged elective entry is TeDDS.JNO, and the
                    ' split and single-entry paths test its class.
                    NC = TeDDS.JNO
                    If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(NC).intC AndAlso _
                        TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(NC).intR AndAlso _
                        TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(NC).intL AndAlso _
                        TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(NC).intT Then
                        For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                            If Sentaku(TeDDS.sJJ).intJnum(III) <> TeDDS.sjNUM Then
                                If Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "○" Then
                                    NNN = NNN + 1
                                End If
                            End If
                        Next   '科目が重複している
                        If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 OrElse Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 OrElse Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                            'このコマにどこかに入っているか
                            KKK = 0
                            For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "○" Then
                                    KKK = KKK + 1
                                End If
                            Next
                            If KKK > 1 Then
                                NNN = NNN + 1
                            End If
                        End If
                    End If

                    '置き換えて見る
                    If Not (gSPFlgS <> 0 AndAlso TeDDS.Shift <> 0 AndAlso TeDDS.sCC <> TeDDD.sCC) OrElse NNN = 0 Then
                        ' A single entry is changed only when its class equals the source class;
                        ' otherwise all entries with that class are changed.
                        If NNN = 0 AndAlso TeDDS.Shift <> 0 AndAlso gSPFlgS <> 0 Then
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(NC).intC Then
                                Call sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, NC)
                            End If
                        Else
                            '科目の中のすべてを取り替える
                            For NC = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(NC).intC Then
                                    Call sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, NC)
                                End If
                            Next
                        End If
                    Else
                        '分割して見る

                        '入れ替える
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(NC).intC Then

                            ' The same 50-entry limit and abort path as in the teacher branch
                            ' protect the elective's entry table.
                            If Sentaku(TeDDS.sJJ).intCRLTMAX >= 50 Then
                                MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                                Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                sTeTCRTClear(TeDDS)
                                sTeTCRTClear(TeDDD)
                                Call sJSSETALL(False)
                                Call sfrmPaintALL()
                                Pic1.Enabled = True
                                Exit Sub
                            End If
                            Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                            Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(NC).Clones()
                            Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(NC)
                            Sentaku(TeDDS.sJJ).JName1(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName1(NC)
                            Sentaku(TeDDS.sJJ).JName2(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName2(NC)
                            '2013 9 30 追加 一部でこれだけにする
                            For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If TeDDS.Shift = 1 Then
                                    If Sentaku(TeDDS.sJJ).intJnum(III) = TeDDS.sjNUM Then
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "　"
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "○"
                                    Else
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "　"
                                    End If
                                ElseIf TeDDS.Shift > 1 Then
                                    If Sentaku(TeDDS.sJJ).intKnum(III) = TeDDS.sKnum Then
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "　"
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "○"
                                    Else
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "　"
                                    End If
                                End If
                            Next

                            '見るだけじゃなく、移動もする
                            Call sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, Sentaku(TeDDS.sJJ).intCRLTMAX)
                        End If
                    End If
                End If
                '移動する

                If TeDDS.sDD = 0 AndAlso TeDDS.sHH = 0 Then
                    TeachTeNaMode = 2
                    TEACHTeNA.intSJ = TeDDS.sSJ
                    TEACHTeNA.intNum = TeDDS.sJJ
                    TEACHTeNA.intJnum = TeDDS.sjNUM
                    TEACHTeNA.intKnum = TeDDS.sKnum
                    TEACHTeNA.intLEN = TeDDS.sLEN
                    TEACHTeNA.intSDD = TeDDS.sDD
                    TEACHTeNA.intSHH = TeDDS.sHH
                    TEACHTeNA.intDDD = 0
                    TEACHTeNA.intDHH = 0
                    SIKOBAK = gintSIKO
                    gintSIKO = 1
                    Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                    gintSIKO = SIKOBAK
                Else
                    TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    Call sJSSETALL(False)
                    Call sfrmPaintALL()
                    Pic1.Enabled = True
                    Exit Sub
                End If

            ElseIf (_Option1_2.Checked = True) AndAlso (TeDDS.sTC = TeDDD.sTC) AndAlso (TeDDS.sRR <> TeDDD.sRR) Then
                '教室の中の違う教室
                '入れ替える
                If TeDDS.sSJ = 1 Then '普通の授業の時
                    TesuCNT += 1
                    ItteCount += 1
                    ' The room branch follows the same steps with room numbers and kind 2.
                    Call sItteJ(TeDDS.sJJ)
                    '確定授業でないとき確定にしてしまう
                    If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                        For III = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                            JUGYO(TeDDS.sJJ).intDnum(III) = TeDDD.sDD
                            JUGYO(TeDDS.sJJ).intHnum(III) = TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(III) - JUGYO(TeDDS.sJJ).intJnum(III)
                        Next
                    End If
                    NNN = 0
                    If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC AndAlso _
                        TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR AndAlso _
                        TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL AndAlso _
                        TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                        For III = 1 To JUGYO(TeDDS.sJJ).numMAX
                            If JUGYO(TeDDS.sJJ).intJnum(III) <> TeDDS.sjNUM Then
                                If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, III, 1) = "○" Then
                                    NNN = NNN + 1
                                End If
                            End If
                        Next
                        If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 OrElse JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 OrElse JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                            NNN = NNN + 1
                        End If
                    End If

                    '置き換えて見る
                    If Not (gSPFlgS <> 0 AndAlso TeDDS.Shift <> 0 AndAlso TeDDS.sRR <> TeDDD.sRR) OrElse NNN = 0 Then
                        ' The old and new room are passed, so sJchange replaces the source room
                        ' with the destination room.
                        Call sJchange(CShort(TeDDS.sJJ), 2, CShort(TeDDS.sRR), CShort(TeDDD.sRR))
                    Else
                        '分割して見る
                        If TeDDS.Shift = 1 Then
                            Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                        Else
                            Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                        End If

                        'すべて置き換えてみる
                        Call sJchange(CShort(TeDDS.sJJ), 2, CShort(TeDDS.sRR), CShort(TeDDD.sRR))
                    End If
                Else
                    '選択科目の時
                    TesuCNT += 1
                    ItteCount += 1


                    '入れ替える
                    Call sItteS(TeDDS.sJJ)
                    '確定授業でないとき確定にしてしまう
                    If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = 0 Then
                        For III = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                            Sentaku(TeDDS.sJJ).intDnum(III) = TeDDD.sDD
                            Sentaku(TeDDS.sJJ).intHnum(III) = TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(III) - Sentaku(TeDDS.sJJ).intJnum(III)
                        Next
                    End If
                    NNN = 0
                    ' NC is the dragged entry TeDDS.JNO and is not changed on the split path, so
                    ' the split test below compares its room.
                    NC = TeDDS.JNO
                    If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(NC).intC AndAlso _
                        TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(NC).intR AndAlso _
                        TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(NC).intL AndAlso _
                        TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(NC).intT Then
                        For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                            If Sentaku(TeDDS.sJJ).intJnum(III) <> TeDDS.sjNUM Then
                                If Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "○" Then
                                    NNN = NNN + 1
                                End If
                            End If
                        Next   '科目が重複している
                        If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 OrElse Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 OrElse Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                            'このコマにどこかに入っているか
                            KKK = 0
                            For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "○" Then
                                    KKK = KKK + 1
                                End If
                            Next
                            If KKK > 1 Then
                                NNN = NNN + 1
                            End If
                        End If
                    End If

                    '置き換えて見る
                    If Not (gSPFlgS <> 0 AndAlso TeDDS.Shift <> 0 AndAlso TeDDS.sRR <> TeDDD.sRR) OrElse NNN = 0 Then
                        ' A single entry is changed only when its room equals the source room;
                        ' otherwise all entries using the source room are changed.
                        If NNN = 0 AndAlso TeDDS.Shift <> 0 AndAlso gSPFlgS <> 0 Then
                            If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(NC).intR Then
                                Call sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, NC)
                            End If
                        Else
                            '科目の中のすべてを取り替える
                            For NC = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(NC).intR Then
                                    Call sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, NC)
                                ElseIf Sentaku(TeDDS.sJJ).CRLT(NC).intR = 43 Then 'NOT3だけ外出は同時にいける 2017追加
                                End If
                            Next
                        End If
                    Else
                        '分割して見る

                        '入れ替える
                        If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(NC).intR AndAlso TeDDS.JNO = NC Then
                            ' The same 50-entry limit applies before a new room entry is appended.
                            If Sentaku(TeDDS.sJJ).intCRLTMAX >= 50 Then
                                MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                                Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                sTeTCRTClear(TeDDS)
                                sTeTCRTClear(TeDDD)
                                Call sJSSETALL(False)
                                Call sfrmPaintALL()
                                Pic1.Enabled = True
                                Exit Sub
                            End If
                            Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                            Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(NC).Clones()
                            Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(NC)
                            Sentaku(TeDDS.sJJ).JName1(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName1(NC)
                            Sentaku(TeDDS.sJJ).JName2(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName2(NC)
                            For III = 1 To Sentaku(TeDDS.sJJ).numMAX
                                If TeDDS.Shift = 1 Then
                                    If Sentaku(TeDDS.sJJ).intJnum(III) = TeDDS.sjNUM Then
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "　"
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "○"
                                    Else
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "　"
                                    End If
                                ElseIf TeDDS.Shift > 1 Then
                                    If Sentaku(TeDDS.sJJ).intKnum(III) = TeDDS.sKnum Then
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(NC).jFlg, III, 1) = "　"
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "○"
                                    Else
                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, III, 1) = "　"
                                    End If
                                End If
                            Next
                            '見るだけじゃなく、移動もする
                            Call sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, Sentaku(TeDDS.sJJ).intCRLTMAX)
                        End If
                    End If
                End If
                '移動する

                If TeDDS.sDD = 0 AndAlso TeDDS.sHH = 0 Then
                    TeachTeNaMode = 2
                    TEACHTeNA.intSJ = TeDDS.sSJ
                    TEACHTeNA.intNum = TeDDS.sJJ
                    TEACHTeNA.intJnum = TeDDS.sjNUM
                    TEACHTeNA.intKnum = TeDDS.sKnum
                    TEACHTeNA.intLEN = TeDDS.sLEN
                    TEACHTeNA.intSDD = TeDDS.sDD
                    TEACHTeNA.intSHH = TeDDS.sHH
                    TEACHTeNA.intDDD = 0
                    TEACHTeNA.intDHH = 0
                    SIKOBAK = gintSIKO
                    gintSIKO = 1
                    Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                    gintSIKO = SIKOBAK
                Else
                    TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    Call sJSSETALL(False)
                    Call sfrmPaintALL()
                    Pic1.Enabled = True
                    Exit Sub
                End If

            End If
        End If
        ND = TeDDD.sDD : NH = TeDDD.sHH
        ' The verdict code TenaARI holds for the destination cell picks the outcome; codes with no
        ' Case leave the data unchanged, and every path continues to the redisplay.
        Select Case TenaARI.iNM(TeDDD.sDD, TeDDD.sHH)
            Case 0, 20, 22, 24, 62, 63
                ' With the destination now in TEACHTeNA, sOsiMAKE fills TeOSI up to TeOSIMAX with
                ' every block to move, each with its old and new position.
                TEACHTeNA.intDDD = TeDDD.sDD
                TEACHTeNA.intDHH = TeDDD.sHH
                Call sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                TesuCNT += 1
                ItteCount += 1
                ' Entries are applied from the last to the first; subRSel runs only for a block
                ' already on the grid whose intRSel is above 1, and only when gintIdoSel is 1.
                For III = TeOSIMAX To 1 Step -1
                    If TeOSI(III).intSDD > 0 AndAlso TeOSI(III).intSHH > 0 Then
                        If TeOSI(III).intRSel > 1 AndAlso gintIdoSel = 1 Then
                            Call subRSel(III, TeDDD.sDD, TeDDD.sHH)
                        End If
                    End If
                    If TeOSI(III).intSJ = 1 Then
                        Call sItteJ(TeOSI(III).intNum)
                        If TeOSI(III).intSDD > 0 AndAlso TeOSI(III).intSHH > 0 Then
                            ' JN is the hour of the block's first period: e.g. intSHH 4, intJnum
                            ' 2, intKnum 3 gives 3; sJOutTujyo takes the block out of its old
                            ' place before the new day and hours are written.
                            JN = TeOSI(III).intSHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                            Call sJOutTujyo(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intSDD, JN)
                        End If
                        ' Each period of the block gets the new day and an hour offset from the
                        ' dragged period; e.g. intDHH 3, intJnum 5, intKnum 6, length 2 gives
                        ' hours 2 and 3.
                        For IIKO = TeOSI(III).intJnum To TeOSI(III).intJnum + TeOSI(III).intLEN - 1
                            JUGYO(TeOSI(III).intNum).intDnum(IIKO) = TeOSI(III).intDDD
                            JUGYO(TeOSI(III).intNum).intHnum(IIKO) = TeOSI(III).intDHH + IIKO - TeOSI(III).intKnum
                        Next
                        If TeOSI(III).intDDD > 0 AndAlso TeOSI(III).intDHH > 0 Then
                            JN = TeOSI(III).intDHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                            Call sJSetTujyo(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intDDD, JN, TeOSI(III).intKnum)
                        End If
                    ElseIf TeOSI(III).intSJ = 2 Then
                        ' Electives follow the same remove, rewrite and place order, but
                        ' sJOutTujyo2 and sJSetTujyo2 are given the dragged period's hour rather
                        ' than JN.
                        Call sItteS(TeOSI(III).intNum)
                        If TeOSI(III).intSDD > 0 AndAlso TeOSI(III).intSHH > 0 Then
                            JN = TeOSI(III).intSHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                            Call sJOutTujyo2(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intSDD, TeOSI(III).intSHH)
                        End If
                        For IIKO = TeOSI(III).intJnum To TeOSI(III).intJnum + TeOSI(III).intLEN - 1
                            Sentaku(TeOSI(III).intNum).intDnum(IIKO) = TeOSI(III).intDDD
                            Sentaku(TeOSI(III).intNum).intHnum(IIKO) = TeOSI(III).intDHH + IIKO - TeOSI(III).intKnum
                        Next
                        If TeOSI(III).intDDD > 0 AndAlso TeOSI(III).intDHH > 0 Then
                            JN = TeOSI(III).intDHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                            Call sJSetTujyo2(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intDDD, TeOSI(III).intDHH)
                        End If
                    End If
                Next III
            Case 10
                MsgBox("先生の禁制時間です", , "理由表示")
            Case 11
                MsgBox("科目の禁制時間です", , "理由表示")
            Case 21
                MsgBox("使用する教室に空きがありません", , "理由表示")
            Case 25
                If MsgBox("確定授業があります。ここに確定授業として重複配置しますか？　確定授業として重複配置すると同時展開と同様に扱われます。", MsgBoxStyle.YesNo, "理由表示") = MsgBoxResult.No Then
                Else
                    ' After a Yes, the push list is built the same way, but each entry that has a
                    ' destination is only passed to sSetKakutei or sSetKakutei2 with a first
                    ' argument of 2. No removal from the old place and no day or hour rewrite is
                    ' made here.
                    TEACHTeNA.intDDD = TeDDD.sDD
                    TEACHTeNA.intDHH = TeDDD.sHH
                    Call sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                    TesuCNT += 1
                    ItteCount += 1
                    For III = TeOSIMAX To 1 Step -1
                        ' Ordinary lessons go to sSetKakutei with the first-period hour JN;
                        ' electives go to sSetKakutei2 with the destination hour.
                        If TeOSI(III).intSJ = 1 Then
                            Call sItteJ(TeOSI(III).intNum)
                            If TeOSI(III).intDDD > 0 AndAlso TeOSI(III).intDHH > 0 Then
                                JN = TeOSI(III).intDHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                                Call sSetKakutei(2, TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intDDD, JN)
                            End If
                        ElseIf TeOSI(III).intSJ = 2 Then
                            Call sItteS(TeOSI(III).intNum)
                            If TeOSI(III).intDDD > 0 AndAlso TeOSI(III).intDHH > 0 Then
                                JN = TeOSI(III).intDHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                                Call sSetKakutei2(2, TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intDDD, TeOSI(III).intDHH)
                            End If
                        End If
                    Next III
                End If
            Case 27
                ' With gintOSIDASI at 0, code 27 is handled exactly like the codes in the first
                ' Case; otherwise only a message is shown.
                If gintOSIDASI = 0 Then
                    TEACHTeNA.intDDD = TeDDD.sDD
                    TEACHTeNA.intDHH = TeDDD.sHH
                    Call sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                    TesuCNT += 1
                    ItteCount += 1
                    For III = TeOSIMAX To 1 Step -1
                        If TeOSI(III).intSDD > 0 AndAlso TeOSI(III).intSHH > 0 Then
                            If TeOSI(III).intRSel > 1 AndAlso gintIdoSel = 1 Then
                                Call subRSel(III, TeDDD.sDD, TeDDD.sHH)
                            End If
                        End If
                        If TeOSI(III).intSJ = 1 Then
                            Call sItteJ(TeOSI(III).intNum)
                            If TeOSI(III).intSDD > 0 AndAlso TeOSI(III).intSHH > 0 Then
                                JN = TeOSI(III).intSHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                                Call sJOutTujyo(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intSDD, JN)
                            End If
                            For IIKO = TeOSI(III).intJnum To TeOSI(III).intJnum + TeOSI(III).intLEN - 1
                                JUGYO(TeOSI(III).intNum).intDnum(IIKO) = TeOSI(III).intDDD
                                JUGYO(TeOSI(III).intNum).intHnum(IIKO) = TeOSI(III).intDHH + IIKO - TeOSI(III).intKnum
                            Next
                            If TeOSI(III).intDDD > 0 AndAlso TeOSI(III).intDHH > 0 Then
                                JN = TeOSI(III).intDHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                                Call sJSetTujyo(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intDDD, JN, TeOSI(III).intKnum)
                            End If
                        ElseIf TeOSI(III).intSJ = 2 Then
                            Call sItteS(TeOSI(III).intNum)
                            If TeOSI(III).intSDD > 0 AndAlso TeOSI(III).intSHH > 0 Then
                                JN = TeOSI(III).intSHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                                Call sJOutTujyo2(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intSDD, TeOSI(III).intSHH)
                            End If
                            For IIKO = TeOSI(III).intJnum To TeOSI(III).intJnum + TeOSI(III).intLEN - 1
                                Sentaku(TeOSI(III).intNum).intDnum(IIKO) = TeOSI(III).intDDD
                                Sentaku(TeOSI(III).intNum).intHnum(IIKO) = TeOSI(III).intDHH + IIKO - TeOSI(III).intKnum
                            Next
                            If TeOSI(III).intDDD > 0 AndAlso TeOSI(III).intDHH > 0 Then
                                JN = TeOSI(III).intDHH + TeOSI(III).intJnum - TeOSI(III).intKnum
                                Call sJSetTujyo2(TeOSI(III).intNum, TeOSI(III).intJnum, TeOSI(III).intLEN, TeOSI(III).intDDD, TeOSI(III).intDHH)
                            End If
                        End If
                    Next III
                Else
                    MsgBox("選択授業があります", , "理由表示")
                End If
            Case 30
                MsgBox("すでに同じ授業がこの日にあります", , "理由表示")
            Case 31
                MsgBox("同じ日に授業できない科目があるで指定された科目があります", , "理由表示")
            Case 32
                MsgBox("指定された授業時数の制限を越えます", , "理由表示")
            Case 33
                MsgBox("指定された連続する授業時数の制限を越えます", , "理由表示")
            Case 34
                MsgBox("帯(スライド)指定の授業間隔が確保できません", , "理由表示")
            Case 35
                MsgBox("指定された１日の空き時間が確保できません", , "理由表示")
            Case 38
                MsgBox("同じクラスの授業が連続します", , "理由表示")
            Case 39
                MsgBox("同じクラスの授業がすでにあります", , "理由表示")
            Case 40
                MsgBox("２単位のうち一つは午前に配置しなければなりません", , "理由表示")
            Case 42
                MsgBox("同じ教科が連続するのでこの時間には配置できません", , "理由表示")
            Case 43
                MsgBox("違う学年の授業が連続するのでこの時間には配置できません", , "理由表示")
            Case 52
                MsgBox("先生マスクされています", , "理由表示")
            Case 99
                MsgBox("ここには授業が入りません", , "理由表示")
        End Select
        ' The teacher view passes the destination class to subSDisp, and the other views pass the
        ' destination teacher.
        If _Option1_0.Checked = True Then
            Call subSDisp(CShort(TeDDD.sCC))
        Else
            Call subSDisp(CShort(TeDDD.sTT))
        End If

        ' Both records are cleared on every path that reaches this point, so the next drag starts
        ' from empty source and destination fields. All tables are rebuilt with sJSSETALL(False)
        ' before every form is repainted.
        sTeTCRTClear(TeDDS)
        sTeTCRTClear(TeDDD)
        Call sJSSETALL(False)
        Call sfrmPaintALL()
        Pic1.Enabled = True
        ' A full garbage collection is forced after each completed drop.
        GC.Collect()
    End Sub
End Class

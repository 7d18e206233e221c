' Handles a double-click on the Pic1 grid by resolving the cell under the cursor to a timetable
' entry, then opening or refreshing timetable MDI child windows for the class, room, teacher or
' lesson involved. curOptLesx and curOptLesy pick the column and row, and the row's TenatblVI
' entry says whether the row is a teacher, class, room or lesson. One of the InTeach2020,
' InClass2020, InRoom2020 or InLesson2020 tables then yields a JUGYO or Sentaku entry, which
' supplies the class, room, lesson and teacher numbers. When gintRENDO is 1, windows are opened
' for every class, room and teacher number found; otherwise only the window matching the row's own
' kind is opened. The Pic1DoubleClickBusy field keeps the handler from re-entering itself, and the
' globals gintCNO, gintRNO, gintTNO and gintLNO are set before a new window is shown.
Option Strict Off
Option Explicit On
Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while a double-click is being handled; set after the early exits and cleared just
    ''' before the normal exit.
    ''' </summary>
    Private Pic1DoubleClickBusy As Boolean

    Private Sub Pic1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic1.DoubleClick
        Dim Index As Integer = eventSender.Tag
        ' Declared Object so that, with Option Strict Off, members such as lblClass, LblTeach and
        ' frmClassS_Paint resolve at run time on whichever MDI child the loops below visit.
        Dim j As Object
        ' crltC, crltR, crltL and crltT start at 0 and stay 0 when no entry is resolved; the
        ' window code below treats 0 as nothing to open.
        Dim crltC As Integer
        Dim crltR As Integer
        Dim crltL As Integer
        Dim crltT As Integer
        Dim crltNumH As Integer

        Dim JS As Integer
        Dim JS1 As Integer
        Dim JS2 As Integer
        Dim KK As Integer

        On Error GoTo ERR_Renamed
        Dim isDS As Integer
        Dim isSet As Integer

        Dim x As Integer
        Dim cntS As Integer
        Dim cntI As Integer

        Dim curLESX As Integer
        Dim curLESY As Integer
        Dim Curcelly1 As Integer
        Dim Curcelly2 As Integer

        Dim curRow As Integer


        ' This exit comes before the clear, the busy check and every window change, so nothing at
        ' all happens while gintDAME is above 0.
        If gintDAME > 0 Then Exit Sub

        ' This clear runs before the Pic1DoubleClickBusy check, so it also runs for a double-click that then exits
        ' on the guard.
        Call sTeTCRTClear(TeDDS)

        ' x is only ever set to 1 in this handler, so the later room checks on x > 0 pass even
        ' when the room branch is not taken.
        x = 1

        ' Pic1DoubleClickBusy blocks a second double-click while this one runs. The early exit above happens before
        ' Pic1DoubleClickBusy is set, so it leaves Pic1DoubleClickBusy unchanged.
        If Pic1DoubleClickBusy Then Exit Sub
        Pic1DoubleClickBusy = True
        curLESX = curOptLesx
        curLESY = curOptLesy
        '
        Curcelly1 = intNarabiD((1 - curLESX - Xstart) * (-(curLESX <> 0)))
        Curcelly2 = intNarabiH((1 - curLESX - Xstart) * (-(curLESX <> 0)))

        ' Same pattern for the row: curLESY = -4 with Ystart = 0 gives JS = 5, while curLESY = 0
        ' gives JS = 0, which fails the test below so no entry is resolved.
        JS = (1 - curLESY - Ystart) * (-(curLESY <> 0))
        crltNumH = JS

        ' JS must lie strictly between 0 and TenatblVICnt; otherwise all four crlt values stay 0.
        If JS > 0 And JS < TenatblVICnt Then
            ' crltV chooses the per-teacher (4), per-class (1), per-room (2) or per-lesson (3)
            ' table; each case reads slot 1 of the cell DDHH(Curcelly1)(Curcelly2) and fills the
            ' four crlt values.
            Select Case TenatblVI(JS).crltV
                Case 4      '先生の場合
                    JS1 = TenatblVI(JS).crltNumV
                    ' An intHOPT below 29 means intNum holds a JUGYO index, read through CRLT(0);
                    ' 29 or more means it holds a Sentaku index, read through CRLT(1). In each
                    ' branch one of isSet and isDS is left at 0.
                    If InTeach2020(JS1).DDHH(Curcelly1)(Curcelly2).intHOPT(1) < 29 Then     '未選択の場合は1行目にセットする
                        isSet = InTeach2020(JS1).DDHH(Curcelly1)(Curcelly2).intNum(1)
                        crltC = JUGYO(isSet).CRLT(0).intC
                        crltR = JUGYO(isSet).CRLT(0).intR
                        crltL = JUGYO(isSet).CRLT(0).intL
                        crltT = JUGYO(isSet).CRLT(0).intT
                        isDS = 0
                    Else
                        isDS = InTeach2020(JS1).DDHH(Curcelly1)(Curcelly2).intNum(1)
                        crltC = Sentaku(isDS).CRLT(1).intC
                        crltR = Sentaku(isDS).CRLT(1).intR
                        crltL = Sentaku(isDS).CRLT(1).intL
                        crltT = Sentaku(isDS).CRLT(1).intT
                        isSet = 0
                    End If
                Case 1      'クラスの場合
                    ' crltC briefly holds the class number used to index InClass2020; the JUGYO
                    ' branch then overwrites it, while the Sentaku branch still reads it before
                    ' overwriting.
                    crltC = TenatblVI(JS).crltNumV
                    If InClass2020(crltC).DDHH(Curcelly1)(Curcelly2).intHOPT(1) < 29 Then     '未選択の場合は1行目にセットする
                        isSet = InClass2020(crltC).DDHH(Curcelly1)(Curcelly2).intNum(1)
                        crltC = JUGYO(isSet).CRLT(0).intC
                        crltR = JUGYO(isSet).CRLT(0).intR
                        crltL = JUGYO(isSet).CRLT(0).intL
                        crltT = JUGYO(isSet).CRLT(0).intT
                        isDS = 0
                    Else
                        isDS = InClass2020(crltC).DDHH(Curcelly1)(Curcelly2).intNum(1)
                        crltC = Sentaku(isDS).CRLT(1).intC
                        crltR = Sentaku(isDS).CRLT(1).intR
                        crltL = Sentaku(isDS).CRLT(1).intL
                        crltT = Sentaku(isDS).CRLT(1).intT
                        isSet = 0
                    End If
                Case 2      '教室の場合
                    ' crltR holds the clicked room number, used both to index InRoom2020 and to
                    ' match CRLT(KK).intR in the search below; it is overwritten only after that
                    ' search.
                    crltR = TenatblVI(JS).crltNumV
                    x = 1
                    If InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intHOPT(x) < 29 Then     '未選択の場合は1行目にセットする
                        isSet = InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intNum(x)
                        crltC = JUGYO(isSet).CRLT(0).intC
                        crltR = JUGYO(isSet).CRLT(0).intR
                        crltL = JUGYO(isSet).CRLT(0).intL
                        crltT = JUGYO(isSet).CRLT(0).intT
                        iSS = 0
                    Else
                        isDS = InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intNum(x)
                        curRow = x
                        ' With x = 1, the count loop checks only slot 1, whose intNum is isDS
                        ' itself, so cntS stays 0 and curRow - cntS is 1; the test in the search
                        ' below is then false and every pass takes its Else branch.
                        cntS = 0
                        For cntI = 1 To x
                            If InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intNum(cntI) <> isDS Then
                                cntS = cntS + 1
                            End If
                        Next
                        '
                        For KK = 1 To Sentaku(isDS).intCRLTMAX
                            If curRow - cntS > 1 Then
                                If InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intJnum(x) = InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intJnum(x - 1) Then
                                    curRow -= 1
                                Else
                                    If crltR = Sentaku(isDS).CRLT(KK).intR And Mid(Sentaku(isDS).CRLT(KK).jFlg, CInt(InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intKnum(x)), 1) = "○" Then
                                        Exit For
                                    End If
                                End If
                            Else
                                If crltR = Sentaku(isDS).CRLT(KK).intR And Mid(Sentaku(isDS).CRLT(KK).jFlg, CInt(InRoom2020(crltR).DDHH(Curcelly1)(Curcelly2).intKnum(x)), 1) = "○" Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' Clamps KK after a failed search: with intCRLTMAX = 3 and no match, KK
                        ' ends at 4 and becomes 3; with intCRLTMAX = 0 the loop body never runs,
                        ' KK is 1, and the clamp makes it 0, so CRLT(0) is read.
                        If KK > Sentaku(isDS).intCRLTMAX Then KK = Sentaku(isDS).intCRLTMAX
                        ' Class and teacher come from the matched entry KK, but room and lesson
                        ' always come from entry 1.
                        crltC = Sentaku(isDS).CRLT(KK).intC
                        crltR = Sentaku(isDS).CRLT(1).intR
                        crltL = Sentaku(isDS).CRLT(1).intL
                        crltT = Sentaku(isDS).CRLT(KK).intT
                        isSet = 0
                    End If

                Case 3  '科目の場合
                    crltL = TenatblVI(JS).crltNumV
                    If InLesson2020(crltL).DDHH(Curcelly1)(Curcelly2).intHOPT(1) < 29 Then     '未選択の場合は1行目にセットする
                        isSet = InLesson2020(crltL).DDHH(Curcelly1)(Curcelly2).intNum(1)
                        crltC = JUGYO(isSet).CRLT(0).intC
                        crltR = JUGYO(isSet).CRLT(0).intR
                        crltL = JUGYO(isSet).CRLT(0).intL
                        crltT = JUGYO(isSet).CRLT(0).intT
                        isDS = 0
                    Else
                        isDS = InLesson2020(crltL).DDHH(Curcelly1)(Curcelly2).intNum(1)
                        crltC = Sentaku(isDS).CRLT(1).intC
                        crltR = Sentaku(isDS).CRLT(1).intR
                        crltL = Sentaku(isDS).CRLT(1).intL
                        crltT = Sentaku(isDS).CRLT(1).intT
                        isSet = 0
                    End If

            End Select
        End If

        ' Clears JS1, JS2 and KK so the simple mode below can reuse JS1 as the entity number and
        ' JS2 as its window-already-shown flag.
        JS1 = 0 : JS2 = 0 : KK = 0
        '２重起動フラグ
        Dim flagC As Integer = 0
        ' flagC, flagR and flagT stay 0 until an existing window of that kind has been reused,
        ' which decides whether a new one is opened after the loop.
        Dim flagR As Integer = 0
        Dim flagT As Integer = 0
        ' All five forms are built on every pass, but at most three are shown in gintRENDO mode
        ' and at most one in simple mode; frmClass2 serves gintRENDO mode and frmClass serves
        ' simple mode.
        Dim frmLesson As New frmLessonS
        Dim frmClass As New frmClassS
        Dim frmTeach As New frmTeachS
        Dim frmRoom As New frmRoomS
        Dim frmClass2 As New frmClassS

        '２重起動チェックのためフォームオブジェクト生成
        'チェックモードＯＮ
        If gintRENDO = 1 Then
            '
            For Each j In mdi2020.Instance.MdiChildren
                '
                If j.Name = "frmJyugyo" Then            '↑↑↑時間割表
                ElseIf j.Name = "frmSJyugyo" Then       '↑↑↑時間割表
                ElseIf j.Name = "frmClassS" Then    '↓↓↓クラス別時間割表
                    ' The first frmClassS found is reused whatever class it showed: it is restored
                    ' (WindowState 0 is Normal), brought forward, relabelled with crltC and
                    ' repainted. Later frmClassS windows showing that same class are closed, and
                    ' the others are left open.
                    If (crltC > 0) Then
                        If (flagC = 0) Then
                            Class_Renamed(crltC).iLock = 1
                            j.Show()
                            ' Restores a minimized or maximized window to normal size before
                            ' bringing it to the front.
                            j.WindowState = 0
                            j.BringToFront()
                            j.lblClass.Text = CStr(crltC)
                            j.frmClassS_Paint(j)   'クラスごと表示更新
                            flagC = 1   'クラス別時間割表を１度呼んだらセット
                        Else
                            ' The label text holds the class number, so Val of it identifies a
                            ' duplicate window for the same class.
                            If Val(j.lblClass.Text) = crltC Then
                                j.Close()   'クラス別時間割をクリア
                            End If
                        End If
                    End If
                    '1つしか呼ばれないはず
                ElseIf j.Name = "frmRoomS" Then     '↓↓↓教室別時間割表
                    ' Same reuse-then-close-duplicates rule as the class branch, keyed on crltR
                    ' and the window's lblRoom.
                    If (crltR > 0) Then
                        If (flagR = 0) Then
                            Room(crltR).iLock = 1
                            j.Show()
                            j.WindowState = 0
                            j.BringToFront()
                            j.lblRoom.Text = CStr(crltR)
                            j.frmRoomS_Paint(j)     '教室ごと表示更新
                            flagR = 1                   '教室別時間割表を１度呼んだらセット
                        Else
                            If Val(j.lblRoom.Text) = crltR Then
                                j.Close()   '教室別時間割をクリア
                            End If
                        End If
                    End If
                    '1つしか呼ばれないはず
                ElseIf j.Name = "frmLessonS" Then   '↓↓↓教科別時間割表
                    '科目の処理
                ElseIf j.Name = "frmTeachS" Then    '↓↓↓教師別時間割表
                    '
                    If (crltT > 0) Then
                        ' Same rule for teacher windows, keyed on crltT and LblTeach.
                        If (flagT = 0) Then
                            j.Show()
                            Teach(crltT).iLock = 1
                            j.WindowState = 0
                            j.BringToFront()
                            j.LblTeach.Text = CStr(crltT)   'ラベルに先生の番号を表示する
                            j.frmTeachS_Paint(j)   '教師ごと表示更新
                            flagT = 1                       '教師別時間割表を１度呼んだらセット
                        Else
                            If Val(j.LblTeach.Text) = crltT Then
                                j.Close()       '教師別時間割をクリア
                            End If
                        End If
                    End If
                    '1つしか呼ばれないはず
                End If
            Next
            'クラス
            If flagC = 0 And crltC > 0 Then
                ' Runs only when no frmClassS was open to reuse: sets gintCNO, marks the class
                ' with iLock and shows the freshly built form. No block in this mode opens a
                ' lesson window, so crltL is never used to open one.
                gintCNO = crltC   '選択
                Class_Renamed(crltC).iLock = 1
                frmClass2.Show()
                frmClass2.BringToFront()
            End If
            '教室
            If flagR = 0 And crltR > 0 Then
                ' A new room window likewise gets gintRNO and the room's iLock set before it is
                ' shown.
                gintRNO = crltR
                Room(gintRNO).iLock = 1
                frmRoom.Show()
                frmRoom.BringToFront()
            End If
            '教師
            If flagT = 0 And crltT > 0 Then
                '
                gintTNO = crltT
                ' A new teacher window follows the same order: gintTNO and the iLock are set
                ' first, then the form is shown.
                Teach(gintTNO).iLock = 1
                frmTeach.Show()
                frmTeach.BringToFront()
            End If

        Else        '簡易モード’重複起動しない，それぞれ１つしか起動できない
            '
            '
            If JS > 0 Then
                ' Simple mode ignores the crlt values and opens only the kind named by the clicked
                ' row, using crltNumV directly; it tests only JS > 0, not the upper bound checked
                ' earlier.
                Select Case TenatblVI(JS).crltV
                    Case 4      '先生の場合
                        JS1 = TenatblVI(JS).crltNumV
                        For Each j In mdi2020.Instance.MdiChildren
                            If j.Name = "frmJyugyo" Then            '↑↑↑時間割表
                            ElseIf j.Name = "frmSJyugyo" Then       '↑↑↑時間割表
                            ElseIf (j.Name = "frmClassS") Then      '↓↓↓クラス別時間割表
                            ElseIf (j.Name = "frmRoomS") Then       '↓↓↓教室別時間割表
                            ElseIf (j.Name = "frmLessonS") Then     '↓↓↓教科別時間割表
                            ElseIf j.Name = "frmTeachS" Then        '↓↓↓教師別時間割表
                                ' JS1 > 0 means the row names a real teacher; a 0 leaves every
                                ' window untouched.
                                If JS1 > 0 Then   '1つの先生が選ばれたならば
                                    ' JS2 = 0 marks the first frmTeachS found, which is reused;
                                    ' later ones already showing this teacher are closed.
                                    If JS2 = 0 Then
                                        j.Show()
                                        Teach(JS1).iLock = 1
                                        j.WindowState = 0
                                        j.BringToFront()
                                        j.LblTeach.Text = CStr(JS1)   'ラベルに先生の番号を表示する
                                        j.frmTeachS_Paint(j)   '教師ごと表示更新
                                        JS2 = 1                       '教師別時間割表を１度呼んだらセット
                                    Else
                                        If (Val(j.LblTeach.Text) = JS1) Then
                                            j.Close()       '教師別時間割をクリア
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' Runs when no teacher window was reused: records the teacher in gintTNO,
                        ' locks it and opens a new frmTeachS.
                        If JS2 = 0 And JS1 > 0 Then
                            gintTNO = JS1   '選択
                            Teach(gintTNO).iLock = 1
                            frmTeach.Show()
                            frmTeach.BringToFront()
                        End If
                        '-----------------------------------------------
                    Case 1      'クラスの場合
                        JS1 = TenatblVI(JS).crltNumV
                        For Each j In mdi2020.Instance.MdiChildren
                            If j.Name = "frmJyugyo" Then            '↑↑↑時間割表
                            ElseIf j.Name = "frmSJyugyo" Then       '↑↑↑時間割表
                            ElseIf (j.Name = "frmTeachS") Then      '↓↓↓教師別時間割表
                            ElseIf (j.Name = "frmRoomS") Then       '↓↓↓教室別時間割表
                            ElseIf (j.Name = "frmLessonS") Then     '↓↓↓教科別時間割表
                            ElseIf (j.Name = "frmClassS") Then      '↓↓↓クラス別時間割表
                                ' Same rule for class windows, keyed on crltNumV and lblClass.
                                If JS1 > 0 Then   '1つのクラスが選ばれたならば
                                    If JS2 = 0 Then
                                        j.Show()
                                        Class_Renamed(JS1).iLock = 1
                                        j.WindowState = 0
                                        j.BringToFront()
                                        j.lblClass.Text = CStr(JS1)
                                        j.frmClassS_Paint(j)  'クラス選択 '表示
                                        JS2 = 1 '開いたのを控える（重複起動しないように）
                                    Else
                                        If Val(j.lblClass.Text) = JS1 Then
                                            j.Close()
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If JS2 = 0 And JS1 > 0 Then
                            gintCNO = JS1   '選択
                            Class_Renamed(gintCNO).iLock = 1
                            frmClass.Show()
                            frmClass.BringToFront()
                        End If
                        '-----------------------------------------------
                    Case 2      '教室の場合
                        JS1 = TenatblVI(JS).crltNumV
                        For Each j In mdi2020.Instance.MdiChildren
                            If j.Name = "frmJyugyo" Then            '↑↑↑時間割表
                            ElseIf j.Name = "frmSJyugyo" Then       '↑↑↑時間割表
                            ElseIf (j.Name = "frmTeachS") Then      '↓↓↓教師別時間割表
                            ElseIf (j.Name = "frmClassS") Then      '↓↓↓クラス別時間割表
                            ElseIf (j.Name = "frmLessonS") Then     '↓↓↓教科別時間割表
                            ElseIf (j.Name = "frmRoomS") Then       '↓↓↓教室別時間割表
                                ' x is always 1 here, so only JS1 > 0 decides whether a room
                                ' window is handled.
                                If JS1 > 0 And x > 0 Then   '1つの教室が選ばれたならば
                                    If JS2 = 0 Then
                                        j.Show()
                                        Room(JS1).iLock = 1
                                        j.WindowState = 0
                                        j.BringToFront()
                                        j.lblRoom.Text = CStr(JS1)
                                        j.frmRoomS_Paint(j)   '教室ごと表示更新
                                        JS2 = 1
                                    Else
                                        If Val(j.lblRoom.Text) = JS1 Then
                                            j.Close()
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Opens a new room window only when none was reused and a room number is
                        ' known.
                        If JS2 = 0 And JS1 > 0 And x > 0 Then
                            gintRNO = JS1   '選択
                            Room(gintRNO).iLock = 1
                            frmRoom.Show()
                            frmRoom.BringToFront()
                        End If
                        '-----------------------------------------------
                    Case 3  '科目の場合
                        ' Lesson windows are handled only in this simple mode.
                        JS1 = TenatblVI(JS).crltNumV
                        For Each j In mdi2020.Instance.MdiChildren
                            If j.Name = "frmJyugyo" Then            '↑↑↑時間割表
                            ElseIf j.Name = "frmSJyugyo" Then       '↑↑↑時間割表
                            ElseIf (j.Name = "frmClassS") Then      '↓↓↓クラス別時間割表
                            ElseIf (j.Name = "frmRoomS") Then       '↓↓↓教室別時間割表
                            ElseIf (j.Name = "frmTeachS") Then      '↓↓↓教師別時間割表
                            ElseIf (j.Name = "frmLessonS") Then     '↓↓↓教科別時間割表
                                If JS1 > 0 Then
                                    If JS2 = 0 Then
                                        j.Show()
                                        Lesson(JS1).iLock = 1
                                        j.WindowState = 0
                                        j.BringToFront()
                                        j.lblLesson.Text = CStr(JS1)
                                        j.frmLessonS_Paint(j)
                                        JS2 = 1
                                    Else
                                        If Val(j.lblLesson.Text) = JS1 Then
                                            j.Close()
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Sets gintLNO and the lesson's iLock before showing a new lesson window.
                        If JS2 = 0 And JS1 > 0 Then
                            gintLNO = JS1   '選択
                            Lesson(gintLNO).iLock = 1
                            frmLesson.Show()
                            frmLesson.BringToFront()
                        End If
                End Select
            '
            End If

        End If
        Pic1DoubleClickBusy = False
        ' Pending window messages are processed only after the busy flag is cleared, so a queued
        ' double-click runs the handler in full.
        Application.DoEvents()
        Exit Sub

ERR_Renamed:
        ' Error 7 is the VB out-of-memory error: after telling the user, Resume retries the
        ' failing statement, and it keeps retrying for as long as that statement fails with error
        ' 7.
        If (Err.Number = 7) Then
            MsgBox("メモリが不足しています", , "システムリソース不足")
            Application.DoEvents()
            Resume
        End If

        Application.DoEvents()
        ' Any other error skips the failing statement. A crlt value can then stay 0, and no window
        ' opens for that entity, but the run still reaches the reset of Pic1DoubleClickBusy.
        Resume Next
    End Sub

End Class

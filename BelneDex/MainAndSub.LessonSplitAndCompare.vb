' Works on the shared lesson table JUGYO and elective table Sentaku, and on the lookup tables
' Lesson, Teach, Room and Class_Renamed, using their counters gintJyugyo, gintSJyugyo, gintClass,
' gintRoom and gintTeach. fJSplit and fJSplit2 move some of a lesson's time slots into a newly
' appended lesson and hand the new index back through their ByRef arguments. AddJyuGyoRange pastes
' copied rows into JUGYO and raises gintJyugyo to cover them. sSJTanninCHG reassigns homeroom-type
' lessons when a teacher moves from class CC to NewCC. funSComp gives an ordering test for two
' lessons, and the fstr functions build Japanese display text for option panels and elective
' names.
Partial Module MainAndSub
    ''' <summary>
    ''' Splits off every slot of lesson JJ whose intJnum equals Jn into a new lesson at gintJyugyo +
    ''' 1. It returns 1 and changes nothing when every slot matches. Otherwise it returns 0 and
    ''' rewrites JJ to the new index and Jn to 1 through ByRef, so the caller keeps working on the
    ''' moved slots.
    ''' </summary>
    Public Function fJSplit(ByRef JJ As Integer, ByRef Jn As Integer) As Integer
        Dim i, II, MaxII As Integer

        ' II counts the matching slots; it is both the size of the new lesson and the distance the
        ' remaining slots are shifted down.
        II = 0
        MaxII = JUGYO(JJ).numMAX
        For i = 1 To MaxII
            If Jn = JUGYO(JJ).intJnum(i) Then       '切り離したい授業の時数と一致する？
                II = II + 1
            End If
        Next i
        ' If all slots match, splitting would leave the source empty, so the table is left
        ' untouched.
        If II = JUGYO(JJ).numMAX Then
            fJSplit = 1 '分割元はなくなる
        Else
            gintJyugyo = gintJyugyo + 1                                         '新しい授業を定義する
            ' The array gets one spare element past the new last lesson, and that spare is
            ' initialised so its arrays exist.
            ReDim Preserve JUGYO(gintJyugyo + 1)
            JUGYO(gintJyugyo + 1).Initialize()
            ' The new lesson starts as a clone of the source, so it shares no arrays with it; its
            ' slot data is then rebuilt below.
            JUGYO(gintJyugyo) = tJYUGYOClones(JUGYO(JJ))        'Copy JYUGYO( to JYUGYO( ), 新しい授業を cc ﾌﾗｸﾞでｾｯﾄ

            sItteJ(gintJyugyo)
            JUGYO(gintJyugyo).numMAX = 0
            For i = 1 To JUGYO(JJ).numMAX   '時間を minHH に書き直す
                JUGYO(gintJyugyo).intDnum(i) = 0
                JUGYO(gintJyugyo).intHnum(i) = 0
                JUGYO(gintJyugyo).intJnum(i) = 0
                JUGYO(gintJyugyo).intKnum(i) = 0    '200627
                JUGYO(gintJyugyo).intHOPT(i) = 0    '200703
                ' Matching slots are appended to the new lesson in their original order. Their
                ' intKnum becomes their position, 1..II, and all of them get intJnum 1.
                If Jn = JUGYO(JJ).intJnum(i) Then       'YOSEB(4, I2%)を移す
                    JUGYO(gintJyugyo).numMAX = JUGYO(gintJyugyo).numMAX + 1
                    JUGYO(gintJyugyo).intDnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intDnum(i)
                    JUGYO(gintJyugyo).intHnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHnum(i)
                    JUGYO(gintJyugyo).intHOPT(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHOPT(i) '200703
                    JUGYO(gintJyugyo).intJnum(JUGYO(gintJyugyo).numMAX) = 1
                    JUGYO(gintJyugyo).intKnum(JUGYO(gintJyugyo).numMAX) = JUGYO(gintJyugyo).numMAX '200627
                End If
                ' Slots with a smaller intJnum stay where they are. This compaction only closes
                ' the gap correctly when the slots are ordered by intJnum, so the matching run
                ' sits before all larger ones.
                If Jn <= JUGYO(JJ).intJnum(i) Then
                    ' Slot arrays are read no further than index 32, so a source index past 32
                    ' clears the slot instead of copying.
                    If i + II <= 32 Then
                        JUGYO(JJ).intDnum(i) = JUGYO(JJ).intDnum(i + II)
                        JUGYO(JJ).intHnum(i) = JUGYO(JJ).intHnum(i + II)
                        JUGYO(JJ).intHOPT(i) = JUGYO(JJ).intHOPT(i + II)    '200803
                        JUGYO(JJ).intJnum(i) = JUGYO(JJ).intJnum(i + II) - II
                    Else    '200803
                        JUGYO(JJ).intDnum(i) = 0
                        JUGYO(JJ).intHnum(i) = 0
                        JUGYO(JJ).intHOPT(i) = 0
                        JUGYO(JJ).intJnum(i) = 0
                        JUGYO(JJ).intKnum(i) = 0    '200627
                    End If
                End If
            Next i
            JUGYO(JJ).numMAX = JUGYO(JJ).numMAX - II

            ' The ByRef outputs point the caller at the new lesson, whose moved slots all carry
            ' intJnum 1.
            JJ = gintJyugyo
            Jn = 1
            fJSplit = 0
        End If
    End Function
    ''' <summary>
    ''' Works like fJSplit but selects slots by intKnum equal to KN. The new lesson keeps a single
    ''' slot, and the slots left in JJ then get their intJnum and intHOPT rebuilt from day and hour
    ''' adjacency.
    ''' </summary>
    Public Function fJSplit2(ByRef JJ As Integer, ByRef KN As Integer) As Integer
        Dim i, II, MaxII As Integer
        Dim j1, j2 As Integer   '200809

        II = 0
        MaxII = JUGYO(JJ).numMAX
        For i = 1 To MaxII
            If KN = JUGYO(JJ).intKnum(i) Then   '切り離したい単位の時数と一致する？
                II = II + 1
            End If
        Next i
        ' A return value of 1 again means every slot matched and nothing was changed.
        If II = JUGYO(JJ).numMAX Then
            fJSplit2 = 1
        Else
            gintJyugyo = gintJyugyo + 1                                         '新しい授業を定義する
            ReDim Preserve JUGYO(gintJyugyo + 1)
            JUGYO(gintJyugyo + 1).Initialize()
            JUGYO(gintJyugyo) = tJYUGYOClones(JUGYO(JJ))        'Copy JYUGYO( to JYUGYO( ), 新しい授業を cc ﾌﾗｸﾞでｾｯﾄ

            sItteJ(gintJyugyo)
            JUGYO(gintJyugyo).numMAX = 0
            For i = 1 To JUGYO(JJ).numMAX   '時間を minHH に書き直す
                JUGYO(gintJyugyo).intDnum(i) = 0
                JUGYO(gintJyugyo).intHnum(i) = 0
                JUGYO(gintJyugyo).intJnum(i) = 0
                JUGYO(gintJyugyo).intKnum(i) = 0
                JUGYO(gintJyugyo).intHOPT(i) = 0
                If KN = JUGYO(JJ).intKnum(i) Then       'YOSEB(4, I2%)を移す
                    ' numMAX is set to 1 rather than incremented, so the new lesson holds one
                    ' slot; if several slots match, the last one wins. That slot gets intHOPT 10,
                    ' intJnum 1 and intKnum 1.
                    JUGYO(gintJyugyo).numMAX = 1
                    JUGYO(gintJyugyo).intDnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intDnum(i)
                    JUGYO(gintJyugyo).intHnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHnum(i)
                    JUGYO(gintJyugyo).intHOPT(JUGYO(gintJyugyo).numMAX) = 10    '200703
                    JUGYO(gintJyugyo).intJnum(JUGYO(gintJyugyo).numMAX) = 1
                    JUGYO(gintJyugyo).intKnum(JUGYO(gintJyugyo).numMAX) = 1
                End If
                ' Unlike fJSplit, intJnum values are copied unchanged here, because the loop below
                ' renumbers them all.
                If KN <= JUGYO(JJ).intKnum(i) Then
                    If i + II <= 32 Then
                        JUGYO(JJ).intDnum(i) = JUGYO(JJ).intDnum(i + II)
                        JUGYO(JJ).intHnum(i) = JUGYO(JJ).intHnum(i + II)
                        JUGYO(JJ).intHOPT(i) = JUGYO(JJ).intHOPT(i + II)
                        JUGYO(JJ).intJnum(i) = JUGYO(JJ).intJnum(i + II)
                    Else    '200803
                        JUGYO(JJ).intDnum(i) = 0
                        JUGYO(JJ).intHnum(i) = 0
                        JUGYO(JJ).intHOPT(i) = 0
                        JUGYO(JJ).intJnum(i) = 0
                        JUGYO(JJ).intKnum(i) = 0
                    End If
                End If
            Next i

            '<中間追加：時数、単位を修正 200809
            JUGYO(JJ).numMAX = JUGYO(JJ).numMAX - II

            j1 = 10
            j2 = 10
            ' Index 0 seeds the running count, so the first slot gets intJnum 1.
            JUGYO(JJ).intJnum(0) = 0
            For i = 1 To JUGYO(JJ).numMAX
                ' Each slot first starts a new group number, and intHOPT is reduced to its base
                ' value: 20 to 23 become 20, anything else becomes 10.
                JUGYO(JJ).intJnum(i) = JUGYO(JJ).intJnum(i - 1) + 1 '単独時数
                Select Case JUGYO(JJ).intHOPT(i)    '配置指定
                    Case 10 To 13
                        JUGYO(JJ).intHOPT(i) = 10
                    Case 20 To 23
                        JUGYO(JJ).intHOPT(i) = 20
                    Case Else
                        JUGYO(JJ).intHOPT(i) = 10
                End Select

                If i > 1 Then
                    ' A slot on the same day and the next hour as the previous one joins the
                    ' previous slot's group. The run is then marked 11 (start), 12 (middle) and 13
                    ' (end), or 21, 22 and 23 for base 20. For example, day 1 hours 2, 3 and 4 at
                    ' base 10 give intJnum 1, 1, 1 and intHOPT 11, 12, 13. A following slot on day
                    ' 2 gets intJnum 2 and intHOPT 10.
                    If JUGYO(JJ).intDnum(i - 1) = JUGYO(JJ).intDnum(i) And JUGYO(JJ).intHnum(i - 1) = JUGYO(JJ).intHnum(i) - 1 Then
                        JUGYO(JJ).intJnum(i) = JUGYO(JJ).intJnum(i - 1) '時数単位
                        If JUGYO(JJ).intHOPT(i) > 19 Then
                            If JUGYO(JJ).intHOPT(i - 1) = 23 Then
                                JUGYO(JJ).intHOPT(i - 1) = 22
                            Else
                                JUGYO(JJ).intHOPT(i - 1) = 21
                            End If
                            JUGYO(JJ).intHOPT(i) = 23
                        Else
                            If JUGYO(JJ).intHOPT(i - 1) = 13 Then
                                JUGYO(JJ).intHOPT(i - 1) = 12
                            Else
                                JUGYO(JJ).intHOPT(i - 1) = 11
                            End If
                            JUGYO(JJ).intHOPT(i) = 13
                        End If
                    End If
                End If
            Next i

            ' As in fJSplit, the caller is redirected to the new lesson with KN = 1.
            JJ = gintJyugyo
            KN = 1
            fJSplit2 = 0
        End If
    End Function

    ''' <summary>
    ''' Copies pJyugyo into JUGYO starting at popIndexj and grows the table when needed. For
    ''' example, with JUGYO.Length 10, popIndexj 8 and three rows: 11 &gt; 10, so the array is
    ''' resized to 12 elements, rows land at 8, 9 and 10, and gintJyugyo becomes at least 10.
    ''' </summary>
    Public Sub AddJyuGyoRange(ByVal pJyugyo() As TblAllJYUGYO, ByVal popIndexj As Integer)  'ByVal j mod NG
        If (popIndexj + pJyugyo.Length) > JUGYO.Length Then
            Array.Resize(JUGYO, popIndexj + pJyugyo.Length + 1)
            ' Array.Resize leaves the new elements with Nothing arrays, so any element still
            ' lacking iOPT is initialised before use.
            For j As Integer = 0 To JUGYO.Length - 1
                If JUGYO(j).iOPT Is Nothing Then
                    JUGYO(j).Initialize()
                End If
            Next
        End If

        For k As Integer = 0 To pJyugyo.Length - 1
            ' A copy each, so rows pasted twice do not share their arrays.
            JUGYO(popIndexj + k) = pJyugyo(k).Clones    'Copy to JUGYO(popIndexj)～
        Next
        ' Rows written past the last lesson become lessons: the elective-to-lesson conversion
        ' appends at gintJyugyo + 1 and leaves the count to this.
        If popIndexj + pJyugyo.Length - 1 > gintJyugyo Then gintJyugyo = popIndexj + pJyugyo.Length - 1
    End Sub
    ''' <summary>
    ''' Runs when teacher TT moves from class CC to NewCC, and only touches lessons whose name is
    ''' one of the listed homeroom-type names or GSTRLHRname. Rows for CC taught by TT lose their
    ''' teacher (set to 0). Rows for NewCC with another teacher are passed to sJchange or sSchange
    ''' with TT.
    ''' </summary>
    Public Sub sSJTanninCHG(ByRef TT As Integer, ByRef CC As Short, ByRef NewCC As Short)
        Dim i, II As Short
        Dim strLNAME As String      'LEN 92/6/14
        Dim j As Short

        sItteJ(0)                                   '担任一覧を正規化する
        sItteS(0)
        For j = 1 To gintJyugyo
            ' Only entry 0 of a lesson's CRLT is examined. Electives use entries 1..intCRLTMAX
            ' instead, as in the loop below.
            If JUGYO(j).CRLT(0).intC = CC And JUGYO(j).CRLT(0).intT = TT Then
                strLNAME = Trim$(Lesson(JUGYO(j).CRLT(0).intL).strName)
                If strLNAME = "ＬＨＲ" OrElse strLNAME = "LHR" OrElse strLNAME = "学活" OrElse strLNAME = "学級活動" OrElse strLNAME = "がっかつ" OrElse strLNAME = "どうとく" OrElse strLNAME = "道徳" OrElse strLNAME = "総合" OrElse strLNAME = "総合的学習" OrElse strLNAME = "課題研究" OrElse strLNAME = GSTRLHRname Then
                    JUGYO(j).CRLT(0).intT = 0
                End If              'LEN 92/6/14
            End If
            '新しい新クラスに帰る処理  原先生が担任にもどる
            If JUGYO(j).CRLT(0).intC = NewCC And JUGYO(j).CRLT(0).intT <> TT Then
                ' This check runs after the clearing step in the same pass. So if CC equals NewCC,
                ' a row just cleared to teacher 0 now differs from TT and is handed to sJchange
                ' with teacher 0.
                strLNAME = Trim$(Lesson(JUGYO(j).CRLT(0).intL).strName)
                If strLNAME = "ＬＨＲ" OrElse strLNAME = "LHR" OrElse strLNAME = "学活" OrElse strLNAME = "学級活動" OrElse strLNAME = "がっかつ" OrElse strLNAME = "どうとく" OrElse strLNAME = "道徳" OrElse strLNAME = "総合" OrElse strLNAME = "総合的学習" OrElse strLNAME = "課題研究" OrElse strLNAME = GSTRLHRname Then
                    sJchange(j, 4, JUGYO(j).CRLT(0).intT, TT)
                End If
            End If
        Next j

        For i = 1 To gintSJyugyo
            ' Each elective entry is handled on its own, and II is passed to sSchange so it knows
            ' which entry to change.
            For II = 1 To Sentaku(i).intCRLTMAX
                If Sentaku(i).CRLT(II).intC = CC And Sentaku(i).CRLT(II).intT = TT Then
                    strLNAME = Trim$(Lesson(Sentaku(i).CRLT(II).intL).strName)
                    If strLNAME = "ＬＨＲ" OrElse strLNAME = "LHR" OrElse strLNAME = "学活" OrElse strLNAME = "学級活動" OrElse strLNAME = "がっかつ" OrElse strLNAME = "どうとく" OrElse strLNAME = "道徳" OrElse strLNAME = "総合" OrElse strLNAME = "総合的学習" OrElse strLNAME = "課題研究" OrElse strLNAME = GSTRLHRname Then
                        Sentaku(i).CRLT(II).intT = 0
                    End If
                End If
                '新しい新クラスに帰る処理  原先生が担任にもどる
                If Sentaku(i).CRLT(II).intC = NewCC And Sentaku(i).CRLT(II).intT <> TT Then
                    strLNAME = Trim$(Lesson(Sentaku(i).CRLT(II).intL).strName)
                    If strLNAME = "ＬＨＲ" OrElse strLNAME = "LHR" OrElse strLNAME = "学活" OrElse strLNAME = "学級活動" OrElse strLNAME = "がっかつ" OrElse strLNAME = "どうとく" OrElse strLNAME = "道徳" OrElse strLNAME = "総合" OrElse strLNAME = "総合的学習" OrElse strLNAME = "課題研究" OrElse strLNAME = GSTRLHRname Then
                        sSchange(i, 4, Sentaku(i).CRLT(II).intT, TT, II)
                    End If
                End If
            Next II
        Next i
    End Sub
    ''' <summary>
    ''' Returns 1 when s1 should sort after s2, so a sort can use it as a swap flag. SFlg chooses
    ''' the compared field: 1 teacher, 2 lesson, 3 class, 4 room. Each record's field values become
    ''' an ascending list without duplicates, and the two lists are compared element by element.
    ''' </summary>
    Public Function funSComp(ByRef s1 As TblAllJYUGYO, ByRef s2 As TblAllJYUGYO, ByRef SFlg As Integer) As Integer
        'クラスで次の1文字をネストで調べる "C(1)+"C(1)+"C(2)+"C(15*)+"C(20*)"+C(30*)
        'C(1)が複数個ならば"C(20*)"を優先
        'それが無ければその次への判定をする
        'それでもなければ"C(2)を含む授業です
        Dim CC, JJ, Jn, II As Integer                               'M.247
        Dim CC1(0 To 40) As Integer                 'M.247
        Dim Num As Integer
        Dim CC2(0 To 40) As Integer                 'M.247

        Num = 1
        ' Element 0 holds the raw entry count, duplicates included. It is used only to bound the
        ' comparison loop.
        CC1(0) = s1.intCRLTMAX
        For JJ = 1 To s1.intCRLTMAX
            ' For any SFlg other than 1 to 4, CC keeps its previous value, so that setting
            ' compares nothing meaningful.
            Select Case SFlg
                Case 1
                    CC = s1.CRLT(JJ).intT           'M.247
                Case 2
                    CC = s1.CRLT(JJ).intL           'M.247
                Case 3
                    CC = s1.CRLT(JJ).intC           'M.247
                Case 4
                    CC = s1.CRLT(JJ).intR           'M.247
            End Select
            If Num > 1 Then
                For Jn = 1 To Num - 1
                    ' A duplicate value is zeroed so Num is not advanced for it. Zero also marks
                    ' the end of the list, so a field value of 0 is effectively absent.
                    If CC1(Jn) = CC Then
                        CC = 0
                        Exit For
                    ElseIf CC1(Jn) > CC Then '大きいものは押し出す  C(20*)->C(15*)         'M.247
                        ' Insertion sort: larger values shift one place right to make room. For
                        ' example, inserting 2 into 1, 5 gives 1, 2, 5.
                        For II = Num - 1 To Jn Step -1
                            CC1(II + 1) = CC1(II)
                        Next
                        CC1(Jn) = CC
                        Exit For
                    ElseIf Jn = Num - 1 And CC > CC1(Jn) Then
                        ' A value larger than every element so far is appended after the last one.
                        CC1(Jn + 1) = CC
                    End If
                Next Jn
                If CC <> 0 Then
                    Num = Num + 1
                End If
            Else
                CC1(1) = CC
                Num = Num + 1
            End If
        Next JJ

        Num = 1
        CC2(0) = s2.intCRLTMAX
        For JJ = 1 To s2.intCRLTMAX
            Select Case SFlg
                Case 1
                    CC = s2.CRLT(JJ).intT           'M.247
                Case 2
                    CC = s2.CRLT(JJ).intL           'M.247
                Case 3
                    CC = s2.CRLT(JJ).intC           'M.247
                Case 4
                    CC = s2.CRLT(JJ).intR           'M.247
            End Select
            If Num > 1 Then
                For Jn = 1 To Num - 1
                    If CC2(Jn) = CC Then
                        CC = 0
                        Exit For
                    ElseIf CC2(Jn) > CC Then             '大きいものは押し出す  C(20*)->C(15*)  'M.247
                        For II = Num - 1 To Jn Step -1
                            CC2(II + 1) = CC2(II)
                        Next
                        CC2(Jn) = CC
                        Exit For
                    ElseIf Jn = Num - 1 And CC > CC2(Jn) Then
                        CC2(Jn + 1) = CC
                    End If
                Next Jn
                If CC <> 0 Then
                    Num = Num + 1
                End If
            Else
                CC2(1) = CC
                Num = Num + 1
            End If
        Next JJ

        funSComp = 0
        ' The loop runs one step past the shorter entry count, so that list's terminating 0 is
        ' reached and a longer list can win.
        If CC1(0) > CC2(0) Then
            Num = CC2(0) + 1
        Else
            Num = CC1(0) + 1
        End If
        ' The first differing position decides the result. For example, s1 classes {3, 1} and s2
        ' classes {1, 5} give lists 1, 3 and 1, 5. They tie at position 1, and 3 < 5 at position 2
        ' returns 0.
        For JJ = 1 To Num
            If CC1(JJ) > 0 Then
                If CC2(JJ) > 0 Then
                    If CC1(JJ) > CC2(JJ) Then 'C(2)&C(15*) > C(20*)
                        funSComp = 1
                        Exit For
                    ElseIf CC1(JJ) < CC2(JJ) Then    'C(15*) < C(20*)
                        Exit For
                    End If
                Else
                    If CC1(JJ) <> 0 Then
                        funSComp = 1
                    End If
                    Exit For
                End If
            Else
                ' When both lists end at the same point, the records are equal on this field, and
                ' the tie is broken by intNum: s1 comes later when its intNum is larger.
                If CC2(JJ) = 0 Then
                    If s2.intNum < s1.intNum Then
                        funSComp = 1
                    End If
                    Exit For
                Else
                    Exit For
                End If
            End If
        Next JJ
    End Function

    ''' <summary>
    ''' Returns "" for an index outside 1..gintClass. Otherwise it returns the class name followed
    ''' by the homeroom teacher held in strZoku3, or a "not set" note.
    ''' </summary>
    Public Function fstrCCOpt(ByRef CC As Integer) As Object    'Optionの解釈
        fstrCCOpt = ""
        If (CC <= 0) Or (CC > gintClass) Then
        Else
            Dim MsgCC As String = ""
            If Class_Renamed(CC).strZoku3 <> "" Then MsgCC = "担任 " & Trim$(Class_Renamed(CC).strZoku3)
            If MsgCC = "" Then
                fstrCCOpt = "ｸﾗｽ:" & Trim$(Class_Renamed(CC).strName) & "、担任設定なし"
            Else
                fstrCCOpt = "ｸﾗｽ:" & Trim$(Class_Renamed(CC).strName) & "、" & MsgCC
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns "" for an index outside 1..gintRoom. Otherwise it returns the room name, adding the
    ''' capacity only when intLEN is not 1.
    ''' </summary>
    Public Function fstrRROpt(ByRef RR As Integer) As Object    'Optionの解釈
        fstrRROpt = ""
        If (RR <= 0) Or (RR > gintRoom) Then
        Else
            Dim MsgRR As String = ""
            If Room(RR).intLEN <> 1 Then MsgRR = "同時収容数 " & CStr(Room(RR).intLEN)
            If MsgRR = "" Then
                fstrRROpt = "教室:" & Trim$(Room(RR).strName)
            Else
                fstrRROpt = "教室:" & Trim$(Room(RR).strName) & "、" & MsgRR
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns "" for an index outside 1..gintTeach. Otherwise it returns the teacher name followed
    ''' by each set option in a fixed order, joined with "、": strZoku6, daily maximum hours, daily
    ''' free periods, the ban on the same class twice a day, strZoku4, strZoku5, "consecutive
    ''' allowed" and "no break needed".
    ''' </summary>
    Public Function fstrTTOpt(ByRef TT As Integer) As Object    'Optionの解釈
        fstrTTOpt = ""
        If (TT <= 0) Or (TT > gintTeach) Then
        Else
            Dim MsgTT As String = ""
            If Trim$(Teach(TT).strZoku6) <> "" Then                 '200908
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & Trim$(Teach(TT).strZoku6)           '200908
            End If
            If Teach(TT).optMAX > 0 Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & "上限 " & CStr(Teach(TT).optMAX) & "時間/日"
            End If
            If Teach(TT).optNJKN > 0 Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & "空き " & CStr(Teach(TT).optNJKN) & "時間/日"
            End If
            If Teach(TT).optONAJ > 0 Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & "同クラス２度/日を禁止"
            End If
            If Trim$(Teach(TT).strZoku4) <> "" Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & Trim$(Teach(TT).strZoku4)
            End If
            If Trim$(Teach(TT).strZoku5) <> "" Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & Trim$(Teach(TT).strZoku5)
            End If
            If Trim$(Teach(TT).optRENZOK) > 0 Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & "連続可"
            End If
            If Trim$(Teach(TT).opt1JKN) = 1 Then
                If MsgTT <> "" Then MsgTT = MsgTT & "、"
                MsgTT = MsgTT & "休憩不要"
            End If
            If MsgTT = "" Then
                fstrTTOpt = "先生:" & Trim$(Teach(TT).strName)
            Else
                fstrTTOpt = "先生:" & Trim$(Teach(TT).strName) & "、" & MsgTT
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the elective's trimmed name, or the lesson names of its matching entries when a
    ''' filter applies. gintSSName picks which lesson name column is used.
    ''' </summary>
    Public Function fstrSSName(ByRef SS As Integer, ByRef Jnum As Integer, ByRef TT As Integer, ByRef CC As Integer, ByRef RR As Integer) As String
        '選択の名を返す
        fstrSSName = Trim$(Sentaku(SS).strName)
        ' With naming off, no period given, or no positive teacher, class or room, the plain
        ' elective name is returned.
        If (gintSSName <= 0) Or (Jnum <= 0) Or ((TT <= 0) And (CC <= 0) And (RR <= 0)) Then Exit Function
        Dim i, LL As Integer
        Dim SSGRP As String
        Dim Msg As String = ""
        For i = 1 To Sentaku(SS).intCRLTMAX
            ' An entry counts only if the character at position Jnum of its jFlg text is "○".
            If Mid$(CStr(Sentaku(SS).CRLT(i).jFlg), Jnum, 1) = "○" Then
                ' Only one filter applies: a teacher index in range takes priority, then the
                ' class, then the room. An out-of-range teacher index falls through to the class
                ' test.
                If (TT > 0) And (TT <= gintTeach) Then
                    If TT = Sentaku(SS).CRLT(i).intT Then
                        LL = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                SSGRP = Trim$(Lesson(LL).strName)
                            Case 2
                                SSGRP = Trim$(Lesson(LL).strName1)
                            Case 3
                                SSGRP = Trim$(Lesson(LL).strName2)
                        End Select
                        If Msg = "" Then
                            Msg = SSGRP
                        Else
                            ' Duplicates are detected by substring search. If Msg is already
                            ' "数学A", a later "数学" is found inside it and is not appended.
                            If InStr(1, Msg, Trim$(SSGRP)) <= 0 Then Msg = Msg & "、" & SSGRP
                        End If
                    End If
                ElseIf (CC > 0) And (CC <= gintClass) Then
                    If CC = Sentaku(SS).CRLT(i).intC Then
                        LL = Sentaku(SS).CRLT(i).intL

                        Select Case gintSSName
                            Case 1
                                SSGRP = Trim$(Lesson(LL).strName)
                            Case 2
                                SSGRP = Trim$(Lesson(LL).strName1)
                            Case 3
                                SSGRP = Trim$(Lesson(LL).strName2)
                        End Select
                        If Msg = "" Then
                            Msg = SSGRP
                        Else
                            If InStr(1, Msg, Trim$(SSGRP)) <= 0 Then Msg = Msg & "、" & SSGRP
                        End If

                    End If
                Else        '220124 ｸﾗｽ名のときは教室名を出さない
                    If (RR > 0) And (RR <= gintRoom) Then
                        If RR = Sentaku(SS).CRLT(i).intR Then
                            LL = Sentaku(SS).CRLT(i).intL
                            Select Case gintSSName
                                Case 1
                                    SSGRP = Trim$(Lesson(LL).strName)
                                Case 2
                                    SSGRP = Trim$(Lesson(LL).strName1)
                                Case 3
                                    SSGRP = Trim$(Lesson(LL).strName2)
                            End Select
                            If Msg = "" Then
                                Msg = SSGRP
                            Else
                                If InStr(1, Msg, Trim$(SSGRP)) <= 0 Then Msg = Msg & "、" & SSGRP
                            End If

                        End If
                    End If
                End If
            End If
        Next i
        ' If no entry matched, the elective's own name set at the start is kept.
        If Msg <> "" Then fstrSSName = Msg
    End Function

    ''' <summary>
    ''' Zeros repeated positive values among elements 1 to 4, then stores the number of distinct
    ''' positive values in element 0. For example, x, 3, 3, 0, 5 becomes 2, 3, 0, 0, 5. Because
    ''' duplicates are zeroed as soon as they are found, later passes skip them and each value is
    ''' counted once.
    ''' </summary>
    Public Sub sDBLCheck(ByRef intFlg As Object)
        ' With Resume Next, a run-time error in any statement (such as an index beyond the array)
        ' skips that statement instead of raising an error to the caller.
        On Error Resume Next
        Dim i, Num, IJ As Integer

        Num = 0     '所属クラス時数>0
        For IJ = 1 To 4
            If intFlg(IJ) > 0 Then
                Num = Num + 1
                For i = 1 To 4
                    If i <> IJ Then
                        If intFlg(IJ) = intFlg(i) Then
                            intFlg(i) = 0
                        End If
                    End If
                Next i
            End If
        Next IJ
        ' Element 0 is overwritten only when it differs from the count.
        If intFlg(0) <> Num Then
            intFlg(0) = Num
        End If
    End Sub

End Module
